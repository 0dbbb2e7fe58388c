' Offers ExecProcedure, an entry point for database procedures whose Boolean result callers can
' test; it returns without executing any ADODB command.
Imports ADODB
Module modDBProcedure

    Public Function ExecProcedure(ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        Dim objCmm As New Command
        Dim objPara As New Parameter

        ' Returns True for every combination of arguments.
        ExecProcedure = True

        Exit Function

    End Function

End Module
