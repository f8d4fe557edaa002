' Stand-in support: the calls into Debian's GDAL (libgdal32) through which the ArcObjects
' stand-in reads rasters and their attribute tables. Not part of Esri ArcObjects.
Imports System.Runtime.InteropServices

Namespace ESRI.ArcGIS.DataSourcesRaster

    ''' <summary>
    ''' The GDAL C functions the raster stand-in calls. Paths are handed over with the platform's
    ''' separator, as GDAL does not know the backslash on Linux.
    ''' </summary>
    Friend Module Gdal
        Private Const strLib As String = "libgdal.so.32"
        Private blnRegistered As Boolean = False

        <DllImport(strLib)> Private Sub GDALAllRegister()
        End Sub
        <DllImport(strLib, EntryPoint:="GDALOpen")> Private Function GDALOpenNative(ByVal strPath As String, ByVal intAccess As Integer) As IntPtr
        End Function
        <DllImport(strLib)> Friend Sub GDALClose(ByVal hDataset As IntPtr)
        End Sub
        <DllImport(strLib)> Friend Function GDALGetRasterXSize(ByVal hDataset As IntPtr) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALGetRasterYSize(ByVal hDataset As IntPtr) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALGetGeoTransform(ByVal hDataset As IntPtr, <Out()> ByVal dblTransform() As Double) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALGetRasterBand(ByVal hDataset As IntPtr, ByVal intBand As Integer) As IntPtr
        End Function
        <DllImport(strLib)> Friend Function GDALGetRasterNoDataValue(ByVal hBand As IntPtr, ByRef intSuccess As Integer) As Double
        End Function
        <DllImport(strLib)> Friend Function GDALRasterIO(ByVal hBand As IntPtr, ByVal intRWFlag As Integer, ByVal intXOff As Integer, ByVal intYOff As Integer,
                                                        ByVal intXSize As Integer, ByVal intYSize As Integer, <Out()> ByVal dblBuffer() As Double,
                                                        ByVal intBufXSize As Integer, ByVal intBufYSize As Integer, ByVal intBufType As Integer,
                                                        ByVal intPixelSpace As Integer, ByVal intLineSpace As Integer) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALGetDefaultRAT(ByVal hBand As IntPtr) As IntPtr
        End Function
        <DllImport(strLib)> Friend Function GDALRATGetColumnCount(ByVal hRAT As IntPtr) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALRATGetRowCount(ByVal hRAT As IntPtr) As Integer
        End Function
        <DllImport(strLib)> Private Function GDALRATGetNameOfCol(ByVal hRAT As IntPtr, ByVal intCol As Integer) As IntPtr
        End Function
        <DllImport(strLib)> Friend Function GDALRATGetTypeOfCol(ByVal hRAT As IntPtr, ByVal intCol As Integer) As Integer
        End Function
        <DllImport(strLib)> Private Function GDALRATGetValueAsString(ByVal hRAT As IntPtr, ByVal intRow As Integer, ByVal intCol As Integer) As IntPtr
        End Function
        <DllImport(strLib)> Friend Function GDALRATGetValueAsInt(ByVal hRAT As IntPtr, ByVal intRow As Integer, ByVal intCol As Integer) As Integer
        End Function
        <DllImport(strLib)> Friend Function GDALRATGetValueAsDouble(ByVal hRAT As IntPtr, ByVal intRow As Integer, ByVal intCol As Integer) As Double
        End Function

        ''' <summary>
        ''' Opens a raster read-only; IntPtr.Zero when GDAL cannot open it.
        ''' </summary>
        Friend Function GDALOpen(ByVal strPath As String) As IntPtr
            ' Drivers are registered on the first open here. The C GDALOpen leaves registration to
            ' the caller and recognises no format until it is done.
            If Not blnRegistered Then
                GDALAllRegister()
                blnRegistered = True
            End If
            Return GDALOpenNative(strPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar), 0)
        End Function

        Friend Function GDALRATGetName(ByVal hRAT As IntPtr, ByVal intCol As Integer) As String
            ' GDAL keeps ownership of the name's text. The text is copied into a managed string
            ' here, whereas the C function hands back only the pointer.
            Return Marshal.PtrToStringAnsi(GDALRATGetNameOfCol(hRAT, intCol))
        End Function

        Friend Function GDALRATGetString(ByVal hRAT As IntPtr, ByVal intRow As Integer, ByVal intCol As Integer) As String
            Return Marshal.PtrToStringAnsi(GDALRATGetValueAsString(hRAT, intRow, intCol))
        End Function
    End Module

End Namespace
