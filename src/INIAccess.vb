Imports System.IO

''' <summary>
''' Reads and writes settings files laid out as Windows profile files: "[section]" lines, each
''' followed by its "key=value" lines. Section and key names match without regard to case.
''' </summary>
Public Module INIAccess

    ''' <summary>
    ''' Returns the value of key in section, trimmed, or strDefault when the file, the section or
    ''' the key is missing.
    ''' </summary>
    Public Function INIRead(ByVal strFileName As String, ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String) As String
        Dim strLines() As String
        Dim intLine As Integer

        If File.Exists(strFileName) = False Then
            Return strDefault
        End If
        strLines = File.ReadAllLines(strFileName)
        intLine = FindKey(strLines, strSection, strKey)
        If intLine < 0 Then
            Return strDefault
        End If
        Return Mid(strLines(intLine), InStr(strLines(intLine), "=") + 1).Trim
    End Function

    ''' <summary>
    ''' Sets key in section to strValue. The key's line is replaced where it stands; a missing key
    ''' is added at the end of its section, and a missing section (or file) at the end of the file.
    ''' Every other line is left as it was.
    ''' </summary>
    Public Sub INIWrite(ByVal strFileName As String, ByVal strSection As String, ByVal strKey As String, ByVal strValue As String)
        Dim lstLines As New List(Of String)
        Dim intLine As Integer
        Dim intSectionEnd As Integer
        Dim strLine As String = strKey & "=" & strValue

        If File.Exists(strFileName) Then
            lstLines.AddRange(File.ReadAllLines(strFileName))
        End If
        intLine = FindKey(lstLines.ToArray, strSection, strKey)
        If intLine >= 0 Then
            lstLines(intLine) = strLine
        Else
            intSectionEnd = FindSectionEnd(lstLines.ToArray, strSection)
            If intSectionEnd < 0 Then
                lstLines.Add("[" & strSection & "]")
                lstLines.Add(strLine)
            Else
                lstLines.Insert(intSectionEnd, strLine)
            End If
        End If
        File.WriteAllLines(strFileName, lstLines)
    End Sub

    ''' <summary>
    ''' Returns the name of a "[section]" line, or Nothing for any other line.
    ''' </summary>
    Private Function SectionName(ByVal strLine As String) As String
        Dim strTrimmed As String = strLine.Trim
        If strTrimmed.StartsWith("[") And strTrimmed.EndsWith("]") Then
            Return strTrimmed.Substring(1, strTrimmed.Length - 2).Trim
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the index of key's line within section, or -1.
    ''' </summary>
    Private Function FindKey(ByVal strLines() As String, ByVal strSection As String, ByVal strKey As String) As Integer
        Dim blnInSection As Boolean = False
        Dim strName As String
        For intLine As Integer = 0 To strLines.Length - 1
            strName = SectionName(strLines(intLine))
            If strName IsNot Nothing Then
                blnInSection = String.Equals(strName, strSection.Trim, StringComparison.OrdinalIgnoreCase)
            ElseIf blnInSection And InStr(strLines(intLine), "=") > 0 Then
                If String.Equals(Left(strLines(intLine), InStr(strLines(intLine), "=") - 1).Trim, strKey.Trim, StringComparison.OrdinalIgnoreCase) Then
                    Return intLine
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the index just past the last non-blank line of section, or -1 when the file has no
    ''' such section.
    ''' </summary>
    Private Function FindSectionEnd(ByVal strLines() As String, ByVal strSection As String) As Integer
        Dim intEnd As Integer = -1
        Dim strName As String
        For intLine As Integer = 0 To strLines.Length - 1
            strName = SectionName(strLines(intLine))
            If strName IsNot Nothing Then
                If intEnd >= 0 Then
                    Return intEnd
                End If
                If String.Equals(strName, strSection.Trim, StringComparison.OrdinalIgnoreCase) Then
                    intEnd = intLine + 1
                End If
            ElseIf intEnd >= 0 And strLines(intLine).Trim.Length > 0 Then
                intEnd = intLine + 1
            End If
        Next
        Return intEnd
    End Function

End Module
