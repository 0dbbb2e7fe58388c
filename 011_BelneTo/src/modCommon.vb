' Holds the shared database service used by StkFeeItem and ExecProcedure, plus a helper appending
' caption-and-text lines to a fixed file.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Module modCommon

    Public G_objService As CalvoBex.SysServer

    Public Sub WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
        Dim tFile As System.IO.StreamWriter = New System.IO.StreamWriter("C:\abc.txt", True)
        tFile.WriteLine(strCaption & ": " & strDebug)
        tFile.Close()
        Exit Sub
    End Sub

End Module
