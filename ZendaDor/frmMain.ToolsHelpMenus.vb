' Routes the main form's Tools, Help and Debug menu and toolbar clicks to the dialogs, docked
' windows, reports and help topics they open. Each shared handler tells its sources apart by
' comparing the sender's Name with a known control's Name. The Tools and Help toolbar handlers
' forward to the matching menu handler, passing the menu item as sender and Nothing for the event
' args. Disposal of the designer component list is also handled here.
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Management
Imports System.ComponentModel
Imports System.Web

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally lets the base form dispose itself even if disposing the component list
        ' throws; that list is only disposed when called with disposing True.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#Region "Open Form Launchers"

    ''' <summary>
    ''' DirectCast throws if the sender is not a ToolStripMenuItem, so direct callers must pass a
    ''' menu item; e is never read, so Nothing is accepted.
    ''' </summary>
    Private Sub mnuTools_Click(sender As Object, e As EventArgs) _
        Handles mnuOptions.Click, mnuIFICProcessing.Click, mnuBeamPlotter.Click, mnuFrequencyPlotter.Click, mnuAntennaPlotter.Click, _
        mnuReportRegulatoryAnalysis.Click, mnuReportGSOSlotAnalysis.Click, mnuReportCoordinationAnalysis.Click, mnuReportPriorityAnalysis.Click

        Select Case DirectCast(sender, ToolStripMenuItem).Name
            Case mnuOptions.Name
                OpenOptions(Me.dockPanel, frmOptions.enumOption.None)

            Case mnuIFICProcessing.Name
                ' The setup dialog's Data is read for the window title and init object before
                ' Using disposes the dialog, so those reads must stay inside this block.
                Using frmIFIC = New frmIFICProcessingSetup
                    Me.Cursor = Cursors.WaitCursor
                    frmIFIC.Initialize(Nothing)
                    Me.Cursor = Cursors.Default
                    If frmIFIC.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim frm As frmIFICProcessing = New frmIFICProcessing()
                        ' For example, IFIC number 2871 gives a title of "IFIC 2871 (" followed by
                        ' the template text and ")".
                        frm.Text = "IFIC " & frmIFIC.Data.IFICData.Number.ToString & " (" & frmIFIC.Data.Template.ToString & ")"
                        OpenFormInDockPanel(Me.dockPanel, frm, New frmIFICProcessing.InitObject(frmIFIC.Data))
                    End If
                End Using

            Case mnuBeamPlotter.Name
                ' Each plotter click builds a new form instance with a default init object and
                ' passes both to OpenFormInDockPanel.
                OpenFormInDockPanel(Me.dockPanel, New frmBeamPlotter, New frmBeamPlotter.InitObject)

            Case mnuFrequencyPlotter.Name
                OpenFormInDockPanel(Me.dockPanel, New frmFreqPlotter, New frmFreqPlotter.InitObject)

            Case mnuAntennaPlotter.Name
                OpenFormInDockPanel(Me.dockPanel, New frmESAntennaPlotter, New frmESAntennaPlotter.InitObject)

            ' Each report gets a fresh report object, with this form and the dock panel passed to
            ' RunReport.
            Case mnuReportCoordinationAnalysis.Name
                Dim rep As New ZendaDor.Reports.CoordinationAnalysis
                rep.RunReport(Me, Me.dockPanel)

            Case mnuReportGSOSlotAnalysis.Name
                Dim rep As New ZendaDor.Reports.GSOSlotAnalysis
                rep.RunReport(Me, Me.dockPanel)

            Case mnuReportPriorityAnalysis.Name
                Dim rep As New ZendaDor.Reports.PriorityAnalysis
                rep.RunReport(Me, Me.dockPanel)

            Case mnuReportRegulatoryAnalysis.Name
                Dim rep As New ZendaDor.Reports.RegulatoryAnalysis
                rep.RunReport(Me, Me.dockPanel)

        End Select


    End Sub

    ''' <summary>
    ''' A toolbar button and its menu item run the same code. Adding a button needs both a Handles
    ''' entry here and a Case mapping it to a menu item that mnuTools_Click handles.
    ''' </summary>
    Private Sub toolTools_Click(sender As Object, e As EventArgs) _
        Handles toolOptions.Click, toolIFICProcessing.Click, toolBeamPlotter.Click, toolFrequencyPlotter.Click, toolAntennaPlotter.Click

        Select Case DirectCast(sender, ToolStripButton).Name
            Case toolAntennaPlotter.Name
                mnuTools_Click(mnuAntennaPlotter, Nothing)
            Case toolBeamPlotter.Name
                mnuTools_Click(mnuBeamPlotter, Nothing)
            Case toolFrequencyPlotter.Name
                mnuTools_Click(mnuFrequencyPlotter, Nothing)
            Case toolIFICProcessing.Name
                mnuTools_Click(mnuIFICProcessing, Nothing)
            Case toolOptions.Name
                mnuTools_Click(mnuOptions, Nothing)
        End Select

    End Sub

    ''' <summary>
    ''' Each lookup item maps to a fixed topic string passed to OpenHelp with this form; Contact
    ''' Support and About are the only items that do not open a help topic.
    ''' </summary>
    Private Sub mnuHelp_Click(sender As Object, e As EventArgs) _
       Handles mnuHelpViewHelp.Click, mnuHelpLookupAdminNames.Click, mnuHelpLookupClassofStation.Click, mnuHelpLookupCountryCodes.Click, mnuHelpLookupNatureOfService.Click, _
       mnuHelpLookupPolarisation.Click, mnuHelpLookupSatOrg.Click, mnuHelpLookupFreqBands.Click, mnuHelpLookupEmissDes.Click, mnuHelpLookupRRProv.Click, mnuHelpAbout.Click, mnuHelpContactSupport.Click

        Select Case DirectCast(sender, ToolStripMenuItem).Name
            Case mnuHelpViewHelp.Name
                OpenHelp(Me, "Welcome")
            Case mnuHelpLookupAdminNames.Name
                OpenHelp(Me, "AdministrationNames")
            Case mnuHelpLookupClassofStation.Name
                OpenHelp(Me, "ClassofStation")
            Case mnuHelpLookupCountryCodes.Name
                OpenHelp(Me, "CountryCodes")
            Case mnuHelpLookupEmissDes.Name
                OpenHelp(Me, "EmissionDesignation")
            Case mnuHelpLookupFreqBands.Name
                OpenHelp(Me, "FrequencyBands")
            Case mnuHelpLookupNatureOfService.Name
                OpenHelp(Me, "NatureofService")
            Case mnuHelpLookupPolarisation.Name
                OpenHelp(Me, "PolarisationCodes")
            Case mnuHelpLookupSatOrg.Name
                OpenHelp(Me, "SatelliteOrganisations")
            Case mnuHelpLookupRRProv.Name
                OpenHelp(Me, "RRCoordinationProvision")
            Case mnuHelpContactSupport.Name
                Main.ContactSupport("ZendaDor Support Request", "<insert your support query here>")
            Case mnuHelpAbout.Name
                ' About is shown modally, owned by this form, and disposed when it closes.
                Using frm As New frmAbout
                    frm.ShowDialog(Me)
                End Using
        End Select

    End Sub

    ''' <summary>
    ''' Only toolHelp is wired, and it opens the same Welcome topic as View Help.
    ''' </summary>
    Private Sub toolHelp_Click(sender As Object, e As EventArgs) _
        Handles toolHelp.Click

        Select Case DirectCast(sender, ToolStripButton).Name
            Case toolHelp.Name
                mnuHelp_Click(mnuHelpViewHelp, Nothing)
        End Select

    End Sub

#End Region

#Region "Debug Menu Launchers"

    Private Sub mnuDebugSchema_Click(sender As Object, e As EventArgs) Handles mnuDebugSchema.Click
        Dim frm As New frmDatabaseSchema
        ' This form is shown in the dock panel before Initialize runs, unlike the launchers above,
        ' which pass the init object along with the form to OpenFormInDockPanel.
        frm.Show(dockPanel)
        frm.Initialize(New frmDatabaseSchema.InitObject(Nothing))
    End Sub


#End Region

End Class
