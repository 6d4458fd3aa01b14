Partial Public Class frmCI_Downlink
    Inherits ZendaDor.frmDock
    Implements frmDockInterface

    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize

        'Firstly make sure that the object type is correct
        If TypeOf obj Is InitObject Then

            'Cast the object
            objInit = DirectCast(obj, InitObject)

            'Make sure the CI module is available
            If MODULE_CI.Available() Then

                'Try to get the ITU modules
                If ITU_IDWM Is Nothing Then
                    Dim strAPL As String = "", strGIMS As String = "", strSHAPEDBEAM As String = "", strIDWM As String = ""
                    Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                'Make sure that the IDWM dll is available
                If ITU_IDWM Is Nothing Then
                    lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    btnCompatibilityRefresh.Visible = True
                    splitCompatibility.Panel1Collapsed = False
                    splitCompatibility.Panel2Collapsed = True
                    ' Returns without setting IsInitialized or IsLocked, so the refresh button is
                    ' the way to retry.
                    Return
                Else
                    ' Panel2 is shown before Panel1 is collapsed, because a SplitContainer always
                    ' keeps one panel visible and the reverse order would be undone.
                    splitCompatibility.Panel2Collapsed = False
                    splitCompatibility.Panel1Collapsed = True
                End If

                'Set form settings
                APP_SETTINGS.LoadFormSettings(Me, Name, False)
                If settingsForm IsNot Nothing Then
                    settingsForm.LoadFormSettings(Me, "", False)
                End If

                'Extract the show options
                toolLockPowerPSD.Checked = objInit.blnLockPowerPSD
                mnuShowInput.Checked = objInit.blnShowInput
                mnuShowResult.Checked = objInit.blnShowResult
                mnuShowBeam.Checked = objInit.blnShowBeam
                mnuShowFreq.Checked = objInit.blnShowFreq
                toolShowMap.Checked = objInit.blnShowMap
                toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate

                ' Runs after the show options are restored so the layout reflects them.
                UpdateDisplay()

                'Add the frequency plots
                ShowFreqData(objInit.currentData, freqPlot)

                'Add the beams
                cBeamDataViewer.Initialize(objInit.cBeamData)

                'Display the data
                DisplayData()

                'Flag as unlocked, and initialized
                IsLocked = False
                ' This is set only on the fully successful path, and SaveData relies on it before
                ' touching the beam control.
                IsInitialized = True

            Else

                ' IsLocked is set below so that UpdateLicence re-initializes once the module
                ' becomes available.
                lblCompatibility.Text = "You do not have a valid licence to view this C/I data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True

                'Flag as locked
                IsLocked = True

            End If

        Else

            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            ' No refresh is offered here, and objInit keeps any earlier value.
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

        End If

    End Sub

    ''' <summary>
    ''' The beam control is read only after a full initialization. Otherwise the stored object is
    ''' returned unchanged.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData

        'Firstly extract any remaining data in the beam control
        If IsInitialized Then objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)

        'Now return the initialization object
        Return objInit

    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence

        'Check if we can see the CI modules
        Dim blnAvailable As Boolean = MODULE_CI.Available

        ' The form's lock state no longer matches the licence, either locked with the module now
        ' available or unlocked with it gone. Re-running Initialize switches to the data view or
        ' to the licence message.
        If IsLocked = blnAvailable Then
            ' SaveData is taken first so that beam edits survive the rebuild. If no valid object
            ' was ever given, this passes Nothing and the invalid-object message appears.
            Initialize(SaveData())
        End If

    End Sub

End Class
