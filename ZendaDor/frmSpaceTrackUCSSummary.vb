''' <summary>The UCS satellite database entries (Main.DB_UCS) of the Space-Track satellites of the selected output.</summary>
Public Class frmSpaceTrackUCSSummary
    Inherits frmDataSummaryBase

    <Serializable()> Public Class InitObject
        Inherits frmDataSummaryBase.InitObjectBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal _objDataSource As OutputTreeObjects.DataSourceItem, ByVal _objCriteria As SQL.Search.interfaceCriteria, ByVal _objData As DataTable)
            MyBase.New(_objDataSource, _objCriteria, _objData)
        End Sub
    End Class

    ''' <summary>
    ''' Needs the satellite licence module, as frmUCS_DataSummary does.
    ''' </summary>
    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_SATELLITE
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "UCS satellite"
        End Get
    End Property

    Public Overrides Function RetrieveData(ByVal obj As InitObjectBase) As DataTable
        ' The satcat rows of the output under its criteria give the Space-Track satellites.
        Dim objSatellites As DataTable = QueryTable(obj.objDataSource, obj.objCriteria, "satcat")
        ' The whole data table of DB_UCS, read without criteria, goes to MatchingRows with those
        ' satellites. Its norad column is paired with their NORAD_CAT_ID.
        Return MatchingRows(QueryTable(DB_UCS.ToDataSourceItem, Nothing, "data"), "norad", objSatellites, "NORAD_CAT_ID")
    End Function
End Class
