' Groups the affected-network entries of a notice by coordination provision, with one Item per
' affected notice whose code field collects flags. ConstructFromITUData walks the notice's
' AffectedNetworks and applies the optional IFIC number, notice and provision filters. For each
' accepted row it finds or creates the group with FindDataByProvision and the item with FindItem,
' then ORs in flags derived from the interference and agreement codes. The comment queries read
' those flags back: Item.RequireComment and Item.OptionalComment decide per notice, the instance
' methods answer per group, and the shared overloads answer for a whole list of groups. Groups
' sort by Provision, and items sort by administration, network organisation, notice and index.
Namespace IFIC_Processing
<Serializable()> Public Class NoticeLevelData
    Implements IComparable(Of NoticeLevelData)

    ''' <summary>
    ''' Key of the group: FindDataByProvision matches on it with Equals, and CompareTo orders groups
    ''' by it.
    ''' </summary>
    Public Provision As Coordination.Space_Coordination_Provision
    ''' <summary>
    ''' When filled by ConstructFromITUData this holds one Item per notice ID, because it looks the
    ''' notice up before adding.
    ''' </summary>
    Public Data As List(Of Item)

    '=> Constructor
    Public Sub New(ByVal _provision As Coordination.Space_Coordination_Provision)
        ' Data is created here so every constructed instance starts with an empty, non-null list;
        ' FindItem, RetrieveNoticeList and Clone loop over it without a null check.
        Data = New List(Of Item)
        Provision = _provision
    End Sub

    '=> Find Item function for a given data and noticeid
    Public Function FindItem(ByVal NoticeID As Integer) As Item
        ' Linear scan returning the first item with this notice ID whatever its Index, or Nothing
        ' when none matches or Data is empty.
        For Each it In Data
            If it.NoticeID = NoticeID Then
                Return it
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Both Index and NoticeID must match; items built by ConstructFromITUData keep Index at -1, so
    ''' only an Index of -1 finds them.
    ''' </summary>
    Public Function FindItem(ByVal Index As Integer, ByVal NoticeID As Integer) As Item
        For Each it In Data
            If it.Index = Index AndAlso it.NoticeID = NoticeID Then
                Return it
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' One entry per item in Data order, duplicates included if the same notice appears more than
    ''' once.
    ''' </summary>
    Public Function RetrieveNoticeList() As List(Of Integer)
        Dim res As New List(Of Integer)
        For Each it In Data
            res.Add(it.NoticeID)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Collects the Index of every item with this notice ID; the result is an empty list when none
    ''' match.
    ''' </summary>
    Public Function RetrieveIndexList(ByVal intNoticeID As Integer) As List(Of Integer)
        Dim res As New List(Of Integer)
        For Each it In Data
            If it.NoticeID = intNoticeID Then
                res.Add(it.Index)
            End If
        Next
        Return res
    End Function

    '=> Return true if a comment is required for at least one item in the data
    Public Function RequireComment() As Boolean
        ' True as soon as any item has the Mandatory or ForInformation flag; False for an empty or
        ' Nothing list.
        If Data IsNot Nothing Then
            For Each it In Data
                If it.RequireComment Then Return True
            Next
        End If

        Return False
    End Function
    Public Function RequireSpaceCom() As Boolean
        ' Same scan as RequireComment, but only when the provision's own RequireSpaceCom is true,
        ' so a group whose provision reports False always answers False even if its items need a
        ' comment.
        If Data IsNot Nothing AndAlso Provision.RequireSpaceCom Then
            For Each it In Data
                If it.RequireComment Then Return True
            Next
        End If

        Return False
    End Function

    Public Function OptionalComment() As Boolean
        ' An item counts only when its Opt flag is set and it does not already require a comment,
        ' so a notice flagged both Mandatory and Opt does not count here; ConstructFromITUData
        ' does not set Opt.
        If Data IsNot Nothing Then
            For Each it In Data
                If Not it.RequireComment AndAlso it.OptionalComment Then Return True
            Next
        End If

        Return False
    End Function

    '=> Clone function
    Public Function Clone() As NoticeLevelData
        ' The new instance gets the same Provision value, and each item is copied through
        ' Item.Clone, so changing a copy's flags or Index leaves the source items untouched.
        Dim res As New NoticeLevelData(Provision)
        For Each it In Data
            res.Data.Add(it.Clone)
        Next
        Return res
    End Function

    ''' <summary>
    ''' These shared overloads return True if any group in the list answers True, and False for
    ''' Nothing or an empty list.
    ''' </summary>
    Public Shared Function RequireComment(ByVal lst As List(Of NoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.RequireComment Then Return True
            Next
        End If

        Return False
    End Function
    Public Shared Function RequireSpaceCom(ByVal lst As List(Of NoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.RequireSpaceCom Then Return True
            Next
        End If

        Return False
    End Function

    Public Shared Function OptionalComment(ByVal lst As List(Of NoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.OptionalComment Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Yields one provision per group, in list order, and an empty list for Nothing.
    ''' </summary>
    Public Shared Function RetrieveProvisionList(ByVal lst As List(Of NoticeLevelData)) As List(Of Coordination.Space_Coordination_Provision)
        Dim res As New List(Of Coordination.Space_Coordination_Provision)
        If lst IsNot Nothing Then
            For Each d In lst
                res.Add(d.Provision)
            Next
        End If
        Return res
    End Function

    Public Shared Function FindDataByProvision(ByVal prov As Coordination.Space_Coordination_Provision,
                                               ByVal lst As List(Of NoticeLevelData)) As NoticeLevelData
        ' Returns the first group whose Provision equals prov by Equals, or Nothing;
        ' ConstructFromITUData relies on this to reuse a group instead of adding a second one for
        ' the same provision.
        If lst IsNot Nothing Then
            For Each d In lst
                If d.Provision.Equals(prov) Then Return d
            Next
        End If

        Return Nothing
    End Function

    '=> IComparable interface
    Public Function CompareTo(ByVal obj As NoticeLevelData) As Integer Implements IComparable(Of NoticeLevelData).CompareTo
        ' Ordering of groups is left entirely to the Provision's CompareTo; obj.Provision is read
        ' directly, so obj must not be Nothing.
        Return Provision.CompareTo(obj.Provision)
    End Function

    ' -------------------------------------------------
    ' Number Of Affected Network functions
    ' -------------------------------------------------
    Public Shared Function ConstructFromITUData(ByVal obj As FilingData.NoticeData,
                                                Optional ByVal intIFICNumber As Integer? = Nothing,
                                                Optional ByVal lstNoticeID As List(Of Integer?) = Nothing,
                                                Optional ByVal lstProv As List(Of Coordination.Space_Coordination_Provision) = Nothing) _
                                                As List(Of NoticeLevelData)
        ' Each affected network row adds at most one group and one item and otherwise merges into
        ' existing ones, so several rows for the same provision and notice end up as a single Item
        ' holding the union of their flags. Example: one row with a causing code and another with
        ' agreement code B for the same notice give None, Causing, Mandatory and ForInformation, a
        ' value of 1 + 8 + 4 + 2 = 15.
        Dim res As New List(Of NoticeLevelData)

        For Each network In obj.AffectedNetworks
            '=> Retrieve category
            Dim prov As New Coordination.Space_Coordination_Provision(network.Provision)
            ' A Nothing lstProv accepts every provision; otherwise Contains compares the provision
            ' just built from network.Provision using that type's Equals.
            If lstProv Is Nothing OrElse lstProv.Contains(prov) Then
                Dim Admin = network.Admin
                Dim NetworkOrganisation = network.NetworkOrganisation
                Dim NoticeID = network.AffectedNoticeID
                Dim IFICNumber = network.IFICNumber

                ' -------------------------------------------
                ' Check for IFIC Number to be the right one
                ' if any IFIC Number is given
                ' -------------------------------------------
                If intIFICNumber IsNot Nothing Then
                    ' When an IFIC number is requested, rows with no IFIC number are skipped along
                    ' with rows that carry a different one.
                    If Not (IFICNumber.HasValue AndAlso intIFICNumber.Value = IFICNumber.Value) Then
                        Continue For
                    End If
                End If

                ' -------------------------------------------
                ' Fill structure
                ' -------------------------------------------
                If NoticeID.HasValue AndAlso Admin <> "" Then
                    If lstNoticeID Is Nothing OrElse lstNoticeID.Contains(NoticeID.Value) Then
                        ' -------------------------------------------
                        ' Locate the res.data to put the info
                        ' -------------------------------------------
                        Dim dat = NoticeLevelData.FindDataByProvision(prov, res)
                        If dat Is Nothing Then
                            dat = New NoticeLevelData(prov)
                            res.Add(dat)
                        End If

                        ' The lookup is by notice ID only, so the Item keeps the Admin and
                        ' NetworkOrganisation of the first row seen for that notice.
                        Dim notice = dat.FindItem(NoticeID.Value)
                        If notice Is Nothing Then
                            notice = New Item(Admin, NetworkOrganisation, NoticeID.Value)
                            dat.Data.Add(notice)
                        End If

                        ' -------------------------------------------
                        ' Add coding applicable for this Notice
                        ' -------------------------------------------
                        '=> Causing Interference Code
                        If network.CausingInterferenceCode <> "" Then
                            ' Any non-empty interference code, causing here or receiving below,
                            ' also marks the notice Mandatory.
                            notice.code = notice.code Or Item.flagsCode.Causing
                            notice.code = notice.code Or Item.flagsCode.Mandatory
                        End If

                        '=> Receiving Interference Code
                        If network.ReceivingInterferenceCode <> "" Then
                            notice.code = notice.code Or Item.flagsCode.Receiving
                            notice.code = notice.code Or Item.flagsCode.Mandatory
                        End If

                        '=> Agreement Code
                        If network.AgreementCode = "A" Then
                            ' Agreement code A adds Arc and Mandatory, Q adds Mandatory only, and
                            ' B, F and P add ForInformation; any other value adds nothing. Every
                            ' flag set in this block makes RequireComment true.
                            notice.code = notice.code Or Item.flagsCode.Arc
                            notice.code = notice.code Or Item.flagsCode.Mandatory
                        End If
                        If network.AgreementCode = "Q" Then
                            notice.code = notice.code Or Item.flagsCode.Mandatory
                        End If
                        If network.AgreementCode = "B" Then
                            notice.code = notice.code Or Item.flagsCode.ForInformation
                        End If
                        If network.AgreementCode = "F" Then
                            notice.code = notice.code Or Item.flagsCode.ForInformation
                        End If
                        If network.AgreementCode = "P" Then
                            notice.code = notice.code Or Item.flagsCode.ForInformation
                        End If
                    End If
                End If
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' One affected notice within a group; ConstructFromITUData only ever ORs into code, so flags
    ''' accumulate there and are never cleared.
    ''' </summary>
    <Serializable()> Public Class Item
        Implements IComparable(Of Item)

        Public Admin As String
        Public NetworkOrganisation As String
        Public NoticeID As Integer
        ''' <summary>
        ''' -1 means no index was given; only the four-argument constructor sets it.
        ''' </summary>
        Public Index As Integer = -1

        <Flags()> Public Enum flagsCode As Byte
            ''' <summary>
            ''' None has bit value 1, not zero, so the default code already has a bit set; HasFlag
            ''' tests for the other flags are unaffected because each uses its own bit.
            ''' </summary>
            None = 1 << 0
            ForInformation = 1 << 1
            Mandatory = 1 << 2
            Causing = 1 << 3
            Receiving = 1 << 4
            Arc = 1 << 5
            Opt = 1 << 6
        End Enum
        Public code As flagsCode = flagsCode.None

        '=> Constructor
        Public Sub New(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _NoticeID As Integer)
            Admin = _Admin
            NetworkOrganisation = _NetworkOrganisation
            NoticeID = _NoticeID
        End Sub
        Public Sub New(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _NoticeID As Integer, ByVal _Index As Integer)
            Admin = _Admin
            NetworkOrganisation = _NetworkOrganisation
            NoticeID = _NoticeID
            Index = _Index
        End Sub

        Public Function ToAdminName() As String
            Return CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation)
        End Function

        '=> Return true if a comment is required for at least this notice
        Public Function RequireComment() As Boolean
            ' Mandatory or ForInformation alone is enough; Arc, Causing and Receiving matter only
            ' through the Mandatory bit set alongside them.
            Return code.HasFlag(flagsCode.Mandatory) OrElse code.HasFlag(flagsCode.ForInformation)
        End Function

        Public Function OptionalComment() As Boolean
            Return code.HasFlag(flagsCode.Opt)
        End Function

        '=> Clone function
        Public Function Clone() As Item
            ' Copies all four identifying fields and the flags; code is an enum value, so the
            ' copy's flags are independent of the source.
            Dim res As New Item(Admin, NetworkOrganisation, NoticeID, Index)
            res.code = code

            Return res
        End Function

        '=> ICompareable interface
        Public Function CompareTo(ByVal other As Item) As Integer Implements IComparable(Of Item).CompareTo
            ' Orders by Admin, then NetworkOrganisation using String.Compare, then NoticeID, and
            ' finally Index. The equality tests use VB string comparison, where Nothing equals an
            ' empty string.
            If Not Admin = other.Admin Then
                Return String.Compare(Admin, other.Admin)
            ElseIf Not NetworkOrganisation = other.NetworkOrganisation Then
                Return String.Compare(NetworkOrganisation, other.NetworkOrganisation)
            ElseIf Not NoticeID = other.NoticeID Then
                Return NoticeID.CompareTo(other.NoticeID)
            Else
                Return Index.CompareTo(other.Index)
            End If
        End Function

    End Class

End Class
End Namespace
