' Groups a notice's coordination requirements by coordination provision, then answers whether
' comments or space communication are needed. ConstructFromITUData walks each beam or
' earth-station antenna, its frequency groups and their coordination entries. It builds one
' GroupLevelData per provision holding one Item per admin, network organisation and group ID, and
' ORs agreement-code flags into each Item. The instance and shared Require/Optional queries then
' scan those flags, the shared ones across a whole list. CommonRoutines joins and splits the
' "admin/organisation" strings used by ToAdminName and the string overload of FindItem.
Namespace IFIC_Processing
<Serializable> Public Class GroupLevelData
    Implements IComparable(Of GroupLevelData)
    ''' <summary>
    ''' Key for this bucket; FindDataByProvision and CompareTo both go through it, and Clone passes
    ''' it unchanged to the new instance.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision
    ''' <summary>
    ''' Items are unique per (Admin, NetworkOrganisation, GroupID) only because ConstructFromITUData
    ''' calls FindItem before adding; adding directly bypasses that rule.
    ''' </summary>
    Public Data As List(Of Item)

    Public Sub New(_provision As Coordination.Space_Coordination_Provision)
        Data = New List(Of Item)
        Provision = _provision
    End Sub

    ''' <summary>
    ''' Linear scan with exact matches on all three keys; returns the first hit, or Nothing when no
    ''' item matches.
    ''' </summary>
    Public Function FindItem(Admin As String, NetworkOrganisation As String, GroupID As Integer) As Item
        For Each I In Data
            If I.Admin = Admin _
                    AndAlso I.NetworkOrganisation = NetworkOrganisation _
                    AndAlso I.GroupID = GroupID Then
                Return I
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits the combined string first, e.g. "ABC/XYZ" gives Admin "ABC" and organisation "XYZ"; a
    ''' plain "ABC" gives an empty organisation, so it only matches items whose NetworkOrganisation
    ''' is "".
    ''' </summary>
    Public Function FindItem(strAdminNetworkOrg As String, GroupID As Integer) As Item
        Dim lst As List(Of String)
        lst = CommonRoutines.AdminNetworkOrg_Separate(strAdminNetworkOrg)

        Return FindItem(lst(0), lst(1), GroupID)
    End Function

    ''' <summary>
    ''' Adds one entry per item without removing repeats, so a group shared by two administrations
    ''' appears twice.
    ''' </summary>
    Public Function RetrieveGroupList() As List(Of Integer)
        Dim lstRet As New List(Of Integer)

        For Each I In Data
            lstRet.Add(I.GroupID)

        Next

        Return lstRet


    End Function

    ''' <summary>
    ''' Collects the combined admin names of items in the given group, sorts them and passes them
    ''' through a HashSet so each name is returned once.
    ''' </summary>
    Public Function RetrieveAdminList(groupID As Integer) As List(Of String)
        Dim lst As New List(Of String)

        For Each I In Data
            If I.GroupID = groupID Then
                lst.Add(I.ToAdminName())
            End If
        Next

        lst.Sort()

        Dim hs As New HashSet(Of String)

        For Each _AdminNetworkOrg In lst
            hs.Add(_AdminNetworkOrg)

        Next

        Return hs.ToList()

    End Function

    ''' <summary>
    ''' True as soon as one item carries the Mandatory flag, provided the notice-level data for this
    ''' provision is absent or itself requires a comment; otherwise false, including when Data is
    ''' Nothing.
    ''' </summary>
    Public Function RequireComment(lst As List(Of NoticeLevelData)) As Boolean
        If Not Data Is Nothing Then
            For Each I In Data
                ' The lookup depends only on this object's Provision, not on the current item.
                Dim N = NoticeLevelData.FindDataByProvision(Provision, lst)
                If N Is Nothing OrElse N.RequireComment() Then
                    If I.RequireComment() Then
                        Return True
                    End If
                End If

            Next
        End If


        Return False
    End Function

    ''' <summary>
    ''' Requires both that the provision itself asks for space communication and that at least one
    ''' item is Mandatory.
    ''' </summary>
    Public Function RequireSpaceCom() As Boolean
        If Not Data Is Nothing AndAlso Provision.RequireSpaceCom() Then
            For Each I In Data
                If I.RequireComment() Then
                    Return True
                End If

            Next
        End If


        Return False
    End Function
    ''' <summary>
    ''' An item counts only when it has the Opt flag and lacks Mandatory, so a mandatory item never
    ''' makes the result optional.
    ''' </summary>
    Public Function OptionalComment() As Boolean
        If Not Data Is Nothing Then
            For Each I In Data
                If Not I.RequireComment() AndAlso I.OptionalComment() Then
                    Return True
                End If

            Next
        End If


        Return False
    End Function


    ''' <summary>
    ''' Each Item is cloned individually, so changing flags on the copy leaves the original's items
    ''' untouched.
    ''' </summary>
    Public Function Clone() As GroupLevelData
        Dim R As New GroupLevelData(Provision)
        For Each I In Data
            R.Data.Add(I.Clone())

        Next

        Return R
    End Function

    ''' <summary>
    ''' Any-match over the list: the first group reporting RequireComment against the notice-level
    ''' list returns True; a Nothing or empty list gives False.
    ''' </summary>
    Public Shared Function RequireComment(lstN As List(Of NoticeLevelData), lstG As List(Of GroupLevelData)) As Boolean
        If lstG IsNot Nothing Then
            For Each I In lstG
                If I.RequireComment(lstN) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Orders groups purely by their provision, so sorting a list of these follows the provision's
    ''' own comparison.
    ''' </summary>
    Public Function CompareTo(obj As GroupLevelData) As Integer _
        Implements IComparable(Of GroupLevelData).CompareTo

        Return Provision.CompareTo(obj.Provision)
    End Function

    ''' <summary>
    ''' Any-match over the list using the instance RequireSpaceCom; Nothing or empty gives False.
    ''' </summary>
    Public Shared Function RequireSpaceCom(lst As List(Of GroupLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each I In lst
                If I.RequireSpaceCom() Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Any-match over the list using the instance OptionalComment; Nothing or empty gives False.
    ''' </summary>
    Public Shared Function OptionalComment(lst As List(Of GroupLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each I In lst
                If I.OptionalComment() Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns the provisions in list order; a Nothing list yields an empty list rather than
    ''' Nothing.
    ''' </summary>
    Public Shared Function RetrieveProvisionList(lst As List(Of GroupLevelData)) As List(Of Coordination.Space_Coordination_Provision)
        Dim ret As New List(Of Coordination.Space_Coordination_Provision)


        If lst IsNot Nothing Then
            For Each I In lst
                ret.Add(I.Provision)
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Matches with Provision.Equals and returns the first bucket found, or Nothing;
    ''' ConstructFromITUData relies on this to keep one bucket per provision.
    ''' </summary>
    Public Shared Function FindDataByProvision(prov As Coordination.Space_Coordination_Provision, lst As List(Of GroupLevelData)) As GroupLevelData
        If lst IsNot Nothing Then
            For Each I In lst
                If I.Provision.Equals(prov) Then
                    Return I
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' An empty Admin accepts every administration; otherwise both Admin and NetworkOrganisation
    ''' must match exactly. A Nothing lstProv accepts every provision, otherwise only those it
    ''' Contains.
    ''' </summary>
    Public Shared Function ConstructFromITUData(obj As FilingData.NoticeData _
                                                , Optional ByVal Admin As String = "" _
                                                , Optional ByVal NetworkOrganisation As String = "" _
                                                , Optional ByVal lstProv As List(Of Coordination.Space_Coordination_Provision) = Nothing) As List(Of GroupLevelData)
        Dim ret As New List(Of GroupLevelData)
        Dim _GroupID As Integer?
        Dim _freq As Integer
        Dim _Provision As Coordination.Space_Coordination_Provision


        ' Notice types not listed in either Case add nothing, so the result is an empty list.
        Select Case obj.NoticeType()
            Case FilingData.NoticeData.typNoticeType.Geo, _
                FilingData.NoticeData.typNoticeType.NonGeo

                For Each B In obj.Beams

                    For Each G In B.Groups
                        _GroupID = G.GroupID
                        ' Frequency is reduced to whole GHz: an average of 11700 MHz gives 11.7,
                        ' floored to 11.
                        Dim FreqList = G.ToFrequencies(True)
                        Dim mhzfreq = FreqList.Average(Frequency.enumType.MHz)
                        _freq = Convert.ToInt32(Math.Floor(mhzfreq / 1000))
                        ' Groups without an ID are skipped, even though their frequency was
                        ' already computed.
                        If Not _GroupID Is Nothing Then

                            For Each CI In G.CoordinationInformation
                                _Provision = New Coordination.Space_Coordination_Provision(CI.Provision)

                                If lstProv Is Nothing OrElse lstProv.Contains(_Provision) Then
                                    Dim _Admin As String = CI.Admin()
                                    Dim _NetworkOrganisation As String = CI.NetworkOrganisation()

                                    ' Entries with an empty administration are ignored entirely,
                                    ' before any bucket or item is created.
                                    If _Admin <> "" Then
                                        If Admin = "" OrElse (Admin = _Admin AndAlso NetworkOrganisation = _NetworkOrganisation) Then

                                            ' Finds or creates the bucket for this provision, so
                                            ' repeated provisions across beams and groups share
                                            ' one GroupLevelData.
                                            Dim P = FindDataByProvision(_Provision, ret)

                                            If P Is Nothing Then
                                                P = New GroupLevelData(_Provision)
                                                ret.Add(P)
                                            End If

                                            ' An existing item keeps the beam name, direction and
                                            ' frequency from its first sighting; later entries
                                            ' only add flags to it.
                                            Dim I = P.FindItem(_Admin, _NetworkOrganisation, _GroupID.Value)
                                            If I Is Nothing Then
                                                I = New GroupLevelData.Item(_Admin, _NetworkOrganisation, B.Name, B.EmissionDirection(), _GroupID.Value, _freq)
                                                P.Data.Add(I)
                                            End If

                                            ' Flags are ORed in, so several coordination entries
                                            ' for the same item accumulate. For space stations A
                                            ' adds Arc, T adds DToverT, and A, T, Q, B, F and P
                                            ' all add Mandatory; any other code leaves the item
                                            ' with just its initial flag.
                                            If CI.AgreementCode = "A" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Arc Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If
                                            If CI.AgreementCode = "T" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.DToverT Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If
                                            If CI.AgreementCode = "Q" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If
                                            If CI.AgreementCode = "B" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If

                                            If CI.AgreementCode = "F" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If

                                            If CI.AgreementCode = "P" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If

                                        End If
                                    End If
                                End If
                            Next
                        End If

                    Next

                Next
            ' Earth-station branch, identical to the beam branch except for how codes B, F and P
            ' are flagged below.
            Case FilingData.NoticeData.typNoticeType.SpecificES, _
                FilingData.NoticeData.typNoticeType.TypicalES, _
                FilingData.NoticeData.typNoticeType.SpecificES
                For Each B In obj.EarthStationAntennas

                    For Each G In B.Groups
                        _GroupID = G.GroupID
                        Dim FreqList = G.ToFrequencies(True)
                        Dim mhzfreq = FreqList.Average(Frequency.enumType.MHz)
                        _freq = Convert.ToInt32(Math.Floor(mhzfreq / 1000))
                        If Not _GroupID Is Nothing Then

                            For Each CI In G.CoordinationInformation
                                _Provision = New Coordination.Space_Coordination_Provision(CI.Provision)

                                If lstProv Is Nothing OrElse lstProv.Contains(_Provision) Then
                                    Dim _Admin As String = CI.Admin()
                                    Dim _NetworkOrganisation As String = CI.NetworkOrganisation()

                                    If _Admin <> "" Then
                                        If Admin = "" OrElse (Admin = _Admin AndAlso NetworkOrganisation = _NetworkOrganisation) Then

                                            Dim P = FindDataByProvision(_Provision, ret)

                                            If P Is Nothing Then
                                                P = New GroupLevelData(_Provision)
                                                ret.Add(P)
                                            End If

                                            Dim I = P.FindItem(_Admin, _NetworkOrganisation, _GroupID.Value)
                                            If I Is Nothing Then
                                                I = New GroupLevelData.Item(_Admin, _NetworkOrganisation, B.Name, B.EmissionDirection(), _GroupID.Value, _freq)
                                                P.Data.Add(I)
                                            End If


                                            If CI.AgreementCode = "A" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Arc Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If
                                            If CI.AgreementCode = "T" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.DToverT Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If
                                            If CI.AgreementCode = "Q" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.Mandatory
                                            End If

                                            ' Unlike the beam branch, B, F and P mark the item
                                            ' ForInformation instead of Mandatory, so they do not
                                            ' make RequireComment true.
                                            If CI.AgreementCode = "B" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.ForInformation
                                            End If

                                            If CI.AgreementCode = "F" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.ForInformation
                                            End If

                                            If CI.AgreementCode = "P" Then
                                                I.code = I.code Or GroupLevelData.Item.flagsCode.ForInformation
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    Next

                Next


        End Select

        Return ret

    End Function

    <Serializable> Public Class Item
        Implements IComparable(Of Item)

        ''' <summary>
        ''' Bit flags combined with Or. Because every Item starts at None (1), that bit stays set
        ''' alongside any flags added later; e.g. A on a space station gives 1 Or 16 Or 4 = 21.
        ''' </summary>
        <Flags> Enum flagsCode As Byte
            None = 1
            ForInformation = 2
            Mandatory = 4
            DToverT = 8
            Arc = 16
            Opt = 32
        End Enum

        Public Admin As String
        Public NetworkOrganisation As String
        Public BeamName As String
        Public Direction As FilingData.BeamData.typEmissionDirection
        Public GroupID As Integer
        Public Freq As Integer
        ''' <summary>
        ''' Starts at None so an item created without a recognised agreement code still has a
        ''' defined value.
        ''' </summary>
        Public code As flagsCode = flagsCode.None


        Public Sub New(_Admin As String, _NetworkOrganisation As String, _BeamName As String, _Direction As FilingData.BeamData.typEmissionDirection, _GroupID As Integer, _freq As Integer)
            Admin = _Admin
            NetworkOrganisation = _NetworkOrganisation
            GroupID = _GroupID
            Freq = _freq
            BeamName = _BeamName
            Direction = _Direction
        End Sub

        Public Function ToAdminName() As String
            Return CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation)
        End Function

        ''' <summary>
        ''' Tests the Mandatory bit (4) regardless of which other bits are set.
        ''' </summary>
        Public Function RequireComment() As Boolean
            Return code.HasFlag(flagsCode.Mandatory)
        End Function
        Public Function OptionalComment() As Boolean
            Return code.HasFlag(flagsCode.Opt)
        End Function

        ''' <summary>
        ''' Copies every field plus the accumulated flags.
        ''' </summary>
        Public Function Clone() As Item
            Dim R As New Item(Admin, NetworkOrganisation, BeamName, Direction, GroupID, Freq)
            R.code = code

            Return R
        End Function

        ''' <summary>
        ''' Orders by Admin, then NetworkOrganisation, then GroupID, the same three keys FindItem
        ''' matches on.
        ''' </summary>
        Public Function CompareTo(other As Item) As Integer Implements IComparable(Of Item).CompareTo
            If Admin <> other.Admin Then
                Return String.Compare(Admin, other.Admin)
            ElseIf NetworkOrganisation <> other.NetworkOrganisation Then
                Return String.Compare(NetworkOrganisation, other.NetworkOrganisation)
            Else
                Return GroupID.CompareTo(other.GroupID)
            End If


        End Function
    End Class


End Class

''' <summary>
''' Combine and Separate are inverses for names without an extra slash: "ABC" and "XYZ" give
''' "ABC/XYZ", which splits back into the same pair.
''' </summary>
<Serializable> Public Class CommonRoutines
    Public Shared Function AdminNetworkOrg_Combine(strAdmin As String, strNetworkOrganisation As String) As String
        ' An empty organisation yields the bare admin, e.g. "ABC" rather than "ABC/".
        If strNetworkOrganisation = "" Then
            Return strAdmin
        Else
            Return strAdmin & "/" & strNetworkOrganisation
        End If
    End Function

    ''' <summary>
    ''' Always returns exactly two entries, admin then organisation, so callers can index 0 and 1
    ''' without checking.
    ''' </summary>
    Public Shared Function AdminNetworkOrg_Separate(strAdminNetworkOrg As String) As List(Of String)
        Dim lst() As String
        Dim strAdmin As String = ""
        Dim strNetworkOrg As String = ""

        ' Only the first two slash-separated parts are kept: "A/B/C" gives "A" and "B"; a missing
        ' organisation stays "".
        lst = Split(strAdminNetworkOrg, "/")

        If lst.Count > 0 Then
            strAdmin = lst(0)
        End If

        If lst.Count > 1 Then
            strNetworkOrg = lst(1)
        End If


        Return New List(Of String) From {strAdmin, strNetworkOrg}

    End Function

End Class
End Namespace
