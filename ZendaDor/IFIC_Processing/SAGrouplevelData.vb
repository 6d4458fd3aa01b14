' Holds rows for one coordination provision, each tying an administration, network organisation,
' country, beam, direction and optional number to a group ID and frequency. Lookups scan Data
' linearly. FindItem returns the first matching row and also collects the countries of all
' matching rows through a ByRef list. The combined-name overload of FindItem splits that name with
' CommonRoutines and then delegates to the main overload. Whether a comment is required or
' optional depends only on the provision value.
Namespace IFIC_Processing
    <Serializable()>
    Public Class SAGrouplevelData
        Public Provision As Coordination.Space_Coordination_Provision
        Public Data As List(Of Item)

        Public Sub New(_provision As Coordination.Space_Coordination_Provision)
            Data = New List(Of Item)
            Provision = _provision
        End Sub

        <Serializable()>
        Public Class Item
            Implements IComparable(Of Item)

            Public Admin As String
            Public NetworkOrganisation As String
            Public Country As String
            Public BeamName As String
            Public Direction As FilingData.BeamData.typEmissionDirection
            Public SANumber? As Integer

            Public GroupID As Integer
            Public Freq As Integer

            Public Sub New(_Admin As String, _NetworkOrganisation As String, _Country As String, _BeamName As String, _Direction As FilingData.BeamData.typEmissionDirection, _SANumber? As Integer, _GroupID As Integer, _Freq As Integer)
                Admin = _Admin
                NetworkOrganisation = _NetworkOrganisation
                Country = _Country
                BeamName = _BeamName
                Direction = _Direction
                SANumber = _SANumber

                GroupID = _GroupID
                Freq = _Freq
            End Sub

            ''' <summary>
            ''' Joins Admin and NetworkOrganisation through CommonRoutines; the combined-name
            ''' FindItem splits such a string back and reads elements 0 and 1.
            ''' </summary>
            Public Function ToAdminName() As String
                Return CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation)
            End Function

            Public Function Clone() As Item
                Return New Item(Admin, NetworkOrganisation, Country, BeamName, Direction, SANumber, GroupID, Freq)
            End Function

            'sort based on Admin, then network organisation, then group ID
            Public Function CompareTo(other As Item) As Integer Implements IComparable(Of Item).CompareTo
                ' Orders by Admin, then NetworkOrganisation, then GroupID; Country, BeamName,
                ' Direction, SANumber and Freq are ignored, so rows that differ only in those
                ' fields compare equal.
                If Admin <> other.Admin Then
                    Return String.Compare(Admin, other.Admin)
                ElseIf NetworkOrganisation <> other.NetworkOrganisation Then
                    Return String.Compare(NetworkOrganisation, other.NetworkOrganisation)
                Else
                    Return GroupID.CompareTo(other.GroupID)
                End If
            End Function
        End Class

        Public Function RequireComment(lst As List(Of NoticeLevelData)) As Boolean
            ' True only when Data exists and the provision is AP30B_6_6; the rows themselves are
            ' not inspected, so an empty Data list still gives True.
            If Data IsNot Nothing Then
                Return Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6
            Else : Return False
            End If
        End Function

        Public Function RequireSpaceCom() As Boolean
            Return False
        End Function

        Public Function OptionalComment() As Boolean
            ' Same test as RequireComment but for No23_13B, so a provision can make a comment
            ' required or optional, never both.
            If Data IsNot Nothing Then
                Return Provision.Data = Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B
            Else : Return False
            End If
        End Function

        Public Function FindItem(Admin As String, NetworkOrganisation As String, GroupID As Integer, ByRef lstCountry As List(Of String)) As Item
            ' lstCountry is replaced on every call, so a call that finds no match hands back an
            ' empty list rather than the caller's old one.
            lstCountry = New List(Of String)
            Dim res As Item = Nothing
            For Each d In Data
                If d.Admin = Admin AndAlso d.NetworkOrganisation = NetworkOrganisation AndAlso d.GroupID = GroupID Then
                    ' Only the first match is returned, but every match adds its Country, in Data
                    ' order and including repeats.
                    If res Is Nothing Then res = d
                    lstCountry.Add(d.Country)
                End If
            Next
            Return res
        End Function

        Public Function FindItem(strAdminNetworkOrg As String, GroupID As Integer, ByRef lstCountry As List(Of String)) As Item
            Dim x = CommonRoutines.AdminNetworkOrg_Separate(strAdminNetworkOrg)
            Return FindItem(x(0), x(1), GroupID, lstCountry)
        End Function

        Public Function RetrieveGroupList() As List(Of Integer)
            Dim lst = New List(Of Integer)
            For Each d In Data
                lst.Add(d.GroupID)
            Next
            Return lst
        End Function

        Public Function RetrieveAdminList(groupID As Integer) As List(Of String)
            Dim lstRes As New List(Of String)
            For Each d In Data
                ' Only rows in the given group are taken; a group with no rows yields an empty
                ' list.
                If d.GroupID = groupID Then
                    lstRes.Add(d.ToAdminName)
                End If
            Next
            'sort the list
            lstRes.Sort()

            ' The names are sorted before the HashSet drops repeats, so each combined name appears
            ' once in the result.
            Dim [set] = New HashSet(Of String) 'dont like duplicate
            For Each d In lstRes
                [set].Add(d)
            Next
            Return [set].ToList
        End Function

        Public Function Clone() As SAGrouplevelData
            ' Builds a new container with the same Provision and a fresh copy of each row, so rows
            ' can be edited in the clone without touching the original.
            Dim newObj = New SAGrouplevelData(Provision)
            For Each d In Data
                newObj.Data.Add(d.Clone)
            Next
            Return newObj
        End Function
    End Class

End Namespace
