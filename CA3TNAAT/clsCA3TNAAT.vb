Imports System.Globalization
Imports System.IO
Imports NetTopologySuite.IO.Esri.Dbf

''' <summary>
''' Accumulates an allocation file down the NHDPlus flow network of PlusFlow.dbf and
''' PlusFlowlineVAA.dbf. Total upstream routing gives each flowline its own catchment and every
''' catchment upstream of it, each once; divergence routing gives a minor path (Divergence 2)
''' nothing from upstream. Set every property, then call CA3TNAAT: 0 done; 1 an input is missing
''' or unreadable, or no output is named; 3 the allocation file is malformed; 2 any other failure.
''' ProcessMessage always says what happened. The work runs in memory: DataSource and the SQL
''' settings are kept as given.
''' </summary>
Public Class clsCA3TNAAT

    Private strSessionID As String = ""
    Private strTempWorkAreaPath As String = ""
    ''' <summary>
    ''' Checked for existence first, then read whole. Its first two lines are copied unchanged as
    ''' the header of each output.
    ''' </summary>
    Private strIAllocation As String = ""
    ''' <summary>
    ''' An empty or blank path skips this output; CA3TNAAT needs at least one of the two outputs
    ''' named.
    ''' </summary>
    Private strOAccumulationTotal As String = ""
    Private strOAccumulationDivergence As String = ""
    Private strDataSource As String = ""
    Private strNHDPlusAttributePath As String = ""
    Private intSQLConnectionTimeout As Integer
    Private intSQLCommandTimeOut As Integer
    Private intSQLBulkCopyTimeout As Integer
    Private intSQLBatchSize As Integer
    Private strProcessMessage As String = ""

    ''' <summary>
    ''' Output letter of each allocation column, trimmed and upper-cased from index 1 on. Index 0
    ''' holds the ID column's entry and is never used as a letter.
    ''' </summary>
    Private strLetters() As String
    ''' <summary>
    ''' Allocation row values keyed by the row's ID, which is looked up as a ComID. Index 0 and
    ''' blank fields stay Nothing, and column 1 serves as each catchment's area weight.
    ''' </summary>
    Private dicOwn As New Dictionary(Of Long, Double?())
    ''' <summary>
    ''' ComIDs from PlusFlowlineVAA.dbf; each one becomes an output row, whether or not the
    ''' allocation file has a row for it.
    ''' </summary>
    Private lstFlowlines As New List(Of Long)
    ''' <summary>
    ''' Divergence per ComID; only the value 2 changes how DivergenceRouted routes totals.
    ''' </summary>
    Private dicDivergence As New Dictionary(Of Long, Integer)
    ''' <summary>
    ''' Keyed by TOCOMID, holding every FROMCOMID that flows into it; a flowline with nothing
    ''' upstream has no entry.
    ''' </summary>
    Private dicUpstream As New Dictionary(Of Long, List(Of Long))

    ''' <summary>
    ''' The running totals of one output column: sum, maximum, minimum, and the AREASQKM-weighted
    ''' sum and weight for the averages.
    ''' </summary>
    Private Class clsTotal
        ''' <summary>
        ''' Stays False until a part with a value is combined, so a column with no value anywhere
        ''' upstream is written blank instead of as a sentinel or 0.
        ''' </summary>
        Public blnHasValue As Boolean
        Public dblSum As Double
        Public dblMax As Double = Double.MinValue
        Public dblMin As Double = Double.MaxValue
        ''' <summary>
        ''' Sum of value × area, and sum of area; V and P divide the first by the second.
        ''' </summary>
        Public dblWeighted As Double
        Public dblWeight As Double
    End Class

    ''' <summary>
    ''' Checks the outputs and the input file, reads the network and the allocation, then writes
    ''' each named output. ReadNetwork and ReadAllocation set their own message, and their non-zero
    ''' codes are passed straight back. Exceptions thrown anywhere else return 2.
    ''' </summary>
    Public Function CA3TNAAT() As Integer
        Dim strLines() As String
        Dim intCode As Integer

        Try
            If strOAccumulationTotal.Trim = "" And strOAccumulationDivergence.Trim = "" Then
                Return Finish(1, "CA3TNAAT001:  No Accumulation Output Text File was named.")
            End If
            ' File.Exists is also False for an empty path, so an unset IAllocation ends here with
            ' code 1.
            If File.Exists(strIAllocation) = False Then
                Return Finish(1, "CA3TNAAT002:  The Allocation Input Text File (" & strIAllocation & ") does not exist.")
            End If
            ' The network is read before the allocation file is parsed, so a missing NHDPlus table
            ' is reported as code 1 even when the allocation file is also malformed.
            intCode = ReadNetwork()
            If intCode <> 0 Then
                Return intCode
            End If
            strLines = File.ReadAllLines(strIAllocation)
            intCode = ReadAllocation(strLines)
            If intCode <> 0 Then
                Return intCode
            End If

            If strOAccumulationTotal.Trim <> "" Then
                WriteAccumulation(strOAccumulationTotal, strLines, AddressOf TotalUpstream)
            End If
            If strOAccumulationDivergence.Trim <> "" Then
                ' A fresh memo for this run, so the totals of one ComID are computed once and
                ' reused by every flowline downstream of it.
                Dim dicDone As New Dictionary(Of Long, clsTotal())
                WriteAccumulation(strOAccumulationDivergence, strLines, Function(lngComID) DivergenceRouted(lngComID, dicDone))
            End If
            Return Finish(0, "CA3TNAAT000:  Accumulation of " & strIAllocation & " over " & lstFlowlines.Count & " flowlines completed.")
        Catch ex As Exception
            Return Finish(2, "CA3TNAAT099:  Accumulation failed: " & ex.Message)
        End Try
    End Function

    Private Function Finish(ByVal intCode As Integer, ByVal strText As String) As Integer
        strProcessMessage = strText
        Return intCode
    End Function

    ''' <summary>
    ''' Reads the flowlines and their Divergence from PlusFlowlineVAA.dbf, and from PlusFlow.dbf
    ''' the flowlines flowing into each (FROMCOMID to TOCOMID; 0 stands for no flowline).
    ''' </summary>
    Private Function ReadNetwork() As Integer
        ' strTable always names the table currently being read, so the Catch message says which of
        ' the two failed.
        Dim strTable As String = strNHDPlusAttributePath & "\PlusFlowlineVAA.dbf"
        Dim lngFrom As Long
        Dim lngTo As Long
        Try
            Using dbfTable As New DbfReader(strTable)
                Dim intComID As Integer = FieldIndex(dbfTable, "ComID")
                Dim intDivergence As Integer = FieldIndex(dbfTable, "Divergence")
                While dbfTable.Read()
                    lngTo = CLng(dbfTable.Fields(intComID).Value)
                    lstFlowlines.Add(lngTo)
                    ' A repeated ComID keeps the last row's Divergence, but it is added to
                    ' lstFlowlines once per row.
                    dicDivergence(lngTo) = CInt(dbfTable.Fields(intDivergence).Value)
                End While
            End Using
            strTable = strNHDPlusAttributePath & "\PlusFlow.dbf"
            Using dbfTable As New DbfReader(strTable)
                Dim intFrom As Integer = FieldIndex(dbfTable, "FROMCOMID")
                Dim intTo As Integer = FieldIndex(dbfTable, "TOCOMID")
                While dbfTable.Read()
                    lngFrom = CLng(dbfTable.Fields(intFrom).Value)
                    lngTo = CLng(dbfTable.Fields(intTo).Value)
                    ' A 0 at either end means there is no flowline on that side, so the row adds
                    ' no edge.
                    If lngFrom <> 0 And lngTo <> 0 Then
                        If dicUpstream.ContainsKey(lngTo) = False Then
                            dicUpstream.Add(lngTo, New List(Of Long))
                        End If
                        ' A confluence collects one FROMCOMID per PlusFlow row.
                        dicUpstream(lngTo).Add(lngFrom)
                    End If
                End While
            End Using
        Catch ex As Exception
            Return Finish(1, "CA3TNAAT003:  The NHDPlus table " & strTable & " does not exist or cannot be read: " & ex.Message)
        End Try
        ' Sorting gives both outputs their rows in ascending ComID order.
        lstFlowlines.Sort()
        Return 0
    End Function

    Private Function FieldIndex(ByVal dbfTable As DbfReader, ByVal strName As String) As Integer
        For intField As Integer = 0 To dbfTable.Fields.Count - 1
            If String.Equals(dbfTable.Fields(intField).Name, strName, StringComparison.OrdinalIgnoreCase) Then
                Return intField
            End If
        Next
        ' The text completes ReadNetwork's message, giving "...cannot be read: it has no field
        ' ComID", for example, returned as code 1.
        Throw New InvalidDataException("it has no field " & strName)
    End Function

    ''' <summary>
    ''' Reads the allocation file: column names, then each column's letter, then one row per
    ''' catchment. Returns 3 with the line's number when a line does not fit.
    ''' </summary>
    Private Function ReadAllocation(ByVal strLines() As String) As Integer
        Dim strValues() As String
        Dim dblValues() As Double? = Nothing
        Dim dblValue As Double
        Dim lngID As Long
        If strLines.Length < 2 Then
            Return Finish(3, "CA3TNAAT004:  The Allocation Input Text File lacks its two header lines.")
        End If
        strLetters = strLines(1).Split(","c)
        ' The names line and the letters line must have the same column count, and the first
        ' letter must be ID, as in files written by clsCA3TCAAT.
        If strLines(0).Split(","c).Length <> strLetters.Length Or strLetters(0).Trim.ToUpper <> "ID" Then
            Return Finish(3, "CA3TNAAT005:  Line 2 of the Allocation Input Text File does not fit line 1: " & strLines(1))
        End If
        For intCol As Integer = 1 To strLetters.Length - 1
            strLetters(intCol) = strLetters(intCol).Trim.ToUpper
            ' The pipes let only a whole single letter match. "AS" becomes "|AS|" and an empty
            ' entry becomes "||"; neither is found, so both are rejected.
            If InStr("|A|S|X|N|V|P|", "|" & strLetters(intCol) & "|") = 0 Then
                Return Finish(3, "CA3TNAAT005:  Line 2 of the Allocation Input Text File has an unknown output letter: " & strLines(1))
            End If
        Next
        For intLine As Integer = 2 To strLines.Length - 1
            ' Blank lines are skipped, so a trailing empty line is not an error.
            If strLines(intLine).Trim.Length > 0 Then
                strValues = strLines(intLine).Split(","c)
                ' A new array is needed for each line because dicOwn keeps a reference to it.
                ' Reusing one array would give every ID the last line's values.
                ReDim dblValues(strLetters.Length - 1)
                ' The row needs exactly one field per column and an integer ID. intLine + 1 turns
                ' the zero-based index into the line number shown in the message.
                If strValues.Length <> strLetters.Length OrElse Not Long.TryParse(strValues(0).Trim, lngID) Then
                    Return Finish(3, "CA3TNAAT006:  Line " & (intLine + 1) & " of the Allocation Input Text File is malformed: " & strLines(intLine))
                End If
                For intCol As Integer = 1 To strValues.Length - 1
                    ' A blank field stays Nothing, so it later adds nothing instead of a 0.
                    If strValues(intCol).Trim.Length > 0 Then
                        If Not Double.TryParse(strValues(intCol).Trim, NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) Then
                            Return Finish(3, "CA3TNAAT006:  Line " & (intLine + 1) & " of the Allocation Input Text File is malformed: " & strLines(intLine))
                        End If
                        dblValues(intCol) = dblValue
                    End If
                Next
                ' A repeated ID keeps the values of its last row.
                dicOwn(lngID) = dblValues
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' A flowline's own catchment and every catchment upstream of it, each counted once.
    ''' </summary>
    Private Function TotalUpstream(ByVal lngComID As Long) As clsTotal()
        Dim totals() As clsTotal = NewTotals()
        ' Each flowline adds its own values once even when paths split and rejoin. For example, if
        ' A feeds both B and C and both feed D, D reaches A twice but adds it once.
        Dim setSeen As New HashSet(Of Long)
        ' An explicit stack walks upstream without recursion, so long chains of flowlines do not
        ' deepen the call stack.
        Dim stkOpen As New Stack(Of Long)
        Dim lngCurrent As Long
        setSeen.Add(lngComID)
        stkOpen.Push(lngComID)
        While stkOpen.Count > 0
            lngCurrent = stkOpen.Pop
            ' A flowline with no allocation row adds nothing, but the flowlines above it are still
            ' visited.
            AddOwn(totals, lngCurrent)
            If dicUpstream.ContainsKey(lngCurrent) Then
                For Each lngFrom As Long In dicUpstream(lngCurrent)
                    If setSeen.Add(lngFrom) Then
                        stkOpen.Push(lngFrom)
                    End If
                Next
            End If
        End While
        Return totals
    End Function

    ''' <summary>
    ''' Divergence routing: a flowline's own catchment plus what each flowline flowing into it
    ''' carries, except on a minor path (Divergence 2), which keeps only its own catchment.
    ''' </summary>
    Private Function DivergenceRouted(ByVal lngComID As Long, ByVal dicDone As Dictionary(Of Long, clsTotal())) As clsTotal()
        Dim totals() As clsTotal = Nothing
        ' A ComID already computed in this run returns its stored array, so each flowline's totals
        ' are built once however many flowlines lie below it.
        If dicDone.TryGetValue(lngComID, totals) Then
            Return totals
        End If
        totals = NewTotals()
        ' Stored before recursing upstream, so a ComID met again while its totals are still being
        ' built gets this partial array instead of another recursion.
        dicDone.Add(lngComID, totals)
        AddOwn(totals, lngComID)
        ' A minor path keeps only its own catchment. For example, if A splits into main path B and
        ' minor path C that rejoin at D, D adds B (which carries A) and C alone, so A counts once.
        If dicDivergence.ContainsKey(lngComID) AndAlso dicDivergence(lngComID) = 2 Then
            Return totals
        End If
        If dicUpstream.ContainsKey(lngComID) Then
            For Each lngFrom As Long In dicUpstream(lngComID)
                ' Recursion depth grows with the length of the upstream chain.
                Dim upstream() As clsTotal = DivergenceRouted(lngFrom, dicDone)
                For intCol As Integer = 1 To totals.Length - 1
                    Combine(totals(intCol), upstream(intCol))
                Next
            Next
        End If
        Return totals
    End Function

    Private Function NewTotals() As clsTotal()
        ' Index 0 stays Nothing because column 0 is the ID, so every loop over totals starts at 1.
        Dim totals(strLetters.Length - 1) As clsTotal
        For intCol As Integer = 1 To totals.Length - 1
            totals(intCol) = New clsTotal
        Next
        Return totals
    End Function

    ''' <summary>
    ''' Adds a catchment's own values; averages are weighted by its AREASQKM.
    ''' </summary>
    Private Sub AddOwn(ByVal totals() As clsTotal, ByVal lngComID As Long)
        Dim dblValues() As Double? = Nothing
        Dim own As clsTotal
        If dicOwn.TryGetValue(lngComID, dblValues) = False Then
            Exit Sub
        End If
        For intCol As Integer = 1 To totals.Length - 1
            If dblValues(intCol).HasValue Then
                own = New clsTotal With {.blnHasValue = True, .dblSum = dblValues(intCol).Value, .dblMax = dblValues(intCol).Value, .dblMin = dblValues(intCol).Value}
                ' Column 1 is taken as the catchment's area (AREASQKM in allocation files). When
                ' it is blank, the weight is 0 and the catchment drops out of the V and P
                ' averages.
                own.dblWeight = If(dblValues(1).HasValue, dblValues(1).Value, 0)
                ' For example, V of 10 on 2 sq km gives a weighted value of 20 and a weight of 2.
                own.dblWeighted = own.dblSum * own.dblWeight
                Combine(totals(intCol), own)
            End If
        Next
    End Sub

    Private Sub Combine(ByVal total As clsTotal, ByVal part As clsTotal)
        ' Parts without a value are skipped, so blanks neither pull the minimum to 0 nor mark the
        ' column as having a value.
        If part.blnHasValue Then
            total.blnHasValue = True
            total.dblSum += part.dblSum
            total.dblMax = Math.Max(total.dblMax, part.dblMax)
            total.dblMin = Math.Min(total.dblMin, part.dblMin)
            total.dblWeighted += part.dblWeighted
            total.dblWeight += part.dblWeight
        End If
    End Sub

    ''' <summary>
    ''' Writes the allocation file's two header lines, then one row per flowline: A, S and
    ''' AREASQKM add up, X takes the maximum, N the minimum, V and P the area-weighted average.
    ''' </summary>
    Private Sub WriteAccumulation(ByVal strFile As String, ByVal strHeader() As String, ByVal fnAccumulate As Func(Of Long, clsTotal()))
        Dim totals() As clsTotal = Nothing
        Dim strLine As String
        Dim dblValue As Double
        ' False overwrites any existing file at strFile.
        Using swOut As New StreamWriter(strFile, False)
            swOut.WriteLine(strHeader(0))
            swOut.WriteLine(strHeader(1))
            For Each lngComID As Long In lstFlowlines
                totals = fnAccumulate(lngComID)
                strLine = CStr(lngComID)
                ' Each column gets its comma even when left blank, so every row keeps the header's
                ' column count.
                For intCol As Integer = 1 To totals.Length - 1
                    strLine = strLine & ","
                    If totals(intCol).blnHasValue Then
                        ' A, S and AREASQKM add up; X and N take the extreme values.
                        Select Case strLetters(intCol)
                            Case "X"
                                dblValue = totals(intCol).dblMax
                            Case "N"
                                dblValue = totals(intCol).dblMin
                            Case "V", "P"
                                ' Area-weighted average. For V, 10 on 2 sq km and 20 on 6 sq km
                                ' give (20 + 120) / 8 = 17.5. For P, 50% of 2 and 10% of 6 give
                                ' 20%, the share of the combined area. A total weight of 0 gives
                                ' NaN, which is written as a blank.
                                dblValue = If(totals(intCol).dblWeight = 0, Double.NaN, totals(intCol).dblWeighted / totals(intCol).dblWeight)
                            Case Else
                                dblValue = totals(intCol).dblSum
                        End Select
                        If Not Double.IsNaN(dblValue) Then
                            ' Same G15 invariant format as the allocation file, so an accumulation
                            ' output can be parsed the same way.
                            strLine = strLine & dblValue.ToString("G15", CultureInfo.InvariantCulture)
                        End If
                    End If
                Next
                swOut.WriteLine(strLine)
            Next
        End Using
    End Sub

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
    Public Property IAllocation() As String
        Get
            Return strIAllocation
        End Get
        Set(value As String)
            strIAllocation = value
        End Set
    End Property
    Public Property OAccumulationTotal() As String
        Get
            Return strOAccumulationTotal
        End Get
        Set(value As String)
            strOAccumulationTotal = value
        End Set
    End Property
    Public Property OAccumulationDivergence() As String
        Get
            Return strOAccumulationDivergence
        End Get
        Set(value As String)
            strOAccumulationDivergence = value
        End Set
    End Property
    Public Property DataSource() As String
        Get
            Return strDataSource
        End Get
        Set(value As String)
            strDataSource = value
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
    Public Property SQLConnectionTimeout() As Integer
        Get
            Return intSQLConnectionTimeout
        End Get
        Set(value As Integer)
            intSQLConnectionTimeout = value
        End Set
    End Property
    Public Property SQLCommandTimeOut() As Integer
        Get
            Return intSQLCommandTimeOut
        End Get
        Set(value As Integer)
            intSQLCommandTimeOut = value
        End Set
    End Property
    Public Property SQLBulkCopyTimeout() As Integer
        Get
            Return intSQLBulkCopyTimeout
        End Get
        Set(value As Integer)
            intSQLBulkCopyTimeout = value
        End Set
    End Property
    Public Property SQLBatchSize() As Integer
        Get
            Return intSQLBatchSize
        End Get
        Set(value As Integer)
            intSQLBatchSize = value
        End Set
    End Property
    ''' <summary>
    ''' What the last CA3TNAAT call did, or why it failed.
    ''' </summary>
    Public ReadOnly Property ProcessMessage() As String
        Get
            Return strProcessMessage
        End Get
    End Property

End Class
