Imports System.Threading

''' <summary>
''' The dock form shared by the analysis forms (frmAnalysis_PFDDownlink, _Appendix8,
''' _Appendix30B_A4, _CI): victim and interferer filings sent from a database browser's output tree,
''' the Coordination analysis run between them, and its results by network and group level. Each
''' form names its licence module, the notice data it populates and the analysis it runs.
''' </summary>
Public MustInherit Class frmAnalysisBase
    Implements frmDockInterface

    <Serializable()> Public Class InitObjectBase
        Public vData As TreeViewData
        Public iData As TreeViewData
        Public objResults As ctrlAnalysisResults.SaveData

        Public Sub New()
        End Sub

        Public Sub New(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal vType As gDataType, ByVal iType As gDataType, ByVal _objResults As ctrlAnalysisResults.SaveData)
            vData = ctrlAnalysisData.TreeData(vNotices, vType)
            iData = ctrlAnalysisData.TreeData(iNotices, iType)
            objResults = _objResults
        End Sub
    End Class

    Protected objInit As InitObjectBase
    Protected ctrlResults As ctrlAnalysisResults
    Private blnControlsReady As Boolean = False

    Public Sub New()
        InitializeComponent()
        Text = DataName & " Analysis"
        ctrlResults = CreateResults()
        ctrlResults.Dock = DockStyle.Fill
        splitMain.Panel2.Controls.Add(ctrlResults)
    End Sub

    Protected MustOverride ReadOnly Property LicenceModule As ModuleStatus
    ''' <summary>Name used in the licence message, e.g. "Appendix 8".</summary>
    Protected MustOverride ReadOnly Property DataName As String
    Protected MustOverride ReadOnly Property VictimType As gDataType
    Protected MustOverride ReadOnly Property InterfererType As gDataType
    Protected MustOverride Function CreateResults() As ctrlAnalysisResults
    ''' <summary>Loads the notice data this analysis needs (one of the FilingData Populate calls).</summary>
    Protected MustOverride Sub PopulateNotice(ByVal objNotice As FilingData.NoticeData)
    ''' <summary>Runs the Coordination analysis between every victim and interferer notice.</summary>
    Public MustOverride Function Analyse(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ctrlAnalysisResults.Row)
    ''' <summary>Edits the analysis settings (PFD limits, C/I constraints); shown when toolSettings is visible.</summary>
    Protected Overridable Sub EditSettings()
    End Sub

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObjectBase Then
            objInit = CType(obj, InitObjectBase)
            If LicenceModule.Available Then
                If Not blnControlsReady Then
                    ctrlVictim.Initialize(objInit.vData, VictimType)
                    ctrlInterferer.Initialize(objInit.iData, InterfererType)
                    blnControlsReady = True
                Else
                    ctrlVictim.tree.Nodes.Clear()
                    ctrlInterferer.tree.Nodes.Clear()
                    If objInit.vData IsNot Nothing Then objInit.vData.PopulateTree(ctrlVictim.tree)
                    If objInit.iData IsNot Nothing Then objInit.iData.PopulateTree(ctrlInterferer.tree)
                End If
                ctrlResults.Initialize(objInit.objResults)
                ShowLocked("")
                IsLocked = False
                IsInitialized = True
            Else
                ShowLocked("You do not have a valid licence to view this " & DataName & " data. Please check your licence details in the options.")
                IsLocked = True
            End If
        Else
            ShowLocked("The initialization object associated with this analysis was not valid.")
        End If
    End Sub

    Private Sub ShowLocked(ByVal strMessage As String)
        lblCompatibility.Text = strMessage
        lblCompatibility.Visible = (strMessage <> "")
        splitMain.Visible = (strMessage = "")
        tool.Enabled = (strMessage = "")
    End Sub

    ''' <summary>
    ''' The filings and results are read back from the controls only after a full initialisation;
    ''' a locked form hands back the data it was given.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized AndAlso objInit IsNot Nothing Then
            objInit.vData = ctrlVictim.SaveData
            objInit.iData = ctrlInterferer.SaveData
            objInit.objResults = ctrlResults.Save
        End If
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        If IsLocked = LicenceModule.Available Then Initialize(SaveData)
    End Sub

    Public Sub AddVictimData(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        AddData(ctrlVictim, objDataSource, objCriteria)
    End Sub

    Public Sub AddInterfererData(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        AddData(ctrlInterferer, objDataSource, objCriteria)
    End Sub

    Private Sub AddData(ByVal ctrl As ctrlAnalysisData, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        If IsLocked OrElse Not IsInitialized Then UpdateLicence()
        If IsInitialized AndAlso Not IsLocked Then
            Cursor = Cursors.WaitCursor
            Try
                For Each objNotice As cNoticeData In LoadNotices(objDataSource, objCriteria)
                    ctrl.AddData(objNotice)
                Next
            Finally
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>Every notice of the data source that meets the criteria, populated for this analysis.</summary>
    Public Function LoadNotices(ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria) As List(Of cNoticeData)
        Dim lst As New List(Of cNoticeData)
        For Each objDB As Database.AccessDatabase In objDataSource.Data
            For Each objNotice As FilingData.NoticeData In New FilingData(objCriteria, objDB, objDataSource.SCHEMAKEY).Notices
                PopulateNotice(objNotice)
                lst.Add(New cNoticeData(objNotice))
            Next
        Next
        Return lst
    End Function

    ''' <summary>Runs the analysis on the filings shown and displays its results; returns them.</summary>
    Public Function Calculate() As List(Of ctrlAnalysisResults.Row)
        Dim rows As List(Of ctrlAnalysisResults.Row) = Analyse(ctrlVictim.Data, ctrlInterferer.Data, Nothing, CancellationToken.None)
        ctrlResults.UpdateData(rows)
        Return rows
    End Function

    Private Async Sub toolRun_Click(sender As Object, e As EventArgs) Handles toolRun.Click
        Dim vNotices As List(Of cNoticeData) = ctrlVictim.Data
        Dim iNotices As List(Of cNoticeData) = ctrlInterferer.Data
        If vNotices.Count = 0 OrElse iNotices.Count = 0 Then
            ctrlResults.ShowMessage("Send victim and interferer filings to this analysis from a database browser first.")
            Exit Sub
        End If
        toolRun.Enabled = False
        Dim progress As New Progress(Of Coordination.ProgressEventArgs)(Sub(p) ctrlResults.ShowMessage(p.strMessage))
        Try
            Dim rows As List(Of ctrlAnalysisResults.Row) = Await Task.Run(Function() Analyse(vNotices, iNotices, progress, CancellationToken.None))
            ctrlResults.UpdateData(rows)
        Catch ex As Exception
            ctrlResults.ShowMessage("The analysis failed: " & ex.Message)
        Finally
            toolRun.Enabled = True
        End Try
    End Sub

    Private Sub toolClear_Click(sender As Object, e As EventArgs) Handles toolClear.Click
        ctrlResults.UpdateData(Nothing)
    End Sub

    Private Sub toolSettings_Click(sender As Object, e As EventArgs) Handles toolSettings.Click
        EditSettings()
    End Sub
End Class
