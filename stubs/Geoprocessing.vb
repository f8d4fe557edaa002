' Stand-in for Esri ArcObjects' geoprocessor (ESRI.ArcGIS.Geoprocessing.GeoProcessor), which can't
' be had here. Exists asks Debian's GDAL whether it can open the path as a raster.
Namespace ESRI.ArcGIS.Geoprocessing

    Public Class GeoProcessor
        Public Sub ClearMessages()
        End Sub

        ''' <summary>
        ''' True when GDAL opens strPath as a raster; the data type is not checked.
        ''' </summary>
        Public Function Exists(ByVal strPath As String, ByVal objDataType As Object) As Boolean
            Dim hDataset As IntPtr = ESRI.ArcGIS.DataSourcesRaster.Gdal.GDALOpen(strPath)
            If hDataset = IntPtr.Zero Then
                Return False
            End If
            ESRI.ArcGIS.DataSourcesRaster.Gdal.GDALClose(hDataset)
            Return True
        End Function
    End Class

End Namespace
