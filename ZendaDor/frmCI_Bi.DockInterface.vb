Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    '''  Initialise the object
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize

        ' If we are passed something that is not our InitObject, just show the error message label and finish
        If Not TypeOf (obj) Is InitObject Then
            ' objInit and IsInitialized are left unchanged, so only the message panel is shown.
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
            Exit Sub
        End If

        ' Assigned before the licence check so that a locked form still holds its settings and
        ' SaveData can pass them back when the licence becomes valid.
        objInit = obj
        ' check for available modules
        If MODULE_CI.Available Then
            'complete assignement if ever ITU modules were not available at start-up
            If ITU_IDWM Is Nothing Then
                ' The four values are not used here; the call is only made to try loading the ITU
                ' modules.
                Dim strAPL As String = ""
                Dim strGIMS As String = ""
                Dim strSHAPEDBEAM As String = ""
                Dim strIDWM As String = ""
                Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
            End If
            ' Checked again because loading the ITU modules may still leave ITU_IDWM unset.
            If ITU_IDWM Is Nothing Then
                lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True
            Else
                ' Panel2 holds the results and Panel1 the message, so exactly one is shown.
                splitCompatibility.Panel2Collapsed = False
                splitCompatibility.Panel1Collapsed = True

                ' Fetch the form settings and apply it to this form
                APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
                If settingsForm IsNot Nothing Then
                    ' Applied after the application-wide settings for this form.
                    settingsForm.LoadFormSettings(Me, "", False)
                End If

                ' Load the form settings
                toolLockPowerPSD.Checked = objInit.blnLockPowerPSD
                ' These states are restored before UpdateDisplay so the control visibility follows
                ' the saved choices.
                mnuShowInput.Checked = objInit.blnShowInput
                mnuShowResult.Checked = objInit.blnShowResult
                mnuShowBeam.Checked = objInit.blnShowBeam
                mnuShowFreq.Checked = objInit.blnShowFreq
                toolShowMap.Checked = objInit.blnShowMap
                toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate

                'Update the visibility of the various controls
                UpdateDisplay()

                ShowFreqData(objInit.currentData, freqPlot)
                cBeamDataViewer.Initialize(objInit.cBeamData)

                ' Display the data
                DisplayData()

                ' Set the locked status
                IsLocked = False

                ' Indicate that we've finished initialising the control
                IsInitialized = True

                Exit Sub
            End If

        Else
            ' IsInitialized is not set on this path, so SaveData leaves the beam data alone.
            lblCompatibility.Text = "You do not have a valid licence to view this C/I data. Please check your licence details in the options."
            btnCompatibilityRefresh.Visible = True
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

            ' Set our lock status so we know we've changed from unlocked to locked
            IsLocked = True

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Returns the init object with current beam data so the form can be rebuilt from it.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        ' Save the beam data
        If IsInitialized Then
            ' Only captured once initialised; a locked form never loaded the viewer, so the stored
            ' beam data is returned unchanged.
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(Me.cBeamDataViewer)
        End If

        ' Stays Nothing if Initialize was only ever given an object that is not an InitObject.
        Return objInit
    End Function

    ''' <summary>
    ''' Called when the licence may have changed; reloads only when the lock state differs.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence

        ' If our lock status no-longer matches our session lock status, we reload everything
        If IsLocked = MODULE_CI.Available Then
            ' IsLocked is True only when the licence was missing at the last Initialize, so
            ' matching Available means the licence status has changed. Saving first keeps the beam
            ' data and display settings across the reload.
            Me.Initialize(SaveData())
        End If

    End Sub

End Class
