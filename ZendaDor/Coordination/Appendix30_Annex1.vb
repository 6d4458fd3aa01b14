' Checks downlink interference from a planned interferer notice against a victim notice under
' Appendix 30 Annex 1, and reports results through events rather than return values. Run accepts
' only a pair of res873 notices. For that pair it runs the power-flux-density pass (Run_PFD, then
' Annex1 for each qualifying group pair) and then, for one plan combination, hands the notices to
' an Appendix8 instance whose events are filtered and re-raised here. Earth-station grids and
' their antenna gains are cached in a DataCache keyed by object identity, so repeated group pairs
' reuse them until ClearCache is called. The cancellation token and progress sink are stored by
' Run and read by every later step.
Option Strict On
Imports ZendaDor.Coordination.CommonRoutines
Namespace Coordination
''' <summary>
''' Serializable, but its events, cache, Appendix8 instance, progress sink and token are all
''' NonSerialized. After deserialization those fields are Nothing, which is why ClearCache,
''' Retrieve_ESGridTP, Retrieve_ESGrid and Appendix30_Annex1_7 re-create them before use.
''' </summary>
<Serializable()> Public Class Appendix30_Annex1
    Public Sub New()
        Me.Data = New DataCache
        Me.clsAP8 = New Appendix8
    End Sub

    ''' <summary>
    ''' Diagnostic channels. Errors are raised when a whole notice pair or beam cannot be evaluated.
    ''' Warnings are raised when a single emission, beam or group is skipped. All three also carry
    ''' the matching events forwarded from the Appendix8 instance.
    ''' </summary>
    <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

    ''' <summary>
    ''' PerformedCalculation reports each PFD limit exceedance found by Annex1. The three Case
    ''' events re-raise filtered Appendix8 results, together with the DataAP30Annex1 tag that was
    ''' attached before the run.
    ''' </summary>
    <NonSerialized()> Public Event PerformedCalculation As EventHandler(Of ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseI_Downlink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseI_Uplink As EventHandler(Of AP8ResultEventArgs)
    <NonSerialized()> Public Event PerformedCalculation_CaseII As EventHandler(Of AP8ResultEventArgs)

    ''' <summary>
    ''' Event payload for PerformedCalculation, pairing the exceedance with the case label, overlap
    ''' band and provision that produced it.
    ''' </summary>
    <Serializable()> Public Class ResultEventArgs : Inherits System.EventArgs
        Public Property Result As ResultData
        Public Property Data As DataAP30Annex1
        Public Sub New(_result As ResultData, _data As DataAP30Annex1)
            Me.Result = _result
            Me.Data = _data
        End Sub
    End Class

    <Serializable()> Public Class AP8ResultEventArgs : Inherits System.EventArgs
        Public Property Result As Appendix8.ResultOutput
        Public Property Data As Appendix30_Annex1.DataAP30Annex1
        Public Sub New(_result As Appendix8.ResultOutput, _data As Appendix30_Annex1.DataAP30Annex1)
            Me.Result = _result
            Me.Data = _data
        End Sub
    End Class

    ''' <summary>
    ''' Describes one exceedance: the victim group, the interferer emission, the test location, the
    ''' computed PFD result and the limit that failed.
    ''' </summary>
    <Serializable()> Public Class ResultData
        Public vGroup As Data.cGroupData
        Public iEmiss As Data.cEmissionData
        Public vESLocation As PointF?
        Public Result As PFD_DownlinkGSO.Result
        Public Limit As PFD_Downlink_Limits.interfaceLimit
        Public Sub New()
        End Sub
        Public Sub New(_vGroup As Data.cGroupData, _vESLocation As PointF?, _iEmiss As Data.cEmissionData, _result As PFD_DownlinkGSO.Result, _limit As PFD_Downlink_Limits.interfaceLimit)
            vGroup = _vGroup : vESLocation = _vESLocation : Me.iEmiss = _iEmiss
            Me.Result = _result
            Me.Limit = _limit
        End Sub
        ''' <summary>
        ''' Copies the same references into an Annex 4 result without cloning, so both objects share
        ''' the group, emission, result and limit instances.
        ''' </summary>
        Public Function ConvertToAnnex4ResultData() As Appendix30_Annex4.ResultData
            Return New Appendix30_Annex4.ResultData(Me.vGroup, Me.vESLocation, Me.iEmiss, Me.Result, Me.Limit)
        End Function

        ''' <summary>
        ''' Makes a deep copy that also clones the parent chain of both the group (beam, notice) and
        ''' the emission (group, beam, notice). Changing the clone's ancestors then cannot affect
        ''' the original hierarchy. It expects every parent link to be set, because each Parent
        ''' access is dereferenced without a check.
        ''' </summary>
        Public Function Clone() As Appendix30_Annex1.ResultData
            Dim cResult As Appendix30_Annex1.ResultData = New Appendix30_Annex1.ResultData()
            cResult.vGroup = Me.vGroup.Clone
            ' The ancestors are cloned from the original's parents, not from the clone's. They are
            ' then attached to the cloned group, which gives the clone its own private chain.
            Dim vBeam As Data.cBeamData = Me.vGroup.Parent.Clone
            Dim vNotice As Data.cNoticeData = Me.vGroup.Parent.Parent.Clone
            cResult.vGroup.Parent = vBeam
            cResult.vGroup.Parent.Parent = vNotice
            ' Same rewiring for the emission, one level deeper: emission, then group, beam and
            ' notice.
            cResult.iEmiss = Me.iEmiss.Clone
            Dim iGroup As Data.cGroupData = Me.iEmiss.Parent.Clone
            Dim iBeam As Data.cBeamData = Me.iEmiss.Parent.Parent.Clone
            Dim iNotice As Data.cNoticeData = Me.iEmiss.Parent.Parent.Parent.Clone
            cResult.iEmiss.Parent = iGroup
            cResult.iEmiss.Parent.Parent = iBeam
            cResult.iEmiss.Parent.Parent.Parent = iNotice
            ' The location is a nullable structure, so assignment copies its value.
            cResult.vESLocation = Me.vESLocation
            cResult.Result = Me.Result.Clone
            cResult.Limit = Me.Limit.Clone
            Return cResult
        End Function
    End Class

    ''' <summary>
    ''' The grid cache. It is replaced wholesale by ClearCache and is lazily re-created by the
    ''' Retrieve functions, because it is Nothing after deserialization.
    ''' </summary>
    <NonSerialized()> Private Data As DataCache

    ''' <summary>
    ''' Tag describing which check produced a result. strCase is "R13" for PFD exceedances and "7"
    ''' for the Appendix 8 pass. freq holds the overlapping band ("7" passes Nothing), and provision
    ''' may be Nothing for results from the None-plan victim branch.
    ''' </summary>
    <Serializable()> Public Class DataAP30Annex1
        Public strCase As String
        Public Property freq As Frequencies
        Public provision As Space_Coordination_Provision = Nothing
        Public Sub New()
        End Sub
        Public Sub New(_strCase As String, _freq As Frequencies, _prov As Space_Coordination_Provision)
            Me.strCase = _strCase
            Me.freq = _freq
            Me.provision = _prov
        End Sub
    End Class

#Region "Properties"
    ''' <summary>
    ''' Filters applied to every victim/interferer group pair in both passes, and copied onto the
    ''' Appendix8 instance before it runs. When a flag is False, the matching check (HasPriority or
    ''' ConformsWithRR) is skipped entirely.
    ''' </summary>
    Property UsePriority As Boolean = True
    Property UseVictimConformityWithRR As Boolean = True
    Property UseInterfererConformityWithRR As Boolean = True

    ''' <summary>
    ''' Inclusion switches for individual provisions; Include423E7 gates the Appendix 8 pass in
    ''' Appendix30_Annex1_7.
    ''' </summary>
    Property Include411C As Boolean = True
    Property Include411E As Boolean = True
    Property Include423A As Boolean = True
    Property Include423B As Boolean = True
    Property Include423E6 As Boolean = True
    Property Include423E7 As Boolean = True
    Property Include423F As Boolean = True
#End Region

#Region "Properties - Developer"
    ''' <summary>
    ''' Progress sink supplied to Run, passed on to Appendix8.Run.
    ''' </summary>
    <NonSerialized()> Private objProgress As IProgress(Of ProgressEventArgs)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive Appendix8's events. Any new
    ''' instance assigned here is wired automatically.
    ''' </summary>
    <NonSerialized()> Private WithEvents clsAP8 As Appendix8
#End Region

#Region "Methods"
    ''' <summary>
    ''' Token stored by Run and polled throughout the loops and grid construction.
    ''' ThrowIfCancellationRequested raises OperationCanceledException, which is not caught here, so
    ''' a cancelled run leaves through the caller.
    ''' </summary>
    <NonSerialized()> Private ct As Threading.CancellationToken
    ''' <summary>
    ''' Entry point. Both notices must be res873; any other pair does nothing. The PFD pass runs
    ''' before the Appendix 8 pass, and the outcome is delivered only through events.
    ''' </summary>
    Public Function Run(vNotice As Data.cNoticeData, iNotice As Data.cNoticeData,
                        _objProgress As IProgress(Of ProgressEventArgs),
                        _ct As Threading.CancellationToken) As Boolean
        Me.objProgress = _objProgress
        Me.ct = _ct
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 AndAlso
           iNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 Then
            Run_PFD(vNotice, iNotice)
            Appendix30_Annex1_7(vNotice, iNotice)
        End If
        ' Always True. Problems appear as Error or Warning events, and cancellation appears as an
        ' exception.
        Return True
    End Function

    ''' <summary>
    ''' Drops all cached grids and asks Appendix8 to drop its own. Call it whenever notices or
    ''' antenna data change: cache entries are matched by object reference, not by content.
    ''' </summary>
    Public Sub ClearCache()
        Me.Data = New DataCache
        If Me.clsAP8 Is Nothing Then Me.clsAP8 = New Appendix8
        Me.clsAP8.ClearCache()
    End Sub

    ''' <summary>
    ''' Overridable raisers let a subclass intercept or augment each notification before it reaches
    ''' subscribers.
    ''' </summary>
    Protected Overridable Sub OnErrorOccurred(e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation(e As ResultEventArgs)
        RaiseEvent PerformedCalculation(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Downlink(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Downlink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseI_Uplink(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseI_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_CaseII(e As AP8ResultEventArgs)
        RaiseEvent PerformedCalculation_CaseII(Me, e)
    End Sub

#Region "Run"
    ''' <summary>
    ''' Repeats the res873 test, then requires the interferer to be an AP30 or AP30_A_R2 plan
    ''' notice. Any other interferer plan produces no PFD results and no message.
    ''' </summary>
    Private Sub Run_PFD(vNotice As Data.cNoticeData, iNotice As Data.cNoticeData)
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 AndAlso
           iNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 Then
            If iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30 OrElse
               iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
                ' Computed once per notice pair. A Nothing result aborts the whole PFD pass with a
                ' single error instead of per-beam messages.
                Dim GCA As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
                If GCA IsNot Nothing Then
                    ' Visits every victim beam against every interferer beam. Only pairs with
                    ' overlapping frequencies, where both beams are downlink, reach the group
                    ' loops.
                    For Each vBeam As Data.cBeamData In vNotice.Beams
                        For Each iBeam As Data.cBeamData In iNotice.Beams
                            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) AndAlso
                               vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                               iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                                For Each vGroup As Data.cGroupData In vBeam.Groups
                                    ' OrElse short-circuits, so ConformsWithRR and HasPriority are
                                    ' only evaluated when their flag is True.
                                    If Not UseVictimConformityWithRR OrElse ConformsWithRR(vGroup) Then
                                        For Each iGroup As Data.cGroupData In iBeam.Groups
                                            If Not UseInterfererConformityWithRR OrElse ConformsWithRR(iGroup) Then
                                                If Not UsePriority OrElse HasPriority(vGroup, iGroup) Then
                                                    ' Group-level overlap. Beams can overlap while their
                                                    ' groups do not; an empty intersection skips Annex1
                                                    ' for that pair.
                                                    Dim overlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq)
                                                    If overlap.Data.Count > 0 Then
                                                        Annex1(vGroup, iGroup, CSng(GCA), overlap)
                                                        ' Checked after each Annex1 call and after each beam
                                                        ' pair, so cancellation takes effect between units
                                                        ' of work.
                                                        Me.ct.ThrowIfCancellationRequested()
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                            Me.ct.ThrowIfCancellationRequested()
                        Next
                    Next
                Else
                    ' Raised against the victim notice, since the angle belongs to the pair rather
                    ' than to any one beam.
                    OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric anglular separation."))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evaluates every interferer emission at every earth-station point of the victim group and
    ''' raises PerformedCalculation for each limit that fails. The point set depends on the victim
    ''' notice's plan: test points for AP30/AP30_A_R2 victims, and a service-area grid for victims
    ''' with no plan. Both sets are weighted by the interferer beam's gain pattern toward each
    ''' point.
    ''' </summary>
    Private Sub Annex1(vGroup As Data.cGroupData, iGroup As Data.cGroupData, geoAngle As Single, overlap As Frequencies)
        Dim gain As Single? = iGroup.Parent.Gain
        If gain IsNot Nothing Then
            Dim GainDB As Double = CDbl(gain)

            ' A fresh list of the Annex 1 limits is built for every group pair.
            Dim Annex1List As PFD_Downlink_Limits.Appendix30Annex1List = New PFD_Downlink_Limits.Appendix30Annex1List
            Dim blnLimit As Boolean = False
            ' Pre-check: if no limit applies to this group pair at all, the costly grid retrieval
            ' and PFD evaluation are skipped.
            For Each lim As PFD_Downlink_Limits.interfaceLimit In Annex1List
                If lim.CanApply(vGroup, iGroup, "") = True Then
                    blnLimit = True
                    Exit For
                End If
            Next
            If blnLimit = True Then
                ' Victim plans other than AP30, AP30_A_R2 and None fall through with no result and
                ' no message.
                Select Case vGroup.Parent.Parent.PlanID
                    Case FilingData.NoticeData.typPlanID.AP30, FilingData.NoticeData.typPlanID.AP30_A_R2

                        ' Test points come from the victim group's associated earth stations. The
                        ' gains are the interferer beam's (blnWanted False), because the PFD
                        ' arrives from the interferer.
                        Dim tp As DataCache.ESGridTP = Retrieve_ESGridTP(vGroup, iGroup.Parent, False)
                        ' An empty grid means no test point had both a location and a gain, so the
                        ' pair is skipped silently.
                        If tp IsNot Nothing AndAlso tp.grid.Count > 0 Then
                            ' In this branch a pair without a matching provision is skipped. The
                            ' None branch below still reports results even when ConstructProv
                            ' returns Nothing.
                            Dim prov As Space_Coordination_Provision = ConstructProv(vGroup, iGroup)
                            If prov IsNot Nothing Then
                                ' An emission needs maximum power, maximum PSD and necessary
                                ' bandwidth. If any is missing, that emission alone is skipped
                                ' with a warning naming the first missing field, and the others
                                ' are still evaluated.
                                For Each iEmiss As Data.cEmissionData In iGroup.Emissions
                                    If iEmiss.MaxPower IsNot Nothing Then
                                        If iEmiss.MaxPSD IsNot Nothing Then
                                            If iEmiss.NecessaryBandwidth IsNot Nothing Then
                                                ' Grid points are ordered from highest to lowest
                                                ' gain by the ESGridTP constructor.
                                                For z As Integer = 0 To tp.grid.Count - 1
                                                    Dim TestP As PointF = tp.grid(z)
                                                    ' Adds the interferer's beam gain and the pattern
                                                    ' value at the point. For example, a beam gain of 40
                                                    ' and a point value of -3 give 37 passed on as the
                                                    ' effective gain.
                                                    Dim result As New PFD_DownlinkGSO.Result(TestP,
                                                                                             iGroup.Parent.Parent.OrbitalPosition.Value,
                                                                                             GainDB + tp.gain(z),
                                                                                             iEmiss.MaxPower.Value, iEmiss.MaxPSD.Value, iEmiss.NecessaryBandwidth.Value)
                                                    ' A limit is reported only when four checks agree:
                                                    ' it applies to the group pair, the result fails it,
                                                    ' it applies at this location, and it applies to
                                                    ' this result. One point can therefore produce
                                                    ' several events, one per failing limit.
                                                    For Each limit As PFD_Downlink_Limits.interfaceLimit In Annex1List
                                                        If limit.CanApply(vGroup, iGroup, "") = True Then
                                                            ' Pass returning False is what marks an exceedance;
                                                            ' passing results are never reported.
                                                            If limit.Pass(vGroup, iGroup, result) = False Then
                                                                If limit.CanApply(vGroup, iGroup, TestP, "") = True Then
                                                                    If limit.CanApply(vGroup, iGroup, result, "") = True Then
                                                                        ' Each event gets new ResultData and DataAP30Annex1
                                                                        ' objects, but the victim group, emission, limit,
                                                                        ' overlap and provision inside them are shared
                                                                        ' references.
                                                                        OnPerformedCalculation(New ResultEventArgs(
                                                                                               New ResultData(vGroup, TestP, iEmiss, result, limit), New DataAP30Annex1("R13", overlap, prov)))
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' Polled once per limit for each point and emission,
                                                        ' the innermost granularity in this method.
                                                        Me.ct.ThrowIfCancellationRequested()
                                                    Next
                                                Next
                                            Else
                                                OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no necessary bandwidth, so case ignored."))
                                            End If
                                        Else
                                            OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum PSD, so case ignored."))
                                        End If
                                    Else
                                        OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum power, so case ignored."))
                                    End If
                                Next
                            End If
                        End If

                    ' A victim with no plan is evaluated over its service area instead of fixed
                    ' test points. The grid is built from the victim group's service area and
                    ' weighted by the interferer beam's gain.
                    Case FilingData.NoticeData.typPlanID.None

                        ' The first argument is the victim beam whose diagrams hold the service
                        ' area. The third is the interferer beam whose pattern supplies the gains.
                        Dim grid As DataCache.ESGrid = Retrieve_ESGrid(vGroup.Parent, vGroup, iGroup.Parent, False)
                        If grid IsNot Nothing AndAlso grid.grid.Count > 0 Then
                            ' Not checked for Nothing here, so events from this branch may carry a
                            ' provision of Nothing.
                            Dim prov As Space_Coordination_Provision = ConstructProv(vGroup, iGroup)
                            For Each iEmiss As Data.cEmissionData In iGroup.Emissions
                                If iEmiss.MaxPower IsNot Nothing Then
                                    If iEmiss.MaxPSD IsNot Nothing Then
                                        If iEmiss.NecessaryBandwidth IsNot Nothing Then
                                            ' The same per-point evaluation as the test-point
                                            ' branch, indexed into the service-area grid and its
                                            ' parallel gain list.
                                            For z As Integer = 0 To grid.grid.Count - 1
                                                Dim TestP As PointF = grid.grid(z)
                                                Dim result As New PFD_DownlinkGSO.Result(TestP,
                                                                                         iGroup.Parent.Parent.OrbitalPosition.Value,
                                                                                         GainDB + grid.gain(z),
                                                                                         iEmiss.MaxPower.Value, iEmiss.MaxPSD.Value, iEmiss.NecessaryBandwidth.Value)
                                                For Each limit As PFD_Downlink_Limits.interfaceLimit In Annex1List
                                                    If limit.CanApply(vGroup, iGroup, "") = True Then
                                                        If limit.Pass(vGroup, iGroup, result) = False Then
                                                            If limit.CanApply(vGroup, iGroup, TestP, "") = True Then
                                                                If limit.CanApply(vGroup, iGroup, result, "") = True Then
                                                                    OnPerformedCalculation(New ResultEventArgs(
                                                                                           New ResultData(vGroup, TestP, iEmiss, result, limit), New DataAP30Annex1("R13", overlap, prov)))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    Me.ct.ThrowIfCancellationRequested()
                                                Next
                                            Next
                                        Else
                                            OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no necessary bandwidth, so case ignored."))
                                        End If
                                    Else
                                        OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum PSD, so case ignored."))
                                    End If
                                Else
                                    OnWarningOccurred(New InterfaceDataEventArgs(iEmiss, "Interferer emission has no maximum power, so case ignored."))
                                End If
                            Next
                        End If

                End Select
            End If
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(iGroup.Parent, "Interferer beam has no maximum gain, so case ignored."))
        End If
    End Sub

    ''' <summary>
    ''' Runs Appendix 8 for an AP30_A_R2 interferer against a victim with no plan, but only when
    ''' Include423E7 is set. Group pairs are scanned only to decide whether to run. At the first
    ''' pair that qualifies, Appendix8 is run once on the whole notice pair and the method returns,
    ''' so it never runs more than once per call.
    ''' </summary>
    Private Sub Appendix30_Annex1_7(vNotice As Data.cNoticeData, iNotice As Data.cNoticeData)
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 AndAlso
           iNotice.NoticeType = FilingData.NoticeData.typNoticeType.res873 Then
            ' The direction is fixed: the interferer must be the AP30_A_R2 plan and the victim
            ' must have no plan. The reverse pair is not handled.
            If iNotice.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 AndAlso
               vNotice.PlanID = FilingData.NoticeData.typPlanID.None Then
                If Me.Include423E7 = True Then
                    ' Built once per call and attached as Tag. The handlers below copy it into
                    ' every forwarded result, so all Appendix 8 results from this pass carry case
                    ' "7" and this provision.
                    Dim DataAP303Annexe1 As DataAP30Annex1 = New DataAP30Annex1("7", Nothing, New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_A_30A3anx1_2_e))
                    If vNotice.CalculateGeoCentricAngle(iNotice) IsNot Nothing Then
                        ' Re-created when Nothing, for example after deserialization. The
                        ' WithEvents field reconnects the handlers automatically.
                        If Me.clsAP8 Is Nothing Then Me.clsAP8 = New Appendix8
                        ' Appendix8 is told to leave its downlink part out, and it receives the
                        ' same group filters used here, so its own pairing follows the same rules.
                        Me.clsAP8.IncludeDownlink = False
                        Me.clsAP8.UseVictimConformityWithRR = Me.UseVictimConformityWithRR
                        Me.clsAP8.UseInterfererConformityWithRR = Me.UseInterfererConformityWithRR
                        Me.clsAP8.UsePriority = Me.UsePriority
                        For Each vBeam As Data.cBeamData In vNotice.Beams   'Victim Notice
                            For Each iBeam As Data.cBeamData In iNotice.Beams 'Interferer Notice
                                If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) AndAlso
                                   vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink AndAlso
                                   iBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                                    For Each vGroup As Data.cGroupData In vBeam.Groups
                                        If Not UseVictimConformityWithRR OrElse ConformsWithRR(vGroup) Then
                                            For Each iGroup As Data.cGroupData In iBeam.Groups
                                                If Not UseInterfererConformityWithRR OrElse ConformsWithRR(iGroup) Then
                                                    If Not UsePriority OrElse HasPriority(vGroup, iGroup) Then
                                                        Dim overlap As Frequencies
                                                        ' Unlike Run_PFD, the groups must both overlap this
                                                        ' fixed band from 12500000000 to 12700000000, not
                                                        ' merely each other.
                                                        overlap = New Frequencies(New List(Of Frequency) From {New Frequency(12500000000, 12700000000)}, False)
                                                        ' The three-way intersection is empty unless the
                                                        ' victim band, the fixed band and the interferer
                                                        ' band share some range.
                                                        If vGroup.Freq.Intersect(overlap).Intersect(iGroup.Freq).Data.Count > 0 Then
                                                            ' Set just before the run because the forwarding
                                                            ' handlers read Tag while Appendix8 raises its
                                                            ' events.
                                                            Me.clsAP8.Tag = DataAP303Annexe1
                                                            ' Receives the full notices, not the qualifying
                                                            ' groups. Appendix8 does its own pairing, and its
                                                            ' events arrive at the handlers below during this
                                                            ' call.
                                                            Me.clsAP8.Run(New List(Of Data.cNoticeData)({vNotice}), New List(Of Data.cNoticeData)({iNotice}),
                                                                          Me.objProgress, Me.ct)
                                                            ' Leaving here is what prevents a second Appendix8
                                                            ' run for the same notice pair.
                                                            Return
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                ' Checked once per beam pair, so a long scan without a match can
                                ' still be cancelled.
                                Me.ct.ThrowIfCancellationRequested()
                            Next
                        Next
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric anglular separation."))
                    End If
                End If
            End If
        End If
    End Sub

#Region "AP8"
    Private Sub clsAP8_ErrorOccured(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.ErrorOccurred
        OnErrorOccurred(e)
    End Sub
    Private Sub clsAP8_MessageOccured(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.MessageOccurred
        OnMessageOccurred(e)
    End Sub
    Private Sub clsAP8_WarningOccured(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.WarningOccurred
        OnWarningOccurred(e)
    End Sub
    Private Sub clsAP8_PerformedCalculation_CaseI_Downlink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Downlink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Downlink Then
            With CType(e.Result, Appendix8.ResultCaseI_Downlink)
                If .Result.blnUpperbound = False Then
                    ' Only results that are not upper-bound results and whose NoCoordNoAction flag is False
                    ' are passed on. Each carries the Tag set before the Appendix8 run, or Nothing
                    ' if the Tag is of another type.
                    If .Result.strData(Appendix8.ResultData.DegBit.NoCoordNoAction) = False Then
                        Dim Tag As DataAP30Annex1 = Nothing
                        ' If Tag holds some other type (for example when Appendix8 was driven
                        ' elsewhere with a different tag), the result is still forwarded, just
                        ' with Data Nothing.
                        If TypeOf Me.clsAP8.Tag Is DataAP30Annex1 Then Tag = CType(Me.clsAP8.Tag, DataAP30Annex1)
                        RaiseEvent PerformedCalculation_CaseI_Downlink(Me, New AP8ResultEventArgs(e.Result, Tag))
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Uplink counterpart of the downlink forwarder, with the same upper-bound and NoCoordNoAction
    ''' filters and the same Tag handling.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Uplink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Uplink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Uplink Then
            With CType(e.Result, Appendix8.ResultCaseI_Uplink)
                If .Result.blnUpperbound = False Then
                    If .Result.strData(Appendix8.ResultData.DegBit.NoCoordNoAction) = False Then
                        Dim Tag As DataAP30Annex1 = Nothing
                        If TypeOf Me.clsAP8.Tag Is DataAP30Annex1 Then Tag = CType(Me.clsAP8.Tag, DataAP30Annex1)
                        RaiseEvent PerformedCalculation_CaseI_Uplink(Me, New AP8ResultEventArgs(e.Result, Tag))
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Forwards Case II results whose NoCoordNoAction flag is False, with the Tag or Nothing.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseII(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseII
        If TypeOf e.Result Is Appendix8.ResultCaseII Then
            With CType(e.Result, Appendix8.ResultCaseII)
                ' Case II results have no upper-bound test here; only the NoCoordNoAction flag decides.
                If .Result.strData(Appendix8.ResultData.DegBit.NoCoordNoAction) = False Then
                    Dim Tag As DataAP30Annex1 = Nothing
                    If TypeOf Me.clsAP8.Tag Is DataAP30Annex1 Then Tag = CType(Me.clsAP8.Tag, DataAP30Annex1)
                    RaiseEvent PerformedCalculation_CaseII(Me, New AP8ResultEventArgs(e.Result, Tag))
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' During Appendix8's upper-bound stage, setting blnSkip on the shared event argument tells
    ''' Appendix8 to skip this result. Results of other types are left untouched.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Downlink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Downlink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Downlink Then
            With CType(e.Result, Appendix8.ResultCaseI_Downlink)
                ' Results with the NoCoordNoAction flag True are marked skipped here, which matches the filters
                ' above that never forward them.
                If .Result.strData(Appendix8.ResultData.DegBit.NoCoordNoAction) = True Then
                    ' Only ever sets the flag to True; a False flag leaves whatever another
                    ' handler decided.
                    e.blnSkip = True
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Uplink counterpart. No upper-bound handler is attached for Case II here.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Uplink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Uplink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Uplink Then
            With CType(e.Result, Appendix8.ResultCaseI_Uplink)
                If .Result.strData(Appendix8.ResultData.DegBit.NoCoordNoAction) = True Then
                    e.blnSkip = True
                End If
            End With
        End If
    End Sub
#End Region

#Region "Common"
    ''' <summary>
    ''' Two independent caches: test-point grids keyed by (victim group, gain beam) and service-area
    ''' grids keyed by (service area, gain beam). Lookups compare references, so equal-valued copies
    ''' such as clones never hit the cache.
    ''' </summary>
    <Serializable()> Public Class DataCache
        Public lstESGridTP As ESGridListTP = New ESGridListTP
        <Serializable()> Public Class ESGridListTP : Inherits List(Of ESGridTP)
            ''' <summary>
            ''' Linear search by reference equality; returns the first match or Nothing. Duplicates
            ''' cannot arise through Retrieve_ESGridTP, which adds only after a failed Find.
            ''' </summary>
            Public Function Find(saGroup As Data.cGroupData, cBeam As Data.cBeamData) As ESGridTP
                For Each result As ESGridTP In Me
                    If result.cBeam Is cBeam Then
                        If result.saGroup Is saGroup Then
                            Return result
                        End If
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> Public Class ESGridTP
            Public cBeam As Data.cBeamData
            Public saGroup As Data.cGroupData
            Public grid As List(Of System.Drawing.PointF) = New List(Of System.Drawing.PointF)
            Public gain As List(Of Single) = New List(Of Single)
            ''' <summary>
            ''' Builds parallel lists: grid(z) is a location and gain(z) is the beam's gain toward
            ''' it. Each list is sorted by gain in descending order. The gains are computed eagerly
            ''' here, so cached instances cost nothing on reuse.
            ''' </summary>
            Public Sub New(_saGroup As Data.cGroupData, _cBeam As Data.cBeamData, blnWanted As Boolean, ct As Threading.CancellationToken)
                Me.cBeam = _cBeam
                Me.saGroup = _saGroup

                Dim lstTestPoints As List(Of System.Drawing.PointF) = New List(Of PointF)
                ' Only associated earth stations of type TestPoint that have a location are used;
                ' other types and stations with no location are ignored.
                If saGroup.AssociatedEarthStations IsNot Nothing Then
                    For Each aes As Data.cAssociatedEarthStationData In saGroup.AssociatedEarthStations
                        Select Case aes.Type
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                If aes.Location IsNot Nothing Then
                                    lstTestPoints.Add(aes.Location.Value)
                                End If
                        End Select
                    Next
                End If

                ' lstGain is expected to return one entry per input point, in the same order,
                ' because the loop below indexes both lists with the same z.
                Dim lstSP_Ant As List(Of System.Single?)
                If blnWanted = True Then
                    lstSP_Ant = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lstTestPoints, Antenna_SpaceStation.typGain.Wanted, Nothing, ct)
                Else
                    lstSP_Ant = _cBeam.Diagrams.antennaCO.lstGain(Nothing, lstTestPoints, Antenna_SpaceStation.typGain.Interferer, Nothing, ct)
                End If

                ' Points whose gain is Nothing are dropped, which keeps grid and gain the same
                ' length.
                If lstTestPoints IsNot Nothing Then
                    For z As Integer = 0 To lstTestPoints.Count - 1
                        If lstSP_Ant(z) IsNot Nothing Then
                            Me.grid.Add(lstTestPoints(z))
                            Me.gain.Add(CSng(lstSP_Ant(z)))
                        End If
                    Next
                End If

                ' Array.Sort(keys, items) sorts the gains in ascending order and moves the points
                ' with them. The reverse loop then stores them in descending order. For example,
                ' gains -3, 0, -10 sort to -10, -3, 0 and are stored as 0, -3, -10 with their
                ' points.
                Dim pts() As PointF = Me.grid.ToArray()
                Dim gains() As Single = Me.gain.ToArray()
                Array.Sort(gains, pts)
                Me.grid.Clear()
                Me.gain.Clear()
                ' pts.Count is the LINQ Count over the array, the same as its Length.
                For z As Integer = pts.Count - 1 To 0 Step -1
                    Me.grid.Add(pts(z))
                    Me.gain.Add(gains(z))
                Next
            End Sub
        End Class

        Public lstESGrid As ESGridList = New ESGridList
        <Serializable()> Public Class ESGridList : Inherits List(Of ESGrid)
            Public Function Find(SA As ServiceArea_SpaceStation.interfaceSpaceStationSA, cBeam As Data.cBeamData) As ESGrid
                For Each result As ESGrid In Me
                    If result.cBeam Is cBeam Then
                        If result.SA Is SA Then
                            Return result
                        End If
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> Public Class ESGrid
            Public cBeam As Data.cBeamData
            Public SA As ServiceArea_SpaceStation.interfaceSpaceStationSA
            Public grid As List(Of System.Drawing.PointF) = New List(Of System.Drawing.PointF)
            Public gain As List(Of Single) = New List(Of Single)
            ''' <summary>
            ''' Same build as ESGridTP, but the points come from the service area's grid at the
            ''' globally configured resolution rather than from test points.
            ''' </summary>
            Public Sub New(_SA As ServiceArea_SpaceStation.interfaceSpaceStationSA, _cBeam As Data.cBeamData, blnWanted As Boolean, ct As Threading.CancellationToken)
                Me.cBeam = _cBeam
                Me.SA = _SA
                ' The resolution is read from global options at construction time. A cached grid
                ' keeps its old resolution until the cache is cleared.
                Dim gridwithin As List(Of PointF) = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                Dim lstSP_Ant As List(Of System.Single?)
                If blnWanted = True Then
                    lstSP_Ant = _cBeam.Diagrams.antennaCO.lstGain(Nothing, gridwithin, Antenna_SpaceStation.typGain.Wanted, Nothing, ct)
                Else
                    lstSP_Ant = _cBeam.Diagrams.antennaCO.lstGain(Nothing, gridwithin, Antenna_SpaceStation.typGain.Interferer, Nothing, ct)
                End If
                ' Entries with no gain are dropped so that grid and gain stay parallel.
                If gridwithin IsNot Nothing Then
                    For z As Integer = 0 To gridwithin.Count - 1
                        If lstSP_Ant(z) IsNot Nothing Then
                            Me.grid.Add(gridwithin(z))
                            Me.gain.Add(CSng(lstSP_Ant(z)))
                        End If
                    Next
                End If
                ' Same ascending sort followed by reverse copy as ESGridTP, leaving the
                ' highest-gain points first.
                Dim pts() As PointF = Me.grid.ToArray()
                Dim gains() As Single = Me.gain.ToArray()
                Array.Sort(gains, pts)
                Me.grid.Clear()
                Me.gain.Clear()
                For z As Integer = pts.Count - 1 To 0 Step -1
                    Me.grid.Add(pts(z))
                    Me.gain.Add(gains(z))
                Next
            End Sub
        End Class

        ''' <summary>
        ''' Empties both lists in place, whereas ClearCache swaps in a new DataCache.
        ''' </summary>
        Public Sub Clear()
            Me.lstESGridTP.Clear()
            Me.lstESGrid.Clear()
        End Sub
    End Class
#End Region
#End Region
#End Region

#Region "Test Code"
    ''' <summary>
    ''' Chooses the coordination provision from the interferer plan and then the victim plan. Victim
    ''' details (plan code, notification reason, service classes) refine the choice only for an
    ''' AP30_A_R2 interferer. Combinations not listed, including an interferer with no plan, fall
    ''' through to Nothing.
    ''' </summary>
    Private Function ConstructProv(vGroup As Data.cGroupData, iGroup As Data.cGroupData) As Space_Coordination_Provision
        Select Case iGroup.Parent.Parent.PlanID
            Case FilingData.NoticeData.typPlanID.AP30
                Select Case vGroup.Parent.Parent.PlanID
                    Case FilingData.NoticeData.typPlanID.AP30_A_R2
                        Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_30B12c_Appendix30_Annex1_4_a)
                    Case FilingData.NoticeData.typPlanID.None
                        Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_Draft_30B13c_Appendix30_Annex1_4_a)
                End Select
            Case FilingData.NoticeData.typPlanID.AP30_A_R2
                Select Case vGroup.Parent.Parent.PlanID
                    ' An AP30A or AP30_A_R2 victim against an AP30_A_R2 interferer deliberately
                    ' gets no provision, and the caller then skips or reports without one.
                    Case FilingData.NoticeData.typPlanID.AP30A,
                         FilingData.NoticeData.typPlanID.AP30_A_R2
                    'do nothing
                    Case FilingData.NoticeData.typPlanID.AP30
                        Select Case vGroup.Parent.Parent.PlanCode
                            Case FilingData.NoticeExtraData.typPlanCode.R13Plan
                                Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_RR_12_Appendix30_Annex1_4_a)
                            Case FilingData.NoticeExtraData.typPlanCode.R13List
                                Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_RR_13_Appendix30_Annex1_4_a)
                        End Select
                    ' Notification reason B takes precedence over the service classes. Otherwise
                    ' the downstream class is tested before the feeder-link classes, so a group
                    ' having both gets the first provision.
                    Case FilingData.NoticeData.typPlanID.None
                        If vGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.B Then
                            Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_A_30B11g_Appendix30_Annex1_4_a)
                        Else
                            ' The order of these checks matters only for groups that list more
                            ' than one of the named classes.
                            If vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BrillouinDownStream) = True Then
                                Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_A_30B11g_Appendix30_Annex1_4_a)
                            ElseIf vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FeederlinkDown30A_Art7_AP30B) = True OrElse
                               vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FeederlinkDown30AB_Art7_AP30B_Mexico_US) = True Then
                                Return New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.SCP_A_30B11i_e_Appendix30_Annex1_4_a)
                            End If
                        End If
                End Select
        End Select
        ' Reached by every combination not returned above.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the cached test-point grid for this (group, beam) pair, or builds it and caches it.
    ''' Nothing means an error has already been raised, so callers only check for Nothing.
    ''' </summary>
    Private Function Retrieve_ESGridTP(saGroup As Data.cGroupData, cBeam As Data.cBeamData, blnWanted As Boolean) As DataCache.ESGridTP
        If Me.Data Is Nothing Then
            Me.Data = New DataCache
        End If

        ' A hit returns at once without re-validating the beam diagrams, so a grid built before
        ' the diagrams changed is reused until ClearCache.
        Dim Result As DataCache.ESGridTP = Me.Data.lstESGridTP.Find(saGroup, cBeam)

        If Result Is Nothing Then
            ' Checked before the antenna test because the test and the constructor both need the
            ' antenna pattern.
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No gain contour data found."))
                Return Nothing
            End If
            ' An empty string means the antenna pattern passed its test; any other text is raised
            ' as the error message.
            Dim strData As String = Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If strData = "" Then
                Try
                    ' Cached only on success. A failure is not remembered, so the same pair
                    ' retries, and raises the error again, on every later call.
                    Result = New DataCache.ESGridTP(saGroup, cBeam, blnWanted, ct)
                    Me.Data.lstESGridTP.Add(Result)
                Catch ex As ZendaDor.Antenna_SpaceStation.Antenna_SpaceStationException
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                    Return Nothing
                End Try
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, strData))
                Return Nothing
            End If
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Resolves the service area of the victim group on saBeam, then returns or builds the grid for
    ''' that area weighted by cBeam's gain. All validation happens on every call, before the cache
    ''' is consulted.
    ''' </summary>
    Private Function Retrieve_ESGrid(saBeam As Data.cBeamData, saGroup As Data.cGroupData, cBeam As Data.cBeamData, blnWanted As Boolean) As DataCache.ESGrid
        If Me.Data Is Nothing Then
            Me.Data = New DataCache
        End If

        Dim SA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
        ' Any beam without service-area diagrams stops here with an error, whichever group asked.
        If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse
           saBeam.Diagrams.saCO.Count = 0 Then
            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
            Return Nothing
        Else
            ' A group without a service-area number only warns, while missing or invalid area data
            ' on the beam is an error.
            If saGroup.SANumber IsNot Nothing Then
                SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
                If SA Is Nothing Then
                    OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                    Return Nothing
                Else
                    ' As with the antenna test, an empty string means the service area is usable.
                    Dim strData As String = SA.Test
                    If strData <> "" Then
                        OnErrorOccurred(New InterfaceDataEventArgs(saBeam, strData))
                        Return Nothing
                    End If
                End If
            Else
                OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
                Return Nothing
            End If
        End If

        ' The key is the resolved service-area object, not the group, so different groups sharing
        ' one area reuse a single grid.
        Dim Result As DataCache.ESGrid = Me.Data.lstESGrid.Find(SA, cBeam)

        If Result Is Nothing Then
            ' Same checks as Retrieve_ESGridTP, with a different message when diagrams are
            ' missing.
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                Return Nothing
            End If
            Dim strData As String = Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If strData = "" Then
                Try
                    ' Cached only if construction succeeds; antenna exceptions are reported and
                    ' retried on later calls.
                    Result = New DataCache.ESGrid(SA, cBeam, blnWanted, ct)
                    Me.Data.lstESGrid.Add(Result)
                Catch ex As ZendaDor.Antenna_SpaceStation.Antenna_SpaceStationException
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                    Return Nothing
                End Try
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, strData))
                Return Nothing
            End If
        End If

        Return Result
    End Function
#End Region


End Class
End Namespace
