''' <summary>
''' Builds SQL from a stored system-setting template, replacing each %ParaN% placeholder with the
''' Nth comma-separated item of strParas; an empty template stays empty.
''' </summary>
Friend Module modSvcCommon
    Public Function GetSysSetSQL(ByVal lSysSetIdx As Integer, ByVal strParas As String) As String
        Dim i As Integer
        Dim strSQL As String

        strSQL = modDBSys.DBSys_GetSystemSetMemory(lSysSetIdx)
        If strSQL <> "" Then
            For i = 1 To FC_SeperateGetCount(strParas, ",")
                strSQL = Replace(strSQL, "%Para" & CStr(i) & "%", FC_SeperateGetItem(strParas, i, ","))
            Next
        End If
        GetSysSetSQL = strSQL
    End Function
End Module
