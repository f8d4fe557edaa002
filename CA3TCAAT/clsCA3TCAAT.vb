Imports System.Globalization
Imports System.IO
Imports NetTopologySuite.IO.Esri.Dbf
Imports ESRI.ArcGIS.DataSourcesRaster

''' <summary>
''' Allocates a raster attribute to NHDPlus catchments. Every cell of the catchment grid "cat"
''' whose GRIDCODE maps to a FEATUREID takes the attribute value read at its centre, and the values
''' are summarised per catchment into the allocation file OAllocation. Set every property, then
''' call ca3tcaat: 0 done; 1 an input is missing or wrong (Message says which); 2 any other
''' failure.
''' </summary>
Public Class clsCA3TCAAT

    ''' <summary>
    ''' Full path of the attribute raster: ca3tcaat opens its folder as the raster workspace and its
    ''' last part as the dataset name.
    ''' </summary>
    Private strIAttribute As String = ""
    Private strSessionID As String = ""
    Private strTempWorkAreaPath As String = ""
    Private strNHDPlusCatchmentPath As String = ""
    Private strNHDPlusAttributePath As String = ""
    Private strNHDPlusGlobalDataPath As String = ""
    Private strAttributeToBeAllocated As String = ""
    Private strOAllocation As String = ""
    ''' <summary>
    ''' Trimmed and upper-cased by ca3tcaat: "N" selects continuous totals (count, sum, minimum,
    ''' maximum). Any other text, the empty string included, selects categorical cell counts, one
    ''' per entry of ValueList.
    ''' </summary>
    Private strIGridType As String = ""
    ''' <summary>
    ''' Comma-separated numbers read with the invariant culture, used only for categorical grids. An
    ''' empty or non-numeric entry makes Double.Parse throw, and ca3tcaat reports that as code 2.
    ''' </summary>
    Private strValueList As String = ""
    Private strFieldNameList As String = ""
    ''' <summary>
    ''' Continuous grids take the whole trimmed text as one string of letters, for example "VXN".
    ''' Categorical grids split it on commas into one letter string per value, for example "AP,A"
    ''' for two values.
    ''' </summary>
    Private strOutputTypeList As String = ""
    Private strDebugMode As String = ""
    ''' <summary>
    ''' Compared with each VPUID of SuperCatchments.dbf after trimming and ignoring case; read only
    ''' when UseSuperCatchments is set.
    ''' </summary>
    Private strVPUId As String = ""
    Private blnUseSuperCatchments As Boolean = False
    Private strMessage As String = ""

    ''' <summary>
    ''' The running totals of one catchment: its cells, and for the continuous letters the count,
    ''' sum, minimum and maximum of the values found, or for categorical values the cells of each.
    ''' </summary>
    Private Class clsCatchment
        ''' <summary>
        ''' Every mapped catchment cell, whether or not it has an attribute value; it gives AREASQKM
        ''' and is the denominator of P.
        ''' </summary>
        Public intCells As Long
        ''' <summary>
        ''' Only the cells that have an attribute value, counted for continuous grids only; the
        ''' average divides by this, not by intCells.
        ''' </summary>
        Public intValueCells As Long
        Public dblSum As Double
        ''' <summary>
        ''' Sentinels, so the first value replaces them. Output leaves the column blank while
        ''' intValueCells is 0, so these sentinels are never written.
        ''' </summary>
        Public dblMin As Double = Double.MaxValue
        Public dblMax As Double = Double.MinValue
        ''' <summary>
        ''' Sized by ca3tcaat with one counter per ValueList entry; left Nothing for continuous
        ''' grids.
        ''' </summary>
        Public intCategoryCells() As Long
    End Class

    ''' <summary>
    ''' Opens the inputs, walks every cell of the catchment grid, then writes the allocation file.
    ''' Failures inside the inner Try blocks return 1 with their own message. Anything thrown
    ''' elsewhere, such as a bad number in ValueList, reaches the outer Catch and returns 2.
    ''' </summary>
    Public Function ca3tcaat() As Integer
        ' Key is GRIDCODE (the catchment grid's cell value) and value is FEATUREID; several
        ' GRIDCODEs may map to one FEATUREID, and their cells are then totalled together.
        Dim dicFeatureIDs As Dictionary(Of Long, Long)
        ' Keyed by FEATUREID; being sorted, it gives the ascending order of rows in the output
        ' file.
        Dim dicCatchments As New SortedDictionary(Of Long, clsCatchment)
        ' Stays Nothing when VALUE itself is allocated, which tells CellValue to return raw cell
        ' values.
        Dim dicFieldValues As Dictionary(Of Double, Object) = Nothing
        Dim rasCat As IRaster2
        Dim rasAttribute As IRaster2
        Dim blnContinuous As Boolean = (strIGridType.Trim.ToUpper = "N")
        Dim dblValues() As Double = Nothing
        Dim strLetters() As String
        Dim strNames() As String
        Dim dblCellArea As Double
        Dim objCode As Object
        Dim objValue As Object
        Dim lngFeatureID As Long
        Dim intColumn As Integer
        Dim intRow As Integer
        Dim catCurrent As clsCatchment = Nothing

        strMessage = ""
        Try
            ' Catchment grid and its GRIDCODE to FEATUREID table
            Try
                rasCat = OpenRaster(strNHDPlusCatchmentPath, "cat")
            Catch ex As Exception
                Return Finish(1, "CA3TCAAT001:  The NHDPlus catchment grid (" & strNHDPlusCatchmentPath & "\cat) does not exist or cannot be read.")
            End Try
            Try
                dicFeatureIDs = ReadGridCodes(strNHDPlusCatchmentPath & "\featureidgridcode.dbf", Nothing)
            Catch ex As Exception
                Return Finish(1, "CA3TCAAT002:  The NHDPlus table " & strNHDPlusCatchmentPath & "\featureidgridcode.dbf does not exist or lacks FEATUREID and GRIDCODE.")
            End Try

            ' Supercatchments of this VPU take precedence over the catchments they contain.
            If blnUseSuperCatchments Then
                Try
                    ' Each GRIDCODE of a kept supercatchment row overwrites the FEATUREID read
                    ' from featureidgridcode.dbf, or adds a new pair. Those cells are then
                    ' totalled under the supercatchment's FEATUREID.
                    For Each kvp As KeyValuePair(Of Long, Long) In ReadGridCodes(strNHDPlusGlobalDataPath & "\Supercatchments\SuperCatchments.dbf", strVPUId)
                        dicFeatureIDs(kvp.Key) = kvp.Value
                    Next
                Catch ex As Exception
                    Return Finish(1, "CA3TCAAT003:  The NHDPlus table " & strNHDPlusGlobalDataPath & "\Supercatchments\SuperCatchments.dbf does not exist or lacks FEATUREID, GRIDCODE and VPUID.")
                End Try
            End If

            ' Attribute raster, and the field of its attribute table when the field is not VALUE.
            Try
                rasAttribute = OpenRaster(Path.GetDirectoryName(strIAttribute), Path.GetFileName(strIAttribute))
            Catch ex As Exception
                Return Finish(1, "CA3TCAAT004:  The Attribute Raster (" & strIAttribute & ") does not exist or is not a valid raster.")
            End Try
            ' The comparison ignores case and surrounding spaces, so "value" or " Value " also
            ' reads raw cell values.
            If strAttributeToBeAllocated.Trim.ToUpper <> "VALUE" Then
                dicFieldValues = ReadFieldValues(rasAttribute, strAttributeToBeAllocated.Trim)
                If dicFieldValues Is Nothing Then
                    Return Finish(1, "CA3TCAAT005:  The Attribute Raster (" & strIAttribute & ") has no attribute table with the fields VALUE and " & strAttributeToBeAllocated & ".")
                End If
            End If

            ' Output columns: continuous, one per letter of OutputTypeList; categorical, one per
            ' letter of each value's entry in OutputTypeList.
            If blnContinuous Then
                strNames = New String() {strFieldNameList.Trim}
                strLetters = New String() {strOutputTypeList.Trim.ToUpper}
            Else
                ' Entries are matched by position: the i-th value takes the i-th name and the i-th
                ' letter string.
                strNames = strFieldNameList.Split(","c)
                strLetters = strOutputTypeList.ToUpper.Split(","c)
                Dim strValues() As String = strValueList.Split(","c)
                ReDim dblValues(strValues.Length - 1)
                For intValue As Integer = 0 To strValues.Length - 1
                    dblValues(intValue) = Double.Parse(strValues(intValue).Trim, CultureInfo.InvariantCulture)
                Next
                ' Fewer names or letter strings than values is rejected. Extra entries are
                ' ignored, because WriteAllocation reads only as many groups as there are values.
                If strNames.Length < dblValues.Length Or strLetters.Length < dblValues.Length Then
                    Return Finish(1, "CA3TCAAT006:  ValueList, FieldNameList and OutputTypeList must have one entry for each value.")
                End If
            End If

            ' Cell width times cell height, taken from neighbouring cell centres and divided by
            ' 1,000,000 to turn square map units into square kilometres; this holds when map units
            ' are metres. For example, 30 m cells give 30 × 30 / 1,000,000 = 0.0009 sq km. Abs
            ' keeps the area positive even though Y falls as the row index grows.
            dblCellArea = Math.Abs((rasCat.ToMapX(1) - rasCat.ToMapX(0)) * (rasCat.ToMapY(0) - rasCat.ToMapY(1))) / 1000000.0
            For intRow = 0 To CType(rasCat, IRasterProps).Height - 1
                For intColumn = 0 To CType(rasCat, IRasterProps).Width - 1
                    ' Band 0 of the catchment grid. NoData comes back as Nothing and is skipped,
                    ' as is any GRIDCODE missing from the table.
                    objCode = rasCat.GetPixelValue(0, intColumn, intRow)
                    If objCode IsNot Nothing AndAlso dicFeatureIDs.TryGetValue(CLng(objCode), lngFeatureID) Then
                        ' A catchment gets its record on its first mapped cell, so a catchment
                        ' with no cell in the grid never appears in the output.
                        If dicCatchments.TryGetValue(lngFeatureID, catCurrent) = False Then
                            catCurrent = New clsCatchment
                            If Not blnContinuous Then
                                ReDim catCurrent.intCategoryCells(dblValues.Length - 1)
                            End If
                            dicCatchments.Add(lngFeatureID, catCurrent)
                        End If
                        ' Counted before the attribute is read, so cells where the attribute
                        ' raster is NoData still add to AREASQKM and to the denominator of P.
                        catCurrent.intCells += 1
                        ' The attribute raster is sampled at this cell's map position, so the two
                        ' rasters need not share extent or cell size. Each catchment cell takes
                        ' the attribute cell that contains that point.
                        objValue = CellValue(rasAttribute, rasCat.ToMapX(intColumn), rasCat.ToMapY(intRow), dicFieldValues)
                        If objValue IsNot Nothing Then
                            AddValue(catCurrent, CDbl(objValue), blnContinuous, dblValues)
                        End If
                    End If
                Next
            Next

            ' Continuous output has one group, holding the single name and letter string;
            ' categorical output has one group per value.
            WriteAllocation(dicCatchments, dblCellArea, blnContinuous, If(blnContinuous, 1, dblValues.Length), strNames, strLetters)
            ' Success sets the message directly rather than through Finish. The count is the
            ' number of FEATUREIDs that had at least one mapped cell.
            strMessage = "CA3TCAAT000:  Allocation of " & strIAttribute & " to " & dicCatchments.Count & " catchments written to " & strOAllocation & "."
            Return 0
        Catch ex As Exception
            Return Finish(2, "CA3TCAAT099:  Allocation failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Stores the text that Message returns and passes the code back, so each exit point is a
    ''' single Return statement.
    ''' </summary>
    Private Function Finish(ByVal intCode As Integer, ByVal strText As String) As Integer
        strMessage = strText
        Return intCode
    End Function

    Private Function OpenRaster(ByVal strFolder As String, ByVal strName As String) As IRaster2
        Dim pWsf As New RasterWorkspaceFactory
        ' Any failure to open the folder or the dataset throws; ca3tcaat catches that and turns it
        ' into code 1.
        Dim pRasterWs As IRasterWorkspace = pWsf.OpenFromFile(strFolder, 0)
        Return pRasterWs.OpenRasterDataset(strName).CreateDefaultRaster
    End Function

    ''' <summary>
    ''' GRIDCODE to FEATUREID pairs of a dBase table; with strVPU, only the rows whose VPUID
    ''' equals it.
    ''' </summary>
    Private Function ReadGridCodes(ByVal strTable As String, ByVal strVPU As String) As Dictionary(Of Long, Long)
        Dim dicCodes As New Dictionary(Of Long, Long)
        Using dbfTable As New DbfReader(strTable)
            Dim intFeatureID As Integer = FieldIndex(dbfTable, "FEATUREID")
            Dim intGridCode As Integer = FieldIndex(dbfTable, "GRIDCODE")
            ' -1 means no VPU filter. The VPUID column is looked up only when a VPU is passed, so
            ' featureidgridcode.dbf needs no such column.
            Dim intVPU As Integer = If(strVPU Is Nothing, -1, FieldIndex(dbfTable, "VPUID"))
            While dbfTable.Read()
                ' OrElse keeps strVPU.Trim from being called when no filter is wanted. VPUID is
                ' read as text, and both sides are trimmed and compared ignoring case.
                If intVPU < 0 OrElse String.Equals(CStr(dbfTable.Fields(intVPU).Value).Trim, strVPU.Trim, StringComparison.OrdinalIgnoreCase) Then
                    ' When a GRIDCODE appears in several kept rows, it maps to the FEATUREID of
                    ' the last one read.
                    dicCodes(CLng(dbfTable.Fields(intGridCode).Value)) = CLng(dbfTable.Fields(intFeatureID).Value)
                End If
            End While
        End Using
        Return dicCodes
    End Function

    ''' <summary>
    ''' Matches field names ignoring case. An absent field throws InvalidDataException, which the
    ''' callers' Catch blocks report as code 1.
    ''' </summary>
    Private Function FieldIndex(ByVal dbfTable As DbfReader, ByVal strName As String) As Integer
        For intField As Integer = 0 To dbfTable.Fields.Count - 1
            If String.Equals(dbfTable.Fields(intField).Name, strName, StringComparison.OrdinalIgnoreCase) Then
                Return intField
            End If
        Next
        Throw New InvalidDataException(strName & " not found")
    End Function

    ''' <summary>
    ''' Cell value to field value, from the raster's attribute table; Nothing when the raster has no
    ''' table or the table lacks VALUE or the field.
    ''' </summary>
    Private Function ReadFieldValues(ByVal rasAttribute As IRaster2, ByVal strField As String) As Dictionary(Of Double, Object)
        Dim dicValues As New Dictionary(Of Double, Object)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = rasAttribute.AttributeTable
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        ' Returning Nothing here instead of throwing lets ca3tcaat give its own code-1 message
        ' naming the field.
        If pTable Is Nothing OrElse pTable.FindField("VALUE") = -1 OrElse pTable.FindField(strField) = -1 Then
            Return Nothing
        End If
        ' A Nothing filter returns every row. False asks for a non-recycling cursor, so each row
        ' object stays valid after the next row is fetched.
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        While pRow IsNot Nothing
            ' Rows are keyed by VALUE as a Double, so CellValue can look them up with CDbl of the
            ' pixel. A repeated VALUE keeps the last row's field value.
            dicValues(CDbl(pRow.Value(pTable.FindField("VALUE")))) = pRow.Value(pTable.FindField(strField))
            pRow = pCursor.NextRow
        End While
        Return dicValues
    End Function

    ''' <summary>
    ''' The attribute at map point (x, y): the raster's cell value, or its field value when a field
    ''' table is given. Nothing outside the raster, at NoData, or without a table row.
    ''' </summary>
    Private Function CellValue(ByVal rasAttribute As IRaster2, ByVal dblX As Double, ByVal dblY As Double, ByVal dicFieldValues As Dictionary(Of Double, Object)) As Object
        Dim intColumn As Integer
        Dim intRow As Integer
        Dim objValue As Object
        ' Turns the catchment cell's map point into a column and row of the attribute raster,
        ' whose grid may differ from the catchment grid.
        rasAttribute.MapToPixel(dblX, dblY, intColumn, intRow)
        objValue = rasAttribute.GetPixelValue(0, intColumn, intRow)
        ' With no field table, the raw pixel value is returned as it is, Nothing included.
        If objValue Is Nothing Or dicFieldValues Is Nothing Then
            Return objValue
        End If
        ' The lookup overwrites objValue with the field value. A text field value, or a VALUE with
        ' no table row, yields Nothing, so that cell adds nothing to the totals.
        If dicFieldValues.TryGetValue(CDbl(objValue), objValue) AndAlso IsNumeric(objValue) Then
            Return objValue
        End If
        Return Nothing
    End Function

    Private Sub AddValue(ByVal catCurrent As clsCatchment, ByVal dblValue As Double, ByVal blnContinuous As Boolean, ByVal dblValues() As Double)
        If blnContinuous Then
            catCurrent.intValueCells += 1
            catCurrent.dblSum += dblValue
            catCurrent.dblMin = Math.Min(catCurrent.dblMin, dblValue)
            catCurrent.dblMax = Math.Max(catCurrent.dblMax, dblValue)
        Else
            For intValue As Integer = 0 To dblValues.Length - 1
                ' Uses exact Double equality. A cell counts for an entry only on an exact match,
                ' and a value listed twice counts the cell under both entries. Values not listed
                ' add only to intCells.
                If dblValues(intValue) = dblValue Then
                    catCurrent.intCategoryCells(intValue) += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the two header lines (column names, then output letters) and one row per catchment in
    ''' ascending FEATUREID. A value with no cell behind it is left blank.
    ''' </summary>
    Private Sub WriteAllocation(ByVal dicCatchments As SortedDictionary(Of Long, clsCatchment), ByVal dblCellArea As Double, ByVal blnContinuous As Boolean, ByVal intGroups As Integer, ByVal strNames() As String, ByVal strLetters() As String)
        Dim strHeader As String = "FEATUREID,AREASQKM"
        Dim strTypes As String = "ID,A"
        Dim strLine As String

        ' Each letter of a group becomes one column named name_letter. For example, "Elev" with
        ' "VXN" gives Elev_V, Elev_X and Elev_N, and the type line ID,A,V,X,N.
        For intGroup As Integer = 0 To intGroups - 1
            For Each chrLetter As Char In strLetters(intGroup).Trim
                strHeader = strHeader & "," & strNames(intGroup).Trim & "_" & chrLetter
                strTypes = strTypes & "," & chrLetter
            Next
        Next

        ' False overwrites any existing file at OAllocation.
        Using swOut As New StreamWriter(strOAllocation, False)
            swOut.WriteLine(strHeader)
            swOut.WriteLine(strTypes)
            For Each kvp As KeyValuePair(Of Long, clsCatchment) In dicCatchments
                Dim catCurrent As clsCatchment = kvp.Value
                ' AREASQKM is the catchment's mapped cells times the cell area; for example, 1,000
                ' cells of 0.0009 sq km give 0.9.
                strLine = kvp.Key & "," & Number(catCurrent.intCells * dblCellArea)
                For intGroup As Integer = 0 To intGroups - 1
                    For Each chrLetter As Char In strLetters(intGroup).Trim
                        ' -1 selects the continuous branch of Output; a categorical group passes
                        ' its value index instead.
                        strLine = strLine & "," & Output(catCurrent, chrLetter, If(blnContinuous, -1, intGroup), dblCellArea)
                    Next
                Next
                swOut.WriteLine(strLine)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' One output value: V average, X maximum, N minimum, S sum; for a categorical value A its
    ''' area in sq km and P that area as a percent of the catchment's area.
    ''' </summary>
    Private Function Output(ByVal catCurrent As clsCatchment, ByVal chrLetter As Char, ByVal intValue As Integer, ByVal dblCellArea As Double) As String
        ' Categorical branch: a value never met in this catchment gives a blank rather than 0, and
        ' letters other than A and P also give a blank.
        If intValue >= 0 Then
            If catCurrent.intCategoryCells(intValue) = 0 Then
                Return ""
            End If
            Select Case chrLetter
                Case "A"c
                    Return Number(catCurrent.intCategoryCells(intValue) * dblCellArea)
                Case "P"c
                    ' Percent of all the catchment's mapped cells, NoData cells included; for
                    ' example, 45 cells of the value out of 180 gives 25.
                    Return Number(100.0 * catCurrent.intCategoryCells(intValue) / catCurrent.intCells)
            End Select
            Return ""
        End If
        ' With no valued cell, every continuous letter is blank; letters other than V, X, N and S
        ' are blank in any case.
        If catCurrent.intValueCells = 0 Then
            Return ""
        End If
        Select Case chrLetter
            Case "V"c
                ' Unweighted mean over the valued cells; for example, values 2, 4 and 9 give 15 /
                ' 3 = 5.
                Return Number(catCurrent.dblSum / catCurrent.intValueCells)
            Case "X"c
                Return Number(catCurrent.dblMax)
            Case "N"c
                Return Number(catCurrent.dblMin)
            Case "S"c
                Return Number(catCurrent.dblSum)
        End Select
        Return ""
    End Function

    Private Function Number(ByVal dblValue As Double) As String
        ' G15 with the invariant culture writes up to 15 significant digits with a point as the
        ' decimal separator, whatever the machine's locale. This matches the invariant-culture
        ' parsing in clsCA3TNAAT.ReadAllocation.
        Return dblValue.ToString("G15", CultureInfo.InvariantCulture)
    End Function

    Public Property IAttribute() As String
        Get
            Return strIAttribute
        End Get
        Set(value As String)
            strIAttribute = value
        End Set
    End Property
    Public Property SessionID() As String
        Get
            Return strSessionID
        End Get
        Set(value As String)
            strSessionID = value
        End Set
    End Property
    Public Property TempWorkAreaPath() As String
        Get
            Return strTempWorkAreaPath
        End Get
        Set(value As String)
            strTempWorkAreaPath = value
        End Set
    End Property
    Public Property NHDPlusCatchmentPath() As String
        Get
            Return strNHDPlusCatchmentPath
        End Get
        Set(value As String)
            strNHDPlusCatchmentPath = value
        End Set
    End Property
    Public Property NHDPlusAttributePath() As String
        Get
            Return strNHDPlusAttributePath
        End Get
        Set(value As String)
            strNHDPlusAttributePath = value
        End Set
    End Property
    Public Property NHDPlusGlobalDataPath() As String
        Get
            Return strNHDPlusGlobalDataPath
        End Get
        Set(value As String)
            strNHDPlusGlobalDataPath = value
        End Set
    End Property
    Public Property AttributeToBeAllocated() As String
        Get
            Return strAttributeToBeAllocated
        End Get
        Set(value As String)
            strAttributeToBeAllocated = value
        End Set
    End Property
    Public Property OAllocation() As String
        Get
            Return strOAllocation
        End Get
        Set(value As String)
            strOAllocation = value
        End Set
    End Property
    Public Property IGridType() As String
        Get
            Return strIGridType
        End Get
        Set(value As String)
            strIGridType = value
        End Set
    End Property
    Public Property ValueList() As String
        Get
            Return strValueList
        End Get
        Set(value As String)
            strValueList = value
        End Set
    End Property
    Public Property FieldNameList() As String
        Get
            Return strFieldNameList
        End Get
        Set(value As String)
            strFieldNameList = value
        End Set
    End Property
    Public Property OutputTypeList() As String
        Get
            Return strOutputTypeList
        End Get
        Set(value As String)
            strOutputTypeList = value
        End Set
    End Property
    Public Property DebugMode() As String
        Get
            Return strDebugMode
        End Get
        Set(value As String)
            strDebugMode = value
        End Set
    End Property
    Public Property VPUId() As String
        Get
            Return strVPUId
        End Get
        Set(value As String)
            strVPUId = value
        End Set
    End Property
    Public Property UseSuperCatchments() As Boolean
        Get
            Return blnUseSuperCatchments
        End Get
        Set(value As Boolean)
            blnUseSuperCatchments = value
        End Set
    End Property
    ''' <summary>
    ''' What the last ca3tcaat call did, or why it failed.
    ''' </summary>
    Public ReadOnly Property Message() As String
        Get
            Return strMessage
        End Get
    End Property

End Class
