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
        ' Each 10 m cell is 100 square metres, or 0.0001 sq km, so each three-cell catchment
        ' covers 0.0003 sq km, NoData cells included.
        ws.WriteGrid("cat/cat", "1 1 2", "1 2 2")
        ws.WriteDbf("cat/featureidgridcode.dbf", {"FEATUREID", "GRIDCODE"}, {1001, 1}, {1002, 2})
        ws.WriteDbf("attr/PlusFlowlineVAA.dbf", {"ComID", "Divergence"}, {1001, 0})
        ' GRIDCODE 2 maps to 9001 only under VPU 10U. The VPU 11 row for GRIDCODE 1 must not apply
        ' when VPUId is 10U.
        ws.WriteDbf("global/Supercatchments/SuperCatchments.dbf", {"FEATUREID", "GRIDCODE", "VPUID$"}, {9001, 2, "10U"}, {9002, 1, "11"})
        frmStarted.NHDPlusCatchmentPath = ws.Combine("cat")
        frmStarted.NHDPlusAttributePath = ws.Combine("attr")
        frmStarted.NHDPlusGlobalDataPath = ws.Combine("global")
        frmStarted.AllocationFile = ws.Combine("alloc.txt")
        ' VPU 01 is valid but not in SuperCatch, so grid codes map through featureidgridcode.dbf
        ' alone unless a test sets another VPU.
        frmStarted.VPUId = "01"
        Return frmStarted
    End Function

    ''' <summary>
    ''' A raster attribute table for strRaster: Value (integer), ELEV (real), NAME (text).
    ''' </summary>
    Private Shared Sub WriteTable(ByVal strRaster As String, ByVal ParamArray strRows() As String)
        ' Types 0, 1 and 2 are the GDAL integer, real and string field kinds. The commas in each
        ' row string become separate F cells, in Value, ELEV, NAME order.
        File.WriteAllText(strRaster & ".aux.xml", "<PAMDataset><PAMRasterBand band=""1""><GDALRasterAttributeTable>" &
            "<FieldDefn index=""0""><Name>Value</Name><Type>0</Type><Usage>0</Usage></FieldDefn>" &
            "<FieldDefn index=""1""><Name>ELEV</Name><Type>1</Type><Usage>0</Usage></FieldDefn>" &
            "<FieldDefn index=""2""><Name>NAME</Name><Type>2</Type><Usage>0</Usage></FieldDefn>" &
            String.Concat(strRows.Select(Function(strRow, i) "<Row index=""" & i & """><F>" & strRow.Replace(",", "</F><F>") & "</F></Row>")) &
            "</GDALRasterAttributeTable></PAMRasterBand></PAMDataset>")
    End Sub

    Private Shared Function Show(ByVal frmStarted As frmMain, ByVal strRaster As String) As frmAllocate
        ' The window takes its raster from these two settings, so they are set before it is built.
        frmStarted.AttributePath = strRaster
        frmStarted.AttributeFile = strRaster
        Dim frmWindow As New frmAllocate(frmStarted)
        frmWindow.Show()
        Return frmWindow
    End Function

    Private Shared Function FieldList(ByVal frmWindow As frmAllocate) As String()
        ' The field list fills only on the combo box's click, so that private handler is raised
        ' before the items are read.
        Raise(frmWindow, "cbAttributeValueToAllocate_Click", EventArgs.Empty)
        Return frmWindow.cbAttributeValueToAllocate.Items.Cast(Of String).ToArray
    End Function

    Private Shared Sub CheckField(ByVal frmWindow As frmAllocate, ByVal strField As String)
        frmWindow.cbAttributeValueToAllocate.Text = strField
        ' Validating is raised by hand. An accepted name lands in the main form's
        ' AttributeToBeAllocated; a refused one leaves it as it was.
        Raise(frmWindow, "cbAttributeValueToAllocate_Validating", New CancelEventArgs)
    End Sub

    <Fact>
    Public Sub FieldListAndCheckOfARasterWithATable()
        Using ws As New Workspace, boxes As New Boxes
            Dim strRaster As String = ws.WriteGrid("elev.tif", "1 1 2", "1 2 2")
            WriteTable(strRaster, "1,100.5,low", "2,200,high")
            Dim frmStarted As frmMain = NewMainWithData(ws)
            Dim frmWindow As frmAllocate = Show(frmStarted, strRaster)
            ' AoInitialize refuses every licence, so this box appears on each show and the window
            ' carries on without a licence.
            Assert.True(boxes.Showed("Unable to initialize ArcGIS"))
            ' NAME is a text field and is left out; only the numeric Value and ELEV are offered.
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
            ' With no attribute table the only field is VALUE. Any other name is refused with
            ' FRMAL036, leaving the NewMain default of VALUE in place.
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

    ''' <summary>
    ''' Clicks Allocate with the main form's setup; returns the allocation file's lines.
    ''' </summary>
    Private Shared Function Allocate(ByVal ws As Workspace, ByVal frmStarted As frmMain, ByVal strRaster As String, Optional ByVal fnSetup As Action(Of frmAllocate) = Nothing) As String()
        Dim frmWindow As frmAllocate = Show(frmStarted, strRaster)
        If fnSetup IsNot Nothing Then
            fnSetup(frmWindow)
        End If
        frmWindow.btnAllocate.PerformClick()
        frmWindow.Close()
        ' An empty array stands for a run that wrote no allocation file, which the failure tests
        ' check with Assert.Empty.
        Return If(File.Exists(ws.Combine("alloc.txt")), File.ReadAllLines(ws.Combine("alloc.txt")), New String() {})
    End Function

    Private Shared Function Continuous(ByVal ws As Workspace, ByVal strLetters As String) As frmMain
        Dim frmStarted As frmMain = NewMainWithData(ws)
        ' Each output column is named ELEV_ followed by one letter of strLetters, in the order
        ' given.
        frmStarted.GridTypeNchecked = True
        frmStarted.FieldNameList = "ELEV"
        frmStarted.OutputTypeList = strLetters
        Return frmStarted
    End Function

    <Fact>
    Public Sub ContinuousGivesAreaAverageMaximumMinimumAndSum()
        Using ws As New Workspace, boxes As New Boxes
            Dim strLines() As String = Allocate(ws, Continuous(ws, "VXNS"), ws.WriteGrid("elev.tif", "10 20 30", "40 -9999 50"))
            ' GRIDCODE 1 has 10, 20 and 40: average 70/3, max 40, min 10, sum 70. GRIDCODE 2 has
            ' 30 and 50 beside a NoData cell. That cell is left out of the statistics (average 40,
            ' sum 80) but still counts in the 0.0003 area.
            Assert.Equal({"FEATUREID,AREASQKM,ELEV_V,ELEV_X,ELEV_N,ELEV_S", "ID,A,V,X,N,S", "1001,0.0003,23.3333333333333,40,10,70", "1002,0.0003,40,50,30,80"}, strLines)
            Assert.True(boxes.Showed("CA3T Allocation has completed successfully!"))
            Assert.Contains("CA3T Allocation has completed successfully!", Workspace.ActiveLog)
        End Using
    End Sub

    <Fact>
    Public Sub CategoricalGivesAreaAndPercentPerValue()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = NewMainWithData(ws)
            ' Value 11 becomes FOREST and 21 becomes URBAN. The letter groups pair with them in
            ' order, so FOREST gets area and percent and URBAN area only.
            frmStarted.ValueList = "11,21"
            frmStarted.FieldNameList = "FOREST,URBAN"
            frmStarted.OutputTypeList = "AP,A"
            Dim strLines() As String = Allocate(ws, frmStarted, ws.WriteGrid("land.tif", "11 11 21", "21 21 -9999"),
                                                Sub(frmWindow) frmWindow.dgvCategoricalAtt.Rows(1).Cells("cPercent").Value = False)
            ' 1001 has two 11 cells and one 21 cell out of three. That gives FOREST 0.0002 and 2/3
            ' = 66.67 percent, and URBAN 0.0001. 1002 has no 11 cell, so both FOREST columns stay
            ' blank.
            Assert.Equal({"FEATUREID,AREASQKM,FOREST_A,FOREST_P,URBAN_A", "ID,A,A,P,A", "1001,0.0003,0.0002,66.6666666666667,0.0001", "1002,0.0003,,,0.0002"}, strLines)
        End Using
    End Sub

    <Fact>
    Public Sub AFieldOfTheAttributeTableInsteadOfValue()
        Using ws As New Workspace, boxes As New Boxes
            Dim strRaster As String = ws.WriteGrid("zones.tif", "1 1 2", "1 2 2")
            WriteTable(strRaster, "1,100.5,low", "2,200,high")
            Dim frmStarted As frmMain = Continuous(ws, "VS")
            frmStarted.AttributeToBeAllocated = "ELEV"
            ' Zone 1 maps to ELEV 100.5 and zone 2 to 200 through the table. Each three-cell
            ' catchment therefore sums to three times its value: 301.5 and 600.
            Assert.Equal({"FEATUREID,AREASQKM,ELEV_V,ELEV_S", "ID,A,V,S", "1001,0.0003,100.5,301.5", "1002,0.0003,200,600"}, Allocate(ws, frmStarted, strRaster))
        End Using
    End Sub

    <Fact>
    Public Sub ASuperCatchVPUMovesItsGridCodesToTheirSupercatchment()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Continuous(ws, "S")
            ' 10U is in SuperCatch, so GRIDCODE 2's sum of 80 is written under 9001 instead of
            ' 1002. GRIDCODE 1 keeps 1001 because its supercatchment row is for VPU 11.
            frmStarted.VPUId = "10U"
            Assert.Equal({"FEATUREID,AREASQKM,ELEV_S", "ID,A,S", "1001,0.0003,70", "9001,0.0003,80"}, Allocate(ws, frmStarted, ws.WriteGrid("elev.tif", "10 20 30", "40 -9999 50")))
        End Using
    End Sub

    <Fact>
    Public Sub ABlankCatchmentPathStopsTheRun()
        Using ws As New Workspace, boxes As New Boxes
            ' Emptying the catchment box after the window loads stops the run with FRMAL010 before
            ' any file is written.
            Assert.Empty(Allocate(ws, Continuous(ws, "S"), ws.WriteGrid("elev.tif", "10 20 30", "40 -9999 50"), Sub(frmWindow) frmWindow.txtNHDPlusCatchments.Text = ""))
            Assert.True(boxes.Showed("FRMAL010"))
        End Using
    End Sub

    <Fact>
    Public Sub AnOutputThatCannotBeWrittenIsReportedAndLogged()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Continuous(ws, "S")
            ' A folder sitting at the allocation file's path makes the write fail.
            Directory.CreateDirectory(frmStarted.AllocationFile)
            Allocate(ws, frmStarted, ws.WriteGrid("elev.tif", "10 20 30", "40 -9999 50"))
            Assert.True(boxes.Showed("FRMAL051"))
            Assert.Contains("FRMAL051", Workspace.ActiveLog)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingFeatureIdGridCodeTableGivesCode1()
        Using ws As New Workspace, boxes As New Boxes
            Dim frmStarted As frmMain = Continuous(ws, "S")
            ' Without this table, grid codes can't be turned into FEATUREIDs. The run returns code
            ' 1, and the log names the missing file.
            File.Delete(ws.Combine("cat", "featureidgridcode.dbf"))
            Assert.Empty(Allocate(ws, frmStarted, ws.WriteGrid("elev.tif", "10 20 30", "40 -9999 50")))
            Assert.True(boxes.Showed("CA3T Allocation failed with a return code of 1"))
            Assert.Contains("featureidgridcode.dbf", Workspace.ActiveLog)
        End Using
    End Sub

End Class
