' Runs one of two stored procedures on the service's database connection, chosen by lPrcType, with
' integer input parameters. Type 1 passes lKey as the order bill ID; type 200 passes lOPType, then
' lKey as the main ID. Any other type leaves the procedure name empty, so nothing runs and the
' result stays False.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex
Module modDBProcedure
    Public Function ExecProcedure(ByVal G_objService As CalvoBex.SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        '--------------------------------------------------------------------------------
        '功能描述：执行数据库程序
        '参数说明：G_objService as CalvoBex.syservernuyService , ByVal lPrcType as Integer,ByVal lOPType as Integer,ByVal lKey as Integer,ByVal lKey1 as Integer,ByVal strPara as string,ByVal strPara1 as string
        '--------------------------------------------------------------------------------

        Dim cmdTemp As New ADODB.Command
        Dim prmTemp As New ADODB.Parameter

        ' Any error raised while building or executing the command jumps to the label at the end,
        ' which leaves the result False.
        On Error GoTo Err_ExecProcedure

        ExecProcedure = False

        Dim strPrcName As String = ""

        Select Case lPrcType
            Case 1
                strPrcName = "App_CaculateProfit"
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, lKey))

            Case 200 'WMS分拨入库作业
                strPrcName = "AW_WMSInMain"
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, lKey))
        End Select

        If Len(strPrcName) > 0 Then
            cmdTemp.ActiveConnection = G_objService.DBConnection
            cmdTemp.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            cmdTemp.CommandText = strPrcName

            ' The result becomes True only after Execute returns without an error.
            cmdTemp.Execute()
            ExecProcedure = True
        End If

        Exit Function
Err_ExecProcedure:
    End Function
End Module
