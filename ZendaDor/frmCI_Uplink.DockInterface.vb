Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmCI_Uplink
    Inherits frmDock
	Implements frmDockInterface

	Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize

		' Store the initialisation object
		If TypeOf obj Is InitObject Then
			objInit = DirectCast(obj, InitObject)	' Wizard settings and data

            ' Verify we have a licence
            If MODULE_CI.Available Then

                ' If we don't have the ITU IDWM's, then prompt for their location.
                If ITU_IDWM Is Nothing Then
                    Dim strAPL As String = ""
                    Dim strGIMS As String = ""
                    Dim strSHAPEDBEAM As String = ""
                    Dim strIDWM As String = ""
                    Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                ' This is tested again instead of using Else, so a location found by the prompt
                ' above is picked up in the same call.
                If ITU_IDWM Is Nothing Then

                    ' Show an error message and return
                    Me.lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    ' IsLocked is not changed on this path.
                    Me.btnCompatibilityRefresh.Visible = True
                    ' A SplitContainer cannot have both panels collapsed. Expanding Panel1 before
                    ' collapsing Panel2 keeps one panel shown at each step.
                    Me.splitCompatibility.Panel1Collapsed = False
                    Me.splitCompatibility.Panel2Collapsed = True
                    Return

                Else

                    ' Restore menu options
                    Me.splitCompatibility.Panel2Collapsed = False
                    ' Panel2 is expanded first for the same reason, before Panel1 is collapsed.
                    Me.splitCompatibility.Panel1Collapsed = True

                    ' Load last settings
                    APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

                    ' Load settings form
                    If settingsForm IsNot Nothing Then
                        settingsForm.LoadFormSettings(Me, "", False)
                    End If

                    ' Restore settings from initialisation object
                    Me.toolLockPowerPSD.Checked = objInit.blnLockPowerPSD
                    Me.mnuShowInput.Checked = objInit.blnShowInput
                    Me.mnuShowResult.Checked = objInit.blnShowResult
                    Me.mnuShowBeam.Checked = objInit.blnShowBeam
                    Me.mnuShowFreq.Checked = objInit.blnShowFreq
                    Me.toolShowMapV.Checked = objInit.blnShowMapV
                    Me.toolShowMapI.Checked = objInit.blnShowMapI
                    Me.toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate

                    ' Update display
                    UpdateDisplay()

                    ' Display the current frequency data
                    ShowFreqData(objInit.currentData, Me.freqPlot)

                    ' Restore beam data
                    Me.cBeamDataViewer.Initialize(objInit.cBeamData)

                    ' Display results
                    DisplayData()

                    ' Unlock
                    IsLocked = False

                    ' This is set only on the fully loaded path, and SaveData relies on it before
                    ' reading the beam viewer.
                    IsInitialized = True
                End If
            Else

                ' Show an error message and return
                Me.lblCompatibility.Text = "You do not have a valid licence to view this C/I data. Please check your licence details in the options."
                ' Locking below lets UpdateLicence rebuild the form once a licence becomes
                ' available.
                Me.btnCompatibilityRefresh.Visible = True
                Me.splitCompatibility.Panel1Collapsed = False
                Me.splitCompatibility.Panel2Collapsed = True

                ' No licence - view only mode
                IsLocked = True

            End If

        Else

            ' Show an error message and return
            Me.lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            ' The refresh button stays hidden because, unlike the licence and IDWM cases, there is
            ' no valid object to retry with.
            Me.btnCompatibilityRefresh.Visible = False
            Me.splitCompatibility.Panel1Collapsed = False
            Me.splitCompatibility.Panel2Collapsed = True

        End If

	End Sub

	''' <summary>
	''' Before Initialize has fully succeeded, the last initialisation object is returned unchanged,
	''' so a later rebuild starts from the same input. If that object was not an InitObject, objInit
	''' is Nothing and the rebuild ends in the invalid-object branch.
	''' </summary>
	Public Function SaveData() As Object Implements frmDockInterface.SaveData
		' Don't save anything unless we are initialized, otherwise it might be referring
		' to uninitialized data.
		If IsInitialized Then
			' Update the initialisation object
			objInit.cBeamData = New ctrlBeamDataViewer.SaveData(Me.cBeamDataViewer)
		End If

		' Return the data
		Return objInit
	End Function

	Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence

		' Check state
		Dim licensed As Boolean = MODULE_CI.Available
		' A mismatch means the state is stale. Locked but now licensed, or unlocked but no longer
		' licensed, both trigger a rebuild; matching states leave the form alone.
		If IsLocked = licensed Then

			' Save/Restore data
			Initialize(SaveData())

		End If

	End Sub

End Class
