' Stand-in for the parts of Esri ArcObjects' ESRI.ArcGIS.Geodatabase that the program calls
' (workspaces, raster datasets, tables), which can't be had here. The tables behind these
' interfaces are raster attribute tables read by Debian's GDAL.
Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriFieldType
        esriFieldTypeSmallInteger
        esriFieldTypeInteger
        esriFieldTypeSingle
        esriFieldTypeDouble
        esriFieldTypeString
    End Enum

    Public Interface IWorkspace
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal strFileName As String, ByVal intHWnd As Integer) As IWorkspace
    End Interface

    Public Interface IRasterDataset
        Function CreateDefaultRaster() As ESRI.ArcGIS.DataSourcesRaster.IRaster2
    End Interface

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriFieldType
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal intIndex As Integer) As IField
    End Interface

    Public Interface IRow
        ReadOnly Property Value(ByVal intIndex As Integer) As Object
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
    End Interface

    Public Interface ITable
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal strName As String) As Integer
        Function Search(ByVal objQueryFilter As Object, ByVal blnRecycling As Boolean) As ICursor
    End Interface

End Namespace
