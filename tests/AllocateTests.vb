Imports System.ComponentModel
Imports CA3TV2

''' <summary>
''' The Allocate window: its raster field list and field check (through the ArcObjects stand-in)
''' and the allocation itself (CA3TCAAT.clsCA3TCAAT), on a 3 x 2 grid of 10 m cells (0.0001 sq km):
''' GRIDCODE 1 (FEATUREID 1001) holds the three cells top left, GRIDCODE 2 (FEATUREID 1002) the
''' other three.
''' </summary>
Public Class AllocateTests

    ''' <summary>
    ''' The NHDPlus folders: cat and featureidgridcode.dbf, PlusFlowlineVAA.dbf, and
    ''' SuperCatchments.dbf with GRIDCODE 2 in supercatchment 9001 of VPU 10U.
    ''' </summary>
    Private Shared Function NewMainWithData(ByVal ws As Workspace) As frmMain
        Dim frmStarted As frmMain = NewMain(ws.strFolder)
        ws.WriteGrid("cat/cat", "1 1 2", "1 2 2")
        ws.WriteDbf("cat/featureidgridcode.dbf", {"FEATUREID", "GRIDCODE"}, {1001, 1}, {1002, 2})
        ws.WriteDbf("attr/PlusFlowlineVAA.dbf", {"ComID", "Divergence"}, {1001, 0})
        ws.WriteDbf("global/Supercatchments/SuperCatchments.dbf", {"FEATUREID", "GRIDCODE", "VPUID$"}, {9001, 2, "10U"}, {9002, 1, "11"})
        frmStarted.NHDPlusCatchmentPath = ws.Combine("cat")
        frmStarted.NHDPlusAttributePath = ws.Combine("attr")
        frmStarted.NHDPlusGlobalDataPath = ws.Combine("global")
        frmStarted.AllocationFile = ws.Combine("alloc.txt")
        frmStarted.VPUId = "01"
        Return frmStarted
    End Function

    ''' <summary>
    ''' A raster attribute table for strRaster: Value (integer), ELEV (real), NAME (text).
    ''' </summary>
    Private Shared Sub WriteTable(ByVal strRaster As String, ByVal ParamArray strRows() As String)
        File.WriteAllText(strRaster & ".aux.xml", "<PAMDataset><PAMRasterBand band=""1""><GDALRasterAttributeTable>" &
            "<FieldDefn index=""0""><Name>Value</Name><Type>0</Type><Usage>0</Usage></FieldDefn>" &
            "<FieldDefn index=""1""><Name>ELEV</Name><Type>1</Type><Usage>0</Usage></FieldDefn>" &
            "<FieldDefn index=""2""><Name>NAME</Name><Type>2</Type><Usage>0</Usage></FieldDefn>" &
            String.Concat(strRows.Select(Function(strRow, i) "<Row index=""" & i & """><F>" & strRow.Replace(",", "</F><F>") & "</F></Row>")) &
            "</GDALRasterAttributeTable></PAMRasterBand></PAMDataset>")
    End Sub

    Private Shared Function Show(ByVal frmStarted As frmMain, ByVal strRaster As String) As frmAllocate
        frmStarted.AttributePath = strRaster
        frmStarted.AttributeFile = strRaster
        Dim frmWindow As New frmAllocate(frmStarted)
        frmWindow.Show()
        Return frmWindow
    End Function

    Private Shared Function FieldList(ByVal frmWindow As frmAllocate) As String()
        Raise(frmWindow, "cbAttributeValueToAllocate_Click", EventArgs.Empty)
        Return frmWindow.cbAttributeValueToAllocate.Items.Cast(Of String).ToArray
    End Function

    Private Shared Sub CheckField(ByVal frmWindow As frmAllocate, ByVal strField As String)
        frmWindow.cbAttributeValueToAllocate.Text = strField
        Raise(frmWindow, "cbAttributeValueToAllocate_Validating", New CancelEventArgs)
    End Sub

    <Fact>
    Public Sub FieldListAndCheckOfARasterWithATable()
        Using ws As New Workspace, boxes As New Boxes
            Dim strRaster As String = ws.WriteGrid("elev.tif", "1 1 2", "1 2 2")
            WriteTable(strRaster, "1,100.5,low", "2,200,high")
            Dim frmStarted As frmMain = NewMainWithData(ws)
            Dim frmWindow As frmAllocate = Show(frmStarted, strRaster)
            Assert.True(boxes.Showed("Unable to initialize ArcGIS"))
            Assert.Equal({"Value", "ELEV"}, FieldList(frmWindow))
            CheckField(frmWindow, "SLOPE")
            Assert.True(boxes.Showed("FRMAL035"))
            CheckField(frmWindow, "ELEV")
            Assert.Equal("ELEV", frmStarted.AttributeToBeAllocated)
            frmWindow.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FieldListAndCheckOfARasterWithoutATable()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = NewMainWithData(ws)
            Dim frmWindow As frmAllocate = Show(frmStarted, ws.WriteGrid("elev.tif", "1 1 2", "1 2 2"))
            Assert.Equal({"VALUE"}, FieldList(frmWindow))
            CheckField(frmWindow, "ELEV")
            Assert.True(boxes.Showed("FRMAL036"))
            Assert.Equal("VALUE", frmStarted.AttributeToBeAllocated)
            frmWindow.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ForwardSlashOutputInAMissingFolderIsRefused()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmWindow As frmAllocate = Show(NewMainWithData(ws), ws.WriteGrid("elev.tif", "1 1 2", "1 2 2"))
            frmWindow.txtAllocationFile.Text = ws.strFolder & "/missing/alloc.txt"
            Raise(frmWindow, "txtAllocationFile_Validating", New CancelEventArgs)
            Assert.True(boxes.Showed("FRMAL026"))
            frmWindow.Close()
        End Using
    End Sub

End Class
