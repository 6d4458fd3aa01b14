Imports ZendaDor.BeamDataObjects

''' <summary>
''' Plots the beams of filings sent from a database browser's output tree (or added by hand) in a
''' ctrlBeamDataViewer: one data set per sending, one notice node per filing, one beam node per beam.
''' </summary>
Public Class frmBeamPlotter
    Implements frmDockInterface

    <Serializable()> Public Class InitObject
        Public cBeamData As ctrlBeamDataViewer.SaveData = Nothing
    End Class

    Private objInit As InitObject
    ''' <summary>
    ''' Records that the viewer has been set up once, so later Initialize calls do not rebuild it.
    ''' </summary>
    Private blnViewerReady As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            objInit = CType(obj, InitObject)
            If MODULE_BEAMV.Available Then
                ' The first call sets up the viewer from the saved data, which may be Nothing.
                ' Later calls, such as a reload from UpdateLicence, keep the existing viewer and
                ' only reapply a saved display if there is one.
                If Not blnViewerReady Then cBeamDataViewer.Initialize(objInit.cBeamData) Else If objInit.cBeamData IsNot Nothing Then objInit.cBeamData.SetDisplay(cBeamDataViewer)
                blnViewerReady = True
                ShowMessage("")
                IsLocked = False
                IsInitialized = True
            Else
                ShowMessage("You do not have a valid licence to view this beam data. Please check your licence details in the options.")
                ' IsInitialized is left as it was, so SaveData keeps returning the stored beam
                ' data unchanged.
                IsLocked = True
            End If
        Else
            ShowMessage("The initialization object associated with this beam plotter was not valid.")
        End If
    End Sub

    ''' <summary>
    ''' Exactly one of the label and the viewer is visible: a non-empty message shows the label, and
    ''' an empty one shows the viewer.
    ''' </summary>
    Private Sub ShowMessage(ByVal strMessage As String)
        lblCompatibility.Text = strMessage
        lblCompatibility.Visible = (strMessage <> "")
        cBeamDataViewer.Visible = (strMessage = "")
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        ' Returns Nothing if Initialize never received an InitObject.
        If IsInitialized Then objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        ' A match means the licence state has changed since the last Initialize. Locked with the
        ' licence now available reloads the form. Unlocked with the licence now gone reloads it
        ' into the locked message.
        If IsLocked = MODULE_BEAMV.Available Then Initialize(SaveData)
    End Sub

    ''' <summary>Adds the filings of the data source that meet the criteria as a new data set.</summary>
    Public Sub AddData(ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal strName As String)
        ' Tries one reload first, so a licence gained since the last Initialize is picked up
        ' before the check below.
        If IsLocked OrElse Not IsInitialized Then UpdateLicence()
        If Not IsInitialized OrElse IsLocked Then Exit Sub

        Cursor = Cursors.WaitCursor
        Try
            Dim nodeSet As TreeNode = New bDataSetData(strName, objCriteria, objDataSource).ToNode(cBeamDataViewer)
            For Each objDB As Database.AccessDatabase In objDataSource.Data
                For Each objFiling As FilingData.NoticeData In New FilingData(objCriteria, objDB, objDataSource.SCHEMAKEY).Notices
                    objFiling.PopulateFilingData()
                    Dim objNotice As New cNoticeData(objFiling)
                    ' A missing orbital position becomes 0, and that value is shared by the notice
                    ' node and all of its beam nodes.
                    Dim sngOrbit As Single = If(objNotice.OrbitalPosition, 0)
                    Dim nodeNotice As TreeNode = New bNoticeData(If(objNotice.NoticeID, 0), objNotice.Admin, objNotice.SatelliteNetworkName, objNotice.NotificationReason.ToString, sngOrbit).ToNode(cBeamDataViewer)
                    For Each objBeam As cBeamData In objNotice.Beams
                        ' Every direction other than Uplink is plotted as downlink.
                        Dim eDir As ITUAPI.GIMS.Direction = If(objBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink, ITUAPI.GIMS.Direction.Uplink, ITUAPI.GIMS.Direction.Downlink)
                        nodeNotice.Nodes.Add(New bBeamData(objBeam.Name, eDir, sngOrbit, False).ToNode(cBeamDataViewer))
                    Next
                    nodeSet.Nodes.Add(nodeNotice)
                Next
            Next
            ' The set is added and the display refreshed once, after all filings are built.
            cBeamDataViewer.AddNode(nodeSet)
            cBeamDataViewer.RefreshDisplay(True)
        Finally
            ' Runs in Finally, so the cursor is restored even when loading a filing throws.
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
