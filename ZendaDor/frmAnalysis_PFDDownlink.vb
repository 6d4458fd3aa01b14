Imports System.Threading
Imports ZendaDor.Coordination

''' <summary>Downlink PFD analysis of the interferer filings against the limits set with toolSettings.</summary>
Public Class frmAnalysis_PFDDownlink
    Inherits frmAnalysisBase

    ''' <summary>
    ''' Adds an editable PFD limit list to the base data.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmAnalysisBase.InitObjectBase
        Public objLimits As PFD_Downlink_Limits.LimitList

        Public Sub New()
            ' The parameterless constructor also starts from the default limits, so objLimits is
            ' never Nothing after construction.
            objLimits = New PFD_Downlink_Limits.LimitList
            objLimits.PopulateDefaultList()
        End Sub

        Public Sub New(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objResults As ctrlAnalysisResults.SaveData)
            MyBase.New(vNotices, iNotices, gDataType.PFDDownlink_Victim, gDataType.PFDDownlink_Interferer, objResults)
            objLimits = New PFD_Downlink_Limits.LimitList
            ' A new analysis always starts with the default limit list, not an empty one.
            objLimits.PopulateDefaultList()
        End Sub
    End Class

    Public Sub New()
        MyBase.New()
        ' Turns on the shared settings button, labelled for editing limits.
        toolSettings.Text = "Limits..."
        toolSettings.Visible = True
    End Sub

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_PFD
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "PFD"
        End Get
    End Property

    Protected Overrides ReadOnly Property VictimType As gDataType
        Get
            Return gDataType.PFDDownlink_Victim
        End Get
    End Property

    Protected Overrides ReadOnly Property InterfererType As gDataType
        Get
            Return gDataType.PFDDownlink_Interferer
        End Get
    End Property

    Protected Overrides Function CreateResults() As ctrlAnalysisResults
        Return New ctrlPFDDownlinkResults
    End Function

    Protected Overrides Sub PopulateNotice(ByVal objNotice As FilingData.NoticeData)
        objNotice.PopulatePFDDownlinkData()
    End Sub

    Protected Overrides Sub EditSettings()
        Dim obj As InitObject = CType(objInit, InitObject)
        Using frm As New frmPFDDownlinkLimits
            ' The editor starts from the current list. The list is swapped for the edited one only
            ' on OK.
            frm.Initialize(obj.objLimits)
            If frm.ShowDialog = DialogResult.OK Then obj.objLimits = frm.Data
        End Using
    End Sub

    Public Overrides Function Analyse(ByVal vNotices As List(Of cNoticeData), ByVal iNotices As List(Of cNoticeData), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As CancellationToken) As List(Of ctrlAnalysisResults.Row)
        ' objInit must be this form's InitObject, or the cast throws.
        Dim obj As InitObject = CType(objInit, InitObject)
        Dim rows As New List(Of ctrlAnalysisResults.Row)
        Dim pfd As New PFD_DownlinkGSO
        ' Each calculation yields one row. Both the PFD and the limit are given within the limit's
        ' reference bandwidth.
        AddHandler pfd.PerformedCalculation, Sub(s, e)
                                                 Dim d As PFD_DownlinkGSO.ResultDownlink = e.Data
                                                 Dim iGroup As cGroupData = d.iEmiss.Parent
                                                 ' The limit first: some limits set their reference bandwidth (kHz) while working it out.
                                                 Dim dblLimit As Double = d.limit.PFDLimitInsideReferenceBandwidth(d.vGroup, iGroup, d.Result)
                                                 Dim dblPFD As Double = d.limit.PFDInsideReferenceBandwidth(d.vGroup, iGroup, d.Result)
                                                 ' For example, a PFD of -150.25 against a limit of
                                                 ' -148 gives "PFD -150.25, limit -148.00 dBW/m2 in"
                                                 ' followed by the reference bandwidth in kHz.
                                                 Dim strDetail As String = d.limit.ToString & ": PFD " & dblPFD.ToString("0.00") & ", limit " & dblLimit.ToString("0.00") & " dBW/m2 in " & d.limit.ReferenceBandwidth(d.vGroup, iGroup, d.Result) & " kHz"
                                                 ' The value is PFD minus limit, here -2.25, so
                                                 ' negative values lie below the limit. Pass comes
                                                 ' from the limit's own Pass test, not from the sign
                                                 ' of this difference. The overlap entries are joined
                                                 ' with ", ".
                                                 rows.Add(New ctrlAnalysisResults.Row(d.vGroup, iGroup, String.Join(", ", d.overlap.Data), dblPFD - dblLimit, d.limit.Pass(d.vGroup, iGroup, d.Result)) With {.Detail = strDetail})
                                             End Sub
        ' The editable list is converted to the plain list of limits that Run takes.
        pfd.Run(vNotices, iNotices, obj.objLimits.ToListofLimits, objProgress, ct)
        Return rows
    End Function
End Class
