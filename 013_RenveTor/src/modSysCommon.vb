' Declares two shared CalvoBex objects, both starting as Nothing. G_WriteDebug appends one
' timestamped line per call to Debug.Sys in the application base folder.
Option Strict Off
Option Explicit On

Module modSysCommon
	Public G_objService As CalvoBex.SysServer = Nothing
	Public G_Array As CalvoBex.SysArray = Nothing
    Public Sub G_WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        Dim strFileName As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "Debug.Sys"
        Dim ooo As New System.IO.StreamWriter(strFileName, True)
        ooo.WriteLine(Format(Now(), "yyyy-MM-dd HH:mm:ss") & "**" & strCaption & ": " & strDebug)
        ooo.Close()
    End Sub
End Module
