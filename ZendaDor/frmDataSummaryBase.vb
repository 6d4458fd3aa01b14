''' <summary>
''' The dock form shared by the data summaries the output tree opens (frmSNLB_DataSummary,
''' frmUCS_DataSummary, frmArticle5_Summary, ...): the rows of the summary's database table for the
''' selected output, kept with the tab once read.
''' </summary>
Public MustInherit Class frmDataSummaryBase
    Implements frmDockInterface

    <Serializable()> Public Class InitObjectBase
        Public objDataSource As OutputTreeObjects.DataSourceItem
        Public objCriteria As SQL.Search.interfaceCriteria
        ''' <summary>The rows shown; Nothing until they are first read from the database.</summary>
        Public objData As DataTable

        Public Sub New()
        End Sub

        Public Sub New(ByVal _objDataSource As OutputTreeObjects.DataSourceItem, ByVal _objCriteria As SQL.Search.interfaceCriteria, ByVal _objData As DataTable)
            objDataSource = _objDataSource
            objCriteria = _objCriteria
            objData = _objData
        End Sub
    End Class

    Protected objInit As InitObjectBase

    Public Sub New()
        InitializeComponent()
        Text = New MetaData(Me).DockTypeToString()
    End Sub

    Protected MustOverride ReadOnly Property LicenceModule As ModuleStatus
    Protected MustOverride ReadOnly Property DataName As String
    ''' <summary>The summary's rows for the init object's data source and criteria.</summary>
    Public MustOverride Function RetrieveData(ByVal obj As InitObjectBase) As DataTable

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObjectBase Then
            objInit = CType(obj, InitObjectBase)
            If LicenceModule.Available Then
                Try
                    If objInit.objData Is Nothing Then objInit.objData = RetrieveData(objInit)
                    grid.DataSource = objInit.objData
                    ShowMessage("")
                Catch ex As Exception
                    ShowMessage("Unable to read the " & DataName & " data: " & ex.Message)
                End Try
                IsLocked = False
                IsInitialized = True
            Else
                ShowMessage("You do not have a valid licence to view this " & DataName & " data. Please check your licence details in the options.")
                IsLocked = True
            End If
        Else
            ShowMessage("The initialization object associated with this summary was not valid.")
        End If
    End Sub

    Private Sub ShowMessage(ByVal strMessage As String)
        lblCompatibility.Text = strMessage
        lblCompatibility.Visible = (strMessage <> "")
        grid.Visible = (strMessage = "")
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        If IsLocked = LicenceModule.Available Then Initialize(SaveData)
    End Sub

    ''' <summary>Every field of strTable for the rows that meet the criteria in the data source.</summary>
    Public Shared Function QueryTable(ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal strTable As String) As DataTable
        Dim objSearch As New SQL.Search
        objSearch.Output.Add(New SQL.Search.SQLExpression("ALL", "[" & strTable & "].*", SQL.Search.typExpression.typString))
        objSearch.Criteria = objCriteria
        Return Database.AccessDatabase.PerformQuery(objSearch.ToSQL(SCHEMAS(objDataSource.SCHEMAKEY)), objDataSource.Data.ToArray)
    End Function

    ''' <summary>The rows of table whose field strField holds one of the values of strKeyField in keys.</summary>
    Public Shared Function MatchingRows(ByVal table As DataTable, ByVal strField As String, ByVal keys As DataTable, ByVal strKeyField As String) As DataTable
        Dim setKeys As New HashSet(Of String)
        For Each row As DataRow In keys.Rows
            If Not IsDBNull(row(strKeyField)) Then setKeys.Add(row(strKeyField).ToString.Trim)
        Next
        Dim result As DataTable = table.Clone
        For Each row As DataRow In table.Rows
            If Not IsDBNull(row(strField)) AndAlso setKeys.Contains(row(strField).ToString.Trim) Then result.ImportRow(row)
        Next
        Return result
    End Function
End Class
