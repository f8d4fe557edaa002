' Stand-in for Windows' Scripting.FileSystemObject (scrrun.dll), which can't be had here: there is
' no COM. It has the ProgId so that CreateObject("scripting.filesystemobject") succeeds; it has no
' members, as none is called.
Imports System.Runtime.InteropServices

Namespace Scripting

    <ComVisible(True), ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
    End Class

End Namespace
