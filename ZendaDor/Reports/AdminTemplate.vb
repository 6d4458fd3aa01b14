' Holds a named list of administration entries that is cloned and checked as one unit.
' Construction gives each template a fresh GUID string as its Key. Clone carries that key over, so
' a copy matches its source until GenerateNewKey is called on it. Valid and Clone both walk Data
' and rely on each AdminData's own IsValid and Clone.
Namespace Reports
<Serializable()> _
Public Class AdminTemplate
    Public Name As String = "New Admin Template"
    Public Data As New List(Of AdminData)
    Public Key As String

    Sub New()
        Name = "New Admin Template"
        GenerateNewKey()
    End Sub
    Sub GenerateNewKey()
        Key = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Each AdminData is cloned rather than shared, but Key is copied, so the original and the copy
    ''' carry the same identifier.
    ''' </summary>
    Function Clone() As AdminTemplate
        Dim objNew As New AdminTemplate
        With objNew
            .Name = Name
            For Each obj In Data
                .Data.Add(obj.Clone)
            Next
            .Key = Key
        End With
        Return objNew
    End Function
    ''' <summary>
    ''' Convert to a string representation
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' An empty Data list passes, because the loop never runs.
    ''' </summary>
    Public Function Valid() As Boolean
        For Each obj In Data
            If Not obj.IsValid Then Return False
        Next
        Return True
    End Function
    Public Shared Function DefaultTemplates() As List(Of AdminTemplate)
        Dim lstFreqTemplate As New List(Of AdminTemplate)
        Return lstFreqTemplate
    End Function

    <Serializable()> _
    Public Class AdminData
        Public Admin As IFIC_Processing.AdminInformation = Nothing
        Public SatelliteOrganisation As IFIC_Processing.SatelliteOrganisationInformation = Nothing
        Public OperatingAgency As IFIC_Processing.OperatingAgencyInformation = Nothing
        Function Clone() As AdminData
            Dim objNew As New AdminData
            If Me.Admin IsNot Nothing Then objNew.Admin = Me.Admin.Clone
            If Me.SatelliteOrganisation IsNot Nothing Then objNew.SatelliteOrganisation = Me.SatelliteOrganisation.Clone
            If Me.OperatingAgency IsNot Nothing Then objNew.OperatingAgency = Me.OperatingAgency.Clone
            Return objNew
        End Function
        ''' <summary>
        ''' Only Admin is required; SatelliteOrganisation and OperatingAgency may be Nothing.
        ''' </summary>
        Function IsValid() As Boolean
            If Admin Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Convert to a string representation
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Only the parts that are set are joined. With just Admin and OperatingAgency set, the
            ' result is their two texts separated by " / ". With none set, the result is an empty
            ' string.
            Dim lstData As New List(Of String)
            If Admin IsNot Nothing Then lstData.Add(Admin.ToString)
            If SatelliteOrganisation IsNot Nothing Then lstData.Add(SatelliteOrganisation.ToString)
            If OperatingAgency IsNot Nothing Then lstData.Add(OperatingAgency.ToString)
            Return Join(lstData.ToArray, " / ")
        End Function
    End Class
End Class
End Namespace
