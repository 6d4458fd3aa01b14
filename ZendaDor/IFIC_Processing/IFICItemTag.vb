' Holds the outcome of two processing passes on one item, whose fields end in ITU and SC, and
' builds the per-provision summaries those passes use. ItemTag keeps a state, result lists and an
' error text for each pass. Its status queries combine the two states, and its comment checks hand
' each result list to shared helpers on the data classes. SummaryData groups Item entries under
' one provision. ConstructFromITUData walks a NoticeData and merges frequencies into those entries
' by union. Each class has a Clone that deep-copies its lists, so a copy can be edited without
' changing the original.
Option Explicit On
Namespace IFIC_Processing
''' <summary>
''' iNotice and blnData are NonSerialized, so a deserialised tag comes back with iNotice Nothing and
''' blnData False. FoundNoCompatibleData and FoundNoData then both report True until the caller sets
''' these fields again.
''' </summary>
<Serializable> Public Class ItemTag
    ''' <summary>
    ''' Only the reference is held; Clone copies the reference, so the original and the copy share
    ''' one NoticeData.
    ''' </summary>
    <NonSerialized> Public iNotice As FilingData.NoticeData
    <NonSerialized> Public blnData As Boolean = False
    ''' <summary>
    ''' Both pass states start as NotPerformed, and Clear sets them back to that value; every status
    ''' query below reads only these two fields.
    ''' </summary>
    Public processStateITU As enumprocessState = enumprocessState.NotPerformed
    Public processStateSC As enumprocessState = enumprocessState.NotPerformed
    Public strError As String = ""
    ''' <summary>
    ''' Each result list may be Nothing. Clear and Clone check for Nothing before use, and the
    ''' shared RequireComment, RequireSpaceCom and OptionalComment helpers return False for a
    ''' Nothing list.
    ''' </summary>
    Public summaryITU As List(Of SummaryData)
    Public noticeITU As List(Of NoticeLevelData)
    ''' <summary>
    ''' This list has no SC counterpart. RequireSpaceCom returns True as soon as it holds any entry,
    ''' whatever the entries contain.
    ''' </summary>
    Public spsnoticeITU As List(Of SPSNoticeLevelData)
    Public ap30bnoticeITU As List(Of AP30BNoticeLevelData)
    Public groupITU As List(Of GroupLevelData)
    Public summarySC As List(Of SummaryData)
    Public noticeSC As List(Of NoticeLevelData)
    Public ap30bnoticeSC As List(Of AP30BNoticeLevelData)
    Public groupSC As List(Of GroupLevelData)
    ''' <summary>
    ''' A single object rather than a list; Clear sets it to Nothing, while Clone gives the copy its
    ''' own clone.
    ''' </summary>
    Public saDataSC As SAGrouplevelData
    ''' <summary>
    ''' Empties the existing lists in place rather than replacing them, so any other holder of the
    ''' same list object sees it emptied. iNotice and blnData are left as they are.
    ''' </summary>
    Public Sub Clear()
        processStateITU = enumprocessState.NotPerformed
        processStateSC = enumprocessState.NotPerformed
        strError = ""
        If summaryITU IsNot Nothing Then summaryITU.Clear()
        If noticeITU IsNot Nothing Then noticeITU.Clear()
        If spsnoticeITU IsNot Nothing Then spsnoticeITU.Clear()
        If ap30bnoticeITU IsNot Nothing Then ap30bnoticeITU.Clear()
        If groupITU IsNot Nothing Then groupITU.Clear()
        If summarySC IsNot Nothing Then summarySC.Clear()
        If noticeSC IsNot Nothing Then noticeSC.Clear()
        If groupSC IsNot Nothing Then groupSC.Clear()
        If ap30bnoticeSC IsNot Nothing Then ap30bnoticeSC.Clear()
        saDataSC = Nothing
    End Sub
    ''' <summary>
    ''' Returns False while either pass is InProcessing; otherwise returns True if at least one pass
    ''' is Completed. For example, ITU Completed with SC HadError gives True.
    ''' </summary>
    Public Function Processed() As Boolean
        If InProcess() Then
            Return False
        Else
            Return processStateITU = enumprocessState.Completed OrElse processStateSC = enumprocessState.Completed
        End If
    End Function
    ''' <summary>
    ''' Returns True when either pass is still NotPerformed. A tag with ITU Completed and SC
    ''' NotPerformed is therefore both Processed and NotPerformed.
    ''' </summary>
    Public Function NotPerformed() As Boolean
        Return (processStateITU = enumprocessState.NotPerformed) OrElse (processStateSC = enumprocessState.NotPerformed)
    End Function
    Public Function HadError() As Boolean
        Return (processStateSC = enumprocessState.HadError) OrElse (processStateITU = enumprocessState.HadError)
    End Function
    ''' <summary>
    ''' Unlike the other queries, this one needs both passes Ignored; a single ignored pass returns
    ''' False.
    ''' </summary>
    Public Function Ignored() As Boolean
        Return (processStateITU = enumprocessState.Ignored) AndAlso (processStateSC = enumprocessState.Ignored)
    End Function
    Public Function InProcess() As Boolean
        Return (processStateITU = enumprocessState.InProcessing) OrElse (processStateSC = enumprocessState.InProcessing)
    End Function
    ''' <summary>
    ''' The members take the values 0 to 5 in declared order. Because the tag is serializable and
    ''' stores these as field values, reordering them would change how stored states read back.
    ''' </summary>
    Enum enumprocessState
        NotPerformed
        NotProcessed
        Ignored
        InProcessing
        HadError
        Completed
    End Enum
    ''' <summary>
    ''' Performs a deep copy: each non-Nothing list is rebuilt from element clones, and a Nothing
    ''' list stays Nothing in the copy. Only iNotice is shared by reference.
    ''' </summary>
    Public Function Clone() As ItemTag
        Dim _Itmp As New ItemTag
        With _Itmp
            .iNotice = iNotice
            .blnData = blnData
            .processStateITU = processStateITU
            .processStateSC = processStateSC
            .strError = strError
            If summaryITU IsNot Nothing Then
                .summaryITU = New List(Of SummaryData)
                For Each n As SummaryData In summaryITU
                    .summaryITU.Add(n.Clone)
                Next
            End If
            If summarySC IsNot Nothing Then
                .summarySC = New List(Of SummaryData)
                For Each n As SummaryData In summarySC
                    .summarySC.Add(n.Clone)
                Next
            End If
            If noticeITU IsNot Nothing Then
                .noticeITU = New List(Of NoticeLevelData)
                For Each n As NoticeLevelData In noticeITU
                    .noticeITU.Add(n.Clone)
                Next
            End If
            If spsnoticeITU IsNot Nothing Then
                .spsnoticeITU = New List(Of SPSNoticeLevelData)
                For Each n As SPSNoticeLevelData In spsnoticeITU
                    .spsnoticeITU.Add(n.Clone)
                Next
            End If
            If ap30bnoticeITU IsNot Nothing Then
                .ap30bnoticeITU = New List(Of AP30BNoticeLevelData)
                For Each n As AP30BNoticeLevelData In ap30bnoticeITU
                    .ap30bnoticeITU.Add(n.Clone)
                Next
            End If
            If noticeSC IsNot Nothing Then
                .noticeSC = New List(Of NoticeLevelData)
                For Each n As NoticeLevelData In noticeSC
                    .noticeSC.Add(n.Clone)
                Next
            End If
            If ap30bnoticeSC IsNot Nothing Then
                .ap30bnoticeSC = New List(Of AP30BNoticeLevelData)
                For Each n As AP30BNoticeLevelData In ap30bnoticeSC
                    .ap30bnoticeSC.Add(n.Clone)
                Next
            End If
            If groupITU IsNot Nothing Then
                .groupITU = New List(Of GroupLevelData)
                For Each n As GroupLevelData In groupITU
                    .groupITU.Add(n.Clone)
                Next
            End If
            If groupSC IsNot Nothing Then
                .groupSC = New List(Of GroupLevelData)
                For Each n As GroupLevelData In groupSC
                    .groupSC.Add(n.Clone)
                Next
            End If
            If saDataSC IsNot Nothing Then .saDataSC = saDataSC.Clone
        End With
        Return _Itmp
    End Function
    Public Function FoundNoData() As Boolean
        Return Not blnData
    End Function
    Public Function FoundNoCompatibleData() As Boolean
        Return iNotice Is Nothing
    End Function
    ''' <summary>
    ''' Checks the lists of a pass only when that pass is Completed, so results left from an errored
    ''' or ignored pass never ask for a comment. The group check receives the notice list as well as
    ''' the group list, and it returns on the first helper that reports True.
    ''' </summary>
    Public Function RequireComment() As Boolean
        If processStateITU = enumprocessState.Completed Then
            If SummaryData.RequireComment(summaryITU) Then Return True
            If NoticeLevelData.RequireComment(noticeITU) Then Return True
            If SPSNoticeLevelData.RequireComment(spsnoticeITU) Then Return True
            If AP30BNoticeLevelData.RequireComment(ap30bnoticeITU) Then Return True
            If GroupLevelData.RequireComment(noticeITU, groupITU) Then Return True
        End If
        If processStateSC = enumprocessState.Completed Then
            If SummaryData.RequireComment(summarySC) Then Return True
            If NoticeLevelData.RequireComment(noticeSC) Then Return True
            If AP30BNoticeLevelData.RequireComment(ap30bnoticeSC) Then Return True
            If GroupLevelData.RequireComment(noticeSC, groupSC) Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Unlike RequireComment, this check ignores the pass states and never looks at the summary
    ''' lists.
    ''' </summary>
    Public Function RequireSpaceCom() As Boolean
        If NoticeLevelData.RequireSpaceCom(noticeITU) Then Return True
        If NoticeLevelData.RequireSpaceCom(noticeSC) Then Return True
        If spsnoticeITU IsNot Nothing AndAlso spsnoticeITU.Count > 0 Then Return True
        If GroupLevelData.RequireSpaceCom(groupITU) Then Return True
        If GroupLevelData.RequireSpaceCom(groupSC) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Ignores the pass states, like RequireSpaceCom, and checks saDataSC only after all four lists
    ''' report False.
    ''' </summary>
    Public Function OptionalComment() As Boolean
        If NoticeLevelData.OptionalComment(noticeITU) Then Return True
        If NoticeLevelData.OptionalComment(noticeSC) Then Return True
        If GroupLevelData.OptionalComment(groupITU) Then Return True
        If GroupLevelData.OptionalComment(groupSC) Then Return True
        If saDataSC IsNot Nothing AndAlso saDataSC.OptionalComment Then Return True
        Return False
    End Function
End Class
''' <summary>
''' CompareTo orders summaries by provision alone, so sorting a list of SummaryData sorts it by
''' provision.
''' </summary>
<Serializable> Public Class SummaryData
    Implements IComparable(Of SummaryData)
    Public Provision As Coordination.Space_Coordination_Provision
    ''' <summary>
    ''' Starts as an empty list, so a new summary can receive items at once.
    ''' </summary>
    Public Data As New List(Of Item)
    Public Sub New(_provision As Coordination.Space_Coordination_Provision)
        Provision = _provision
    End Sub
    ''' <summary>
    ''' Admin and network organisation must match exactly. Country matches either the requested
    ''' value or, in any case, when the item's Country equals its Admin. VB string equality treats
    ''' Nothing and "" as equal, so a request with Nothing finds items whose Country is empty.
    ''' Example: an item with Admin "A" and Country "A" is returned for any requested country.
    ''' </summary>
    Public Function FindItem(Admin As String, NetworkOrganisation As String, Country As String) As Item
        For Each n In Data
            If n.Admin = Admin AndAlso n.NetworkOrganisation = NetworkOrganisation Then
                If n.Country = Country OrElse n.Country = n.Admin Then Return n
            End If
        Next
        Return Nothing
    End Function
    Public Function FindItem(strAdminNetworkOrg As String) As Item
        ' Expects t to hold at least two parts. The second part is tried first as network
        ' organisation, then as country, then any item whose ToAdminName equals the string, and
        ' finally the admin's own entry is taken; this reverses ToAdminName.
        Dim t = CommonRoutines.AdminNetworkOrg_Separate(strAdminNetworkOrg)
        Dim rval = FindItem(t(0), t(1), "")
        If rval Is Nothing Then rval = FindItem(t(0), "", t(1))
        If rval Is Nothing Then rval = Data.Find(Function(n) n.ToAdminName = strAdminNetworkOrg)
        If rval Is Nothing Then rval = FindItem(t(0), "", t(0))
        Return rval
    End Function
    ''' <summary>
    ''' Returns one name per item, in Data order. Items whose Country is empty and items whose
    ''' Country equals Admin produce the same ToAdminName, so the list can hold duplicates.
    ''' </summary>
    Public Function RetrieveAdminList() As List(Of String)
        Dim lstData As New List(Of String)
        For Each n In Data
            lstData.Add(n.ToAdminName)
        Next
        Return lstData
    End Function
    ''' <summary>
    ''' Returns True if any item carries the Mandatory flag.
    ''' </summary>
    Public Function RequireComment() As Boolean
        If Data IsNot Nothing Then
            For Each n In Data
                If n.RequireComment Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Uses the same Mandatory test as RequireComment, but only when the provision itself reports
    ''' RequireSpaceCom.
    ''' </summary>
    Public Function RequireSpaceCom() As Boolean
        If Data IsNot Nothing AndAlso Provision.RequireSpaceCom Then
            For Each n In Data
                If n.RequireComment Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Skips items that already carry Mandatory. For example, code 36 (Mandatory plus Opt) counts
    ''' as required here, not optional.
    ''' </summary>
    Public Function OptionalComment() As Boolean
        If Data IsNot Nothing Then
            For Each n In Data
                If Not n.RequireComment Then
                    If n.OptionalComment Then Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' The provision object is shared with the copy, while each item is cloned.
    ''' </summary>
    Public Function Clone() As SummaryData
        Dim rval As New SummaryData(Provision)
        For Each n In Data
            rval.Data.Add(n.Clone)
        Next
        Return rval
    End Function
    Public Function CompareTo(obj As SummaryData) As Integer Implements IComparable(Of SummaryData).CompareTo
        Return Provision.CompareTo(obj.Provision)
    End Function
    ''' <summary>
    ''' An item is identified by Admin, NetworkOrganisation and Country; CompareTo and FindItem both
    ''' use these three fields.
    ''' </summary>
    <Serializable> Public Class Item
        Implements IComparable(Of Item)
        Public Admin As String
        Public NetworkOrganisation As String
        Public Country As String
        ''' <summary>
        ''' ConstructFromITUData sets this to True for items built from transaction coordination
        ''' data and False for items built from beams or antennas.
        ''' </summary>
        Public blnAddedByNetwork As Boolean
        Public FreqDn As Frequencies
        Public FreqUp As Frequencies
        Public OptionalFreqDn As Frequencies
        Public OptionalFreqUp As Frequencies
        Public code As flagsCode = flagsCode.None
        ''' <summary>
        ''' None is bit 0 (value 1), not 0, so code must be assigned outright, as the assignment to
        ''' Mandatory does, to drop it. The values are 1, 2, 4 and 32, and HasFlag tests single
        ''' bits. Code 36 answers True to both Mandatory and Opt.
        ''' </summary>
        <Flags> Enum flagsCode As Byte
            None = 1 << 0
            ForInformation = 1 << 1
            Mandatory = 1 << 2
            Opt = 1 << 5
        End Enum
        ''' <summary>
        ''' All four frequency sets start empty rather than Nothing, so the Union calls in
        ''' ConstructFromITUData can run on a new item straight away.
        ''' </summary>
        Public Sub New(_Admin As String, _NetworkOrganisation As String, _Country As String, _blnAddedByNetwork As Boolean)
            Admin = _Admin
            NetworkOrganisation = _NetworkOrganisation
            Country = _Country
            FreqDn = New Frequencies
            OptionalFreqDn = New Frequencies
            FreqUp = New Frequencies
            OptionalFreqUp = New Frequencies
            blnAddedByNetwork = _blnAddedByNetwork
        End Sub
        ''' <summary>
        ''' An empty Country, or one equal to Admin, combines Admin with NetworkOrganisation; any
        ''' other Country replaces the network organisation. Example: Admin "A", organisation "N"
        ''' and Country "B" give the combination of "A" and "B". A Nothing Country takes the first
        ''' branch, because VB compares it equal to "".
        ''' </summary>
        Public Function ToAdminName() As String
            If Country = "" Then Return CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation)
            If Country = Admin Then
                Return CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation)
            Else
                Return CommonRoutines.AdminNetworkOrg_Combine(Admin, Country)
            End If
        End Function
        Public Function RequireComment() As Boolean
            Return code.HasFlag(flagsCode.Mandatory)
        End Function
        Public Function OptionalComment() As Boolean
            Return code.HasFlag(flagsCode.Opt)
        End Function
        ''' <summary>
        ''' The constructor has already made empty frequency sets, so a source set that is Nothing
        ''' comes out in the copy as an empty set, not as Nothing.
        ''' </summary>
        Public Function Clone() As Item
            Dim rval As New Item(Admin, NetworkOrganisation, Country, blnAddedByNetwork)
            If FreqDn IsNot Nothing Then rval.FreqDn = FreqDn.Clone
            If FreqUp IsNot Nothing Then rval.FreqUp = FreqUp.Clone
            If OptionalFreqDn IsNot Nothing Then rval.OptionalFreqDn = OptionalFreqDn.Clone
            If OptionalFreqUp IsNot Nothing Then rval.OptionalFreqUp = OptionalFreqUp.Clone
            rval.code = code
            Return rval
        End Function
        ''' <summary>
        ''' Orders by Admin, then NetworkOrganisation, then Country, each compared with
        ''' String.Compare.
        ''' </summary>
        Public Function CompareTo(other As Item) As Integer Implements IComparable(Of Item).CompareTo
            If Admin <> other.Admin Then Return String.Compare(Admin, other.Admin)
            If NetworkOrganisation <> other.NetworkOrganisation Then Return String.Compare(NetworkOrganisation, other.NetworkOrganisation)
            Return String.Compare(Country, other.Country)
        End Function
    End Class
    ''' <summary>
    ''' These shared helpers return False for a Nothing list and stop at the first summary that
    ''' reports True.
    ''' </summary>
    Public Shared Function RequireComment(lst As List(Of SummaryData)) As Boolean
        If lst IsNot Nothing Then
            For Each n In lst
                If n.RequireComment Then Return True
            Next
        End If
        Return False
    End Function
    Public Shared Function RequireSpaceCom(lst As List(Of SummaryData)) As Boolean
        If lst IsNot Nothing Then
            For Each n In lst
                If n.RequireSpaceCom Then Return True
            Next
        End If
        Return False
    End Function
    Public Shared Function OptionalComment(lst As List(Of SummaryData)) As Boolean
        If lst IsNot Nothing Then
            For Each n In lst
                If n.OptionalComment Then Return True
            Next
        End If
        Return False
    End Function
    Public Shared Function RetrieveProvisionList(lst As List(Of SummaryData)) As List(Of Coordination.Space_Coordination_Provision)
        Dim rval As New List(Of Coordination.Space_Coordination_Provision)
        If lst IsNot Nothing Then
            For Each n In lst
                rval.Add(n.Provision)
            Next
        End If
        Return rval
    End Function
    ''' <summary>
    ''' Returns the first summary whose provision Equals the given one, relying on the provision's
    ''' equality to avoid making duplicate summaries.
    ''' </summary>
    Public Shared Function FindDataByProvision(prov As Coordination.Space_Coordination_Provision, lst As List(Of SummaryData)) As SummaryData
        If lst IsNot Nothing Then
            For Each n In lst
                If n.Provision.Equals(prov) Then Return n
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' An empty Admin accepts every administration; otherwise both Admin and NetworkOrganisation
    ''' must match. lstProv filters only the beam and antenna pass, and lstCountry filters only the
    ''' transaction pass. Notice types not named in the Select skip the first pass but still run the
    ''' transaction pass.
    ''' </summary>
    Public Shared Function ConstructFromITUData(obj As FilingData.NoticeData, Optional Admin As String = "", Optional NetworkOrganisation As String = "", Optional lstCountry As List(Of String) = Nothing, Optional lstProv As List(Of Coordination.Space_Coordination_Provision) = Nothing) As List(Of SummaryData)
        Dim rval As New List(Of SummaryData)
        With obj
            Select Case .NoticeType
                Case FilingData.NoticeData.typNoticeType.ResS1, FilingData.NoticeData.typNoticeType.ResA1
                    For Each Beam As FilingData.BeamData In .Beams
                        For Each grp As FilingData.GroupData In Beam.Groups
                            For Each CoorInfo As FilingData.CoordinationInformationData In grp.CoordinationInformation
                                ' A new provision object is built for each entry; lstProv.Contains
                                ' and FindDataByProvision both depend on its equality, not on
                                ' reference identity.
                                Dim _Prov As New Coordination.Space_Coordination_Provision(CoorInfo.Provision)
                                If lstProv Is Nothing OrElse lstProv.Contains(_Prov) Then
                                    Dim _Admin = CoorInfo.Admin
                                    Dim _NetworkOrg = CoorInfo.NetworkOrganisation
                                    ' Entries with an empty admin are skipped entirely, so they
                                    ' create no summary.
                                    If _Admin <> "" Then
                                        If Admin = "" OrElse (Admin = _Admin AndAlso NetworkOrganisation = _NetworkOrg) Then
                                            Dim _Itm = FindDataByProvision(_Prov, rval)
                                            If _Itm Is Nothing Then
                                                _Itm = New SummaryData(_Prov)
                                                rval.Add(_Itm)
                                            End If
                                            ' Passing Nothing as the country matches items with an
                                            ' empty Country, or items whose Country equals their
                                            ' Admin.
                                            Dim itmAdmin = _Itm.FindItem(_Admin, _NetworkOrg, Nothing)
                                            If itmAdmin Is Nothing Then
                                                itmAdmin = New Item(_Admin, _NetworkOrg, Nothing, False)
                                                _Itm.Data.Add(itmAdmin)
                                            End If
                                            ' A direction other than Uplink or Downlink still
                                            ' leaves the item in place, but adds no frequencies to
                                            ' it.
                                            Select Case Beam.EmissionDirection
                                                Case FilingData.BeamData.typEmissionDirection.Uplink
                                                    ' Union accumulates the frequencies of every group
                                                    ' and beam that map to the same provision and admin.
                                                    itmAdmin.FreqUp = itmAdmin.FreqUp.Union(grp.ToFrequencies(True))
                                                Case FilingData.BeamData.typEmissionDirection.Downlink
                                                    itmAdmin.FreqDn = itmAdmin.FreqDn.Union(grp.ToFrequencies(True))
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    Next
                ' The same steps as the beam case, but walking earth-station antennas; the antenna
                ' direction is compared against the beam direction enum.
                Case FilingData.NoticeData.typNoticeType.ResS3, FilingData.NoticeData.typNoticeType.ResA4, FilingData.NoticeData.typNoticeType.ResS4
                    For Each Antenna As FilingData.EarthStationAntennaData In .EarthStationAntennas
                        For Each grp As FilingData.GroupData In Antenna.Groups
                            For Each CoorInfo As FilingData.CoordinationInformationData In grp.CoordinationInformation
                                Dim _Prov As New Coordination.Space_Coordination_Provision(CoorInfo.Provision)
                                If lstProv Is Nothing OrElse lstProv.Contains(_Prov) Then
                                    Dim _Admin = CoorInfo.Admin
                                    Dim _NetworkOrg = CoorInfo.NetworkOrganisation
                                    If _Admin <> "" Then
                                        If Admin = "" OrElse (Admin = _Admin AndAlso NetworkOrganisation = _NetworkOrg) Then
                                            Dim _Itm = FindDataByProvision(_Prov, rval)
                                            If _Itm Is Nothing Then
                                                _Itm = New SummaryData(_Prov)
                                                rval.Add(_Itm)
                                            End If
                                            Dim itmAdmin = _Itm.FindItem(_Admin, _NetworkOrg, Nothing)
                                            If itmAdmin Is Nothing Then
                                                itmAdmin = New Item(_Admin, _NetworkOrg, Nothing, False)
                                                _Itm.Data.Add(itmAdmin)
                                            End If
                                            Select Case Antenna.EmissionDirection
                                                Case FilingData.BeamData.typEmissionDirection.Uplink
                                                    itmAdmin.FreqUp = itmAdmin.FreqUp.Union(grp.ToFrequencies(True))
                                                Case FilingData.BeamData.typEmissionDirection.Downlink
                                                    itmAdmin.FreqDn = itmAdmin.FreqDn.Union(grp.ToFrequencies(True))
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    Next
            End Select

            ' Runs for every notice type, after the beam or antenna pass, so it can add to
            ' summaries that pass created.
            For Each trans As FilingData.TransactionCoordinationInformationData In .TransactionCoordinationInformation
                Dim _Prov As New Coordination.Space_Coordination_Provision(trans.Provision)
                Dim _Admin = trans.Admin
                Dim _Country = trans.Country
                ' A blank country becomes the admin. Such an item then gives Admin plus
                ' NetworkOrganisation in ToAdminName, and FindItem matches it for any country of
                ' that admin and organisation.
                If _Country Is Nothing OrElse _Country.Trim = "" Then _Country = _Admin
                Dim _NetworkOrg = trans.NetworkOrganisation
                If _Admin <> "" Then
                    If Admin = "" OrElse (Admin = _Admin AndAlso NetworkOrganisation = _NetworkOrg) Then
                        ' if lstCountry is specified, only those elements will be processed
                        If lstCountry Is Nothing OrElse lstCountry.Contains(_Country) Then
                            Dim _Itm = FindDataByProvision(_Prov, rval)
                            If _Itm Is Nothing Then
                                _Itm = New SummaryData(_Prov)
                                rval.Add(_Itm)
                            End If
                            ' Items from the first pass have a Nothing Country, which never equals
                            ' the non-empty _Country or the admin, so they are not reused here. An
                            ' earlier transaction item with Country equal to Admin is reused,
                            ' though. Example: a blank-country entry for "A" creates Country "A",
                            ' and a later entry for "B" with the same organisation merges into it.
                            Dim itmAdmin = _Itm.FindItem(_Admin, _NetworkOrg, _Country)
                            If itmAdmin Is Nothing Then
                                itmAdmin = New Item(_Admin, _NetworkOrg, _Country, True)
                                ' Mandatory is assigned only when the item is created; an item
                                ' found again keeps its existing code.
                                itmAdmin.code = Item.flagsCode.Mandatory
                                _Itm.Data.Add(itmAdmin)
                            End If
                            ' The frequencies come from the whole notice, split by direction
                            ' rather than taken per transaction, so every transaction item gets
                            ' the same notice-wide sets added.
                            itmAdmin.FreqDn = itmAdmin.FreqDn.Union(.ToFrequenciesByDirection(FilingData.BeamData.typEmissionDirection.Downlink))
                            itmAdmin.FreqUp = itmAdmin.FreqUp.Union(.ToFrequenciesByDirection(FilingData.BeamData.typEmissionDirection.Uplink))
                        End If
                    End If
                End If
            Next
        End With

        Return rval
    End Function
End Class

End Namespace
