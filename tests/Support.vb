Imports System.Reflection
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields

''' <summary>
''' Answers every message box shown while it lives: keeps its text and closes it with the answer
''' fnAnswer gives for that text (OK when none is given). A Windows Forms timer finds the box, as
''' it ticks inside the box's own modal loop.
''' </summary>
Public Class Boxes
    Implements IDisposable

    Public ReadOnly lstMessages As New List(Of String)
    Private ReadOnly fnAnswer As Func(Of String, DialogResult)
    Private ReadOnly setSeen As New HashSet(Of Form)
    Private WithEvents tmrPoll As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal fnAnswerFor As Func(Of String, DialogResult) = Nothing)
        fnAnswer = If(fnAnswerFor, Function(strText) DialogResult.OK)
        tmrPoll.Start()
    End Sub

    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPoll.Tick
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList
            If frmOpen.GetType.Name = "MessageBoxForm" AndAlso setSeen.Add(frmOpen) Then
                Dim strText As String = CStr(frmOpen.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmOpen))
                lstMessages.Add(strText)
                frmOpen.DialogResult = fnAnswer(strText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when a box whose text starts with strCode was shown.
    ''' </summary>
    Public Function Showed(ByVal strCode As String) As Boolean
        Return lstMessages.Any(Function(strText) strText.TrimStart.StartsWith(strCode))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrPoll.Stop()
        tmrPoll.Dispose()
    End Sub
End Class

''' <summary>
''' A fresh folder for one test's data, removed afterwards, and the program's folder, whose
''' Active.Log is cleared before and after.
''' </summary>
Public Class Workspace
    Implements IDisposable

    Public ReadOnly strFolder As String = Path.Combine(Path.GetTempPath(), "ca3tv2test" & Guid.NewGuid.ToString("N"))
    Public Shared ReadOnly strExeFolder As String = Path.GetDirectoryName(GetType(CA3TV2.frmMain).Assembly.Location)

    Public Sub New()
        Directory.CreateDirectory(strFolder)
        File.Delete(Path.Combine(strExeFolder, "Active.Log"))
    End Sub

    Public Function Combine(ByVal ParamArray strParts() As String) As String
        Return Path.Combine({strFolder}.Concat(strParts).ToArray)
    End Function

    Public Function Write(ByVal strName As String, ByVal ParamArray strLines() As String) As String
        Dim strPath As String = Combine(strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strPath))
        File.WriteAllLines(strPath, strLines)
        Return strPath
    End Function

    Public Shared Function ActiveLog() As String
        Dim strLog As String = Path.Combine(strExeFolder, "Active.Log")
        Return If(File.Exists(strLog), File.ReadAllText(strLog), "")
    End Function

    ''' <summary>
    ''' A dBase table with one numeric field per name and one row per array of values; a name
    ''' ending in "$" gives a text field.
    ''' </summary>
    Public Function WriteDbf(ByVal strName As String, ByVal strFields() As String, ByVal ParamArray objRows()() As Object) As String
        Dim strPath As String = Combine(strName)
        Dim lstFields As New List(Of DbfField)
        Directory.CreateDirectory(Path.GetDirectoryName(strPath))
        For Each strField As String In strFields
            If strField.EndsWith("$") Then
                lstFields.Add(New DbfCharacterField(strField.TrimEnd("$"c), 10))
            Else
                lstFields.Add(New DbfNumericInt64Field(strField))
            End If
        Next
        Using dbfOut As New DbfWriter(strPath, lstFields)
            For Each objRow As Object() In objRows
                dbfOut.Write(strFields.Select(Function(f, i) New KeyValuePair(Of String, Object)(f.TrimEnd("$"c), objRow(i))).ToDictionary(Function(kvp) kvp.Key, Function(kvp) kvp.Value))
            Next
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' An ASCII grid of 10 m cells with NoData -9999; gdal_translate turns it into a GeoTIFF when
    ''' the name ends in .tif.
    ''' </summary>
    Public Function WriteGrid(ByVal strName As String, ByVal ParamArray strRows() As String) As String
        Dim strPath As String = Combine(strName)
        Dim strAscii As String = Write(If(strName.EndsWith(".tif"), strName & ".asc", strName), {"ncols " & strRows(0).Split(" "c).Length, "nrows " & strRows.Length, "xllcorner 500000", "yllcorner 4000000", "cellsize 10", "NODATA_value -9999"}.Concat(strRows).ToArray)
        If strAscii <> strPath Then
            Process.Start(New ProcessStartInfo("gdal_translate", "-q -of GTiff " & strAscii & " " & strPath) With {.UseShellExecute = False}).WaitForExit()
        End If
        Return strPath
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(strFolder, True)
        File.Delete(Path.Combine(strExeFolder, "Active.Log"))
    End Sub
End Class

Public Module Reach
    ''' <summary>
    ''' Calls a form's private handler by name, as its event would.
    ''' </summary>
    Public Sub Raise(ByVal objForm As Object, ByVal strHandler As String, ByVal objArgs As EventArgs)
        objForm.GetType.GetMethod(strHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objForm, {objForm, objArgs})
    End Sub

    ''' <summary>
    ''' A main form with the settings the task windows read, as frmMain_Load leaves them.
    ''' </summary>
    Public Function NewMain(ByVal strTempFolder As String) As CA3TV2.frmMain
        Return New CA3TV2.frmMain With {.ApplicationPath = Workspace.strExeFolder, .TempWorkAreaPath = strTempFolder, .AttributePath = "", .AttributeFile = "Unknown",
            .AllocationFile = "", .AppendedAllocationFile = "", .AccumulationFileTotal = "", .AccumulationFileDivergence = "", .NHDPlusGlobalDataPath = "",
            .NHDPlusCatchmentPath = "", .NHDPlusAttributePath = "", .ValueList = "", .FieldNameList = "", .OutputTypeList = "", .DebugMode = "N", .VPUId = "",
            .ValidVPUs = "01,02,03N,10U,11", .SuperCatch = "10U,11", .AttributeToBeAllocated = "VALUE", .DataSource = ""}
    End Function
End Module
