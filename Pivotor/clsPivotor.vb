Imports System.IO

''' <summary>
''' Turns allocation files into rows of (FEATUREID, FIELDNAME, VALUE) and back, so that several
''' allocation files can be appended into one. Return codes: 0 done; 20 the input file is missing
''' or unreadable; 40 the pivot header is missing or lacks two lines; 60 a row names a column the
''' header lacks; 80 the output file is missing or cannot be written.
''' </summary>
Public Class clsPivotor

    Private strIUnPivotedFileName As String = ""
    Private strOUnPivotedFileName As String = ""
    Private strPivotedFileName As String = ""
    Private strIPivotedHeader As String = ""
    Private strSessionID As String = ""

    ''' <summary>
    ''' Appends to OUnPivotedFileName (already a copy of the skeleton) one line
    ''' "FEATUREID,column name,value" for each row of PivotedFileName and each column after
    ''' FEATUREID. The file's two header lines give no rows.
    ''' </summary>
    Public Function Unpivot() As Integer
        Dim strLines() As String
        Dim strNames() As String
        Dim strValues() As String

        Try
            strLines = File.ReadAllLines(strPivotedFileName)
        Catch ex As Exception
            Return 20
        End Try
        If strLines.Length < 2 Then
            Return 20
        End If
        If File.Exists(strOUnPivotedFileName) = False Then
            Return 80
        End If

        strNames = strLines(0).Split(","c)
        Try
            Using swOut As StreamWriter = File.AppendText(strOUnPivotedFileName)
                For intLine As Integer = 2 To strLines.Length - 1
                    If strLines(intLine).Trim.Length > 0 Then
                        strValues = strLines(intLine).Split(","c)
                        For intCol As Integer = 1 To strNames.Length - 1
                            swOut.WriteLine(strValues(0) & "," & strNames(intCol) & "," & If(intCol < strValues.Length, strValues(intCol), ""))
                        Next
                    End If
                Next
            End Using
        Catch ex As Exception
            Return 80
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Writes PivotedFileName: the two lines of IPivotedHeader, then one row for each FEATUREID of
    ''' IUnPivotedFileName in first-seen order, its values in the header's column order. The first
    ''' line of IUnPivotedFileName and blank lines are skipped; a second value for the same
    ''' FEATUREID and column is ignored.
    ''' </summary>
    Public Function Pivot() As Integer
        Dim strHeader() As String
        Dim strLines() As String
        Dim strNames() As String
        Dim dicColumns As New Dictionary(Of String, Integer)
        Dim dicRows As New Dictionary(Of String, String())
        Dim lstOrder As New List(Of String)
        Dim strParts() As String
        Dim strRow() As String

        Try
            strHeader = File.ReadAllLines(strIPivotedHeader)
        Catch ex As Exception
            Return 40
        End Try
        If strHeader.Length < 2 Then
            Return 40
        End If
        Try
            strLines = File.ReadAllLines(strIUnPivotedFileName)
        Catch ex As Exception
            Return 20
        End Try

        strNames = strHeader(0).Split(","c)
        For intCol As Integer = 1 To strNames.Length - 1
            dicColumns(strNames(intCol)) = intCol
        Next

        For intLine As Integer = 1 To strLines.Length - 1
            If strLines(intLine).Trim.Length > 0 Then
                strParts = strLines(intLine).Split(New Char() {","c}, 3)
                If strParts.Length < 3 Then
                    Return 20
                End If
                If dicColumns.ContainsKey(strParts(1)) = False Then
                    Return 60
                End If
                If dicRows.ContainsKey(strParts(0)) = False Then
                    ReDim strRow(strNames.Length - 1)
                    strRow(0) = strParts(0)
                    dicRows.Add(strParts(0), strRow)
                    lstOrder.Add(strParts(0))
                End If
                strRow = dicRows(strParts(0))
                If strRow(dicColumns(strParts(1))) Is Nothing Then
                    strRow(dicColumns(strParts(1))) = strParts(2)
                End If
            End If
        Next

        Try
            Using swOut As New StreamWriter(strPivotedFileName, False)
                swOut.WriteLine(strHeader(0))
                swOut.WriteLine(strHeader(1))
                For Each strID As String In lstOrder
                    swOut.WriteLine(String.Join(",", dicRows(strID)))
                Next
            End Using
        Catch ex As Exception
            Return 80
        End Try
        Return 0
    End Function

    Public Property IUnPivotedFileName() As String
        Get
            Return strIUnPivotedFileName
        End Get
        Set(value As String)
            strIUnPivotedFileName = value
        End Set
    End Property
    Public Property OUnPivotedFileName() As String
        Get
            Return strOUnPivotedFileName
        End Get
        Set(value As String)
            strOUnPivotedFileName = value
        End Set
    End Property
    Public Property PivotedFileName() As String
        Get
            Return strPivotedFileName
        End Get
        Set(value As String)
            strPivotedFileName = value
        End Set
    End Property
    Public Property IPivotedHeader() As String
        Get
            Return strIPivotedHeader
        End Get
        Set(value As String)
            strIPivotedHeader = value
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

End Class
