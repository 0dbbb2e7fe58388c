' Runs one of a fixed set of stored procedures on the service's database connection through an
' ADODB Command. ExecProcedure maps the lPrcType code to a procedure name and appends that
' procedure's integer input parameters, built from lKey, lOPType and, in one case, lKey1. It
' returns True only when a name was chosen and Execute returned without raising; an unknown code
' returns False without touching the database. Any error jumps to a handler that writes the
' procedure name, the error text and all arguments to the service's debug log and returns False.
Option Strict Off
Option Explicit On 
Imports CalvoBex
Module modDBProcedure
    ''' <summary>
    ''' strPara and strPara1 feed only the debug log, and lKey1 is read only by the OPMBL case; a
    ''' new procedure type needs its own Case that both sets strSQL and appends that procedure's
    ''' parameters.
    ''' </summary>
    Function ExecProcedure(ByVal G_objService As SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, Optional ByVal lKey1 As Integer = 0, Optional ByVal strPara As String = "", Optional ByVal strPara1 As String = "") As Boolean
        Dim cmdExec As New ADODB.Command
        Dim lMainID As New ADODB.Parameter
        Dim bResult As Boolean
        ' Armed before any parameter is built, so a failing CreateParameter, Append, connection
        ' assignment or Execute all end in ErrHandle.
        On Error GoTo ErrHandle

        ' Set before any work so both the unmatched-code path and the error path return False;
        ' only a completed Execute turns it to True.
        ExecProcedure = False

        Dim strSQL As String
        strSQL = ""
        Dim strIndex As String
        ' ADODB binds these parameters by position unless NamedParameters is set, so the Append
        ' order in each Case must match the procedure's declared order. The order differs between
        ' cases, e.g. PrcChkMBL sends @lOPType then @lOBLID while PrcOverMBL sends @lOBLID then
        ' @lOPType.
        Select Case lPrcType
            Case EvaluationEngine.SvcProcedureTypeConstants.CaculateProfit
                strSQL = "App_CaculateProfit"
                ' Size 0 is enough here because adInteger is a fixed-size type; the value passed
                ' is lKey as given.
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.CaculateDetail
                strSQL = "App_CaculateDetail"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.CaculateOBL
                strSQL = "App_CaculateOBLSea"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.CaculateExcelSchedule
                strSQL = "App_CaculateTruck"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
            Case EvaluationEngine.SvcProcedureTypeConstants.CaculateAirSchedule
                strSQL = "App_CaculateVslSchedule"
                ' The key goes through a string: lKey = 15 becomes "15", and ADODB converts it
                ' back to the integer 15 for the adInteger parameter; Option Strict Off lets this
                ' assignment and the string value compile.
                strIndex = lKey
                lMainID = cmdExec.CreateParameter("@lScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, strIndex)
                cmdExec.Parameters.Append(lMainID)
            Case EvaluationEngine.SvcProcedureTypeConstants.OPMBL
                strSQL = "App_OprateMBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                ' Only case that reads lKey1; it travels with lKey as a second ID, and lOPType is
                ' sent under the name @lOPIdx instead of @lOPType.
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey1))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPIdx", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcContainer
                strSQL = "App_PrcContainer"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcConBill

                strSQL = "App_PrcConBill"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcMakeAcc

                strSQL = "App_PrcMakeAcc"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcMakeInvo
                strSQL = "App_PrcMakeInvo"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcMakeMBL
                strSQL = "App_PrcMakeMBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcMBLAddHBL
                strSQL = "App_PrcMBLAddHBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkMBL
                strSQL = "AW_SvcChkMBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkHBL
                strSQL = "AW_SvcChkHBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcOverMBL
                strSQL = "AW_SvcOverMBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case EvaluationEngine.SvcProcedureTypeConstants.PrcOverHBL
                strSQL = "AW_SvcOverHBL"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkStkCargoDtl

                strSQL = "AW_SvcChkStkCargoDtl"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkStkInMain
                strSQL = "AW_SvcChkStkInMain"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkStkInItem
                strSQL = "AW_SvcChkStkInItem"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkStkOutMain
                strSQL = "AW_SvcChkStkOutMain"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcChkStkOutItem
                strSQL = "AW_SvcChkStkOutItem"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcTrkItem
                strSQL = "AW_SvcTrkItem"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case EvaluationEngine.SvcProcedureTypeConstants.PrcTAReady
                strSQL = "AW_CheckEstimatePayDate"
                cmdExec.Parameters.Append(cmdExec.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
        End Select

        ' An empty strSQL means lPrcType matched no Case, so the command is never bound to a
        ' connection or run, and the result stays False.
        If Len(strSQL) > 0 Then
            ' Binds to whatever connection G_objService.DBConnection returns at call time.
            cmdExec.ActiveConnection = G_objService.DBConnection
            ' adCmdStoredProc makes CommandText a bare procedure name, and the parameters appended
            ' above become its inputs.
            cmdExec.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            cmdExec.CommandText = strSQL
            ' Runs without reading any returned rows or output values, so the True result only
            ' means the call did not raise.
            cmdExec.Execute()
            ExecProcedure = True

        End If

        ' Leaves before ErrHandle on the normal path, keeping the result set above.
        Exit Function

ErrHandle:
        bResult = False
        ' Logs under the name ExecProcedure, joining the procedure name, the error text and every
        ' argument with "--" so the failing call can be rebuilt from the log line.
        G_objService.Sys_WriteDebug("ExecProcedure", strSQL & "--" & Err.Description & "--lPrcType:" & lPrcType & "--lOPType:" & lOPType & "--lKey:" & lKey & "--lKey1:" & lKey1 & "--strPara:" & strPara & "--strPara1:" & strPara1)
        ' Exits instead of resuming, so the function returns the False assigned at the start and
        ' no exception reaches the caller.
        Exit Function

    End Function

End Module
