' Runs one stored procedure, chosen by a procedure-type code, on the service's database
' connection. ExecProcedure maps the code to a procedure name and appends integer input parameters
' built from the operation type and the record key. It then binds the command to
' G_objService.DBConnection and executes it without reading any result set. The Boolean result is
' True only when a name was matched and Execute returned without raising. An unmatched code or a
' runtime error yields False, and errors are also written through Sys_WriteDebug.
Imports ADODB
Imports Fennoza.CalvoBex
Imports Fennoza.AWSvcMain
Module modDBProcedure
    Public Function ExecProcedure(ByVal G_objService As SysServer, ByVal lPrcType As Integer, ByVal lOPType As Integer, ByVal lKey As Integer, ByVal lKey1 As Integer, ByVal strPara As String, ByVal strPara1 As String) As Boolean
        ' A new Command is built on every call, so parameters appended for one procedure never
        ' carry over to the next; lParam is used only by the vessel-schedule branch.
        Dim lCmd As New Command
        Dim lParam As New Parameter

        ' Any runtime error from CreateParameter, the connection assignment or Execute jumps to
        ' PROC_ERR, which skips the assignment of True.
        On Error GoTo PROC_ERR

        ' Set before any work so that every exit path, including an unmatched type code and the
        ' error handler, returns False unless Execute completes.
        ExecProcedure = False

        ' Starts empty so the Len test below can tell whether any Case matched; it is also put
        ' into the debug log text so a failure can be traced to its procedure.
        Dim strPrcName As String = ""
        Dim strTmpKey As String

        ' Each Case sets the procedure name and appends that procedure's parameters. ADO binds
        ' stored-procedure parameters by position by default, so the append order, not the @
        ' names, decides which value reaches which procedure argument. Codes not listed here leave
        ' strPrcName empty.
        Select Case lPrcType
            Case SYS_PRC_CALCULATEPROFIT
                strPrcName = "App_CaculateProfit"
                ' No size is given, which suits adInteger because it has a fixed length; an order
                ' bill ID of 42 in lKey is sent as @lOrderBillID = 42.
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOrderBillID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_CALCULATEOBLPROFIT
                strPrcName = "App_CaculateOBLSea"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOrderBillID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_CALCULATETRUCKPROFIT
                strPrcName = "App_CaculateTruck"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_CALCULATEVSLSCHEDULE
                strPrcName = "App_CaculateVslSchedule"
                ' Unlike the other branches, the key is handed to CreateParameter in its string
                ' form, so 7 becomes "7", and the parameter is held in lParam before being
                ' appended.
                strTmpKey = CStr(lKey)
                lParam = lCmd.CreateParameter("@lScheduleIndex", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , strTmpKey)
                lCmd.Parameters.Append(lParam)
            Case SYS_PRC_PRCCONBILL
                strPrcName = "App_PrcConBill"
                ' The operation type is appended before the main ID. Both are integers, so
                ' swapping these two lines would silently exchange their values rather than fail.
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_PRCMAKEACC
                strPrcName = "App_PrcMakeAcc"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_PRCMAKEMBL
                strPrcName = "App_PrcMakeMBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_PRCMBLADDHBL
                strPrcName = "App_PrcMBLAddHBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKMBL
                strPrcName = "AW_SvcChkMBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOBLID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKHBL
                strPrcName = "AW_SvcChkHBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lHBLID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCOVERMBL
                strPrcName = "AW_SvcOverMBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOBLID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
                ' Here the operation type follows the ID, the reverse of the App_PrcConBill and
                ' App_PrcMBLAddHBL branches; AW_SvcOverHBL below uses the same order as this
                ' branch.
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
            Case SYS_PRC_SVCOVERHBL
                strPrcName = "AW_SvcOverHBL"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lHBLID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
            ' This branch and every branch after it use the same two-parameter shape, @lOPType
            ' then @lMainID, and differ only in the procedure name.
            Case SYS_PRC_SVCCHKSTKCARGODTL
                strPrcName = "AW_SvcChkStkCargoDtl"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKSTKINMAIN
                strPrcName = "AW_SvcChkStkInMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKSTKINITEM
                strPrcName = "AW_SvcChkStkInItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKSTKOUTMAIN
                strPrcName = "AW_SvcChkStkOutMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_SVCCHKSTKOUTITEM
                strPrcName = "AW_SvcChkStkOutItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSINMAIN
                strPrcName = "AW_WMSInMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSINITEM
                strPrcName = "AW_WMSInItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSOUTMAIN
                strPrcName = "AW_WMSOutMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSOUTITEM
                strPrcName = "AW_WMSOutItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSPALLET
                strPrcName = "AW_WMSPallet"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSPALLETDTL
                strPrcName = "AW_WMSPalletDtl"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSOUTPREITEM
                strPrcName = "AW_WMSOutPreItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSINPREITEM
                strPrcName = "AW_WMSInPreItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_WMSOUTPREITEMDTL
                strPrcName = "AW_WMSOutPreItemDtl"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSINMAIN
                strPrcName = "AW_MMSInMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSINITEM
                strPrcName = "AW_MMSInItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSOUTMAIN
                strPrcName = "AW_MMSOutMain"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSOUTITEM
                strPrcName = "AW_MMSOutItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSOUTPREITEM
                strPrcName = "AW_MMSOutPreItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_MMSINPREITEM
                strPrcName = "AW_MMSInPreItem"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))
            Case SYS_PRC_PRCCONYINOUT
                strPrcName = "App_PrcConYInOut"
                lCmd.Parameters.Append(lCmd.CreateParameter("@lOPType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lOPType))
                lCmd.Parameters.Append(lCmd.CreateParameter("@lMainID", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, , lKey))

        End Select

        ' Runs only when a Case matched. Otherwise the function leaves with False and nothing is
        ' logged, because no error was raised.
        If Len(strPrcName) > 0 Then
            ' The connection is attached only after the parameters are built, which ADO allows.
            ' The command uses whatever connection the service currently holds, and any error from
            ' using it goes to PROC_ERR.
            lCmd.ActiveConnection = G_objService.DBConnection

            ' The stored-procedure command type makes ADO call strPrcName directly with the
            ' appended parameters instead of treating it as SQL text.
            lCmd.CommandType = CommandTypeEnum.adCmdStoredProc
            lCmd.CommandText = strPrcName

            ' Execute is called with no options and any returned recordset is discarded. Only the
            ' procedure's effects in the database and any raised error matter to the caller.
            lCmd.Execute()
            ExecProcedure = True
        End If

        ' Needed so a successful run does not fall into PROC_ERR and write a spurious log entry.
        Exit Function
' The error handler logs the error and falls through to End Function with the result still False.
PROC_ERR:
        ' Logs under the fixed tag "ExecProcedure" with the procedure name, a space and the error
        ' text, for example "AW_WMSInMain " followed by the description.
        G_objService.Sys_WriteDebug("ExecProcedure", strPrcName & " " & Err.Description)
    End Function
End Module
