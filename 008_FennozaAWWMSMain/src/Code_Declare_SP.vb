' Runs database-side work through the SysServer passed in. It sums allocated quantities for an MMS
' pre-out item, calls a stored procedure chosen by a numeric type code, and runs server-side
' script stored on an Ajax list button. ExecProcedure and SubExecScript report failure as False
' and write the reason to Sys_WriteDebug instead of raising it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports CalvoBex
Imports Fennoza.AWSvcMain

Partial Module modMMS
#Region " Generate MMS OutMain SP "

    ''' <summary>
    ''' Sums PreItemDtlQty over all MMSOutPreItemDtl rows of the pre-out item. The result starts at
    ''' 0 and is replaced only when a row comes back, and the recordset is closed before returning.
    ''' </summary>
    Function MMSSubGetAllocateQty(ByVal G_objService As CalvoBex.SysServer, ByVal lOutPreItemID As Integer) As Decimal
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select SUM(PreItemDtlQty) AS AllocateQty From MMSOutPreItemDtl Where OutPreItemID=" & lOutPreItemID
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        MMSSubGetAllocateQty = 0
        If objRs.EOF = False Then
            MMSSubGetAllocateQty = G_objService.SB_MyVal(objRs.Fields("AllocateQty").Value)
        End If

        objRs.Close()
    End Function

#End Region
End Module

Module modDBProcedure

    ''' <summary>
    ''' Maps lPrcType to a stored procedure name and its input parameters, then executes that
    ''' procedure on the service's connection. lKey is passed as the main ID, and lOPType as the
    ''' operation type for procedures that take one.
    ''' </summary>
    Public Function ExecProcedure(ByVal G_objService As SysServer, _
                                ByVal lPrcType As Int32, _
                                ByVal lOPType As Int32, _
                                ByVal lKey As Int32, _
                                ByVal lKey1 As Int32, _
                                ByVal strPara As String, _
                                ByVal strPara1 As String _
                                ) As Boolean

        Dim strSPName As String
        Dim cmdTemp As ADODB.Command
        Dim pmTemp As ADODB.Parameter
        Dim strTemp As String

        ' Any ADO error, whether while building parameters or while executing, jumps to L1. There
        ' it is logged with the procedure name, and the function ends with the False set below.
        On Error GoTo L1

        ExecProcedure = False

        cmdTemp = New ADODB.Command
        pmTemp = New ADODB.Parameter

        strSPName = ""

        ' ADO passes stored procedure parameters by position unless NamedParameters is set, so the
        ' Append order in each case must match the procedure's declared order. Procedures 30 and
        ' 36 take the operation type first, while 52 and 53 take the ID first.
        Select Case lPrcType
            Case 1  '计算订单收益
                strSPName = "App_CaculateProfit"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 5  '计算 订单、海运提单 货物的 体积和重量、MBL、柜号数、柜净重
                strSPName = "App_CaculateOBLSea"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 6
                strSPName = "App_CaculateTruck"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 8  '计算船期
                strSPName = "App_CaculateVslSchedule"
                strTemp = CStr(lKey)
                ' Unlike the other cases, the key is handed over as a string, and ADO converts it
                ' to the adInteger type declared for @lScheduleIndex.
                pmTemp = cmdTemp.CreateParameter("@lScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, strTemp)
                cmdTemp.Parameters.Append(pmTemp)

            Case 30 '生成拼箱账单
                strSPName = "App_PrcConBill"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 31 '生产海运订单账单
                strSPName = "App_PrcMakeAcc"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 35 '生成MBL
                strSPName = "App_PrcMakeMBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 36 '将HBL加入MBL
                strSPName = "App_PrcMBLAddHBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

                '************************************************************************************
            Case 50
                strSPName = "AW_SvcChkMBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 51
                strSPName = "AW_SvcChkHBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 52
                strSPName = "AW_SvcOverMBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
            Case 53
                strSPName = "AW_SvcOverHBL"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lHBLID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))

                'WMS
            Case 69 '检查入库明细
                strSPName = "AW_SvcChkStkCargoDtl"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 70 '检查收货单
                strSPName = "AW_SvcChkStkInMain"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 71
                strSPName = "AW_SvcChkStkInItem"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 72 '检查交货单
                strSPName = "AW_SvcChkStkOutMain"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            Case 73
                strSPName = "AW_SvcChkStkOutItem"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))

            Case 200 '检查 入库 一票
                strSPName = "AW_WMSInMain"

                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lOPType", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOPType))
                cmdTemp.Parameters.Append(cmdTemp.CreateParameter("@lMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            ' Cases 201 to 225 have no body, so like any unlisted code they leave the name empty:
            ' nothing runs and False is returned.
            Case 201
            Case 205
            Case 206
            Case 210
            Case 211
            Case 215
            Case 220
            Case 225


        End Select

        ' True is set only after Execute returns without an error. No return value or output
        ' parameter is read back, so True means only that the call ran.
        If Len(strSPName) > 0 Then
            cmdTemp.ActiveConnection = G_objService.DBConnection
            cmdTemp.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            cmdTemp.CommandText = strSPName
            cmdTemp.Execute()
            ExecProcedure = True
        End If
        Exit Function
L1:
        G_objService.Sys_WriteDebug("ExecProcedure", strSPName & " " & Err.Description)
        Exit Function
    End Function
End Module


Module modScript
    '執行Ajax雙擊事件js
    Public Function SubExecScript(ByVal G_objService As SysServer, _
                                  ByVal lInnerIdx As Integer, _
                                  ByVal oPara1 As Object, _
                                  ByVal oPara2 As Object, _
                                  Optional ByVal oPara3 As Object = Nothing) As Boolean

        ' Finds the SysFormListBtn row whose InnerIdx matches, loads it and runs its ServerBody as
        ' script. The three caller values go in Arg and a new SysBaseAjax goes in Args. Returns
        ' True only when the script runs without an exception.
        Dim strSQL As String
        Dim lSvcLinkID As Integer
        Dim objRsTemp As ADODB.Recordset
        Dim objFormListBtn As Fennoza.AWSysPrevlige.SysFormListBtn
        Dim Arg() As Object
        strSQL = ""
        strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lInnerIdx
        lSvcLinkID = -1
        objRsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRsTemp.EOF = False Then
            lSvcLinkID = G_objService.SB_MyVal(objRsTemp.Fields("FormListBtnID").Value)
        End If
        objRsTemp.Close()

        ' An ID below 1 means no button row matched, so False is returned at once without a log
        ' entry.
        If lSvcLinkID < 1 Then
            Return False
        End If

        objFormListBtn = New Fennoza.AWSysPrevlige.SysFormListBtn
        objFormListBtn.SetService(G_objService)

        With objFormListBtn
            If .LoadFromDB(lSvcLinkID) = False Then
                G_objService.Sys_WriteDebug("SubExecScript", "未找到Ajax按钮设置InnerIdx=" & lInnerIdx)
                Exit Function
            End If

            If .ServerBody.Length <= 0 Then
                G_objService.Sys_WriteDebug("SubExecScript", "服务器端代码为空! InnerIdx=" & lInnerIdx)
                Exit Function
            End If

            ' oPara3 stays Nothing when omitted but always fills the third slot, so the script can
            ' read the array by position.
            Arg = New Object() {oPara1, oPara2, oPara3}

            Dim objBase As New Fennoza.SysScript.SysBaseAjax

            Dim Args() As Object = New Object() {objBase}

            Dim script As New Fennoza.SysScript.SysScript(True)
            script.SourceCode = objFormListBtn.ServerBody
            If objFormListBtn.ServerBody.Length > 0 Then
                Try
                    'Add References
                    Dim fPath As String
                    ' Setting 10140 holds a comma-separated list of names, each resolved under the
                    ' application base's bin folder and added as a script reference. For example,
                    ' "A.dll,B.dll" adds <base>bin\A.dll and <base>bin\B.dll. lSvcLinkID is reused
                    ' as the loop counter, so it no longer holds the button ID after this point.
                    If G_objService.DB_GetSystemValue(SysConstSet.SYS_CONST_EXTERNLREFLIB_PATH_10140).Length > 0 Then
                        fPath = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "bin\"
                        For lSvcLinkID = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(SysConstSet.SYS_CONST_EXTERNLREFLIB_PATH_10140), ",")
                            script.AddReference(fPath & G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(SysConstSet.SYS_CONST_EXTERNLREFLIB_PATH_10140), lSvcLinkID, ","))
                        Next
                    End If
                    ' An exception from a reference load or from Running lands in the Catch and is
                    ' logged with the InnerIdx, and the function then returns False.
                    script.Running(G_objService, Arg, Args)
                    Return True
                Catch ex As Exception
                    G_objService.Sys_WriteDebug("SubExecScript", " ExecScript Error! --InnerIdx=" & lInnerIdx & "  " & ex.Message)
                End Try
            End If
        End With
        Return False
    End Function
End Module
