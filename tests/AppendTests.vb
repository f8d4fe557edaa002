Imports CA3TV2

''' <summary>
''' Append Allocations: frmBldDrainageArea with Pivotor.clsPivotor.
''' </summary>
Public Class AppendTests

    ''' <summary>
    ''' Both appended files share this header; the output repeats it once, followed by every row.
    ''' </summary>
    Private Shared ReadOnly strHeader() As String = {"FEATUREID,AREASQKM,ELEV_V,ELEV_X", "ID,A,V,X"}

    ''' <summary>
    ''' Lists the files by Enter as a user would, names the output and clicks Build.
    ''' </summary>
    Private Shared Sub Build(ByVal strTempPath As String, ByVal strOutput As String, ByVal ParamArray strFiles() As String)
        ' NewMain sets the work path given here, under which the window makes its session folder.
        Using frmAppend As New frmBldDrainageArea(NewMain(strTempPath))
            frmAppend.Show()
            For Each strFile As String In strFiles
                frmAppend.txtAllocationFile.Text = strFile
                ' Enter (character 13) in the text box adds that file to the list, one file per
                ' key press, as typing would.
                Raise(frmAppend, "txtAllocationFile_KeyPress", New KeyPressEventArgs(Chr(13)))
            Next
            frmAppend.txtAppendedAllocationFile.Text = strOutput
            frmAppend.btnBldDrainageArea.PerformClick()
            frmAppend.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AppendJoinsTheRowsOfBothFiles()
        Using ws As New Workspace, boxes As New Boxes
            ' Row 102 has an empty X; the appended file keeps its trailing comma as it stands.
            Dim strFirst As String = ws.Write("first.txt", strHeader.Concat({"101,0.0036,212.5,230", "102,0.0018,200,"}).ToArray)
            Dim strSecond As String = ws.Write("second.txt", strHeader.Concat({"201,0.0009,150,151"}).ToArray)
            Build(ws.strFolder, ws.Combine("appended.txt"), strFirst, strSecond)
            Assert.Equal(strHeader.Concat({"101,0.0036,212.5,230", "102,0.0018,200,", "201,0.0009,150,151"}), File.ReadAllLines(ws.Combine("appended.txt")))
            Assert.True(boxes.Showed("Append Allocations completed successfully!"))
            Assert.Contains("Append Allocations completed successfully!", Workspace.ActiveLog)
        End Using
    End Sub

    <Fact>
    Public Sub FilesOfDifferentFormatsAreRefused()
        Using ws As New Workspace, boxes As New Boxes
            Dim strFirst As String = ws.Write("first.txt", strHeader.Concat({"101,0.0036,212.5,230"}).ToArray)
            ' Two fields against the first file's four make the formats differ, so FRMAP015 stops
            ' the build before any output.
            Dim strSecond As String = ws.Write("second.txt", "FEATUREID,AREASQKM", "ID,A", "201,0.0009")
            Build(ws.strFolder, ws.Combine("appended.txt"), strFirst, strSecond)
            Assert.True(boxes.Showed("FRMAP015"))
            Assert.False(File.Exists(ws.Combine("appended.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AWorkPathThatCannotHoldTheSessionFolderIsReported()
        Using ws As New Workspace, boxes As New Boxes
            Dim strFirst As String = ws.Write("first.txt", strHeader.Concat({"101,0.0036,212.5,230"}).ToArray)
            Dim strSecond As String = ws.Write("second.txt", strHeader.Concat({"201,0.0009,150,151"}).ToArray)
            ' A file given as the work path can hold no folder, which is reported with FRMAP012.
            Build(ws.Write("notafolder.txt", "x"), ws.Combine("appended.txt"), strFirst, strSecond)
            Assert.True(boxes.Showed("FRMAP012"))
            Assert.False(File.Exists(ws.Combine("appended.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub PivotorCodesFollowTheirCauses()
        Using ws As New Workspace
            Dim strSkeleton As String = ws.Write("skel.txt", "FEATUREID,FIELDNAME,VALUE")
            Dim strHeaderFile As String = ws.Write("header.txt", strHeader)
            Dim strRows As String = ws.Write("rows.txt", "FEATUREID,FIELDNAME,VALUE", "7,ELEV_V,1", "7,ELEV_V,2", "", "8,ELEV_X,3")
            ' Unpivot returns 20 when its pivoted input is missing, and 80 when the skeleton file
            ' is missing.
            Dim objPivotor As New Pivotor.clsPivotor With {.PivotedFileName = ws.Combine("none.txt"), .OUnPivotedFileName = strSkeleton}
            Assert.Equal(20, objPivotor.Unpivot)
            objPivotor.PivotedFileName = strHeaderFile
            objPivotor.OUnPivotedFileName = ws.Combine("noskeleton.txt")
            Assert.Equal(80, objPivotor.Unpivot)

            ' A header file of only one line gives 40 from Pivot.
            objPivotor = New Pivotor.clsPivotor With {.IUnPivotedFileName = strRows, .IPivotedHeader = ws.Write("short.txt", strHeader(0)), .PivotedFileName = ws.Combine("out.txt")}
            Assert.Equal(40, objPivotor.Pivot)
            objPivotor.IPivotedHeader = strHeaderFile
            objPivotor.IUnPivotedFileName = ws.Combine("none.txt")
            Assert.Equal(20, objPivotor.Pivot)
            ' SLOPE_V is not a column of the header, which gives 60.
            objPivotor.IUnPivotedFileName = ws.Write("bad.txt", "FEATUREID,FIELDNAME,VALUE", "7,SLOPE_V,1")
            Assert.Equal(60, objPivotor.Pivot)
            objPivotor.IUnPivotedFileName = strRows
            ' An output in a missing folder gives 80. Pivot returns 0 only once every input exists
            ' and the output folder is there.
            objPivotor.PivotedFileName = ws.Combine("nofolder", "out.txt")
            Assert.Equal(80, objPivotor.Pivot)
            objPivotor.PivotedFileName = ws.Combine("out.txt")
            Assert.Equal(0, objPivotor.Pivot)
            ' The blank line is skipped and AREASQKM stays empty. FEATUREID 7's repeated ELEV_V
            ' shows 1, not 2.
            Assert.Equal(strHeader.Concat({"7,,1,", "8,,,3"}), File.ReadAllLines(ws.Combine("out.txt")))
        End Using
    End Sub

End Class
