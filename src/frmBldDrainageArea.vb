' Collects two or more allocation files, checks their paths and headers, and merges them into one
' appended allocation file written through Pivotor.clsPivotor. Each listed file is unpivoted into
' a per-session temporary folder, and the unpivoted rows are concatenated into one text file. That
' combined file is then pivoted back into the chosen output, using the two header lines saved from
' the first input. The shared settings (allocation and output paths, temporary work path, session
' ID and application path) live on the calling frmMain, and this form reads and writes them there.
' Validating handlers check the path boxes on focus loss, and btnExit turns those checks off
' before closing.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB

Public Class frmBldDrainageArea

    ''' <summary>
    ''' The main form that opened this one; every path setting this form uses is read from or stored
    ''' on it, so its properties are the state shared between the two forms.
    ''' </summary>
    Private cf_frmMain As frmMain

    ''' <summary>
    ''' Holds the list entry last selected in lstbxAllocationFile; btnDelete_Click removes that
    ''' value, not the current selection index.
    ''' </summary>
    Private strItemToDelete As String

    ''' <summary>
    ''' Gates all three Validating handlers; Load sets it True and btnExit sets it False so that
    ''' closing the form does not trigger validation prompts.
    ''' </summary>
    Private blnValidateFile As Boolean
    Private blnExitSub As Boolean = False
    Private blnAllowIgnore As Boolean = True


    ''' <summary>
    ''' Keeps the caller so later handlers can push validated paths back to it.
    ''' </summary>
    Public Sub New(ByVal newCallingForm As frmMain)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        cf_frmMain = newCallingForm

    End Sub

    ''' <summary>
    ''' Tooltip timings are in milliseconds: shown after 1 s, hidden after 5 s, and 0.5 s between
    ''' tips when moving from one control to another.
    ''' </summary>
    Private Sub frmBldDrainageArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim toolTip1 As New ToolTip()

        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        toolTip1.ShowAlways = True

        toolTip1.SetToolTip(Me.txtAllocationFile, "Enter the path\filename of an Allocation File to add to the Allocation File List.")

        toolTip1.SetToolTip(Me.btnAllocationFileBrowse, "Browse to the path\filename of an Allocation File to add to the Allocation File List.")

        toolTip1.SetToolTip(Me.lstbxAllocationFile, "List of Allocation Files to be appended.")

        toolTip1.SetToolTip(Me.btnDelete, "Deletes highlighted file from the Allocation File List.")

        toolTip1.SetToolTip(Me.txtAppendedAllocationFile, "Enter the path\filename for the Appended Allocation output File.")

        toolTip1.SetToolTip(Me.btnAppendedAllocationFileBrowse, "Browse to the path\filename for the Appended Allocation output File")

        ' Clears the main form's allocation and accumulation settings, so a browse started right
        ' after opening begins in the application startup folder.
        cf_frmMain.AllocationFile = ""
        txtAllocationFile.Text = ""

        cf_frmMain.AccumulationFileTotal = ""
        cf_frmMain.AccumulationFileDivergence = ""

        txtAppendedAllocationFile.Text = ""

        ' The temporary work path is the only setting carried in from the main form; the output
        ' box starts empty.
        txtTempWorkPathBldDA.Text = cf_frmMain.TempWorkAreaPath

        blnValidateFile = True

        ' These labels on the main form stay disabled while this form is open; FormClosing turns
        ' them back on.
        cf_frmMain.lblAllocate.Enabled = False
        cf_frmMain.lblAppend.Enabled = False
        cf_frmMain.lblAccumulate.Enabled = False

    End Sub

    ''' <summary>
    ''' Enter adds the typed path to the list only if the file exists and the path has no spaces; on
    ''' any failure only a message is shown and the key is not marked handled.
    ''' </summary>
    Private Sub txtAllocationFile_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAllocationFile.KeyPress

        If e.KeyChar = Chr(13) Then

            If My.Computer.FileSystem.FileExists(txtAllocationFile.Text) = False Then
                MsgBox("FRMAP005:  The Allocation File (" & txtAllocationFile.Text & ") does not exist.")
            Else
                If InStr(txtAllocationFile.Text, " ") > 0 Then
                    MsgBox("FRMAP004: The path\filename of your Allocation File contains at least one space. Please rename it so there are no spaces.")
                Else
                    ' A path added twice is listed twice; nothing here checks the list for
                    ' duplicates.
                    cf_frmMain.AllocationFile = txtAllocationFile.Text
                    lstbxAllocationFile.Items.Add(txtAllocationFile.Text)
                    btnDelete.Enabled = True
                    e.Handled = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on focus loss. It checks the path but never adds it to the list, so only Enter and
    ''' Browse grow the list.
    ''' </summary>
    Private Sub txtAllocationFile_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAllocationFile.Validating

        Dim errorMsg As String

        ' Skipped after btnExit has cleared blnValidateFile, so leaving the form never shows this
        ' prompt.
        If blnValidateFile = True Then

            '//  Validate Allocation File Name
            errorMsg = ""

            ' A blank box skips the existence test and passes, which then stores an empty
            ' AllocationFile on the main form.
            If txtAllocationFile.Text.Trim.Length > 0 Then
                If My.Computer.FileSystem.FileExists(txtAllocationFile.Text) = False Then
                    errorMsg = "FRMAP005:  The Allocation File (" & txtAllocationFile.Text & ") does not exist."
                End If
            End If

            ' Tested after the existence check and overwrites its message, so a missing path that
            ' also contains a space reports FRMAP004.
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                errorMsg = "FRMAP004:  The path\filename of your Allocation File contains at least one space. Please rename it so there are no spaces."
            End If

            If errorMsg = "" Then
                cf_frmMain.AllocationFile = txtAllocationFile.Text
            Else
                ' Cancel keeps focus in the box; answering Yes below resets it so the user can
                ' move on with the bad value left unsaved on the main form.
                e.Cancel = True
                txtAllocationFile.Select(0, txtAllocationFile.Text.Length)
                ErrorProvider1.SetError(txtAllocationFile, errorMsg)

                Dim result As Integer = MessageBox.Show(errorMsg & vbCrLf & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                If result = DialogResult.Yes Then
                    result = Nothing

                    ErrorProvider1.Clear()

                    e.Cancel = False
                End If
                result = Nothing
            End If

            errorMsg = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Fires only when validation did not cancel, so any error icon left on the box is cleared
    ''' here.
    ''' </summary>
    Private Sub txtAllocationFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllocationFile.Validated
        'if cancel reset the error to empty 
        ErrorProvider1.SetError(txtAllocationFile, "")
    End Sub

    ''' <summary>
    ''' Opens in the folder of the last accepted allocation file, otherwise in the application
    ''' startup folder.
    ''' </summary>
    Private Sub btnAllocationFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllocationFileBrowse.Click

        If cf_frmMain.AllocationFile <> "" Then
            OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(cf_frmMain.AllocationFile)
            OpenFileDialog1.FileName = Path.GetFileName(cf_frmMain.AllocationFile)
        Else
            OpenFileDialog1.InitialDirectory = Application.StartupPath
        End If

        OpenFileDialog1.Filter = "All Files|*.*"
        OpenFileDialog1.Title = "Please select an Allocation File to add to the Allocation File List."

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The chosen name is shown even when it is then rejected for containing a space, but
            ' only an accepted name is listed and stored.
            txtAllocationFile.Text = OpenFileDialog1.FileName
            If InStr(OpenFileDialog1.FileName, " ") > 0 Then
                MsgBox("FRMAP004:  The path\filename of your Allocation File contains at least one space. Please rename it so there are no spaces.")
            Else
                cf_frmMain.AllocationFile = OpenFileDialog1.FileName
                lstbxAllocationFile.Items.Add(OpenFileDialog1.FileName)
                btnDelete.Enabled = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' SelectedItem is Nothing when the selection is cleared, so the stored value follows that too.
    ''' </summary>
    Private Sub lstbxAllocationFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstbxAllocationFile.SelectedIndexChanged

        strItemToDelete = lstbxAllocationFile.SelectedItem

    End Sub

    ''' <summary>
    ''' Delete is turned off once the list is empty; adding a file through Enter or Browse turns it
    ''' back on.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        lstbxAllocationFile.Items.Remove(strItemToDelete)

        If lstbxAllocationFile.Items.Count = 0 Then
            btnDelete.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Enter stores the output path only when it has no spaces; the folder is not checked here,
    ''' only in Validating and in the build.
    ''' </summary>
    Private Sub txtAppendedAllocationFile_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAppendedAllocationFile.KeyPress

        If e.KeyChar = Chr(13) Then

            If InStr(txtAppendedAllocationFile.Text, " ") > 0 Then
                MsgBox("FRMAP008:  The path\filename of your Appended Allocation File contains at least one space. Please rename it so there are no spaces.")
            Else
                cf_frmMain.AppendedAllocationFile = txtAppendedAllocationFile.Text
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' The space check comes first, and the folder check runs only when there is no space, so at
    ''' most one message is built.
    ''' </summary>
    Private Sub txtAppendedAllocationFile_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAppendedAllocationFile.Validating

        Dim errorMsg As String

        If blnValidateFile = True Then

            '//  Validate Appended Allocation File Name
            errorMsg = ""

            If InStr(txtAppendedAllocationFile.Text, " ") > 0 Then
                errorMsg = "FRMAP008:  The path\filename of your Appended Allocation File contains at least one space. Please rename it so there are no spaces."
            Else
                If txtAppendedAllocationFile.Text.Trim.Length > 0 Then
                    ' The folder is the text before the last separator, for example
                    ' "C:\out\app.txt" has its last "\" at position 7, so Mid takes the first 6
                    ' characters, "C:\out".
                    If My.Computer.FileSystem.DirectoryExists(Mid(txtAppendedAllocationFile.Text, 1, InStrRev(txtAppendedAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1)) = False Then
                        errorMsg = "FRMAP007:  The Appended Allocation File folder (" & Mid(txtAppendedAllocationFile.Text, 1, InStrRev(txtAppendedAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") does not exist."
                    End If
                End If
            End If

            ' The path is stored on the main form only when it passed, unless the user later
            ' confirms it through Enter or Browse.
            If errorMsg = "" Then
                cf_frmMain.AppendedAllocationFile = txtAppendedAllocationFile.Text
            Else
                e.Cancel = True
                txtAppendedAllocationFile.Select(0, txtAppendedAllocationFile.Text.Length)
                ErrorProvider1.SetError(txtAppendedAllocationFile, errorMsg)

                Dim result As Integer = MessageBox.Show(errorMsg & vbCrLf & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                If result = DialogResult.Yes Then
                    result = Nothing

                    ErrorProvider1.Clear()

                    e.Cancel = False
                End If
                result = Nothing
            End If

            errorMsg = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Reached only when Validating did not cancel, so the box's error icon is removed.
    ''' </summary>
    Private Sub txtAppendedAllocationFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAppendedAllocationFile.Validated
        'Clear the ErrorProvider1 icons when the Cancel button is not clicked
        ErrorProvider1.SetError(txtAppendedAllocationFile, "")
    End Sub

    ''' <summary>
    ''' A save dialog is used because the output file need not exist yet; it starts in the last
    ''' output's folder, or the startup folder if none is set.
    ''' </summary>
    Private Sub btnAppendedAllocationFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppendedAllocationFileBrowse.Click

        If cf_frmMain.AppendedAllocationFile <> "" Then
            sfdlgAppendedAllocationFile.InitialDirectory = Path.GetDirectoryName(cf_frmMain.AppendedAllocationFile)
            sfdlgAppendedAllocationFile.FileName = Path.GetFileName(cf_frmMain.AppendedAllocationFile)
        Else
            sfdlgAppendedAllocationFile.InitialDirectory = Application.StartupPath
        End If

        sfdlgAppendedAllocationFile.Filter = "All Files|*.*"
        sfdlgAppendedAllocationFile.Title = "Please select an Appended Allocation File in which to save the output"

        If sfdlgAppendedAllocationFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtAppendedAllocationFile.Text = sfdlgAppendedAllocationFile.FileName
            If InStr(sfdlgAppendedAllocationFile.FileName, " ") > 0 Then
                MsgBox("FRMAP008:  The path\filename of your Appended Allocation File contains at least one space. Please rename it so there are no spaces.")
            Else
                cf_frmMain.AppendedAllocationFile = sfdlgAppendedAllocationFile.FileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the appended file: validate inputs, unpivot each listed file into a session folder,
    ''' concatenate the rows, pivot the result into the output, then log and clean up at
    ''' ExitWithError.
    ''' </summary>
    Private Sub btnBldDrainageArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBldDrainageArea.Click

        Dim z As Integer
        Dim i As Integer
        Dim SRIn As StreamReader
        Dim SRUnpivotIn As StreamReader
        Dim SWAppendedUnpivotFile As StreamWriter
        Dim SWOutHeader As StreamWriter
        Dim SWOut As StreamWriter

        ' Appending needs at least two inputs; a list holding one file stops here with FRMAP009.
        If lstbxAllocationFile.Items.Count < 2 Then
            MsgBox("FRMAP009:  There must be at least two files in the Allocation File list.")
            Exit Sub
        End If

        ' Each listed file is checked again because it may have been moved or deleted after being
        ' added.
        For z = 0 To lstbxAllocationFile.Items.Count - 1
            If My.Computer.FileSystem.FileExists(lstbxAllocationFile.Items.Item(z)) = False Then
                MsgBox("FRMAP005:  The Allocation File:" & lstbxAllocationFile.Items.Item(z) & " does not exist.")
                z = 0
                Exit Sub
            End If
        Next
        z = 0

        ' Uses the box text rather than the main form's value so the build writes to the path the
        ' user sees.
        If txtAppendedAllocationFile.Text.Trim.Length = 0 Then
            MsgBox("FRMAP010:  The name of the Appended Allocation File must not be blank.")
            Exit Sub
        End If

        ' The output folder is taken as the text before the last directory separator.
        If My.Computer.FileSystem.DirectoryExists(Mid(txtAppendedAllocationFile.Text, 1, InStrRev(txtAppendedAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1)) = False Then
            MsgBox("FRMAP007:  The Appended Allocation File folder (" & Mid(txtAppendedAllocationFile.Text, 1, InStrRev(txtAppendedAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") does not exist.")
            Exit Sub
        End If

        ' An existing output is kept only if the user answers Cancel; OK goes on and the file is
        ' replaced by the pivot step.
        If My.Computer.FileSystem.FileExists(txtAppendedAllocationFile.Text) = True Then
            Dim result As Integer = MessageBox.Show("FRMAP011:  The Appended Allocation File (" & txtAppendedAllocationFile.Text & " already exists. Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If result = DialogResult.Cancel Then
                result = Nothing
                Exit Sub 'End the Sub
            Else
                result = Nothing
            End If
        End If

        ' From here on, the output path on the main form is the one the Pivot step writes to.
        cf_frmMain.AppendedAllocationFile = txtAppendedAllocationFile.Text

        ' The button stays disabled until the end of ExitWithError, so a second run cannot start
        ' while one is in progress.
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        btnBldDrainageArea.Enabled = False
        lblProcessing.Text = "Processing Allocation Files, Please Wait..."
        lblProcessing.Visible = True
        Me.Refresh()


        '    Application Code              Description
        '        0       Normal termination Procedure completed normally.
        '        20-39       Primary                 Fatal - Primary file doesn’t exist or cannot access file.
        '        40-59       Pivot Table             Fatal - Pivot Table file doesn’t exist or cannot access file.
        '        60-79       Xref Table              Fatal - Cross-reference table does not exist or missing columns.
        '        80-99       Output file             File exists and not set to overwrite, first pass files can’t be overwritten (these come from cross-referencing), cannot create file (open error), cannot append to file (is it write protected?) or disk full.


        cf_frmMain.SessionID = Format(Now(), "yyyyMMddhhmmssff")

        ' rc holds this form's own return code and appears only in sMessage; errCode holds what
        ' the Pivotor methods return.
        Dim sMessage As String = ""
        Dim rc As Integer = 0
        Dim objPivotor As New Pivotor.clsPivotor
        Dim errCode As Integer = 0
        Dim ounpivotedfilename As String = ""
        Dim sTempSessionFolder As String = ""
        Dim ipivotedfilename As String = ""
        Dim strLine As String = ""
        Dim sAllocationFileHeader1 As String = ""
        Dim sTempAllocationFileHeader As String = ""
        Dim sUnPivotSkelPath As String = ""
        Dim sTempAllocationFileUNPIVOT As String = ""
        Dim SWFso As Object
        SWFso = CreateObject("scripting.filesystemobject")
        ' Each run works in its own folder named after the 16-digit SessionID under the temporary
        ' work path, and ExitWithError deletes that folder.
        sTempSessionFolder = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID
        Try
            My.Computer.FileSystem.CreateDirectory(sTempSessionFolder)
        Catch ex As Exception
            rc = 91
            sMessage = "FRMAP012:  Fatal Error. Unable to create working directory.  Return code = " & CStr(rc)
            GoTo ExitWithError
        End Try

        ' All unpivoted rows from every input are appended to this one file, which later becomes
        ' the Pivot input.
        sTempAllocationFileUNPIVOT = sTempSessionFolder & "\AppendedUnpivot.txt"
        ' The skeleton file must sit in the application folder; each input gets a fresh copy of it
        ' as the target for its Unpivot.
        sUnPivotSkelPath = cf_frmMain.ApplicationPath & "\unpivotskel.txt"
        Try
        Catch ex As Exception
            rc = 92
            sMessage = "FRMAP013:  Fatal Error. File Unpivotskel.txt is not contained in the application path.  Return code = " & CStr(rc)
            GoTo ExitWithError
        End Try


        ' AppendText creates the file if needed; the session folder is new, so the file starts
        ' empty.
        SWAppendedUnpivotFile = IO.File.AppendText(sTempAllocationFileUNPIVOT)

        ' Items are processed in list order, so the first listed file supplies the header and the
        ' leading rows of the output.
        For i = 0 To lstbxAllocationFile.Items.Count - 1

            ' Str puts a leading space before non-negative numbers, so Trim is needed; item 0
            ' gives "unpivot0.txt", item 1 "unpivot1.txt".
            ounpivotedfilename = sTempSessionFolder & "\unpivot" & Trim(Str(i)) & ".txt"

            Try
                ' Overwrite is True, so the skeleton copy replaces any earlier file of the same
                ' name.
                My.Computer.FileSystem.CopyFile(sUnPivotSkelPath, ounpivotedfilename, True)
            Catch ex As Exception
                rc = 93
                sMessage = "FRMAP014:  Fatal Error. Unable to copy unpivotskel to temporary working area.  Return code = " & CStr(rc)
                SWAppendedUnpivotFile.Close()
                SWAppendedUnpivotFile = Nothing
                GoTo ExitWithError
            End Try

            ipivotedfilename = lstbxAllocationFile.Items.Item(i)
            SRIn = New StreamReader(ipivotedfilename)
            ' Only the first file has its first two lines saved to pivotheader.txt; each later
            ' file has just its first line compared against the first file's first line.
            If Trim(sAllocationFileHeader1).Length = 0 Then
                Dim sAllocationFileHeader2 As String = ""
                sAllocationFileHeader1 = SRIn.ReadLine()
                sAllocationFileHeader2 = SRIn.ReadLine()

                sTempAllocationFileHeader = sTempSessionFolder & "\pivotheader.txt"
                SWOutHeader = New StreamWriter(sTempAllocationFileHeader)
                SWOutHeader.WriteLine(sAllocationFileHeader1)
                SWOutHeader.WriteLine(sAllocationFileHeader2)
                SWOutHeader.Close()
                sAllocationFileHeader2 = Nothing
                SWOutHeader = Nothing
            Else
                ' A header mismatch stops the run with rc 1 before that file is unpivoted; the
                ' streams are closed first so the session folder can be deleted.
                If SRIn.ReadLine() <> sAllocationFileHeader1 Then
                    rc = 1
                    sMessage = "FRMAP015:  Not all Allocation files have the same format.  Append can not be performed."
                    SRIn.Close()
                    SRIn = Nothing
                    SWAppendedUnpivotFile.Close()
                    SWAppendedUnpivotFile = Nothing
                    GoTo ExitWithError
                End If
            End If
            SRIn.Close()
            SRIn = Nothing

            ' Unpivot is run with PivotedFileName set to the input and OUnPivotedFileName set to
            ' the skeleton copy, with the unpivoted input and header names left blank.
            objPivotor.IUnPivotedFileName = ""
            objPivotor.OUnPivotedFileName = ounpivotedfilename
            objPivotor.PivotedFileName = lstbxAllocationFile.Items.Item(i)
            objPivotor.IPivotedHeader = ""
            objPivotor.SessionID = cf_frmMain.SessionID
            errCode = objPivotor.Unpivot

            ' Any positive code is fatal; the appended file is closed first so cleanup can remove
            ' the folder.
            If errCode > 0 Then
                sMessage = "FRMAP016:  Fatal Error. Pivotor/Unpivot failed with return code = " & CStr(errCode)
                rc = 94
                SWAppendedUnpivotFile.Close()
                SWAppendedUnpivotFile = Nothing
                GoTo ExitWithError
            End If

            SRUnpivotIn = New StreamReader(ounpivotedfilename)
            ' For every file after the first, one line is read and discarded so the combined file
            ' keeps only the first file's header row.
            If i > 0 Then
                strLine = SRUnpivotIn.ReadLine()
                'append headerless file to list
            End If
            ' The loop reads before testing Peek, so a file with nothing left to read still adds
            ' one blank line.
            Do
                strLine = SRUnpivotIn.ReadLine()
                SWAppendedUnpivotFile.WriteLine(strLine)
            Loop Until SRUnpivotIn.Peek() = -1
            SRUnpivotIn.Close()
            SRUnpivotIn = Nothing

        Next i
        ' Must be closed and flushed before Pivot reads the combined file.
        SWAppendedUnpivotFile.Close()
        SWAppendedUnpivotFile = Nothing

        ' For Pivot the roles reverse: the combined unpivoted file and the saved header are the
        ' inputs, and the appended allocation file is the output.
        objPivotor.IUnPivotedFileName = sTempAllocationFileUNPIVOT
        objPivotor.OUnPivotedFileName = ""
        objPivotor.PivotedFileName = cf_frmMain.AppendedAllocationFile
        objPivotor.SessionID = cf_frmMain.SessionID
        objPivotor.IPivotedHeader = sTempAllocationFileHeader

        errCode = objPivotor.Pivot

        If errCode > 0 Then
            sMessage = "FRMAP017:  Fatal Error. Pivotor/Pivot failed with return code = " & CStr(errCode)
            rc = 95
        Else
            ' A zero return code alone is not taken as success; the output file must also exist.
            If My.Computer.FileSystem.FileExists(cf_frmMain.AppendedAllocationFile) = False Then
                rc = 96
                sMessage = "FRMAP018:  Fatal Error. Appended Allocation File was not created. Return code = " & CStr(rc)
            Else
                sMessage = "Append Allocations completed successfully!"
            End If
        End If

' Reached both on success and on every fatal error, so logging, cleanup and UI restore always run.
ExitWithError:

        ' Every outcome message, including success, is appended to Active.Log in the application
        ' folder.
        SWOut = File.AppendText(cf_frmMain.ApplicationPath & "\Active.Log")
        Using SWOut
            cf_frmMain.LogEvent(sMessage, SWOut, True)
            SWOut.Close()
        End Using

        ' The whole session folder, with its skeleton copies, combined file and header file, is
        ' removed whatever the outcome.
        If System.IO.Directory.Exists(sTempSessionFolder) Then
            My.Computer.FileSystem.DeleteDirectory(sTempSessionFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        i = Nothing
        objPivotor = Nothing
        errCode = Nothing
        rc = Nothing
        SWFso = Nothing
        sUnPivotSkelPath = Nothing
        ounpivotedfilename = Nothing
        sTempAllocationFileUNPIVOT = Nothing
        sTempSessionFolder = Nothing
        strLine = Nothing
        sAllocationFileHeader1 = Nothing
        sTempAllocationFileHeader = Nothing
        ipivotedfilename = Nothing
        SRIn = Nothing
        SWAppendedUnpivotFile = Nothing

        ' Restores the UI state set before processing and shows the same message that was logged.
        Me.Cursor = Windows.Forms.Cursors.Arrow
        lblProcessing.Visible = False

        MsgBox(sMessage)
        sMessage = Nothing
        btnBldDrainageArea.Enabled = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' The flag is cleared before Close so the Validating handlers fired while closing do nothing.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        blnValidateFile = False
        Me.Close()
    End Sub

    Private Sub txtAllocationFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAllocationFile.TextChanged

    End Sub

    ''' <summary>
    ''' Undoes the label disabling done in Load and clears SessionID on the main form.
    ''' </summary>
    Private Sub frmBldDrainageArea_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        cf_frmMain.lblAllocate.Enabled = True
        cf_frmMain.lblAppend.Enabled = True
        cf_frmMain.lblAccumulate.Enabled = True
        cf_frmMain.SessionID = ""

    End Sub

    ''' <summary>
    ''' Enter checks existence, then spaces, then blank. Because a blank path fails the existence
    ''' check first, it is reported as FRMAP001 rather than FRMAP003.
    ''' </summary>
    Private Sub txtTempWorkPathBldDA_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTempWorkPathBldDA.KeyPress
        If e.KeyChar = Chr(13) Then

            If My.Computer.FileSystem.DirectoryExists(txtTempWorkPathBldDA.Text) = False Then
                MsgBox("FRMAP001:  The Temporary Work Path (" & txtTempWorkPathBldDA.Text & ") does not exist.")
            Else
                If InStr(txtTempWorkPathBldDA.Text, " ") > 0 Then
                    MsgBox("FRMAP002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
                Else
                    If Len(Trim(txtTempWorkPathBldDA.Text)) = 0 Then
                        MsgBox("FRMAP003:  The Temporary Work Path must not be blank.")
                    Else
                        cf_frmMain.TempWorkAreaPath = txtTempWorkPathBldDA.Text
                        e.Handled = True
                    End If

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks run in order exists, spaces, blank, and each later failure overwrites the earlier
    ''' message, so a blank box reports FRMAP003.
    ''' </summary>
    Private Sub txtTempWorkPathBldDA_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTempWorkPathBldDA.Validating

        Dim errorMsg As String

        If blnValidateFile = True Then

            errorMsg = ""

            ' And evaluates both sides, so DirectoryExists is called even for blank text.
            If txtTempWorkPathBldDA.Text.Trim.Length > 0 And My.Computer.FileSystem.DirectoryExists(txtTempWorkPathBldDA.Text) = False Then
                errorMsg = "FRMAP001:  The Temporary Work Path (" & txtTempWorkPathBldDA.Text & ") does not exist."
            End If

            If InStr(txtTempWorkPathBldDA.Text, " ") > 0 Then
                errorMsg = "FRMAP002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces."
            End If

            If Len(Trim(txtTempWorkPathBldDA.Text)) = 0 Then
                errorMsg = "FRMAP003:  The Temporary Work Path must not be blank."
            End If

            If errorMsg = "" Then
                cf_frmMain.TempWorkAreaPath = txtTempWorkPathBldDA.Text
            Else
                ' blnAllowIgnore starts True and is not changed in this class, so the
                ' cancel-and-ignore prompt below is the branch taken.
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtTempWorkPathBldDA.Select(0, txtTempWorkPathBldDA.Text.Length)
                    ErrorProvider1.SetError(txtTempWorkPathBldDA, errorMsg)

                    Dim result As Integer = MessageBox.Show(errorMsg & vbCrLf & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If result = DialogResult.Yes Then
                        result = Nothing

                        ErrorProvider1.Clear()

                        e.Cancel = False
                    End If
                    result = Nothing
                Else
                    MsgBox(errorMsg)
                End If
            End If

            errorMsg = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Reached only when validation did not cancel, so the box's error icon is removed.
    ''' </summary>
    Private Sub txtTempWorkPathBldDA_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempWorkPathBldDA.Validated
        'Clear the ErrorProvider1 when the Cancel button is not clicked
        ErrorProvider1.SetError(txtTempWorkPathBldDA, "")
    End Sub

    ''' <summary>
    ''' The folder picker starts at My Computer and cannot create folders, so only an existing
    ''' folder can be picked.
    ''' </summary>
    Private Sub btnTempWorkPathBldDABrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTempWorkPathBldDABrowse.Click

        FolderBrowserDialog1.Description = "Select the Temporary Work Path."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False

        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            txtTempWorkPathBldDA.Text = FolderBrowserDialog1.SelectedPath

            ' The picked path is shown even if it contains a space, but only a path without spaces
            ' is stored on the main form.
            If InStr(txtTempWorkPathBldDA.Text, " ") > 0 Then
                MsgBox("FRMAP002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
            Else

                cf_frmMain.TempWorkAreaPath = FolderBrowserDialog1.SelectedPath

            End If

        End If

    End Sub

End Class
