Namespace IFIC_Processing

    ''' <summary>
    ''' An IFIC processing template: whose networks are the home networks (administration, and
    ''' optionally satellite organisation, operating agency and territories), the databases they are
    ''' read from and the processing options. Templates are saved serialized, in a list in
    ''' IFIC_TEMPLATES or one to a *.scific file.
    ''' </summary>
    <Serializable()> Public Class IFICTemplate
        Public Name As String = "New IFIC Template"
        Public Key As String
        Public Admin As AdminInformation = Nothing
        Public SatelliteOrganisation As SatelliteOrganisationInformation = Nothing
        Public OperatingAgency As OperatingAgencyInformation = Nothing
        Public lstCountry As New List(Of CountryInformation)
        Public lstData As New List(Of DatabaseData)
        Public Options As New Dictionary(Of String, Boolean)

        Public Sub New()
            GenerateNewKey()
        End Sub

        Public Sub GenerateNewKey()
            Key = System.Guid.NewGuid.ToString
        End Sub

        ''' <summary>
        ''' An administration and at least one database are needed, and every database file must
        ''' exist.
        ''' </summary>
        Public ReadOnly Property Valid As Boolean
            Get
                If Admin Is Nothing OrElse lstData.Count = 0 Then Return False
                For Each obj In lstData
                    If obj.Path = "" OrElse Not New IO.FileInfo(obj.Path).Exists Then Return False
                Next
                Return True
            End Get
        End Property

        ''' <summary>
        ''' The territory codes of lstCountry, in the same order.
        ''' </summary>
        Public Function CountryList() As List(Of String)
            Return lstCountry.Select(Function(c) c.Code).ToList
        End Function

        ''' <summary>
        ''' The criteria that select the home notices: the administration, then the satellite
        ''' organisation and the operating agency when they are set.
        ''' </summary>
        Public Function ToCriteria() As SQL.Search.SQLLogical
            Dim objCriteria As New SQL.Search.SQLLogical("AND")
            If Admin IsNot Nothing Then objCriteria.Children.Add(Criterion("[com_el].[adm]", Admin.Name, SQL.Search.typExpression.typString))
            If SatelliteOrganisation IsNot Nothing Then objCriteria.Children.Add(Criterion("[com_el].[ntwk_org]", SatelliteOrganisation.Name, SQL.Search.typExpression.typString))
            If OperatingAgency IsNot Nothing AndAlso OperatingAgency.ToInteger.HasValue Then objCriteria.Children.Add(Criterion("[grp].[op_agcy]", OperatingAgency.ToInteger.Value, SQL.Search.typExpression.typInteger))
            Return objCriteria
        End Function

        Private Shared Function Criterion(strField As String, objValue As Object, typ As SQL.Search.typExpression) As SQL.Search.SQLCriteria
            Return New SQL.Search.SQLCriteria(New SQL.Search.SQLExpression("", strField, typ), SQL.Search.SQLCriteria.typCompOperator.equals, New SQL.Search.SQLValue(objValue, typ))
        End Function

        ''' <summary>
        ''' Opens a database browser on the home notices of each database of the template.
        ''' </summary>
        Public Sub BrowseData(owner As Form)
            Dim oCriteria As SQL.Search.SQLLogical = ToCriteria()
            For Each obj In lstData
                If IO.File.Exists(obj.Path) Then
                    Dim objSearch As New SQL.Search
                    objSearch.Output.Add(New SQL.Search.SQLExpression("Satellite Network Name", "[com_el].[sat_name]", SQL.Search.typExpression.typString))
                    objSearch.Criteria = obj.ToCriteria(oCriteria)
                    Using frm As New frmDatabaseBrowser
                        frm.Text = Name & ": " & IO.Path.GetFileName(obj.Path)
                        frm.Initialize(New frmDatabaseBrowser.InitObject(New OutputTreeObjects.DataSourceItem(frm.Text, New Database.AccessDatabase(obj.Path), obj.SchemaKey), objSearch, Nothing))
                        frm.ShowDialog(owner)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>
        ''' A deep copy with the same Key.
        ''' </summary>
        Public Function Clone() As IFICTemplate
            Dim objNew As New IFICTemplate
            With objNew
                .Name = Name
                .Key = Key
                If Admin IsNot Nothing Then .Admin = Admin.Clone
                If SatelliteOrganisation IsNot Nothing Then .SatelliteOrganisation = SatelliteOrganisation.Clone
                If OperatingAgency IsNot Nothing Then .OperatingAgency = OperatingAgency.Clone
                .lstCountry.AddRange(lstCountry)
                For Each obj In lstData
                    .lstData.Add(obj.Clone)
                Next
                If Options IsNot Nothing Then .Options = New Dictionary(Of String, Boolean)(Options)
            End With
            Return objNew
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' A database of a template or of an IFIC (IFIC, SPS or AP30B), with its schema key and its own
    ''' criteria.
    ''' </summary>
    <Serializable()> Public Class DatabaseData
        Public SchemaKey As String
        Public Path As String
        Public objCriteria As SQL.Search.interfaceCriteria

        Public Sub New(SchemaKey As String, Path As String, objCriteria As SQL.Search.interfaceCriteria)
            Me.SchemaKey = SchemaKey : Me.Path = Path : Me.objCriteria = objCriteria
        End Sub

        ''' <summary>
        ''' The template criteria ANDed with this database's own criteria, when it has any.
        ''' </summary>
        Public Function ToCriteria(oCriteria As SQL.Search.interfaceCriteria) As SQL.Search.interfaceCriteria
            If objCriteria Is Nothing Then Return oCriteria
            Return New SQL.Search.SQLLogical(oCriteria, objCriteria)
        End Function

        ''' <summary>
        ''' The criteria object is shared with the copy.
        ''' </summary>
        Public Function Clone() As DatabaseData
            Return New DatabaseData(SchemaKey, Path, objCriteria)
        End Function

        Public Overrides Function ToString() As String
            Return Path
        End Function
    End Class

    ''' <summary>
    ''' A code from the ITU Space Reference Database with its English name; items compare by code.
    ''' </summary>
    <Serializable()> Public MustInherit Class ReferenceInformation
        Implements IComparable

        Public Code As String = ""
        Public Description As String = ""

        Protected Shared Function Text(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString.Trim
        End Function

        Protected Shared Function Lookup(info As Dictionary(Of String, Object), strKey As String) As String
            If info Is Nothing OrElse Not info.ContainsKey(strKey) Then Return ""
            Return Text(info(strKey))
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj IsNot Nothing AndAlso obj.GetType Is Me.GetType AndAlso DirectCast(obj, ReferenceInformation).Code = Code
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Code, "").GetHashCode
        End Function

        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Return String.Compare(Code, DirectCast(obj, ReferenceInformation).Code, StringComparison.Ordinal)
        End Function

        Public Overrides Function ToString() As String
            If Description = "" Then Return Code
            Return Code & " - " & Description
        End Function
    End Class

    <Serializable()> Public Class AdminInformation : Inherits ReferenceInformation
        Public Sub New(row As DataRow)
            Code = Text(row("adm"))
            If row.Table.Columns.Contains("adm_name_e") Then Description = Text(row("adm_name_e"))
        End Sub
        Private Sub New()
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Code
            End Get
        End Property
        Public Function Clone() As AdminInformation
            Return New AdminInformation With {.Code = Code, .Description = Description}
        End Function
    End Class

    <Serializable()> Public Class SatelliteOrganisationInformation : Inherits ReferenceInformation
        Public Sub New(info As Dictionary(Of String, Object))
            Code = Lookup(info, "ntwk_org")
            Description = Lookup(info, "ntwk_org_name_e")
        End Sub
        Private Sub New()
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Code
            End Get
        End Property
        Public Function Clone() As SatelliteOrganisationInformation
            Return New SatelliteOrganisationInformation With {.Code = Code, .Description = Description}
        End Function
    End Class

    <Serializable()> Public Class OperatingAgencyInformation : Inherits ReferenceInformation
        Public Sub New(info As Dictionary(Of String, Object))
            Code = Lookup(info, "op_agcy")
            Description = Lookup(info, "op_agcy_name_e")
        End Sub
        Private Sub New()
        End Sub
        ''' <summary>
        ''' The agency number, or Nothing when the code is not a number.
        ''' </summary>
        Public Function ToInteger() As Integer?
            Dim i As Integer
            If Integer.TryParse(Code, i) Then Return i
            Return Nothing
        End Function
        Public Function Clone() As OperatingAgencyInformation
            Return New OperatingAgencyInformation With {.Code = Code, .Description = Description}
        End Function
    End Class

    <Serializable()> Public Class CountryInformation : Inherits ReferenceInformation
        Public Sub New(info As Dictionary(Of String, Object))
            Code = Lookup(info, "ctry")
            Description = Lookup(info, "ctry_name_e")
        End Sub
    End Class

End Namespace
