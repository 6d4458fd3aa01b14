''' <summary>
''' The whole Article 5 table of the given Article 5 database; frmArticle5_SummaryFiltered keeps the
''' rows that meet the criteria of the selected output.
''' </summary>
Public Class frmArticle5_Summary
    Inherits frmDataSummaryBase

    ''' <summary>
    ''' Serializable so the form's settings can be stored; adds the Article 5 database to the data
    ''' source, criteria and data that the base init object carries.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmDataSummaryBase.InitObjectBase
        Public objDB As Database.Article5

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The database is kept only for RetrieveData, which turns it into its own data source
        ''' item.
        ''' </summary>
        Public Sub New(ByVal _objDB As Database.Article5, ByVal _objDataSource As OutputTreeObjects.DataSourceItem, ByVal _objCriteria As SQL.Search.interfaceCriteria, ByVal _objData As DataTable)
            MyBase.New(_objDataSource, _objCriteria, _objData)
            objDB = _objDB
        End Sub
    End Class

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_SNS
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "Article 5"
        End Get
    End Property

    ''' <summary>
    ''' Passes Nothing as the criteria, so the whole first table in the schema's table list is
    ''' queried. The filtered subclass passes obj.objCriteria instead. The cast fails for any init
    ''' object that is not this class's InitObject.
    ''' </summary>
    Public Overrides Function RetrieveData(ByVal obj As InitObjectBase) As DataTable
        Dim objArt5 As OutputTreeObjects.DataSourceItem = CType(obj, InitObject).objDB.ToDataSourceItem
        Return QueryTable(objArt5, Nothing, SCHEMAS(objArt5.SCHEMAKEY).TableList.First)
    End Function
End Class
