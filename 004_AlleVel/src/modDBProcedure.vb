' Runs a stored procedure chosen by a numeric type, appending the integer arguments as ADO input
' parameters and executing on the connection held by modSysCommon.G_objService. Returns True only
' when a procedure name was chosen and Execute raised no error; errors are logged through the same
' service.
Imports ADODB


Module modDBProcedure

Public Function ExecProcedure(ByVal lPrcType As Integer _
            , ByVal lOPType As Integer _
            , ByVal lKey As Integer _
            , ByVal lKey1 As Integer _
            , ByVal strPara As String _
            , ByVal strPara1 As String) As Boolean
    Dim objCmd As ADODB.Command
    Dim objPara As ADODB.Parameter


    objCmd = New ADODB.Command()
    objPara = New ADODB.Parameter()
    On Error GoTo errDeal
    ExecProcedure = False
    Dim strCmd As String = ""

    ' Only type 100 selects a procedure; any other value leaves strCmd empty, so nothing runs and
    ' False is returned.
    Select Case lPrcType

        Case 100 '更换商品状态
            strCmd = "AW_ChangeSaleBaseStatus"
            objCmd.Parameters.Append(objCmd.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
            objCmd.Parameters.Append(objCmd.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
    End Select

    If Len(strCmd) > 0 Then
        objCmd.ActiveConnection = modSysCommon.G_objService.DBConnection
        objCmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        objCmd.CommandText = strCmd
        objCmd.Execute()
        ExecProcedure = True
    End If

    Exit Function
' Errors from building parameters or executing land here, and the log pairs the procedure name
' with the error text.
errDeal:
    ExecProcedure = False
    modSysCommon.G_objService.Sys_WriteDebug("ExecProcedure", strCmd & "--" & Err.Description)
End Function
End Module
