Imports CA3TNAAT

Imports System.IO

''' <summary>
''' Collects the paths for one accumulation run, stores each accepted value on the calling frmMain,
''' and runs clsCA3TNAAT on copies in a per-session temp folder. Values live on frmMain, so they
''' carry over between openings of this form.
''' </summary>
Public Class frmAccumulate

    ''' <summary>
    ''' The calling form owns every path and SQL setting used here. This form reads and writes its
    ''' properties and its tab labels.
    ''' </summary>
    Dim cf_frmMain As frmMain

    Dim strRegionToAccumulate As String

    Dim blnValidateFile As Boolean

    Private toolTip1 As New System.Windows.Forms.ToolTip()

    ''' <summary>
    ''' blnExitSub is set by a Validating handler on failure and read by btnAccumulate_Click to stop
    ''' the run.
    ''' </summary>
    Dim blnExitSub As Boolean = False
    ''' <summary>
    ''' True for focus-driven validation, which offers to ignore an error. The run button sets it
    ''' False for its own checks and back to True when one fails.
    ''' </summary>
    Dim blnAllowIgnore As Boolean = True

    Public Sub New(ByVal newCallingForm As frmMain)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cf_frmMain = newCallingForm

    End Sub

    Private Sub frmAccumulate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'NOTE: I set up two error handlers -- it will be faster to do it this way since it will activate with the click
        ' of a button and not require that the text box lose focus. I then added a validating and validated to make sure that 
        ' all text is correctly entered, etc. when focus shifts

        'Set up some tooltips for the textboxes -- just to make the program more useful

        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        toolTip1.ShowAlways = True

        toolTip1.SetToolTip(txtAllocationFile, "Enter the path\file name for the Allocation Input Text File.")
        toolTip1.SetToolTip(btnAllocationFileBrowse, "Browse to the file name of the Allocation Input Text File")
        toolTip1.SetToolTip(txtAccumulationFileTotal, "Enter the path\file name that contains the Accumulation Output Text File for Total Upstream Routing.")
        toolTip1.SetToolTip(btnAccumulationFileTotalBrowse, "Browse to the file name that contains the Accumulation Output Text File for Total Upstream Routing")
        toolTip1.SetToolTip(txtAccumulationFileDivergence, "Enter the path\file name that contains the Accumulation Output Text File for Divergence Routing.")
        toolTip1.SetToolTip(btnAccumulationFileDivergenceBrowse, "Browse to the file name that contains the Accumulation Output Text File for Divergence Routing.")
        toolTip1.SetToolTip(txtGlobalDataPath, "Enter the path for the NHDPlus Global Data.")
        toolTip1.SetToolTip(btnGlobalDataPathBrowse, "Browse to the NHDPlus Global Data Path.")
        toolTip1.SetToolTip(txtNHDPlusAttributes, "Enter the path to the NHDPlus Attributes (ex. PlusFlowlineVAA.dbf and PlusFlow.dbf).")
        toolTip1.SetToolTip(btnNHDPlusAttributesBrowse, "Browse to the NHDPlus Attributes Path (ex. PlusFlowlineVAA.dbf and PlusFlow.dbf).")
        toolTip1.SetToolTip(txtTempWorkPath, "Enter the path to the Temporary Work Path.")
        toolTip1.SetToolTip(btnTempWorkPathBrowse, "Browse to the Temporary Work Path.")

        'Populate the controls with the last values used in this session
        If My.Computer.FileSystem.FileExists(cf_frmMain.AllocationFile) Then
        Else
            ' A stored allocation file that no longer exists is dropped. The box then starts empty
            ' and the browse dialog opens in the startup folder.
            cf_frmMain.AllocationFile = ""
        End If
        txtAllocationFile.Text = cf_frmMain.AllocationFile

        txtAccumulationFileTotal.Text = cf_frmMain.AccumulationFileTotal
        txtAccumulationFileDivergence.Text = cf_frmMain.AccumulationFileDivergence
        txtGlobalDataPath.Text = cf_frmMain.NHDPlusGlobalDataPath
        txtNHDPlusAttributes.Text = cf_frmMain.NHDPlusAttributePath
        txtTempWorkPath.Text = cf_frmMain.TempWorkAreaPath

        ' The Validating handlers do nothing until this is True. btnExit_Click sets it back to
        ' False.
        blnValidateFile = True

        ' To prevent the tabs on the parent form from firing during the processing, turn them off.
        cf_frmMain.lblAllocate.Enabled = False
        ' These stay disabled until frmAccumulate_FormClosing turns them back on, so the two
        ' handlers must stay paired.
        cf_frmMain.lblAppend.Enabled = False
        cf_frmMain.lblAccumulate.Enabled = False

    End Sub

    ''' <summary>
    ''' Enter commits the value. Unlike the Validating handler, checks here stop at the first
    ''' failure, and e.Handled is set only when the value is accepted.
    ''' </summary>
    Private Sub txtAllocationFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAllocationFile.KeyPress

        'Capture the enter key?
        If e.KeyChar = Chr(13) Then

            'Does the file exists?
            If Not My.Computer.FileSystem.FileExists(txtAllocationFile.Text) Then
                MsgBox("FRMAC008:  The Allocation Input Text File (" & txtAllocationFile.Text & ") does not exist.")
                Exit Sub
            End If

            'Other potential errors?
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                MsgBox("FRMAC009:  The path\filename of your Allocation Input Text File contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            If Len(Trim(txtAllocationFile.Text)) = 0 Then
                MsgBox("FRMAC010:  The Allocation Input Text File must not be blank.")
                Exit Sub
            End If

            'Got this far? Set the config property here.
            cf_frmMain.AllocationFile = txtAllocationFile.Text

            'Free sound
            e.Handled = True

        End If

    End Sub

    Private Sub txtAllocationFile_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAllocationFile.Validating

        'NOTE: must use validate acces to get the cancel that allows for leaving the focus on the control

        'Variable to hold even to be cancelled
        Dim strValidatingError As String = ""

        'Need to check to see if this happens when the form first posts so that there is not an error initially
        'might not be able fo the cancel though to deal with the blank one

        If blnValidateFile = True Then

            ' The existence check is skipped for blank text. Each later failing check overwrites
            ' the message, so with several faults the one shown is the last: blank wins over
            ' space, and space wins over a missing file.
            If txtAllocationFile.Text.Trim.Length > 0 And Not My.Computer.FileSystem.FileExists(txtAllocationFile.Text) Then
                strValidatingError = "FRMAC008:  The Allocation Input Text File (" & txtAllocationFile.Text & ") does not exist."
            End If

            'Other potential errors?
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                strValidatingError = "FRMAC009:  The path\filename of your Allocation Input Text File contains at least one space. Please rename it so there are no spaces."
            End If

            If Len(Trim(txtAllocationFile.Text)) = 0 Then
                strValidatingError = "FRMAC010:  The Allocation Input Text File must not be blank."
            End If

            'All good? If not issue alert

            If strValidatingError = "" Then
                cf_frmMain.AllocationFile = txtAllocationFile.Text
            Else
                ' Set on every failure, also when the user then chooses to ignore it. Only
                ' btnAccumulate_Click reads it, and it resets it before each check.
                blnExitSub = True
                ' Cancel the Validating event. 
                If blnAllowIgnore Then
                    e.Cancel = True
                    txtAllocationFile.Select(0, txtAllocationFile.Text.Length)

                    ' Sets the ErrorProvider error with the text to display.  
                    ErrorProvider1.SetError(txtAllocationFile, strValidatingError)

                    ' With blnAllowIgnore True (a normal focus change), Yes clears the icon and
                    ' lets focus leave with the value as typed. That value is not stored on the
                    ' main form. No keeps e.Cancel True, so focus stays in the box.
                    Dim answer As Integer = MessageBox.Show(strValidatingError & vbNewLine & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If answer = vbYes Then
                        answer = 0
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If

                    answer = 0
                Else
                    MsgBox(strValidatingError)
                End If

                strValidatingError = Nothing
            End If

        End If

    End Sub

    Private Sub txtAllocationFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllocationFile.Validated

        ' When the control is successfully validated,  
        ' clear the ErrorProvider control.  
        ErrorProvider1.SetError(txtAllocationFile, "")

    End Sub

    Private Sub btnAllocationFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllocationFileBrowse.Click
        'Browse event for allocation text file

        If Not cf_frmMain.AllocationFile = "" Then
            ' Reopens at the stored file. With none stored, it starts in the application folder.
            OpenFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(cf_frmMain.AllocationFile)
            OpenFileDialog1.FileName = System.IO.Path.GetFileName(cf_frmMain.AllocationFile)
        Else
            OpenFileDialog1.InitialDirectory = Application.StartupPath()
        End If

        OpenFileDialog1.Filter = "All Files|*.*"
        OpenFileDialog1.Title = "Please select an Allocation Input Text File"

        ' A path with spaces is warned about but still stored. The run button's validation rejects
        ' it later.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtAllocationFile.Text = OpenFileDialog1.FileName
            'Name of File to be used for future processing

            'Other potential errors?
            If InStr(OpenFileDialog1.FileName, " ") > 0 Then
                MsgBox("FRMAC009:  The path\filename of your Allocation Input Text File contains at least one space. Please rename it so there are no spaces.")
            End If

            cf_frmMain.AllocationFile = OpenFileDialog1.FileName
        End If

    End Sub

    ''' <summary>
    ''' Output files need not exist, so Enter only rejects spaces. The folder check is in the
    ''' Validating handler.
    ''' </summary>
    Private Sub txtAccumulationFileTotal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAccumulationFileTotal.KeyPress

        'Capture the enter key?
        If e.KeyChar = Chr(13) Then

            'Other potential errors?
            If InStr(txtAccumulationFileTotal.Text, " ") > 0 Then
                MsgBox("FRMAC0011:  The path\filename of your Accumulation Output Text File for Total Upstream Routing contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            'Got this far? Set the config property here.
            cf_frmMain.AccumulationFileTotal = txtAccumulationFileTotal.Text

            'Free sound
            e.Handled = True

        End If

    End Sub

    Private Sub txtAccumulationFileTotal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAccumulationFileTotal.Validating

        'NOTE: must use validate acces to get the cancel that allows for leaving the focus on the control

        'Variable to hold even to be cancelled
        Dim strValidatingError As String = ""

        'Need to check to see if this happens when the form first posts so that there is not an error initially
        'might not be able fo the cancel though to deal with the blank one

        If blnValidateFile = True Then

            'Other potential errors?
            If InStr(txtAccumulationFileTotal.Text, " ") > 0 Then
                strValidatingError = "FRMAC011:  The path\filename of your Accumulation Output Text File for Total Upstream Routing contains at least one space. Please rename it so there are no spaces."
            End If

            ' This parses as (A And B) AndAlso C, so the folder check runs only when there is no
            ' space error and the text has a directory separator. For example, in C:\out\acc.txt the last
            ' separator is at position 7, so Mid(text, 1, 6) gives C:\out. A bare file name skips
            ' the folder check, and the file itself need not exist.
            If strValidatingError = "" And InStrRev(txtAccumulationFileTotal.Text, System.IO.Path.DirectorySeparatorChar) > 0 AndAlso Not My.Computer.FileSystem.DirectoryExists(Mid(txtAccumulationFileTotal.Text, 1, InStrRev(txtAccumulationFileTotal.Text, System.IO.Path.DirectorySeparatorChar) - 1)) Then
                strValidatingError = "FRMAC012:  The folder (" & Mid(txtAccumulationFileTotal.Text, 1, InStrRev(txtAccumulationFileTotal.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") for your Accumulation Output Text File for Total Upstream Routing does not exist."
            End If

            'All good? If not issue alert
            If strValidatingError = "" Then
                cf_frmMain.AccumulationFileTotal = txtAccumulationFileTotal.Text
            Else
                blnExitSub = True
                ' Cancel the Validating event. 
                If blnAllowIgnore Then
                    e.Cancel = True
                    txtAccumulationFileTotal.Select(0, txtAccumulationFileTotal.Text.Length)

                    ' Sets the ErrorProvider error with the text to display.  
                    ErrorProvider1.SetError(txtAccumulationFileTotal, strValidatingError)

                    Dim answer As Integer = MessageBox.Show(strValidatingError & vbNewLine & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If answer = vbYes Then
                        answer = 0
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If

                    answer = 0
                Else
                    MsgBox(strValidatingError)
                End If
            End If

            strValidatingError = Nothing

        End If

    End Sub

    Private Sub txtAccumulationFileTotal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccumulationFileTotal.Validated

        ' When the control is successfully validated,  
        ' clear the ErrorProvider control.  
        ErrorProvider1.SetError(txtAccumulationFileTotal, "")

    End Sub

    Private Sub btnAccumulationFileTotalBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccumulationFileTotalBrowse.Click
        'Browse event for FileTotal

        If Not cf_frmMain.AccumulationFileTotal = "" Then
            sfdlgAccumulationFile.InitialDirectory = System.IO.Path.GetDirectoryName(cf_frmMain.AccumulationFileTotal)
            sfdlgAccumulationFile.FileName = System.IO.Path.GetFileName(cf_frmMain.AccumulationFileTotal)
        Else
            sfdlgAccumulationFile.InitialDirectory = Application.StartupPath()
        End If

        sfdlgAccumulationFile.Filter = "All Files|*.*"
        sfdlgAccumulationFile.Title = "Please specify an Accumulation Output Text File in which to save the output from TOTAL UPSTREAM ROUTING"

        ' The chosen name is stored even if it has spaces; the run button's validation rejects it.
        ' Because OverwritePrompt is off, picking an existing file is accepted silently here.
        If sfdlgAccumulationFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtAccumulationFileTotal.Text = sfdlgAccumulationFile.FileName
            'Name of File to be used for future processing

            'Other potential errors?
            If InStr(txtAccumulationFileTotal.Text, " ") > 0 Then
                MsgBox("FRMAC011:  The path\filename of your Accumulation Output Text File for Total Upstream Routing contains at least one space. Please rename it so there are no spaces.")
            End If

            cf_frmMain.AccumulationFileTotal = sfdlgAccumulationFile.FileName
        End If

    End Sub

    Private Sub txtAccumulationFileDivergence_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAccumulationFileDivergence.KeyPress
        'Capture the enter key?
        If e.KeyChar = Chr(13) Then
            'Other potential errors?
            If InStr(txtAccumulationFileDivergence.Text, " ") > 0 Then
                MsgBox("FRMAC013:  The path\filename of your Accumulation Output Text File for Divergence Routing contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If
            'Got this far? Set the config property here.
            cf_frmMain.AccumulationFileDivergence = txtAccumulationFileDivergence.Text
            'Free sound
            e.Handled = True
        End If

    End Sub

    Private Sub txtAccumulationFileDivergence_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAccumulationFileDivergence.Validating

        'Variable to hold even to be cancelled
        Dim strValidatingError As String = ""

        'Need to check to see if this happens when the form first posts so that there is not an error initially
        'might not be able fo the cancel though to deal with the blank one

        If blnValidateFile = True Then
            'Other potential errors?
            If InStr(txtAccumulationFileDivergence.Text, " ") > 0 Then
                strValidatingError = "FRMAC013:  The path\filename of your Accumulation Output Text File for Divergence Routing contains at least one space. Please rename it so there are no spaces."
            End If

            ' Same rule as the total output: the folder is checked only with no space error and at
            ' least one directory separator, and the file may be new.
            If strValidatingError = "" And InStrRev(txtAccumulationFileDivergence.Text, System.IO.Path.DirectorySeparatorChar) > 0 AndAlso Not My.Computer.FileSystem.DirectoryExists(Mid(txtAccumulationFileDivergence.Text, 1, InStrRev(txtAccumulationFileDivergence.Text, System.IO.Path.DirectorySeparatorChar) - 1)) Then
                strValidatingError = "FRMAC014:  The folder (" & Mid(txtAccumulationFileDivergence.Text, 1, InStrRev(txtAccumulationFileDivergence.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") for your Accumulation Output Text File for Divergence Routing does not exist."
            End If

            'All good? If not issue alert
            If strValidatingError = "" Then
                cf_frmMain.AccumulationFileDivergence = txtAccumulationFileDivergence.Text
            Else
                blnExitSub = True
                ' Cancel the Validating event. 
                If blnAllowIgnore Then
                    e.Cancel = True
                    txtAccumulationFileDivergence.Select(0, txtAccumulationFileDivergence.Text.Length)

                    ' Sets the ErrorProvider error with the text to display.  
                    ErrorProvider1.SetError(txtAccumulationFileDivergence, strValidatingError)

                    Dim answer As Integer = MessageBox.Show(strValidatingError & vbNewLine & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If answer = vbYes Then
                        answer = 0
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If

                    answer = 0
                Else
                    MsgBox(strValidatingError)
                End If
            End If

            strValidatingError = Nothing

        End If

    End Sub

    Private Sub txtAccumulationFileDivergence_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccumulationFileDivergence.Validated

        ' When the control is successfully validated,  
        ' clear the ErrorProvider control.  
        ErrorProvider1.SetError(txtAccumulationFileDivergence, "")

    End Sub

    ''' <summary>
    ''' Shares sfdlgAccumulationFile with the total output. Title, directory and file name are reset
    ''' on each open, so the two never show each other's settings.
    ''' </summary>
    Private Sub btnAccumulationFileDivergenceBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccumulationFileDivergenceBrowse.Click
        'Browse event for FileDivergence
        If Not cf_frmMain.AccumulationFileDivergence = "" Then
            sfdlgAccumulationFile.InitialDirectory = System.IO.Path.GetDirectoryName(cf_frmMain.AccumulationFileDivergence)
            sfdlgAccumulationFile.FileName = System.IO.Path.GetFileName(cf_frmMain.AccumulationFileDivergence)
        Else
            sfdlgAccumulationFile.InitialDirectory = Application.StartupPath()
        End If

        sfdlgAccumulationFile.Filter = "All Files|*.*"
        sfdlgAccumulationFile.Title = "Please specify an Accumulation Output Text File in which to save the output from DIVERGENCE ROUTING"

        If sfdlgAccumulationFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            cf_frmMain.AccumulationFileDivergence = sfdlgAccumulationFile.FileName
            txtAccumulationFileDivergence.Text = sfdlgAccumulationFile.FileName

            If InStr(txtAccumulationFileDivergence.Text, " ") > 0 Then
                MsgBox("FRMAC013:  The path\filename of your Accumulation Output Text File for Divergence Routing contains at least one space. Please rename it so there are no spaces.")
            End If

            'Name of File to be used for future processing
            cf_frmMain.AccumulationFileDivergence = sfdlgAccumulationFile.FileName
        End If

    End Sub

    Private Sub txtTempWorkPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTempWorkPath.KeyPress

        'Capture the enter key?
        If e.KeyChar = Chr(13) Then

            'Does the directory exist?
            If Not My.Computer.FileSystem.DirectoryExists(txtTempWorkPath.Text) Then
                MsgBox("FRMAC001:  The Temporary Work Path (" & txtTempWorkPath.Text & ") does not exist.")
                Exit Sub
            End If

            'Other potential errors?
            If InStr(txtTempWorkPath.Text, " ") > 0 Then
                MsgBox("FRMAC002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            If Len(Trim(txtTempWorkPath.Text)) = 0 Then
                MsgBox("FRMAC003:  The Temporary Work Path must not be blank.")
                Exit Sub
            End If

            'Got this far? Set the config property here.
            cf_frmMain.TempWorkAreaPath = txtTempWorkPath.Text

            'Free sound
            e.Handled = True

        End If

    End Sub

    Private Sub txtTempWorkPath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTempWorkPath.Validating

        'NOTE: must use validate acces to get the cancel that allows for leaving the focus on the control

        'Variable to hold even to be cancelled
        Dim strValidatingError As String = ""

        'Need to check to see if this happens when the form first posts so that there is not an error initially
        'might not be able fo the cancel though to deal with the blank one

        If blnValidateFile = True Then

            ' Same order as the allocation file: missing folder, then space, then blank, with the
            ' last failure's message shown.
            If txtTempWorkPath.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtTempWorkPath.Text) Then
                strValidatingError = "FRMAC001:  The Temporary Work Path (" & txtTempWorkPath.Text & ") does not exist."
            End If

            'Other potential errors?
            If InStr(txtTempWorkPath.Text, " ") > 0 Then
                strValidatingError = "FRMAC002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces."
            End If

            If Len(Trim(txtTempWorkPath.Text)) = 0 Then
                strValidatingError = "FRMAC003:  The Temporary Work Path must not be blank."
            End If

            'All good? If not issue alert
            If strValidatingError = "" Then
                cf_frmMain.TempWorkAreaPath = txtTempWorkPath.Text
            Else
                blnExitSub = True
                ' Cancel the Validating event. 
                If blnAllowIgnore Then
                    e.Cancel = True
                    txtTempWorkPath.Select(0, txtTempWorkPath.Text.Length)

                    ' Sets the ErrorProvider error with the text to display.  
                    ErrorProvider1.SetError(txtTempWorkPath, strValidatingError)

                    Dim answer As Integer = MessageBox.Show(strValidatingError & vbNewLine & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If answer = vbYes Then
                        answer = 0
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If

                    answer = 0
                Else
                    MsgBox(strValidatingError)
                End If
            End If

            strValidatingError = Nothing

        End If

    End Sub

    Private Sub txtTempWorkPath_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempWorkPath.Validated

        ' When the control is successfully validated,  
        ' clear the ErrorProvider control.  
        ErrorProvider1.SetError(txtTempWorkPath, "")

    End Sub

    Private Sub btnTempWorkPathBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTempWorkPathBrowse.Click

        FolderBrowserDialog1.Description = "Select the Temporary Work Path."
        ' Rooted at My Computer with no new-folder button, so only an existing folder can be
        ' picked.
        FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The box shows the chosen folder even when it has a space, but only a path without
            ' spaces is stored on the main form.
            txtTempWorkPath.Text = FolderBrowserDialog1.SelectedPath

            If InStr(txtTempWorkPath.Text, " ") > 0 Then
                MsgBox("FRMAC002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            'Set the form property
            cf_frmMain.TempWorkAreaPath = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' Enter stops at the first failure. Existence of the folder is checked before
    ''' PlusFlowlineVAA.dbf, which is looked up directly inside it.
    ''' </summary>
    Private Sub txtNHDPlusAttributes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNHDPlusAttributes.KeyPress

        'Capture the enter key?
        If e.KeyChar = Chr(13) Then

            'Does the directory exist?
            If Not My.Computer.FileSystem.DirectoryExists(txtNHDPlusAttributes.Text) Then
                MsgBox("FRMAC004:  The NHDPlus Attributes Path (" & txtNHDPlusAttributes.Text & ") does not exist.")
                Exit Sub
            End If

            'Other potential errors?
            If InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                MsgBox("FRMAC005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            If Len(Trim(txtNHDPlusAttributes.Text)) = 0 Then
                MsgBox("FRMAC006:  The NHDPlus Attributes Path must not be blank.")
                Exit Sub
            End If

            'PlusFlowlineVAA.dbf must exist?
            If Not My.Computer.FileSystem.FileExists(txtNHDPlusAttributes.Text & "\" & "PlusFlowlineVAA.dbf") Then
                MsgBox("FRMAC007:  The NHDPlus Attributes Path must contain a PlusFlowlineVAA.dbf table")
                Exit Sub
            End If

            'Got this far? Set the config property here.
            cf_frmMain.NHDPlusAttributePath = txtNHDPlusAttributes.Text

            'Free sound
            e.Handled = True

        End If

    End Sub

    Private Sub txtNHDPlusAttributes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNHDPlusAttributes.Validating

        'NOTE: must use validate acces to get the cancel that allows for leaving the focus on the control

        'Variable to hold even to be cancelled
        Dim strValidatingError As String = ""

        'Need to check to see if this happens when the form first posts so that there is not an error initially
        'might not be able fo the cancel though to deal with the blank one

        If blnValidateFile = True Then

            'PlusFlowlineVAA.dbf must exist?
            If Not My.Computer.FileSystem.FileExists(txtNHDPlusAttributes.Text & "\" & "PlusFlowlineVAA.dbf") Then
                ' Checks run from most specific to most basic and each failure overwrites the
                ' last. The one reported is therefore blank, else space, else missing folder, else
                ' missing PlusFlowlineVAA.dbf.
                strValidatingError = "FRMAC007:  The NHDPlus Attributes Path must contain a PlusFlowlineVAA.dbf table"
            End If

            If txtNHDPlusAttributes.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtNHDPlusAttributes.Text) Then
                strValidatingError = "FRMAC004:  The NHDPlus Attributes Path (" & txtNHDPlusAttributes.Text & ") does not exist."
            End If

            'Other potential errors?
            If InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                strValidatingError = "FRMAC005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces."
            End If

            If Len(Trim(txtNHDPlusAttributes.Text)) = 0 Then
                strValidatingError = "FRMAC006:  The NHDPlus Attributes Path must not be blank."
            End If

            'All good? If not issue alert
            If strValidatingError = "" Then
                cf_frmMain.NHDPlusAttributePath = txtNHDPlusAttributes.Text
            Else
                blnExitSub = True
                ' Cancel the Validating event. 
                If blnAllowIgnore Then
                    e.Cancel = True
                    txtNHDPlusAttributes.Select(0, txtNHDPlusAttributes.Text.Length)

                    ' Sets the ErrorProvider error with the text to display.  
                    ErrorProvider1.SetError(txtNHDPlusAttributes, strValidatingError)

                    Dim answer As Integer = MessageBox.Show(strValidatingError & vbNewLine & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Stop)
                    If answer = vbYes Then
                        answer = 0
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If

                    answer = 0
                Else
                    MsgBox(strValidatingError)
                End If
            End If

            strValidatingError = Nothing

        End If

    End Sub

    Private Sub txtNHDPlusAttributes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNHDPlusAttributes.Validated

        ' When the control is successfully validated,  
        ' clear the ErrorProvider control.  
        ErrorProvider1.SetError(txtNHDPlusAttributes, "")

    End Sub

    Private Sub btnNHDPlusAttributesBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNHDPlusAttributesBrowse.Click

        FolderBrowserDialog1.Description = "Select the NHDPlus Attributes Path."
        FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' As with the temp path, a folder with spaces is shown but not stored on the main
            ' form.
            txtNHDPlusAttributes.Text = FolderBrowserDialog1.SelectedPath

            If InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                MsgBox("FRMAC005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            'Set the form property
            cf_frmMain.NHDPlusAttributePath = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' Validates every input, confirms overwrites, runs the library in a fresh session folder,
    ''' copies results out on success, and logs the outcome. The form stays disabled from the copy
    ''' until the end.
    ''' </summary>
    Private Sub btnAccumulate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccumulate.Click
        'NOTE: No error here to do other than to be sure files exist

        Dim dstartTime As DateTime = Now()

        'Set up new instance of cancellable event in case it is needed
        Dim cancelEvent As System.ComponentModel.CancelEventArgs = New System.ComponentModel.CancelEventArgs

        'Controls get validated again here since it appears that when a button is clicked focus is not lost.

        'Clear the Error flag
        blnExitSub = False
        blnAllowIgnore = False
        ' These Validating handlers are called directly with blnAllowIgnore False. A failure shows
        ' a plain message and sets blnExitSub instead of offering to ignore it, and e.Cancel is
        ' never set on this path. Each block resets both flags before leaving, so later focus
        ' changes get the ignore prompt again. The order is temp path, attributes path, allocation
        ' file, then the two outputs.
        txtTempWorkPath_Validating(txtTempWorkPath, cancelEvent)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        blnExitSub = False
        blnAllowIgnore = False
        txtNHDPlusAttributes_Validating(txtNHDPlusAttributes, cancelEvent)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        'AllocationInputText
        blnExitSub = False
        blnAllowIgnore = False
        ' Run after both folder checks; the allocation file must exist and have no spaces.
        txtAllocationFile_Validating(txtAllocationFile, cancelEvent)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If
        blnAllowIgnore = True

        'This is a new validator to simulate having at least one of the accumulation files have a value.

        If Len(Trim(cf_frmMain.AccumulationFileTotal)) = 0 And Len(Trim(cf_frmMain.AccumulationFileDivergence)) = 0 Then
            ' This reads the values stored on the main form, not the text boxes, so it sees
            ' whatever the last accepted validation, Enter key or browse stored there. A blank
            ' output path passes its own validator because it has no space and no directory separator, so
            ' the only rule that one output must be given is here.
            MsgBox("FRMAC015:  At least one Accumulation Output Text File must be provided.")
            Exit Sub
        End If

        'AccumulationFileTotal  
        blnExitSub = False
        blnAllowIgnore = False
        ' Both output validators run even when one output is blank. A blank one passes and simply
        ' means that routing is not requested.
        txtAccumulationFileTotal_Validating(txtAccumulationFileTotal, cancelEvent)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        'AccumulationFileDivergence
        blnExitSub = False
        blnAllowIgnore = False
        txtAccumulationFileDivergence_Validating(txtAccumulationFileDivergence, cancelEvent)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If
        blnAllowIgnore = True

        'Is there an existing output file to be used for TOTAL routing? If yes, warn user, give them the option to quit out to change the outfile path\name
        If My.Computer.FileSystem.FileExists(cf_frmMain.AccumulationFileTotal) Then
            ' The save dialog has OverwritePrompt off, so this is the only overwrite confirmation.
            ' A blank output path never exists as a file, so it never prompts.
            Dim answer As Integer = MessageBox.Show("FRMAC016:  The Accumulation Output Text File (" & cf_frmMain.AccumulationFileTotal & ") for Total Upstream Routing already exists. Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If answer = vbCancel Then
                answer = 0
                Exit Sub
            End If
            answer = 0
        End If

        'Is there an existing output file to be used for DIVERGENCE routing? If yes, warn user, give them the option to quit out to change the outfile path\name
        If My.Computer.FileSystem.FileExists(cf_frmMain.AccumulationFileDivergence) Then
            Dim answer As Integer = MessageBox.Show("FRMAC017:  The Accumulation Output Text File (" & cf_frmMain.AccumulationFileDivergence & ") for Divergence Routing already exists. Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If answer = vbCancel Then
                answer = 0
                Exit Sub
            End If
            answer = 0
        End If

        'Reset SessionID
        cf_frmMain.SessionID = Format(Now(), "yyyyMMddhhmmssff")

        'Variables local to the sub or function
        Dim strProcessMessage As String = ""
        Dim strDetailedProcessMessage As String = ""
        Dim intReturnCode As Integer = 0

        'Set up new accumulation object
        Dim objCA3TNAAT As clsCA3TNAAT = New clsCA3TNAAT

        Dim strInAllocationFile As String

        'The output file is an optional item, but the files do have to exist on the completion of the API call to 
        'proceed with the update of the base data.

        'Note: leave event and/or validated events should have filled the session variables to populate the file names on the form

        'Set the output files
        Dim outfileTotal As String = ""
        Dim outfileDivergence As String = ""

        Try
            Me.Cursor = Cursors.WaitCursor
            lblProcessing.Text = "Processing Allocation Input Text File, Please Wait..."
            lblProcessing.Visible = True
            Me.Refresh()

            Me.Enabled = False

            'Set strInAllocationFile to variable for easier management
            strInAllocationFile = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID & "\input_alloc.txt"
            ' SessionID was just reset to a timestamp to hundredths of a second, so each run works in
            ' its own subfolder of the temp path. The allocation file is copied in as input_alloc.txt,
            ' replacing any copy already there.
            My.Computer.FileSystem.CreateDirectory(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID)

            My.Computer.FileSystem.CopyFile(cf_frmMain.AllocationFile, strInAllocationFile, True)

            ' A blank output path leaves outfileTotal empty, and the library is given that empty value.
            ' The result checks and copies below skip a routing whose temp path is empty.
            If cf_frmMain.AccumulationFileTotal.Trim <> "" Then
                outfileTotal = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID & "\" & "output_accumtotal.txt"
            End If


            If cf_frmMain.AccumulationFileDivergence.Trim <> "" Then
                outfileDivergence = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID & "\" & "output_accumdivergence.txt"
            End If

            ' The form is enabled only long enough for Refresh to paint the new label text. It is then
            ' disabled again while the library call runs on this thread.
            Me.Enabled = True
            lblProcessing.Text = "Running Accumulation, Please Wait..."
            Me.Refresh()

            Me.Enabled = False

            'API Call
            objCA3TNAAT.SessionID = cf_frmMain.SessionID
            ' The library works in the session subfolder, not the temp root. This is the folder
            ' removed after a successful run.
            objCA3TNAAT.TempWorkAreaPath = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID
            objCA3TNAAT.IAllocation = strInAllocationFile
            objCA3TNAAT.OAccumulationTotal = outfileTotal
            objCA3TNAAT.OAccumulationDivergence = outfileDivergence
            objCA3TNAAT.DataSource = cf_frmMain.DataSource
            objCA3TNAAT.NHDPlusAttributePath = cf_frmMain.NHDPlusAttributePath
            objCA3TNAAT.SQLConnectionTimeout = cf_frmMain.SQLConnectionTimeout
            objCA3TNAAT.SQLCommandTimeOut = cf_frmMain.SQLCommandTimeOut
            objCA3TNAAT.SQLBulkCopyTimeout = cf_frmMain.SQLBulkCopyTimeout
            objCA3TNAAT.SQLBatchSize = cf_frmMain.SQLBatchSize

            intReturnCode = 0
            ' 0 is treated as success, 1 as INI parameter trouble, 2 as an installation problem, and
            ' anything else as processing errors shown with the library's own message.
            intReturnCode = objCA3TNAAT.CA3TNAAT()

            ' Read once here so the same text is both shown on failure and written to the log.
            strProcessMessage = objCA3TNAAT.ProcessMessage

            'Did everything process without incident? 

            If intReturnCode = 0 And Not outfileTotal = "" And Not My.Computer.FileSystem.FileExists(outfileTotal) Then
                ' A zero code is not enough on its own. Every requested temporary output must exist,
                ' or the run is reported as failed and nothing is copied to the final locations.
                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "FRMAC050:  CA3T Accumulation failed.Temporary Accumulation file (Total Upstream Routing) not found."
                MsgBox("FRMAC050: CA3T Accumulation failed.  Temporary Accumulation output text file for Total Upstream routing not found.", MsgBoxStyle.SystemModal)
            ElseIf intReturnCode = 0 And Not outfileDivergence = "" And Not My.Computer.FileSystem.FileExists(outfileDivergence) Then
                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "FRMAC050:  Temporary Accumulation file (Divergence Routing) not found."
                MsgBox("FRMAC051: CA3T Accumulation failed.  Temporary Accumulation output text file for Divergence Routing routing not found.", MsgBoxStyle.SystemModal)


            ElseIf intReturnCode = 0 Then
                lblProcessing.Text = "Retrieving Accumulation File, Please Wait..."
                lblProcessing.Visible = True
                Me.Refresh()

                'Copy the temporary accumulation output text files to their final 
                'location and delete temporary work directory
                If Not outfileTotal = "" Then
                    ' Overwrite is True because the user already confirmed replacing an existing
                    ' output above. Each temp output is deleted after copying, then the whole session
                    ' folder is removed. Failure branches leave the session folder in place.
                    My.Computer.FileSystem.CopyFile(outfileTotal, cf_frmMain.AccumulationFileTotal, True)
                    My.Computer.FileSystem.DeleteFile(outfileTotal)
                End If

                If Not outfileDivergence = "" Then
                    My.Computer.FileSystem.CopyFile(outfileDivergence, cf_frmMain.AccumulationFileDivergence, True)
                    My.Computer.FileSystem.DeleteFile(outfileDivergence)
                End If

                If System.IO.Directory.Exists(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID) Then
                    My.Computer.FileSystem.DeleteDirectory(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If

                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "CA3T Accumulation has completed successfully!"
                MsgBox(strDetailedProcessMessage, MsgBoxStyle.SystemModal)
            ElseIf intReturnCode = 1 Then
                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "Error: CA3T INI parameters incorrect. Return code = " & intReturnCode
                MsgBox("CA3T Accumulation failed with a return code of " & intReturnCode & " and the following message: " & Chr(13) & Chr(10) & strProcessMessage & _
                    Chr(13) & Chr(10) & " Email technical support at support@toolhelp.example if you have problems or questions.", MsgBoxStyle.SystemModal)
            ElseIf intReturnCode = 2 Then
                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "It appears that CA3T is not installed properly.  Return code = " & intReturnCode
                MsgBox("CA3T Accumulation failed with a return code of " & intReturnCode & " and the following message: " & Chr(13) & Chr(10) & strProcessMessage & _
                    Chr(13) & Chr(10) & " Email technical support at support@toolhelp.example if you have problems or questions.", MsgBoxStyle.SystemModal)
            Else
                Me.Cursor = Cursors.Arrow
                strDetailedProcessMessage = "Accumulation experienced processing errors. Return code = " & intReturnCode
                MsgBox(objCA3TNAAT.ProcessMessage, MsgBoxStyle.SystemModal)
            End If
        Catch ex As Exception
            ' A failed copy or library call that gives no return code is reported and logged like
            ' the other failures, and the session folder is left in place.
            Me.Cursor = Cursors.Arrow
            strDetailedProcessMessage = "FRMAC052:  CA3T Accumulation failed. " & ex.Message
            MsgBox(strDetailedProcessMessage, MsgBoxStyle.SystemModal)
        End Try

        ' dstartTime is taken before validation and the overwrite prompts, so the elapsed time
        ' includes time spent in those dialogs. TimeSpan.ToString gives text such as
        ' 00:02:15.5000000.
        Dim tsTimeSpan As TimeSpan = Now.Subtract(dstartTime)
        strDetailedProcessMessage = strDetailedProcessMessage & " Elapsed Time: " & tsTimeSpan.ToString

        ' Every outcome of the library call is appended to Active.Log in the application folder.
        ' Exits before the call, such as validation failures or a cancelled overwrite, write
        ' nothing.
        Using swoutput As StreamWriter = System.IO.File.AppendText(cf_frmMain.ApplicationPath & "\Active.Log")
            'Write to the file:
            cf_frmMain.LogEvent(strProcessMessage, swoutput, True)
            cf_frmMain.LogEvent(strDetailedProcessMessage, swoutput, True)
            'Close the file:
            swoutput.Close()
        End Using

        'Clean up
        objCA3TNAAT = Nothing
        strDetailedProcessMessage = Nothing
        intReturnCode = 0
        strInAllocationFile = Nothing
        outfileTotal = Nothing
        outfileDivergence = Nothing
        strProcessMessage = Nothing
        Me.Cursor = Cursors.Arrow
        lblProcessing.Text = ""
        lblProcessing.Visible = False
        Me.Enabled = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Once this is False, every Validating handler returns at once. Focus changes during the close
    ''' therefore raise no path errors.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        'Turn off execution of validation on exit
        blnValidateFile = False

        Close()

    End Sub

#Region "Form Closing Event Handlers"
    ''' <summary>
    ''' This is the main form closing event call back. 
    ''' </summary>
    ''' <param name="sender">form calling this event</param>
    ''' <param name="e">the event class instance</param>
    Private Sub frmAccumulate_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'Turn back on the parent window tabs
        cf_frmMain.lblAllocate.Enabled = True
        ' Mirrors frmAccumulate_Load so the main window's tabs work again after this form closes,
        ' whichever way it is closed.
        cf_frmMain.lblAppend.Enabled = True
        cf_frmMain.lblAccumulate.Enabled = True

        'Unload the session ID - to prevent errors in the menu
        cf_frmMain.SessionID = ""

    End Sub
#End Region

End Class
