Imports CalvoBex
Module modDBProcedure
    ''' <summary>
    ''' Runs the check procedure of a bill after it is saved: 50 主提单检查 (AW_SvcChkMBL @lOBLID),
    ''' 51 分提单检查 (AW_SvcChkHBL @lHBLID), the same procedures the modDBProcedure modules of the
    ''' other parts run. Any other lPrcType runs nothing and returns False; a failure is logged.
    ''' </summary>
    Function ExecProcedure(ByVal G_objService As SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        Dim cmdExec As New ADODB.Command
        Dim strSQL As String = ""
        Try
            Select Case lPrcType
                Case 50 '主提单检查
                    strSQL = "AW_SvcChkMBL"
                    cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                Case 51 '分提单检查
                    strSQL = "AW_SvcChkHBL"
                    cmdExec.Parameters.Append(cmdExec.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                Case Else
                    Return False
            End Select
            cmdExec.ActiveConnection = G_objService.DBConnection
            cmdExec.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            cmdExec.CommandText = strSQL
            cmdExec.Execute()
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ExecProcedure", strSQL & "--" & ex.Message & "--lPrcType:" & lPrcType & "--lOPType:" & lOPType & "--lKey:" & lKey)
            Return False
        End Try
    End Function
End Module
