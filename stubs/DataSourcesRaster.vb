' Stand-in for the parts of Esri ArcObjects' ESRI.ArcGIS.DataSourcesRaster that the program calls,
' which can't be had here. Rasters (Esri GRID folders, .tif, .img, .bmp, .png, .jpg, .gif) and the
' attribute table of their first band are read by Debian's GDAL.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal strName As String) As IRasterDataset
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Width() As Integer
        ReadOnly Property Height() As Integer
    End Interface

    Public Interface IRaster2
        ReadOnly Property AttributeTable() As ITable
        Function GetPixelValue(ByVal intBand As Integer, ByVal intColumn As Integer, ByVal intRow As Integer) As Object
        Function ToMapX(ByVal intColumn As Integer) As Double
        Function ToMapY(ByVal intRow As Integer) As Double
        Sub MapToPixel(ByVal dblX As Double, ByVal dblY As Double, ByRef intColumn As Integer, ByRef intRow As Integer)
    End Interface

    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory

        Public Function OpenFromFile(ByVal strFileName As String, ByVal intHWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not System.IO.Directory.Exists(strFileName) Then
                Throw New System.IO.DirectoryNotFoundException("Raster workspace (" & strFileName & ") does not exist.")
            End If
            Return New RasterWorkspace(strFileName)
        End Function
    End Class

    ''' <summary>
    ''' A folder of rasters.
    ''' </summary>
    Friend Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace
        Private strFolder As String

        Friend Sub New(ByVal strPath As String)
            strFolder = strPath
        End Sub

        Public Function OpenRasterDataset(ByVal strName As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Return New RasterDataset(strFolder & "\" & strName)
        End Function
    End Class

    Friend Class RasterDataset
        Implements IRasterDataset
        Private strPath As String

        Friend Sub New(ByVal strRasterPath As String)
            Dim hDataset As IntPtr = Gdal.GDALOpen(strRasterPath)
            If hDataset = IntPtr.Zero Then
                Throw New System.IO.FileNotFoundException("Raster (" & strRasterPath & ") cannot be opened.")
            End If
            Gdal.GDALClose(hDataset)
            strPath = strRasterPath
        End Sub

        Public Function CreateDefaultRaster() As IRaster2 Implements IRasterDataset.CreateDefaultRaster
            Return New Raster(strPath)
        End Function
    End Class

    ''' <summary>
    ''' Band 1 of a GDAL raster. Cells are read a row at a time; the last row read is kept.
    ''' </summary>
    Friend Class Raster
        Implements IRaster2, IRasterProps
        Private hDataset As IntPtr
        Private hBand As IntPtr
        Private intWidth As Integer
        Private intHeight As Integer
        Private dblTransform(5) As Double
        Private blnHasNoData As Boolean
        Private dblNoData As Double
        Private intCachedRow As Integer = -1
        Private dblRow() As Double

        Friend Sub New(ByVal strPath As String)
            Dim intSuccess As Integer = 0
            hDataset = Gdal.GDALOpen(strPath)
            If hDataset = IntPtr.Zero Then
                Throw New System.IO.FileNotFoundException("Raster (" & strPath & ") cannot be opened.")
            End If
            hBand = Gdal.GDALGetRasterBand(hDataset, 1)
            intWidth = Gdal.GDALGetRasterXSize(hDataset)
            intHeight = Gdal.GDALGetRasterYSize(hDataset)
            Gdal.GDALGetGeoTransform(hDataset, dblTransform)
            dblNoData = Gdal.GDALGetRasterNoDataValue(hBand, intSuccess)
            blnHasNoData = (intSuccess <> 0)
            ReDim dblRow(intWidth - 1)
        End Sub

        Protected Overrides Sub Finalize()
            If hDataset <> IntPtr.Zero Then
                Gdal.GDALClose(hDataset)
                hDataset = IntPtr.Zero
            End If
            MyBase.Finalize()
        End Sub

        Public ReadOnly Property Width() As Integer Implements IRasterProps.Width
            Get
                Return intWidth
            End Get
        End Property

        Public ReadOnly Property Height() As Integer Implements IRasterProps.Height
            Get
                Return intHeight
            End Get
        End Property

        ''' <summary>
        ''' The attribute table of band 1, or Nothing when the raster has none.
        ''' </summary>
        Public ReadOnly Property AttributeTable() As ITable Implements IRaster2.AttributeTable
            Get
                Dim hRAT As IntPtr = Gdal.GDALGetDefaultRAT(hBand)
                If hRAT = IntPtr.Zero OrElse Gdal.GDALRATGetColumnCount(hRAT) = 0 Then
                    Return Nothing
                End If
                Return New RasterTable(hRAT)
            End Get
        End Property

        ''' <summary>
        ''' The cell's value as a Double; Nothing outside the raster or at its NoData value.
        ''' </summary>
        Public Function GetPixelValue(ByVal intBand As Integer, ByVal intColumn As Integer, ByVal intRow As Integer) As Object Implements IRaster2.GetPixelValue
            ' intBand is ignored, so band 1 is always read, and the value comes back as a Double
            ' whatever the raster's pixel type. ArcObjects' IRaster2.GetPixelValue reads the band
            ' it is given and returns the pixel's own type.
            If intColumn < 0 Or intRow < 0 Or intColumn >= intWidth Or intRow >= intHeight Then
                Return Nothing
            End If
            If intRow <> intCachedRow Then
                Gdal.GDALRasterIO(hBand, 0, 0, intRow, intWidth, 1, dblRow, intWidth, 1, 7, 0, 0)
                intCachedRow = intRow
            End If
            If (blnHasNoData And dblRow(intColumn) = dblNoData) Or Double.IsNaN(dblRow(intColumn)) Then
                Return Nothing
            End If
            Return dblRow(intColumn)
        End Function

        Public Function ToMapX(ByVal intColumn As Integer) As Double Implements IRaster2.ToMapX
            Return dblTransform(0) + (intColumn + 0.5) * dblTransform(1)
        End Function

        Public Function ToMapY(ByVal intRow As Integer) As Double Implements IRaster2.ToMapY
            Return dblTransform(3) + (intRow + 0.5) * dblTransform(5)
        End Function

        Public Sub MapToPixel(ByVal dblX As Double, ByVal dblY As Double, ByRef intColumn As Integer, ByRef intRow As Integer) Implements IRaster2.MapToPixel
            intColumn = CInt(Math.Floor((dblX - dblTransform(0)) / dblTransform(1)))
            intRow = CInt(Math.Floor((dblY - dblTransform(3)) / dblTransform(5)))
        End Sub
    End Class

    ''' <summary>
    ''' A raster attribute table copied out of GDAL: integer, real and text columns.
    ''' </summary>
    Friend Class RasterTable
        Implements ITable, IFields, ICursor
        Private lstFields As New List(Of RasterField)
        Private lstRows As New List(Of Object())
        Private intNextRow As Integer

        Friend Sub New(ByVal hRAT As IntPtr)
            Dim intColumns As Integer = Gdal.GDALRATGetColumnCount(hRAT)
            Dim intTypes(intColumns - 1) As Integer
            Dim objValues() As Object
            For intCol As Integer = 0 To intColumns - 1
                intTypes(intCol) = Gdal.GDALRATGetTypeOfCol(hRAT, intCol)
                lstFields.Add(New RasterField(Gdal.GDALRATGetName(hRAT, intCol), intTypes(intCol)))
            Next
            For intRow As Integer = 0 To Gdal.GDALRATGetRowCount(hRAT) - 1
                ReDim objValues(intColumns - 1)
                For intCol As Integer = 0 To intColumns - 1
                    Select Case intTypes(intCol)
                        Case 0
                            objValues(intCol) = Gdal.GDALRATGetValueAsInt(hRAT, intRow, intCol)
                        Case 1
                            objValues(intCol) = Gdal.GDALRATGetValueAsDouble(hRAT, intRow, intCol)
                        Case Else
                            objValues(intCol) = Gdal.GDALRATGetString(hRAT, intRow, intCol)
                    End Select
                Next
                lstRows.Add(objValues)
            Next
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property FieldCount() As Integer Implements IFields.FieldCount
            Get
                Return lstFields.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal intIndex As Integer) As IField Implements IFields.Field
            Get
                Return lstFields(intIndex)
            End Get
        End Property

        ''' <summary>
        ''' The index of the field named strName in any case, or -1.
        ''' </summary>
        Public Function FindField(ByVal strName As String) As Integer Implements ITable.FindField
            Return lstFields.FindIndex(Function(f) String.Equals(f.Name, strName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Search(ByVal objQueryFilter As Object, ByVal blnRecycling As Boolean) As ICursor Implements ITable.Search
            ' The query filter and recycling flag are ignored, so every row is returned and each
            ' NextRow builds a new row object. The table itself is the cursor, so a second Search
            ' restarts any cursor already handed out. In ArcObjects each Search returns its own
            ' cursor over just the rows the filter selects.
            intNextRow = 0
            Return Me
        End Function

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If intNextRow >= lstRows.Count Then
                Return Nothing
            End If
            intNextRow += 1
            Return New RasterRow(lstRows(intNextRow - 1))
        End Function
    End Class

    Friend Class RasterField
        Implements IField
        Private strName As String
        Private intType As esriFieldType

        Friend Sub New(ByVal strFieldName As String, ByVal intGdalType As Integer)
            strName = strFieldName
            Select Case intGdalType
                Case 0
                    intType = esriFieldType.esriFieldTypeInteger
                Case 1
                    intType = esriFieldType.esriFieldTypeDouble
                Case Else
                    intType = esriFieldType.esriFieldTypeString
            End Select
        End Sub

        Public ReadOnly Property Name() As String Implements IField.Name
            Get
                Return strName
            End Get
        End Property

        Public ReadOnly Property Type() As esriFieldType Implements IField.Type
            Get
                Return intType
            End Get
        End Property
    End Class

    Friend Class RasterRow
        Implements IRow
        Private objValues() As Object

        Friend Sub New(ByVal objRowValues() As Object)
            objValues = objRowValues
        End Sub

        Public ReadOnly Property Value(ByVal intIndex As Integer) As Object Implements IRow.Value
            Get
                Return objValues(intIndex)
            End Get
        End Property
    End Class

End Namespace
