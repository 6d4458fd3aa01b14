''' <summary>
''' The rows of the Article 5 table of the given Article 5 database that meet the criteria of the
''' selected output. The rest is frmArticle5_Summary's.
''' </summary>
Public Class frmArticle5_SummaryFiltered
    Inherits frmArticle5_Summary

    Public Overrides Function RetrieveData(ByVal obj As InitObjectBase) As DataTable
        Dim objArt5 As OutputTreeObjects.DataSourceItem = CType(obj, InitObject).objDB.ToDataSourceItem
        Return QueryTable(objArt5, obj.objCriteria, SCHEMAS(objArt5.SCHEMAKEY).TableList.First)
    End Function
End Class
