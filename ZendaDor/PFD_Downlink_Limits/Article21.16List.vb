' Holds the full set of Article 21.16 limits as one named, serializable list. The constructor
' fills it with one fresh instance of each limit class in a fixed order. Clone produces a separate
' list whose entries are clones of the current entries.
Option Explicit On
Option Strict On

Imports ZendaDor.ServiceArea_SpaceStation

Namespace PFD_Downlink_Limits
    <Serializable()> _
    Public Class Article21_16LimitList
        Inherits List(Of interfaceLimit)
        Implements interfaceLimitList

        ''' <summary>
        ''' Backing fields for Name and Description, set by the constructor and copied by Clone.
        ''' </summary>
        Private _Name As String
        Private _Description As String

        Public Sub New()
            Name = "Article 21.16 Limits"
            Description = "The hard limits detailed in Appendix 21, Table 21-16"
            ' Entries are gathered in a temporary list and added with one AddRange, so the list's
            ' order is the order of these Add calls.
            Dim nList As New List(Of interfaceLimit)
            nList.Add(New Article21_16Limit1)
            nList.Add(New Article21_16Limit2)
            nList.Add(New Article21_16Limit3)
            nList.Add(New Article21_16Limit4CaseA)
            nList.Add(New Article21_16Limit4CaseB)
            nList.Add(New Article21_16Limit4CaseC)
            nList.Add(New Article21_16Limit5)
            nList.Add(New Article21_16Limit6)
            nList.Add(New Article21_16Limit8)
            nList.Add(New Article21_16Limit9)
            nList.Add(New Article21_16Limit10)
            nList.Add(New Article21_16Limit11CaseA)
            nList.Add(New Article21_16Limit11CaseB)
            nList.Add(New Article21_16Limit12)
            nList.Add(New Article21_16Limit13)
            nList.Add(New Article21_16Limit17Region1)
            nList.Add(New Article21_16Limit17Region3)
            nList.Add(New Article21_16Limit17bis)
            nList.Add(New Article21_16Limit18)
            nList.Add(New Article21_16Limit19CaseA)
            nList.Add(New Article21_16Limit22)
            nList.Add(New Article21_16Limit23CaseA)
            nList.Add(New Article21_16Limit23CaseB)
            nList.Add(New Article21_16Limit24)
            nList.Add(New Article21_16Limit25)
            nList.Add(New Article21_16Limit27)
            nList.Add(New Article21_16Limit29)
            nList.Add(New Article21_16Limit30)
            nList.Add(New Article21_16Limit32)
            nList.Add(New Article21_16Limit34)
            nList.Add(New Article21_16Limit35)
            AddRange(nList.ToArray)
        End Sub
        Public Property Description As String Implements interfaceLimitList.Description
            Get
                Return _Description
            End Get
            Set(value As String)
                _Description = value
            End Set
        End Property
        Public Function Clone() As interfaceLimitList Implements interfaceLimitList.Clone
            Dim x As New Article21_16LimitList

            With x
                .Name = Name
                .Description = Description
                ' The new list's constructor has already filled it with default limits. Clear is
                ' needed before copying; without it the defaults would sit alongside the cloned
                ' entries.
                .Clear()
                ' Each entry is cloned through interfaceLimit.Clone. The copy therefore follows
                ' the current contents, including any entries added, removed or reordered since
                ' construction, rather than the default set.
                For Each lt As interfaceLimit In Me
                    .Add(lt.Clone)
                Next
            End With
            Return x
        End Function
        Public Property Name As String Implements interfaceLimitList.Name
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property
    End Class
End Namespace
