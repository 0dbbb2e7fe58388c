' Holds the shared service object the other modules rely on, which must be set before they run,
' plus a helper that appends captioned lines to a text file.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO


Module modCommon

    Public G_objService As CalvoBex.SysServer

    Public Sub WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        Dim sw As StreamWriter
        sw = New StreamWriter("C:\abc.txt", True)
        sw.WriteLine(strCaption & ": " & strDebug)
        sw.Close()
    End Sub


End Module
