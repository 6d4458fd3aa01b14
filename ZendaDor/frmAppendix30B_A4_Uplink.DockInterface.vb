' Sets up the Appendix 30B Annex 4 uplink dock form from an initialisation object.
' splitCompatibility shows either a message panel or the working view, depending on the object's
' type, the licence check and whether ITU_IDWM is loaded. Initialize applies the stored toolbar
' flags to the four panes and loads the frequency and beam data. SaveData writes the beam viewer
' state back into objInit. UpdateLicence uses IsLocked, the last licence result, to re-run
' Initialize with the saved object when licence availability changes.
Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            ' objInit is kept even if later checks fail, so SaveData can still return it and
            ' UpdateLicence can reinitialise from it.
            objInit = obj

            If MODULE_AP30B_A4.Available() = True Then
                ' The ITU modules are loaded only when IDWM is still missing. The four returned
                ' texts are not used afterwards.
                If ITU_IDWM Is Nothing Then
                    Dim strAPL As String = ""
                    Dim strGIMS As String = ""
                    Dim strSHAPEDBEAM As String = ""
                    Dim strIDWM As String = ""
                    Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)
                End If

                ' Checked again after the load attempt. If it is still missing, the method returns
                ' before IsInitialized is set.
                If ITU_IDWM Is Nothing Then
                    lblCompatibility.Text = "This calculation requires ITU IDWM software to be installed."
                    btnCompatibilityRefresh.Visible = True

                    splitCompatibility.Panel1Collapsed = False
                    splitCompatibility.Panel2Collapsed = True

                    Return
                Else
                    splitCompatibility.Panel2Collapsed = False
                    splitCompatibility.Panel1Collapsed = True
                End If

                ' settingsForm's settings are applied after the application-level ones for this
                ' form.
                APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
                If settingsForm IsNot Nothing Then
                    settingsForm.LoadFormSettings(Me, "", False)
                End If

                toolShowInput.Checked = objInit.blnShowInput
                toolShowResult.Checked = objInit.blnShowResult
                toolShowBeam.Checked = objInit.blnShowBeam
                toolShowFreq.Checked = objInit.blnShowFreq
                toolShowMap.Checked = objInit.blnShowMap
                toolMapAutoUpdate.Checked = objInit.blnMapAutoUpdate

                ' An outer pane collapses only when both of its inner panes are hidden. For
                ' example, input off and result on keeps Panel1 shown, with only splitLeft.Panel1
                ' collapsed.
                splitMain.Panel1Collapsed = toolShowInput.Checked = False AndAlso toolShowResult.Checked = False
                splitMain.Panel2Collapsed = toolShowBeam.Checked = False AndAlso toolShowFreq.Checked = False

                splitLeft.Panel1Collapsed = toolShowInput.Checked = False
                splitLeft.Panel2Collapsed = toolShowResult.Checked = False

                splitRight.Panel1Collapsed = toolShowBeam.Checked = False
                splitRight.Panel2Collapsed = toolShowFreq.Checked = False

                ' With every toggle off, the whole split is hidden instead of showing an empty
                ' container.
                splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                ShowFreqData(objInit.currentData, freqPlot)

                cBeamDataViewer.Initialize(objInit.cBeamData)

                DisplayData()

                ' False records that the licence was available when UpdateLicence next compares.
                IsLocked = False

                IsInitialized = True
            Else
                lblCompatibility.Text = "You do not have a valid licence to view this Appendix 30B Annex 4 data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True

                IsLocked = True
            End If
        Else
            lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then
            ' The beam viewer state is captured only after a full initialisation; otherwise
            ' cBeamData is returned as it came in.
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnLicenceAvailable As Boolean = MODULE_AP30B_A4.Available
        ' Equal values mean the form state is stale. Locked (True) with the licence now available
        ' (True) reinitialises to unlock, and unlocked (False) with the licence gone (False)
        ' reinitialises to lock.
        If IsLocked = blnLicenceAvailable Then
            Initialize(SaveData)
        End If
    End Sub
End Class
