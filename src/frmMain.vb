' Main window of the tool. On load it reads its settings from an INI file named after the
' application in the startup folder. It keeps the settings in fields and exposes them through
' public properties, and passes itself to each child form it opens from the label menu. Messages
' are appended to Active.Log through LogEvent. The settings are written back to the INI on close
' only when the load ended on the machine value "D", which is the one path that leaves the window
' open.
Imports System.IO

Partial Public Class frmMain

    ''' <summary>
    ''' Each WithEvents field holds at most one live child form. The click handlers reuse an
    ''' instance that is not disposed, and build a new one after the user has closed the old one.
    ''' </summary>
    Private WithEvents nfrmAllocate As frmAllocate
    Private WithEvents nfrmBldDrainageArea As frmBldDrainageArea
    Private WithEvents nfrmAccumulate As frmAccumulate

    ''' <summary>
    ''' Set at load to the startup folder. Active.Log, its .log copy and the INI written on close
    ''' all live in the folder held here.
    ''' </summary>
    Private strApplicationPath As String
    Private strApplicationMachine As String

    Private strNHDPlusGlobalDataPath As String
    Private strTempWorkAreaPath As String
    Private strDataSource As String
    Private strNHDPlusAttributePath As String
    Private strNHDPlusCatchmentPath As String
    ''' <summary>
    ''' No INI key loads this field. It changes only through the SessionID property.
    ''' </summary>
    Private strSessionID As String
    Private strVPUID As String
    ''' <summary>
    ''' Read from INI text through CBool, and written back as "True" or "False" on close.
    ''' </summary>
    Private blnGridTypeNchecked As Boolean

    Private strAttributePath As String
    ''' <summary>
    ''' Not read at load; load resets it to "Unknown". Closing writes the AttributeFile key only
    ''' after something has replaced that value, so otherwise the INI keeps its earlier entry.
    ''' </summary>
    Private strAttributeFile As String

    Private strAllocationFile As String
    Private strAppendedAllocationFile As String

    Private strAccumulationFileTotal As String
    Private strAccumulationFileDivergence As String

    Private strValidRegionList As String
    Private strValidDrainageList As String

    Private strValueList As String
    Private strFieldNameList As String
    Private strOutputTypeList As String

    ''' <summary>
    ''' True only when the load reached the "D" branch. FormClosing writes settings back only while
    ''' this is True, then clears it.
    ''' </summary>
    Private blnUpdateINI As Boolean

    ''' <summary>
    ''' Loaded with default "N". Unlike most settings, it is not written back on close.
    ''' </summary>
    Private strDebugMode As String

    Private blnUseSuperCatchmentsYes As Boolean
    ''' <summary>
    ''' Both are loaded at startup and are not written back on close.
    ''' </summary>
    Private strValidVPUs As String
    Private strSuperCatch As String
    Private strAttributeToBeAllocated As String

    ''' <summary>
    ''' The four SQL values are read once at load with defaults and are never saved on close, so a
    ''' change through their properties lasts only for this session.
    ''' </summary>
    Private intSQLConnectionTimeout As Integer
    Private intSQLCommandTimeOut As Integer
    Private intSQLBulkCopyTimeout As Integer
    Private intSQLBatchSize As Integer

    ''' <summary>
    ''' Validates the installation and loads every setting. The form stays open only when
    ''' ApplicationMachine reads "D". Every other outcome logs the reason, shows it, and closes the
    ''' form during its own load.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The INI path is built from the startup folder and the assembly title, so renaming the
        ' executable's title changes which INI is read.
        Dim strINIFile As String = Application.StartupPath + "\" + My.Application.Info.Title + ".ini"
        Dim strTitle As String = My.Application.Info.Title
        Dim strVersion As String = My.Application.Info.Version.ToString

        Dim strMessage As String

        ' set form text
        Me.Text = strTitle + " " + strVersion

        ' set label backcolors
        lblAbout.BackColor = Color.Transparent
        lblAllocate.BackColor = Color.Transparent
        lblAccumulate.BackColor = Color.Transparent
        lblDeleteLog.BackColor = Color.Transparent
        lblHelp.BackColor = Color.Transparent
        lblQuit.BackColor = Color.Transparent

        ' get paths from *.ini file
        strApplicationPath = Application.StartupPath

        ' ApplicationPath is always written here, before the next step tests whether the INI file
        ' exists.
        INIAccess.INIWrite(strINIFile, "Application", "ApplicationPath", strApplicationPath)

        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + ".ini") = False Then
            Dim strLine As String

            strLine = "CA3TV2 startup parameters were not found. CA3TV2 is not installed correctly and must close."
            ' File.AppendText creates Active.Log when it is absent. The Using block disposes the
            ' writer even if LogEvent throws.
            Using w As StreamWriter = File.AppendText(strApplicationPath + "\Active.Log")
                LogEvent(strLine, w, True)
                w.Close()
            End Using
            strLine = Nothing

            MsgBox("CA3TV2 startup parameters were not found. CA3TV2 is not installed correctly and must close.")
            blnUpdateINI = False

        Else

            ' A missing About file is only a warning. The form goes on loading with the text box
            ' set to a single space.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "About.rtf") = True Then
                rtxtbxMain.LoadFile(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "About.rtf")
            Else
                Dim strLine As String
                strLine = "CA3TV2 About was not found. CA3TV2 may not be installed correctly."
                Using w As StreamWriter = File.AppendText(strApplicationPath + "\Active.Log")
                    LogEvent(strLine, w, True)
                    w.Close()
                End Using
                rtxtbxMain.Text = " "
                strLine = Nothing
                MsgBox("CA3TV2 About was not found. CA3TV2 may not be installed correctly.")
            End If

            ' Each read supplies a default. A missing ApplicationMachine yields "Unknown", which
            ' the branch below treats as a failed install.
            strApplicationMachine = INIAccess.INIRead(strINIFile, "Application", "ApplicationMachine", "Unknown")
            strNHDPlusGlobalDataPath = INIAccess.INIRead(strINIFile, "Application", "NHDPlusGlobalDataPath", "Unknown")
            strTempWorkAreaPath = INIAccess.INIRead(strINIFile, "Application", "TempWorkAreaPath", "Unknown")

            strNHDPlusCatchmentPath = INIAccess.INIRead(strINIFile, "Application", "NHDPlusCatchmentPath", "Unknown")
            strNHDPlusAttributePath = INIAccess.INIRead(strINIFile, "Application", "NHDPlusAttributePath", "Unknown")

            strValueList = INIAccess.INIRead(strINIFile, "Application", "ValueList", "Unknown")
            strFieldNameList = INIAccess.INIRead(strINIFile, "Application", "FieldNameList", "Unknown")
            strOutputTypeList = INIAccess.INIRead(strINIFile, "Application", "OutputTypeList", "Unknown")

            strAccumulationFileTotal = INIAccess.INIRead(strINIFile, "Application", "AccumulationFileTotal", "Unknown")
            strAccumulationFileDivergence = INIAccess.INIRead(strINIFile, "Application", "AccumulationFileDivergence", "Unknown")

            strDebugMode = INIAccess.INIRead(strINIFile, "Application", "DebugMode", "N")

            ' VPUID defaults to an empty string, not "Unknown".
            strVPUID = INIAccess.INIRead(strINIFile, "Application", "VPUID", "")
            ' The default is passed as text. CStr(False) is "False", and CBool("False") turns it
            ' back into False.
            blnGridTypeNchecked = CBool(INIAccess.INIRead(strINIFile, "Application", "GridTypeNchecked", CStr(False)))

            blnUseSuperCatchmentsYes = CBool(INIAccess.INIRead(strINIFile, "Application", "UseSuperCatchmentsYes", CStr(False)))

            strAttributeToBeAllocated = INIAccess.INIRead(strINIFile, "Application", "AttributeToBeAllocated", "VALUE")

            ' Numeric defaults go through the same text round trip. A missing key gives "300" and
            ' then 300. CInt rounds fractional text, so "12.5" becomes 12.
            intSQLConnectionTimeout = CInt(INIAccess.INIRead(strINIFile, "Application", "SQLConnectionTimeout", CStr(300)))
            intSQLCommandTimeOut = CInt(INIAccess.INIRead(strINIFile, "Application", "SQLCommandTimeOut", CStr(300)))
            intSQLBulkCopyTimeout = CInt(INIAccess.INIRead(strINIFile, "Application", "SQLBulkCopyTimeout", CStr(3600)))
            intSQLBatchSize = CInt(INIAccess.INIRead(strINIFile, "Application", "SQLBatchSize", CStr(500)))

            strAttributePath = INIAccess.INIRead(strINIFile, "Application", "AttributePath", "Unknown")
            ' Forced to "Unknown" on every load, regardless of any AttributeFile key in the INI.
            strAttributeFile = "Unknown"
            strValidVPUs = INIAccess.INIRead(strINIFile, "Application", "ValidVPUs", "Unknown")
            strSuperCatch = INIAccess.INIRead(strINIFile, "Application", "SuperCatch", "Unknown")
            ' The values are assigned through the properties, which store them back into the same
            ' fields just read.
            Me.ValidVPUs = strValidVPUs
            Me.SuperCatch = strSuperCatch

            strAllocationFile = INIAccess.INIRead(strINIFile, "Application", "AllocationFile", "Unknown")
            strAppendedAllocationFile = INIAccess.INIRead(strINIFile, "Application", "AppendedAllocationFile", "Unknown")
            strAccumulationFileTotal = INIAccess.INIRead(strINIFile, "Application", "AccumulationFileTotal", "Unknown")
            strAccumulationFileDivergence = INIAccess.INIRead(strINIFile, "Application", "AccumulationFileDivergence", "Unknown")

            ' DataSource defaults to an empty string.
            strDataSource = INIAccess.INIRead(strINIFile, "Application", "DataSource", "")

            ' This three-way choice on ApplicationMachine decides whether the form survives the
            ' load. The values are "Unknown" (key missing), "D" (keep running) and any other value
            ' (treated as wrong).
            If strApplicationMachine = "Unknown" Then
                strMessage = "One or more CA3TV2 start-up parameters were not found. CA3TV2 is not installed correctly and must close."
                Using w As StreamWriter = File.AppendText(strApplicationPath + "\Active.Log")
                    LogEvent(strMessage, w, True)
                    w.Close()
                End Using
                strMessage = Nothing

                MsgBox("One or more CA3TV2 start-up parameters were not found. CA3TV2 is not installed correctly and must close.")
                blnUpdateINI = False
            ElseIf strApplicationMachine = "D" Then
                ' This is the only path that keeps the form open. It jumps past Me.Close to the
                ' end of the Sub. Only here, with every key read, is the INI saved on close; a
                ' key that CBool or CInt cannot convert stops the load before this point.
                blnUpdateINI = True
                GoTo ReturnExitSubPoint
            Else
                strMessage = "One or more CA3TV2 start-up parameters are not correct. CA3TV2 is not installed correctly and must close."
                Using w As StreamWriter = File.AppendText(strApplicationPath + "\Active.Log")
                    LogEvent(strMessage, w, True)
                    w.Close()
                End Using
                strMessage = Nothing

                MsgBox("One or more CA3TV2 start-up parameters are not correct. CA3TV2 is not installed correctly and must close.")
                blnUpdateINI = False
            End If

        End If

        ' Reached by the missing-INI, "Unknown" and other-machine paths. Each has set blnUpdateINI
        ' False, so the FormClosing this raises saves nothing.
        Me.Close()
        Exit Sub

ReturnExitSubPoint:
        strINIFile = Nothing

    End Sub
    ''' <summary>
    ''' The form is disabled and immediately enabled again, so it always ends up enabled after it is
    ''' shown.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' disable form
        Me.Enabled = False

        ' enable form
        Me.Enabled = True

    End Sub
    ''' <summary>
    ''' Saves the settings to the INI through the properties, so values changed while the app ran
    ''' are kept. ApplicationMachine, DebugMode, ValidVPUs, SuperCatch and the SQL settings are not
    ''' written here.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim fileName As String

        If blnUpdateINI = True Then
            ' Uses strApplicationPath, so a value set through ApplicationPath during the session
            ' changes where the INI is written.
            fileName = strApplicationPath + "\" + My.Application.Info.Title + ".ini"

            INIAccess.INIWrite(fileName, "Application", "ValueList", Me.ValueList)
            INIAccess.INIWrite(fileName, "Application", "FieldNameList", Me.FieldNameList)
            INIAccess.INIWrite(fileName, "Application", "OutputTypeList", Me.OutputTypeList)

            INIAccess.INIWrite(fileName, "Application", "GridTypeNchecked", CStr(Me.GridTypeNchecked))
            INIAccess.INIWrite(fileName, "Application", "VPUID", Me.VPUId)

            INIAccess.INIWrite(fileName, "Application", "UseSuperCatchmentsYes", CStr(Me.UseSuperCatchments))

            INIAccess.INIWrite(fileName, "Application", "TempWorkAreaPath", Me.TempWorkAreaPath)

            INIAccess.INIWrite(fileName, "Application", "NHDPlusCatchmentPath", Me.NHDPlusCatchmentPath)
            INIAccess.INIWrite(fileName, "Application", "NHDPlusAttributePath", Me.NHDPlusAttributePath)
            INIAccess.INIWrite(fileName, "Application", "NHDPlusGlobalDataPath", Me.NHDPlusGlobalDataPath)

            INIAccess.INIWrite(fileName, "Application", "AttributePath", Me.AttributePath)

            ' Skips the key while no file has been chosen, so an earlier stored AttributeFile is
            ' not overwritten with "Unknown".
            If Me.AttributeFile <> "Unknown" Then
                INIAccess.INIWrite(fileName, "Application", "AttributeFile", Me.AttributeFile)
            End If

            INIAccess.INIWrite(fileName, "Application", "AllocationFile", Me.AllocationFile)
            INIAccess.INIWrite(fileName, "Application", "AppendedAllocationFile", Me.AppendedAllocationFile)
            INIAccess.INIWrite(fileName, "Application", "AccumulationFileTotal", Me.AccumulationFileTotal)
            INIAccess.INIWrite(fileName, "Application", "AccumulationFileDivergence", Me.AccumulationFileDivergence)

            INIAccess.INIWrite(fileName, "Application", "DataSource", Me.DataSource)
            INIAccess.INIWrite(fileName, "Application", "AttributeToBeAllocated", Me.AttributeToBeAllocated)

            ' Keeps a copy of the active log named after the application, replacing any older
            ' copy. Resume Next lets a failed copy, such as a locked file, pass without stopping
            ' the close.
            If My.Computer.FileSystem.FileExists(strApplicationPath + "\Active.Log") Then
                On Error Resume Next
                My.Computer.FileSystem.CopyFile(strApplicationPath + "\Active.Log", strApplicationPath + "\" + My.Application.Info.Title + ".log", True)
                On Error GoTo 0
            End If
            fileName = Nothing
        End If

        ' Cleared so that a later FormClosing on this form does not write the settings a second
        ' time.
        blnUpdateINI = False
    End Sub
    ''' <summary>
    ''' Reloads the About text on demand. Unlike the check at load, a missing file here is only
    ''' shown to the user, not logged.
    ''' </summary>
    Private Sub lblAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbout.Click
        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "About.rtf") = True Then
            rtxtbxMain.LoadFile(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "About.rtf")
        Else
            MsgBox("CA3TV2 About was not found.  CA3TV2 may not be installed correctly.")
            rtxtbxMain.Text = " "
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' A live window is restored from minimized and brought forward instead of being duplicated. A
    ''' closed, disposed one is rebuilt. The constructor receives this form.
    ''' </summary>
    Private Sub lblAllocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAllocate.Click
        If Not IsNothing(nfrmAllocate) Then
            If nfrmAllocate.IsDisposed = False Then
                nfrmAllocate.WindowState = FormWindowState.Normal
                nfrmAllocate.BringToFront()
            Else
                nfrmAllocate = New frmAllocate(Me)
                nfrmAllocate.Show()
            End If
        Else
            nfrmAllocate = New frmAllocate(Me)
            nfrmAllocate.Show()
        End If

    End Sub
    ''' <summary>
    ''' The Append label opens the drainage-area form, using the same single-instance rule as the
    ''' Allocate label.
    ''' </summary>
    Private Sub lblAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAppend.Click
        If Not IsNothing(nfrmBldDrainageArea) Then
            If nfrmBldDrainageArea.IsDisposed = False Then
                nfrmBldDrainageArea.WindowState = FormWindowState.Normal
                nfrmBldDrainageArea.BringToFront()
            Else
                nfrmBldDrainageArea = New frmBldDrainageArea(Me)
                nfrmBldDrainageArea.Show()
            End If
        Else
            nfrmBldDrainageArea = New frmBldDrainageArea(Me)
            nfrmBldDrainageArea.Show()
        End If
    End Sub
    ''' <summary>
    ''' Same single-instance handling, for the accumulate form.
    ''' </summary>
    Private Sub lblAccumulate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAccumulate.Click
        If Not IsNothing(nfrmAccumulate) Then
            If nfrmAccumulate.IsDisposed = False Then
                nfrmAccumulate.WindowState = FormWindowState.Normal
                nfrmAccumulate.BringToFront()
            Else
                nfrmAccumulate = New frmAccumulate(Me)
                nfrmAccumulate.Show()
            End If
        Else
            nfrmAccumulate = New frmAccumulate(Me)
            nfrmAccumulate.Show()
        End If

    End Sub
    ''' <summary>
    ''' Deletes the log files only after the user confirms.
    ''' </summary>
    Private Sub lblDeleteLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDeleteLog.Click
        Dim intResp As Integer
        Dim strMsg As String = "Are you sure you want to delete the log file?"
        Dim strTitle As String = "Confirm Delete"

        ' MsgBox returns a MsgBoxResult, held here as an Integer. Only OK leads to deletion;
        ' Cancel or closing the box leaves both logs in place.
        intResp = MsgBox(strMsg, MsgBoxStyle.OkCancel, strTitle)
        If intResp = MsgBoxResult.Ok Then
            ' This delete is not wrapped by On Error, so a failure to delete Active.Log raises an
            ' exception.
            If My.Computer.FileSystem.FileExists(strApplicationPath + "\Active.Log") Then
                My.Computer.FileSystem.DeleteFile(strApplicationPath + "\Active.Log")
            End If
            ' The copy that closing keeps beside Active.Log. Errors deleting it are ignored.
            If My.Computer.FileSystem.FileExists(strApplicationPath + "\" + My.Application.Info.Title + ".log") Then
                On Error Resume Next
                My.Computer.FileSystem.DeleteFile(strApplicationPath + "\" + My.Application.Info.Title + ".log")
                On Error GoTo 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads the Help text into the same box used for About. When the file is missing, the code
    ''' logs the fact, blanks the box and warns the user.
    ''' </summary>
    Private Sub lblHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHelp.Click
        If System.IO.File.Exists(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "Help.rtf") = True Then
            rtxtbxMain.LoadFile(My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + "Help.rtf")
        Else
            Dim strLine As String
            strLine = "CA3TV2 Help was not found. CA3TV2 may not be installed correctly."
            Using w As StreamWriter = File.AppendText(strApplicationPath + "\Active.Log")
                LogEvent(strLine, w, True)
                w.Close()
            End Using
            strLine = Nothing
            rtxtbxMain.Text = " "
            MsgBox("CA3TV2 Help was not found. CA3TV2 may not be installed correctly.")
        End If
    End Sub
    ''' <summary>
    ''' Closing raises FormClosing, which saves the settings when the load succeeded.
    ''' </summary>
    Private Sub lblQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The hover and leave pairs give each menu label a raised 3D border while the pointer is over
    ''' it and remove the border when the pointer leaves.
    ''' </summary>
    Private Sub lblAbout_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbout.MouseHover
        lblAbout.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub lblAbout_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbout.MouseLeave
        lblAbout.BorderStyle = BorderStyle.None
    End Sub
    Private Sub lblAllocate_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAllocate.MouseHover
        lblAllocate.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub lblAllocate_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAllocate.MouseLeave
        lblAllocate.BorderStyle = BorderStyle.None
    End Sub
    Private Sub lblDeleteLog_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDeleteLog.MouseHover
        lblDeleteLog.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub lblDeleteLog_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDeleteLog.MouseLeave
        lblDeleteLog.BorderStyle = BorderStyle.None
    End Sub
    Private Sub lblHelp_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHelp.MouseHover
        lblHelp.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub lblHelp_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHelp.MouseLeave
        lblHelp.BorderStyle = BorderStyle.None
    End Sub
    Private Sub lblQuit_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQuit.MouseHover
        lblQuit.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub lblQuit_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblQuit.MouseLeave
        lblQuit.BorderStyle = BorderStyle.None
    End Sub

    ''' <summary>
    ''' Writes one log entry to the given writer. When blnHeader is True, it first writes a blank
    ''' line and a timestamp line, then writes the message indented as "  :message". The caller owns
    ''' the writer and closes it.
    ''' </summary>
    Public Sub LogEvent(ByVal logMessage As String, ByVal w As TextWriter, ByVal blnHeader As Boolean)
        Dim strMonth As String
        Dim strDay As String

        If blnHeader = True Then
            strMonth = CStr(DateTime.Now.Month)
            strDay = CStr(DateTime.Now.Day)
            ' Pads the month and day to two digits so the stamp sorts as year, month, day. Month 3
            ' and day 5 become "03" and "05", giving the year followed by 0305.
            If Len(strMonth) = 1 Then
                strMonth = "0" + strMonth
            End If
            If Len(strDay) = 1 Then
                strDay = "0" + strDay
            End If

            w.Write(vbCrLf)
            ' The line holds the padded date, a dash, and the local long time string, which comes
            ' from the current culture.
            w.WriteLine("{0}{1}{2} - {3}", DateTime.Now.Year, strMonth, strDay, DateTime.Now.ToLongTimeString(), strSessionID)
        End If

        w.WriteLine("  :{0}", logMessage)
        ' Update the underlying file.
        w.Flush()
    End Sub
    ''' <summary>
    ''' Any link clicked in the About or Help text is passed to Process.Start, which opens it with
    ''' the shell's default handler.
    ''' </summary>
    Private Sub rtxtbxMain_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles rtxtbxMain.LinkClicked
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

    ' Properties
    Public Property ApplicationPath() As String
        Get
            Return strApplicationPath
        End Get
        Set(value As String)
            ' Changing this also changes where Active.Log is appended, where the log copy goes and
            ' where the INI is saved on close. The INI read at load and the About and Help files
            ' still come from the startup folder.
            strApplicationPath = value
        End Set
    End Property

    Public Property ApplicationMachine() As String
        Get
            Return strApplicationMachine
        End Get
        Set(value As String)
            ' Load's decision rests on the value read from the INI, so setting this later does not
            ' change whether settings are saved.
            strApplicationMachine = value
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
    Public Property TempWorkAreaPath() As String
        Get
            Return strTempWorkAreaPath
        End Get
        Set(value As String)
            strTempWorkAreaPath = value
        End Set
    End Property
    Public Property SessionID() As String
        Get
            Return strSessionID
        End Get
        Set(value As String)
            ' This setter is the only way strSessionID gets a value.
            strSessionID = value
        End Set
    End Property
    Public Property GridTypeNchecked() As Boolean
        Get
            Return blnGridTypeNchecked
        End Get
        Set(value As Boolean)
            blnGridTypeNchecked = value
        End Set
    End Property
    Public Property AttributePath() As String
        Get
            Return strAttributePath
        End Get
        Set(value As String)
            strAttributePath = value
        End Set
    End Property
    Public Property AttributeFile() As String
        Get
            Return strAttributeFile
        End Get
        Set(value As String)
            ' Set this to any value other than "Unknown" to have it saved under AttributeFile on
            ' close.
            strAttributeFile = value
        End Set
    End Property
    Public Property AllocationFile() As String
        Get
            Return strAllocationFile
        End Get
        Set(value As String)
            strAllocationFile = value
        End Set
    End Property
    Public Property AppendedAllocationFile() As String
        Get
            Return strAppendedAllocationFile
        End Get
        Set(value As String)
            strAppendedAllocationFile = value
        End Set
    End Property
    Public Property AccumulationFileTotal() As String
        Get
            Return strAccumulationFileTotal
        End Get
        Set(value As String)
            strAccumulationFileTotal = value
        End Set
    End Property
    Public Property AccumulationFileDivergence() As String
        Get
            Return strAccumulationFileDivergence
        End Get
        Set(value As String)
            strAccumulationFileDivergence = value
        End Set
    End Property
    Public Property UpdateINI() As String
        Get
            ' Exposes the flag as text: True gives "True" and False gives "False".
            Return CStr(blnUpdateINI)
        End Get
        Set(value As String)
            ' CBool accepts "True" or "False" and also numeric text, where "0" gives False and any
            ' other number gives True. Other text throws, so callers should pass one of these
            ' forms.
            blnUpdateINI = CBool(value)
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
    Public Property DataSource() As String
        Get
            Return strDataSource
        End Get
        Set(value As String)
            strDataSource = value
        End Set
    End Property
    Public Property DebugMode() As String
        Get
            Return strDebugMode
        End Get
        Set(value As String)
            ' Changes last only for the session, since DebugMode is not saved on close.
            strDebugMode = value
        End Set
    End Property
    Public Property VPUId() As String
        Get
            Return strVPUID
        End Get
        Set(value As String)
            ' Saved under the INI key VPUID, which is spelled in capitals unlike this property
            ' name.
            strVPUID = value
        End Set
    End Property
    Public Property UseSuperCatchments() As Boolean
        Get
            Return blnUseSuperCatchmentsYes
        End Get
        Set(value As Boolean)
            ' Saved under the INI key UseSuperCatchmentsYes as "True" or "False".
            blnUseSuperCatchmentsYes = value
        End Set
    End Property
    Public Property ValidVPUs() As String
        Get
            Return strValidVPUs
        End Get
        Set(value As String)
            ' Not saved on close; the next start reloads the INI value.
            strValidVPUs = value
        End Set
    End Property
    Public Property SuperCatch() As String
        Get
            Return strSuperCatch
        End Get
        Set(value As String)
            ' Not saved on close either, so only the INI decides the value at startup.
            strSuperCatch = value
        End Set
    End Property
    Public Property AttributeToBeAllocated() As String
        Get
            Return strAttributeToBeAllocated
        End Get
        Set(value As String)
            ' Defaults to "VALUE" when the INI lacks the key, and is saved back on close.
            strAttributeToBeAllocated = value
        End Set
    End Property

    Public Property SQLConnectionTimeout() As Integer
        Get
            Return intSQLConnectionTimeout
        End Get
        Set(value As Integer)
            ' The loaded default is 300. The value is not saved on close.
            intSQLConnectionTimeout = value
        End Set
    End Property
    Public Property SQLCommandTimeOut() As Integer
        Get
            Return intSQLCommandTimeOut
        End Get
        Set(value As Integer)
            ' The loaded default is 300. The value is not saved on close.
            intSQLCommandTimeOut = value
        End Set
    End Property
    Public Property SQLBulkCopyTimeout() As Integer
        Get
            Return intSQLBulkCopyTimeout
        End Get
        Set(value As Integer)
            ' The loaded default is 3600, larger than the other two timeouts. It is not saved on
            ' close.
            intSQLBulkCopyTimeout = value
        End Set
    End Property
    Public Property SQLBatchSize() As Integer
        Get
            Return intSQLBatchSize
        End Get
        Set(value As Integer)
            ' The loaded default is 500. A change here holds only until the application exits.
            intSQLBatchSize = value
        End Set
    End Property

End Class
