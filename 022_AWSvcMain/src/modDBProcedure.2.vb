' Runs one of a fixed set of stored procedures on the service's database connection, chosen by
' lPrcType. The Select Case maps each type to a procedure name and appends that procedure's
' integer input parameters, built from lKey, lKey1 and lOPType. A type with no matching case
' leaves the name empty, so nothing runs and the result is False. Any error jumps to ExitHere,
' which returns False and writes the arguments to the service's debug log.
Imports CalvoBex.SysConst

Module modDBProcedure
    ''' <summary>
    ''' lKey goes to every procedure, while lKey1 is read only for K_PRC_CONMBL_EXP_INCONTAINER. The
    ''' result is True only after Execute returns without raising an error.
    ''' </summary>
    Public Function ExecProcedure(ByVal G_objService As CalvoBex.SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        Dim objComm As New ADODB.Command
        Dim objParm As New ADODB.Parameter
        Dim strPrcName As String
        Dim strVals As String

        ' The handler is set before any parameter is built, so failures while building parameters,
        ' connecting or executing all end at ExitHere.
        On Error GoTo ExitHere
        ExecProcedure = False
        ' An empty name means no case matched; the Len check after the Select relies on this
        ' starting value.
        strPrcName = ""

        Select Case lPrcType

            Case SysPrcTypeConstants.K_PRC_CALPROFIT
                strPrcName = "App_CaculateProfit"
                ' ADO binds stored-procedure parameters by position by default, so the append
                ' order must match the procedure's parameter order. Size 0 is accepted because
                ' adInteger is a fixed-length type.
                objComm.Parameters.Append(objComm.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_CALFEEDETAIL
                strPrcName = "App_CaculateDetail"
                objComm.Parameters.Append(objComm.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_CONMBL_EXP_SPECONSIGN
                strPrcName = "App_CaculateOBLSea"
                objComm.Parameters.Append(objComm.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_CALTRUCK
                strPrcName = "App_CaculateTruck"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                ' This case appends the main ID before the operation type, while several cases
                ' below put lOPType first. When adding a case, copy the order of the target
                ' procedure, not of a neighbouring case.
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case SysPrcTypeConstants.K_PRC_CALVSLSCHEDULE
                strPrcName = "App_CaculateVslSchedule"
                ' Assigning the Integer to a String gives its decimal text (42 becomes "42"), and
                ' that text becomes the value of the adInteger parameter @lScheduleIndex.
                strVals = lKey
                objParm = objComm.CreateParameter("@lScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, strVals)
                objComm.Parameters.Append(objParm)

            Case SysPrcTypeConstants.K_PRC_CONMBL_EXP_INCONTAINER
                strPrcName = "App_OprateMBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                ' The only case that uses lKey1, passing it as the order-bill ID. lKey goes in as
                ' the main ID and lOPType as @lOPIdx.
                objComm.Parameters.Append(objComm.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey1))
                objComm.Parameters.Append(objComm.CreateParameter("@lOPIdx", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case SysPrcTypeConstants.K_PRC_EXP_OTHER
                strPrcName = "App_PrcContainer"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_BIL_CON_IN
                strPrcName = "App_PrcConBill"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_BIL_INCASE
                strPrcName = "App_PrcMakeAcc"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_BIL_IN
                strPrcName = "App_PrcMakeInvo"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_MBL_GEN
                strPrcName = "App_PrcMakeMBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_MBL_ADD_HBL
                strPrcName = "App_PrcMBLAddHBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            ' The AW_SvcChk procedures take the operation type first and the record ID second,
            ' while the AW_SvcOver procedures below take the ID first.
            Case SysPrcTypeConstants.K_PRC_SVC_CHKMBL
                strPrcName = "AW_SvcChkMBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case SysPrcTypeConstants.K_PRC_SVC_CHKHBL
                strPrcName = "AW_SvcChkHBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_OVERMBL
                strPrcName = "AW_SvcOverMBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
            Case SysPrcTypeConstants.K_PRC_SVC_OVERHBL
                strPrcName = "AW_SvcOverHBL"
                objComm.Parameters.Append(objComm.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

            Case SysPrcTypeConstants.K_PRC_SVC_STK_CHKCARGOITEM
                strPrcName = "AW_SvcChkStkCargoDtl"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_STK_CHKSTKINMAIN
                strPrcName = "AW_SvcChkStkInMain"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_STK_CHKSTKINITEM
                strPrcName = "AW_SvcChkStkInItem"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_STK_CHKSTKOUTMAIN
                strPrcName = "AW_SvcChkStkOutMain"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_STK_CHKOUTITEM
                strPrcName = "AW_SvcChkStkOutItem"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case SysPrcTypeConstants.K_PRC_SVC_TRKITEM
                strPrcName = "AW_SvcTrkItem"
                objComm.Parameters.Append(objComm.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            ' A single main-ID parameter; lOPType is not passed to this procedure.
            Case SysPrcTypeConstants.K_PRC_SVC_CHECKESTIMATEPAYDATE
                strPrcName = "AW_CheckEstimatePayDate"
                objComm.Parameters.Append(objComm.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
        End Select

        ' Connection, command type and name are set only when a case matched. adCmdStoredProc
        ' makes ADO call strPrcName as a procedure with the parameters appended above. Rows the
        ' procedure might return are not read.
        If Len(strPrcName) > 0 Then
            objComm.ActiveConnection = G_objService.DBConnection
            objComm.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            objComm.CommandText = strPrcName
            objComm.Execute()
            ExecProcedure = True
        End If
        ' Keeps the success path from falling into the error label and resetting the result to
        ' False.
        Exit Function
        ' --------------------------------------------------------------------
        ' 错误跳转
        ' --------------------------------------------------------------------
ExitHere:
        ExecProcedure = False
        ' The log entry joins the procedure name, Err.Description and every argument except the
        ' service. strPrcName shows which case was chosen when the failure happened.
        G_objService.Sys_WriteDebug("ExecProcedure", strPrcName & "--" & Err.Description & "--lPrcType:" & lPrcType & "--lOPType:" & lOPType & "--lKey:" & lKey & "--lKey1:" & lKey1 & "--strPara:" & strPara & "--strPara1:" & strPara1)
    End Function
End Module
