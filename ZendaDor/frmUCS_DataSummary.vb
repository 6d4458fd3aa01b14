''' <summary>The UCS satellite database entries of the selected output.</summary>
Public Class frmUCS_DataSummary
    Inherits frmDataSummaryBase

    ''' <summary>
    ''' Only forwards to InitObjectBase and adds nothing.
    ''' </summary>
    <Serializable()> Public Class InitObject
        Inherits frmDataSummaryBase.InitObjectBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal _objDataSource As OutputTreeObjects.DataSourceItem, ByVal _objCriteria As SQL.Search.interfaceCriteria, ByVal _objData As DataTable)
            MyBase.New(_objDataSource, _objCriteria, _objData)
        End Sub
    End Class

    ''' <summary>
    ''' Unlocked by the satellite licence module.
    ''' </summary>
    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_SATELLITE
        End Get
    End Property

    ''' <summary>
    ''' Uses the same label as frmSpaceTrackUCSSummary.
    ''' </summary>
    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "UCS satellite"
        End Get
    End Property

    ''' <summary>
    ''' Reads the data table of the output's own data source under its criteria.
    ''' frmSpaceTrackUCSSummary reads that same table from DB_UCS instead.
    ''' </summary>
    Public Overrides Function RetrieveData(ByVal obj As InitObjectBase) As DataTable
        Return QueryTable(obj.objDataSource, obj.objCriteria, "data")
    End Function
End Class
