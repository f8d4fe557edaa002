Imports CA3TV2

''' <summary>
''' The main window's jobs, started as the program starts it: CA3TV2.ini beside the test host
''' (Application.StartupPath, where frmMain reads and writes it) and beside the exe (where it checks
''' that it exists).
''' </summary>
Public Class MainTests
    Implements IDisposable

    ''' <summary>
    ''' frmMain reads and writes its ini and logs in Application.StartupPath, the test host's folder
    ''' here, so each test writes and removes them there.
    ''' </summary>
    Private Shared ReadOnly strHost As String = Application.StartupPath
    Private ReadOnly strExeIni As String = Path.Combine(Workspace.strExeFolder, "CA3TV2.ini")
    ''' <summary>
    ''' Read once per test instance so Dispose can put the shipped file back, whatever a test wrote.
    ''' </summary>
    Private ReadOnly strShippedIni As String = File.ReadAllText(Path.Combine(Workspace.strExeFolder, "CA3TV2.ini"))
    Private ReadOnly boxes As New Boxes

    ''' <summary>
    ''' Writes the same ini to both folders before the form exists, since showing the form runs its
    ''' load.
    ''' </summary>
    Private Function Start(ByVal strIni As String) As frmMain
        File.WriteAllText(Path.Combine(strHost, "CA3TV2.ini"), strIni)
        File.WriteAllText(strExeIni, strIni)
        Dim frmStarted As New frmMain
        frmStarted.Show()
        Return frmStarted
    End Function

    ''' <summary>
    ''' xUnit builds a new instance per test and disposes it afterwards, so every test starts
    ''' without the host's ini and logs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each strName As String In {"CA3TV2.ini", "Active.Log", "CA3TV2.log"}
            File.Delete(Path.Combine(strHost, strName))
        Next
        File.WriteAllText(strExeIni, strShippedIni)
        boxes.Dispose()
    End Sub

    <Fact>
    Public Sub StartWithMachineDKeepsTheMenuOpenWithAbout()
        ' The shipped ini has ApplicationMachine=D. With it, the form stays open on the About text
        ' and shows no box.
        Dim frmStarted As frmMain = Start(strShippedIni)
        Assert.True(frmStarted.Visible)
        Assert.Contains("allocates a raster attribute", frmStarted.rtxtbxMain.Text)
        Assert.Empty(boxes.lstMessages)
        frmStarted.Close()
    End Sub

    <Fact>
    Public Sub StartWithoutApplicationMachineLogsAndCloses()
        ' Without that key, the load logs the missing parameters, shows the box and closes the
        ' form.
        Dim frmStarted As frmMain = Start(strShippedIni.Replace("ApplicationMachine=D", ""))
        Assert.False(frmStarted.Visible)
        Assert.Contains("One or more CA3TV2 start-up parameters were not found", File.ReadAllText(Path.Combine(strHost, "Active.Log")))
        Assert.True(boxes.Showed("One or more CA3TV2 start-up parameters were not found"))
    End Sub

    ''' <summary>
    ''' The load stops at the key; the test takes the exception itself, as Mono's own handling of it
    ''' would leave no message loop for the tests after it.
    ''' </summary>
    <Fact>
    Public Sub ASettingThatCannotBeConvertedLeavesTheStoredSettingsOnClose()
        Dim lstLoadErrors As New List(Of Exception)
        ' Collects exceptions raised on the UI thread during load, instead of letting them end the
        ' message loop.
        Dim fnKeep As New Threading.ThreadExceptionEventHandler(Sub(objSender, e) lstLoadErrors.Add(e.Exception))
        AddHandler Application.ThreadException, fnKeep
        Try
            ' abc can't be read as a Boolean, so the load stops at that key. The ELEV written for
            ' AttributeToBeAllocated must still be in the host ini after Close.
            Start(strShippedIni.Replace("GridTypeNchecked=False", "GridTypeNchecked=abc").Replace("AttributeToBeAllocated=VALUE", "AttributeToBeAllocated=ELEV")).Close()
        Finally
            RemoveHandler Application.ThreadException, fnKeep
        End Try
        ' Exactly one exception, of type InvalidCastException, is expected.
        Assert.IsType(Of InvalidCastException)(lstLoadErrors.Single)
        Assert.Equal("ELEV", INIAccess.INIRead(Path.Combine(strHost, "CA3TV2.ini"), "Application", "AttributeToBeAllocated", ""))
    End Sub

    <Fact>
    Public Sub HelpAndAboutLoadTheirText()
        Dim frmStarted As frmMain = Start(strShippedIni)
        Raise(frmStarted, "lblHelp_Click", EventArgs.Empty)
        Assert.Contains("CA3TV2 Help", frmStarted.rtxtbxMain.Text)
        Raise(frmStarted, "lblAbout_Click", EventArgs.Empty)
        Assert.Contains("allocates a raster attribute", frmStarted.rtxtbxMain.Text)
        frmStarted.Close()
    End Sub

    <Fact>
    Public Sub DeleteLogAnsweredOkRemovesBothLogs()
        Dim frmStarted As frmMain = Start(strShippedIni)
        File.WriteAllText(Path.Combine(strHost, "Active.Log"), "x")
        File.WriteAllText(Path.Combine(strHost, "CA3TV2.log"), "x")
        ' Boxes answers OK by default, which lets the deletion go ahead.
        Raise(frmStarted, "lblDeleteLog_Click", EventArgs.Empty)
        Assert.True(boxes.Showed("Are you sure you want to delete the log file?"))
        Assert.False(File.Exists(Path.Combine(strHost, "Active.Log")))
        Assert.False(File.Exists(Path.Combine(strHost, "CA3TV2.log")))
        frmStarted.Close()
    End Sub

    <Fact>
    Public Sub QuitSavesChangedSettingsAndCopiesTheLog()
        Dim frmStarted As frmMain = Start(strShippedIni)
        File.WriteAllText(Path.Combine(strHost, "Active.Log"), "session log")
        ' Values changed here are written to the host ini on Quit, and Active.Log is copied to
        ' CA3TV2.log.
        frmStarted.VPUId = "10U"
        frmStarted.TempWorkAreaPath = "/tmp/work"
        Raise(frmStarted, "lblQuit_Click", EventArgs.Empty)
        Dim strIni As String = Path.Combine(strHost, "CA3TV2.ini")
        Assert.Equal("10U", INIAccess.INIRead(strIni, "Application", "VPUID", ""))
        Assert.Equal("/tmp/work", INIAccess.INIRead(strIni, "Application", "TempWorkAreaPath", ""))
        Assert.Equal("session log", File.ReadAllText(Path.Combine(strHost, "CA3TV2.log")))
    End Sub

    <Fact>
    Public Sub IniRulesCaseMissingSectionAndReplaceInPlace()
        Using ws As New Workspace
            Dim strIni As String = ws.Write("a.ini", "; settings", "[First]", "Key=1", "", "[Second]", "Other = two")
            ' Section and key names match regardless of case, and spaces around the value are
            ' trimmed.
            Assert.Equal("two", INIAccess.INIRead(strIni, "second", "OTHER", "none"))
            ' A missing section, like a missing file, gives the default.
            Assert.Equal("none", INIAccess.INIRead(strIni, "Third", "Other", "none"))
            Assert.Equal("none", INIAccess.INIRead(ws.Combine("missing.ini"), "First", "Key", "none"))
            INIAccess.INIWrite(strIni, "first", "key", "9")
            INIAccess.INIWrite(strIni, "First", "New", "3")
            INIAccess.INIWrite(strIni, "Third", "K", "v")
            ' The existing key is replaced in place, in the casing given on writing. A new key
            ' goes at the end of its section, before the blank line. A new section is appended at
            ' the end of the file.
            Assert.Equal({"; settings", "[First]", "key=9", "New=3", "", "[Second]", "Other = two", "[Third]", "K=v"}, File.ReadAllLines(strIni))
        End Using
    End Sub

End Class
