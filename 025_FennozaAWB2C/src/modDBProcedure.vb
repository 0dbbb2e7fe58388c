' Runs one stored procedure picked by a numeric code and binds the caller's keys to it as integer
' input parameters on an ADO command. The Select Case maps each known code to a procedure name and
' appends that procedure's parameters. Only then, if a name was chosen, does the command get the
' service's connection and run. An unknown code leaves the name empty, so nothing runs and False
' is returned. Any ADO error jumps to the handler, which logs the procedure name with the error
' text and returns False instead of raising it.
Option Explicit On
Imports CalvoBex

Module modDBProcedure


    Public Function ExecProcedure(ByVal G_objService As SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean

        ' A new command is built on each call, so parameters from one call never carry over into
        ' another.
        Dim objCommand As New ADODB.Command
        ' Only code 8 assigns this variable; every other code appends the parameter object
        ' directly.
        Dim objParameter As New ADODB.Parameter


        On Error GoTo Err_Handle
        ' The result is set to False before anything can fail, so both an unknown code and an
        ' early error report failure.
        ExecProcedure = False

        Dim strSQL As String
        strSQL = ""

        Dim strPara2 As String
        ' ADO binds stored-procedure parameters by position unless NamedParameters is set, so the
        ' order of the Append calls in each Case must match the procedure's declared argument
        ' order. Codes 52 and 53 append the bill ID before the operation type, while 30, 36 and 69
        ' onward append the operation type first.
        Select Case lPrcType

            Case 1
                strSQL = "App_CaculateProfit"
                ' Size 0 is accepted because adInteger is a fixed-size type; the key value is
                ' given directly as the parameter value.
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 5
                strSQL = "App_CaculateOBLSea"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 6
                strSQL = "App_CaculateTruck"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 8
                strSQL = "App_CaculateVslSchedule"
                ' The integer key is held in a string here before being given as the value of an
                ' adInteger parameter, and ADO converts it to the integer type.
                strPara2 = lKey
                objParameter = objCommand.CreateParameter("@lScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, strPara2)
                objCommand.Parameters.Append(objParameter)

            ' This is the first code that binds the operation type together with the main ID.
            Case 30 '生成合同主条款
                strSQL = "App_PrcConBill"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 31 '生成费用结算单
                strSQL = "App_PrcMakeAcc"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 35 '生成主提单
                strSQL = "App_PrcMakeMBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 36 '主提单成分单
                strSQL = "App_PrcMBLAddHBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 50 '主提单检查
                strSQL = "AW_SvcChkMBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 51 '分提单检查
                strSQL = "AW_SvcChkHBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 52 '主提单操作成功
                ' The check codes 50 and 51 bind only the bill ID, but these completion codes also
                ' pass the operation type, after the ID.
                strSQL = "AW_SvcOverMBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case 53 '分提单操作成功
                strSQL = "AW_SvcOverHBL"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case 69 '订舱单检查货物信息(Main and order)
                strSQL = "AW_SvcChkStkCargoDtl"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 70 '入库单检查
                strSQL = "AW_SvcChkStkInMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 71 '入库单Item检查
                strSQL = "AW_SvcChkStkInItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 72 '出库单检查
                strSQL = "AW_SvcChkStkOutMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 73 '出库单Item检查
                strSQL = "AW_SvcChkStkOutItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            ' Codes 200 to 270 all share the same two-parameter shape, operation type then main
            ' ID; only the procedure name differs, so a new code of this kind needs only a new
            ' Case with its name.
            Case 200
                strSQL = "AW_WMSInMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 201 '仓库入库单Item
                strSQL = "AW_WMSInItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 205 '仓库出库单Main
                strSQL = "AW_WMSOutMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 206 '仓库出库单Item
                strSQL = "AW_WMSOutItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 210
                strSQL = "AW_WMSPallet"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 211
                strSQL = "AW_WMSPalletDtl"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 215
                strSQL = "AW_WMSOutPreItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 220 '仓库入库单Item
                strSQL = "AW_WMSInPreItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 225
                strSQL = "AW_WMSOutPreItemDtl"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 250  '海运进口订单主单
                strSQL = "AW_MMSInMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 251 '海运进口订单Item
                strSQL = "AW_MMSInItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 255
                strSQL = "AW_MMSOutMain"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 256 '海运出口订单Item
                strSQL = "AW_MMSOutItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 265
                strSQL = "AW_MMSOutPreItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 270 '海运进口订单预到报关
                strSQL = "AW_MMSInPreItem"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objCommand.Parameters.Append(objCommand.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 271 'B2C 任务
                strSQL = "AW_B2CExpress"
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                ' This is the only code whose key parameter is named as an order bill ID; the
                ' value still comes from lKey.
                objCommand.Parameters.Append(objCommand.CreateParameter("@lOrderBillId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

        End Select

        ' An empty name means no Case matched. The command is then never connected or executed,
        ' and the function falls through with False.
        If Len(strSQL) > 0 Then

            ' The connection belongs to the service. This code neither opens nor closes it, so it
            ' must already be open when the command is executed.
            objCommand.ActiveConnection = G_objService.DBConnection
            objCommand.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            objCommand.CommandText = strSQL
            ' Any rows or return values from the procedure are discarded; success here means only
            ' that Execute raised no error.
            objCommand.Execute()
            ExecProcedure = True
        End If
        Exit Function

' The error is logged, and nothing is rethrown.
Err_Handle:
        ' Each Case assigns the name before appending parameters, so the log line names the
        ' procedure even when parameter creation fails.
        ExecProcedure = False
        G_objService.Sys_WriteDebug("ExecProcedure", strSQL & " " & Err.Description)

    End Function

End Module
