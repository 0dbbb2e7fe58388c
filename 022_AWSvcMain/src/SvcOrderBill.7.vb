' Changes an order bill's air/sea, import/export and whole/part types, closes or locks batches of
' bills, copies bill data onto voyage records, and deletes bills that have free house bills.
' ConvertOrderBillType works from the bill loaded into this object. When the bill becomes a part
' type, it calls ConvertHBLToPart. When it becomes whole, ConvertOBLToWhole and ConvertToWhole
' return SQL text that is added to one update batch. The loaded fields (lHBillID, lWholePartType,
' the sub-record IDs and codes) are shared state, and strErrorMsg is the failure channel. OverOBL
' builds one SQL batch for a comma-separated ID list, runs post procedures for each ID, and writes
' account logs only if the batch succeeds.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Partial Public Class SvcOrderBill
	Inherits CalvoBex.SysBaseCargo
	
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'事物函数
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '实现事物的所有步骤，按事物要求实现完整的动作
    '可能出错的地方得好好想想，为以后的排错提供方便
    '事物成功返回True,失败返回False
    '写事务模块的目的是为了把数据库操作和界面分离开来
    '出错的时候容易查找出错在什么地方，不停的反复的修改
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'----------------------------------------
	'主功能：转换提单业务类型
    '传入：新的业务类型
    '传出：是否成功（操作失败的原因通过 错误信息获得）
    '实现方法：整零类型改变时先转换主分单，然后修改提单及航次的业务类型
	'----------------------------------------
    Private Function ConvertOrderBillType(ByVal OrderBillID As Integer, ByVal AirSea As SysConst.SvcAirSeaTypeConstants, ByVal ImEx As SysConst.SvcImExTypeConstants, ByVal WholePart As SysConst.SvcWholePartConstants) As Boolean
        ' Holds the result of the single batch update; it also gates the custom-field procedure
        ' below.
        Dim blnIsSuccess As Boolean

        Dim strSQL As String
        Dim strHBL As String
        Dim strOBL As String
        ' The two fragments start empty so that, when the whole/part type does not change, the
        ' concatenation below adds nothing to the Update statement.
        strSQL = ""
        strHBL = ""
        strOBL = ""
        strHBL = ""

        '判断是否转主单
        ' Reload unless this same bill is already loaded, because the steps below read
        ' lHBillID, lWholePartType and the sub-record IDs from the loaded object.
        If OrderBillID = lOrderBillID And lObjStatus <> SysConst.SysObjStatusConstants.SysObjStatusNothing Then
        Else
            LoadFromDB(OrderBillID) '再次加载
        End If
        ' If the whole/part type is unchanged, no sub-records move and only the type columns are
        ' rewritten below.
        If WholePart = lWholePartType Then
        Else
            ' When moving into a part type, a house bill linked to the loaded bill first gets its
            ' own copies of shared objects. The bill is then detached from it by setting HBillID
            ' to -1 in the update below. The fragment ends with a comma because it sits between
            ' the ImExType and WholePartType assignments.
            If (modOrderBill.IsPartType(WholePart)) AndAlso lHBillID > 0 Then
                ConvertHBLToPart(lHBillID)
                strHBL = "HBillID=-1,"
            End If

            '分单转主单
            If (Not modOrderBill.IsPartType(WholePart)) And (modOrderBill.IsPartType(lWholePartType)) Then
                ' ConvertOBLToWhole signals failure only by setting strErrorMsg, so the message is
                ' cleared first; otherwise a leftover message would abort this conversion.
                strErrorMsg = ""
                strOBL = ConvertOBLToWhole(OrderBillID)
                ' ConvertOBLToWhole only returns SQL text, so none of it has been executed when
                ' the function returns False here.
                If strErrorMsg <> "" Then
                    ConvertOrderBillType = False
                    Exit Function
                End If
            End If
        End If

        ' Every statement is joined with vbCrLf and sent in one DB_ExecUpdateSQL call. For
        ' example, bill 500 with types 1, 2 and 0 and no HBL fragment gives "Update SvcOrderBill
        ' Set AirSeaType=1,ImExType=2,WholePartType=0 Where OrderBillID=500".
        strSQL = "Update SvcOrderBill Set "
        strSQL = strSQL & "AirSeaType=" & AirSea & ","
        strSQL = strSQL & "ImExType=" & ImEx & ","
        strSQL = strSQL & strHBL
        strSQL = strSQL & "WholePartType=" & WholePart
        strSQL = strSQL & " Where OrderBillID=" & OrderBillID
        ' The bill's own voyage record, taken from the loaded lOrderVslvoyageID, is kept on the
        ' same air/sea and import/export types.
        If lOrderVslvoyageID > 0 Then
            strSQL = strSQL & vbCrLf & "Update SvcOrderVslvoyage Set AirSeaType=" & AirSea & ",ImExType=" & ImEx & " Where OrderVslvoyageID=" & lOrderVslvoyageID
        End If
        ' The whole-conversion statements go last, after the bill's own update in the same batch.
        If strOBL <> "" Then strSQL = strSQL & vbCrLf & strOBL

        blnIsSuccess = G_objService.DB_ExecUpdateSQL(strSQL)

        '记录托单业务单据自定义字段数据
        If blnIsSuccess = True Then
            ' This procedure runs only when the batch succeeded.
            ExecProcedure(G_objService, 50, 1, OrderBillID)
        End If
        ConvertOrderBillType = blnIsSuccess
    End Function

    '转分单为主单，需要更新的数据库表如下：
    'SvcHBill的OrderCustomerID, OrderCustomID, OrderProfitID, 再加OrderBillID
    '还有SvcOrderCustomer, SvcOrderCustom, SvcOrderProfit等
    '要更新的表的OrderBillID必须等于要计算的OrderBillID

    '分单转主单
    Private Function ConvertOBLToWhole(ByVal lOBLID As Integer) As String
        '定义变量

        '变量恒值
        Dim lAction As Integer
        Dim i As Integer
        Dim rsHBL As ADODB.Recordset = New ADODB.Recordset
        Dim strSQL As String = ""

        ' The loop counts the house bills attached to this order bill and keeps the last ID it
        ' reads. Only a count of exactly one is used later, so the kept ID is then the only one.
        G_objService.DB_GetRecordSet(rsHBL, "Select HBillID From SvcHBill Where OrderBillID=" & lOBLID)
        lAction = -1
        i = 0
        While Not rsHBL.EOF
            i = i + 1
            lAction = rsHBL.Fields("HBillID").Value
            rsHBL.MoveNext()
        End While
        rsHBL.Close()

        ' Exactly one house bill is required. If it is not the one the loaded bill points at
        ' (lHBillID), ConvertToWhole also repoints the bill's HBillID to it. Zero or several house
        ' bills set the error message and return an empty string, which the caller treats as
        ' failure.
        If i = 1 Then
            If lAction = lHBillID Then
                strSQL = strSQL & ConvertToWhole(lOBLID, lAction, False)
            Else
                strSQL = strSQL & ConvertToWhole(lOBLID, lAction, True)
            End If
        Else
            strErrorMsg = "错误！此托单有多个分单！"
            strSQL = ""
        End If

        ConvertOBLToWhole = strSQL

    End Function

    ''' <summary>
    ''' Builds SQL without executing it. For each of customer, customs and profit that the house
    ''' bill does not share, the SQL deletes the house bill's own record and points SvcHBill at the
    ''' order bill's record. The result is the statements joined by vbCrLf, and it is empty if all
    ''' three are shared and bUdtHBillID is False.
    ''' </summary>
    Private Function ConvertToWhole(ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal bUdtHBillID As Boolean) As String
        Dim strSQL As String = ""

        '变量恒值
        Dim intMark As Integer
        Dim intSubOrderBillID As Integer
        Dim intOrderBillID As Integer
        ' intMark is the house bill's share bit value. SV_IsHBLShare tests each object against it,
        ' and only an unshared object has a separate record to delete.
        intMark = G_objService.SV_GetHBLShareBitValue(lHBLID)
        '更新
        '客户对象
        If Not G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjCustomer, intMark) Then
            ' Both IDs are read now, while the SQL is built, so they reflect the database before
            ' the batch runs.
            intSubOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, SysConst.SvcIDOrderBillConstants.svcobjCustomer)
            intOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareOBL, lOBLID, SysConst.SvcIDOrderBillConstants.svcobjCustomer)
            strSQL = strSQL & "Delete SvcOrderCustomer Where OrderCustomerID=" & intSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderCustomerID=" & intOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If
        '海关对象  
        If Not G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjCustoms, intMark) Then
            intSubOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, SysConst.SvcIDOrderBillConstants.svcobjCustoms)
            intOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareOBL, lOBLID, SysConst.SvcIDOrderBillConstants.svcobjCustoms)
            strSQL = strSQL & "Delete SvcOrderCustom Where OrderCustomID=" & intSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderCustomID=" & intOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If
        '费用对象  
        If Not G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjProfit, intMark) Then
            intSubOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, SysConst.SvcIDOrderBillConstants.svcobjProfit)
            intOrderBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSShareOBL, lOBLID, SysConst.SvcIDOrderBillConstants.svcobjProfit)
            strSQL = strSQL & "Delete SvcOrderProfit Where OrderProfitID=" & intSubOrderBillID & vbCrLf
            strSQL = strSQL & "Update SvcHBill Set OrderProfitID=" & intOrderBillID & " Where HBillID=" & lHBLID & vbCrLf
        End If

        '更新托单的HBillID为分单的值
        If bUdtHBillID Then
            ' Runs only when the single house bill differs from the loaded bill's HBillID, so the
            ' order bill ends up pointing at the house bill whose records it now owns.
            strSQL = strSQL & "Update SvcOrderBill Set HBillID=" & lHBLID & " Where OrderBillID=" & lOBLID & vbCrLf
        End If

        ConvertToWhole = strSQL

    End Function

    '----------------------------------------
    '主功能：托单落地、签单、状态修改、锁费
    '传入：
    '  lOperateType    1-落地        2-签单            3-状态修改        4-锁费
    '  strOBLIDs       托单号，多个托单号之间用“，”连接
    '  strOpDate       操作时间

    '传出：是否成功（操作失败的原因通过 错误信息获得）
    '----------------------------------------
    Public Function OverOBL(ByVal lOperateType As Integer, ByVal lValue As Integer, ByVal strOBLIDs As String, Optional ByRef strOpDate As String = "1900-01-01") As Boolean
        '定义变量

        '变量恒值
        Dim dtOpDate As Date
        Dim i As Integer, lOBLID As Integer
        Dim strSQL As String = ""
        Dim blnIsOK As Boolean, rsTemp As ADODB.Recordset
        Dim strLog As String, strLogSQL As String = ""
        ' The default "1900-01-01", or any date fewer than 100 days after it, is replaced by today
        ' below. For example, 1900-01-01 gives 0 days, while any date in a later year gives
        ' thousands.
        dtOpDate = CDate(strOpDate)
        strOBLIDs = Trim(strOBLIDs)
        If strOBLIDs = "" Then
            OverOBL = False
            strErrorMsg = "操作类型错误或者托单号不能为空!"
            Exit Function
        End If

        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOpDate) < 100 Then
            dtOpDate = Today
        End If

        ' Each case adds one statement per ID to strSQL and one log statement to strLogSQL, and
        ' none of these run until after the Select. LG_WriteToLog and the exchange-rate updates in
        ' case 4 run at once.
        Select Case lOperateType
            Case 1 '落地
                ' System value 210 decides whether closing also marks the bill's stock cargo
                ' detail as out; a value of 0 turns that off.
                If Val(G_objService.DB_GetSystemValue(210)) = 0 Then
                    blnIsOK = False
                Else
                    blnIsOK = True
                End If
                For i = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                    ' Each comma-separated item goes through Val then CInt, so a non-numeric item
                    ' becomes 0 and matches no bill.
                    lOBLID = CInt(Val(G_objService.SB_SeperateGetItem(strOBLIDs, i, ",")))
                    ' The MBLCloseFlag=0 guard makes closing a bill twice change nothing, keeping
                    ' the first date and person. Only confirmed accounts whose LockFeeDate still
                    ' holds 1900-01-01 take the operation date.
                    strSQL = strSQL & "Update SvcOrderBill Set MBLCloseFlag=1,MBLCloseDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',MBLClosePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where MBLCloseFlag=0 And (OrderBillID=" & lOBLID & ")" & vbCrLf
                    strSQL = strSQL & "update SvcAccount set LockFeeDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "' where ConfirmFlag =1 and LockFeeDate='1900-01-01 00:00:00.000' and (OrderBillID=" & lOBLID & ")" & vbCrLf
                    If blnIsOK = True Then
                        ' The stock-out time comes from SB_GetTimeNow, not from the operation date
                        ' used for the bill.
                        strSQL = strSQL & "Update StkCargoDetail Set StkSubStatus=1,StkOutDate='" & G_objService.SB_GetTimeNow() & "',StkOutPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where StkSubStatus=0 And (OrderBillID=" & lOBLID & ")" & vbCrLf
                    End If
                    ' The same text is written to the text log at once and added to the account
                    ' log batch with type 301. The code fields passed are the loaded object's, so
                    ' they are the same for every ID in the list.
                    strLog = G_objService.DB_GetFieldCaption(1045) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService,
                                                         lOBLID,
                                                         301,
                                                         strLog,
                                                         strOrderBillCode,
                                                         strDRCode,
                                                         strSubOrderBillCode,
                                                         strOPNo,
                                                         1) & vbCrLf
                    G_objService.LG_WriteToLog(strLog, lOBLID)
                Next

            Case 2 '签单
                For i = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                    lOBLID = CInt(Val(G_objService.SB_SeperateGetItem(strOBLIDs, i, ",")))
                    ' A flow number is drawn for each ID while the SQL is built, before the
                    ' database applies the OverFlag=0 guard.
                    strSQL = strSQL & "Update SvcOrderBill Set OverCode='" & G_objService.FL_GenerateFlowNo(80, "") & "', OverFlag=1,OverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where OverFlag=0 And (OrderBillID=" & lOBLID & ")" & vbCrLf
                    strLog = G_objService.DB_GetFieldCaption(1048) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService,
                                                         lOBLID,
                                                         302,
                                                         strLog,
                                                         strOrderBillCode,
                                                         strDRCode,
                                                         strSubOrderBillCode,
                                                         strOPNo, 1) & vbCrLf
                    G_objService.LG_WriteToLog(strLog, lOBLID)
                Next i

            Case 3 '状态修改
                strErrorMsg = ""
                For i = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                    lOBLID = CInt(Val(G_objService.SB_SeperateGetItem(strOBLIDs, i, ",")))
                    ' Each bill's status is read on its own and may only rise. For example,
                    ' current 3 with lValue 5 is updated, while current 5 or higher is refused and
                    ' the other bills still proceed. A bill that is not found is skipped.
                    rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillCode,StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lOBLID.ToString, False)
                    If Not rsTemp.EOF Then
                        If G_objService.SB_MyVal(rsTemp.Fields("StatusOrderBillType").Value) < lValue Then
                            strSQL = strSQL & "Update SvcOrderBill Set StatusOrderBillType=" & lValue & " Where (OrderBillID=" & lOBLID & ")" & vbCrLf
                            strLog = G_objService.DB_GetFieldCaption(1041) & ":" & G_objService.DB_ConstConvert(False, 93, lValue) & vbCrLf
                            strLogSQL = strLogSQL & GetAccLogSQL(G_objService,
                                                    lOBLID,
                                                    301,
                                                                 strLog,
                                                                 strOrderBillCode,
                                                                 strDRCode,
                                                                 strSubOrderBillCode,
                                                                 strOPNo, lValue) & vbCrLf
                            G_objService.LG_WriteToLog(strLog, lOBLID)
                        Else
                            ' The refused bill's code is added to strErrorMsg. "\n" is not an
                            ' escape in VB, so the message holds those two characters literally.
                            strErrorMsg = strErrorMsg & G_objService.SB_MyTrim(rsTemp.Fields("OrderBillCode").Value) & "设置状态不能低于当前操作状态！" & "\n"
                        End If
                    End If
                    rsTemp.Close()
                Next i

            Case 4 '锁费
                For i = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                    lOBLID = CInt(Val(G_objService.SB_SeperateGetItem(strOBLIDs, i, ",")))
                    strSQL = strSQL & "Update SvcOrderBill Set LockFeeFlag=1,LockFeeDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',LockFeePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where LockFeeFlag=0 And (OrderBillID=" & lOBLID & ")" & vbCrLf
                    strLog = G_objService.DB_GetFieldCaption(1078) & ":" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogSQL = strLogSQL & GetAccLogSQL(G_objService,
                                                         lOBLID,
                                                         304,
                                                         strLog,
                                                         strOrderBillCode,
                                                         strDRCode,
                                                         strSubOrderBillCode,
                                                         strOPNo, 1) & vbCrLf
                    G_objService.LG_WriteToLog(strLog, lOBLID)
                    ' When system value 20080 is non-zero, the latest rate dated before tomorrow
                    ' with CurrTo=1 fills zero AccExchRate rows of currency type 1, and zero rows
                    ' of currency type 0 get 1. These updates run per ID at once, whatever the
                    ' lock batch later returns.
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(20080)) <> 0 Then
                        rsTemp = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where ExchDate<'" & Format(DateAdd(DateInterval.Day, 1, Today), "yyyy-MM-dd") & "' and  CurrTo=1 Order By ExchDate Desc", False)
                        If Not rsTemp.EOF Then
                            G_objService.DB_ExecUpdateSQL("Update SvcAccount Set AccExchRate=" & G_objService.SB_MyVal(rsTemp.Fields("ExchRate").Value) & " Where SvcAccount.CurrencyType=1 and CreditDebitType=0 and AccExchRate=0 and SvcAccount.OrderBillID=" & lOBLID.ToString)
                            G_objService.DB_ExecUpdateSQL("Update SvcAccount Set AccExchRate=1 Where SvcAccount.CurrencyType=0 and CreditDebitType=0 and AccExchRate=0 and SvcAccount.OrderBillID=" & lOBLID.ToString)
                        End If
                    End If
                Next

        End Select

        ' If no statement was built, for example every bill was refused in case 3 or lOperateType
        ' matched no case, the result is False.
        If strSQL <> "" Then
            OverOBL = G_objService.DB_ExecUpdateSQL(strSQL)
            ' Procedures 52 and 2 run for every ID whether or not the batch succeeded; only the
            ' account log batch depends on success.
            For i = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                lOBLID = CInt(Val(G_objService.SB_SeperateGetItem(strOBLIDs, i, ",")))
                ExecProcedure(G_objService, 52, lOperateType, lOBLID)
                ExecProcedure(G_objService, 2, 0, lOBLID)
            Next
            If OverOBL = True Then
                If strLogSQL <> "" Then G_objService.DB_ExecUpdateSQL(strLogSQL)
            End If


        Else
            OverOBL = False
        End If

    End Function


    '更新提单信息到航次 OrderVslvoyageID或者分单所在的航次
    Private Sub UpdateToVslvoyage(ByVal lOBLID As Integer)

        '定义变量
        Dim strSQL As String = ""
        Dim strSQLAll As String = ""
        Dim strSQLVoyage As String = ""

        '变量恒值
        If lOBLID < 1 Then Exit Sub

        '如果参数设备不更新到航次，则不更新
        If Val(G_objService.DB_GetSystemValue(220)) = 0 Then Exit Sub
        ' One Set clause built from the loaded bill's fields serves two targets: every voyage
        ' referenced by this bill's house bills, and the bill's own voyage when lOrderVslvoyageID
        ' is positive.
        strSQL = "Update SvcOrderVslvoyage Set "
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "WholePartType=" & lWholePartType
        ' OrderVslvoyageID>0 leaves out house bills with no voyage. This statement ends with
        ' vbCrLf so the own-voyage statement can follow it in the same call.
        strSQLAll = strSQL & " Where OrderVslvoyageID>0 And OrderVslvoyageID in (Select OrderVslvoyageID From SvcHBill Where OrderBillID=" & lOBLID & ")" & vbCrLf
        If lOrderVslvoyageID > 0 Then
            strSQLVoyage = strSQL & " Where (OrderVslvoyageID=" & lOrderVslvoyageID & ")"
        End If
        G_objService.DB_ExecSelectSQL(strSQLAll & strSQLVoyage)
        ' Only house bills whose HDepNo is empty take the bill's department; existing values are
        ' kept.
        If Me.strDepartmentNo.Length > 0 Then
            strSQLAll = "Update SvcHBill Set HDepNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "' Where HDepNo='' And (OrderBillID=" & lOBLID & ")"
            G_objService.DB_ExecSelectSQL(strSQLAll)
        End If
    End Sub


    '分票
    '传入：分单ID
    '实现方法：如果父子单共享且参数允许复制，则为分单创建目标对象
    '通过复制代码分票
    Private Sub ConvertHBLToPart(ByVal lHBLID As Integer)

        Dim intMark As Integer
        Dim intLPart As Integer

        ' intMark marks the objects the house bill shares with the order bill. intLPart is the
        ' system mask of objects that may be copied, from setting 913 when lAirSeaType is 1 and
        ' from 912 otherwise.
        intMark = G_objService.SV_GetHBLShareBitValue(lHBLID)
        '复原共享位，由主单复制分单
        If 1 = lAirSeaType Then
            intLPart = Val(G_objService.DB_GetSystemValue(913))
        Else
            intLPart = Val(G_objService.DB_GetSystemValue(912))
        End If
        '通过复制代码分票
        '货物品名信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjGoods, intMark) Then
            ' An object is copied only when the house bill shares it and its bit is set in
            ' intLPart; the bitwise And counts any non-zero result as True. CreateShareObject then
            ' gives the house bill its own copy from the order bill's record ID. For example, a
            ' mask with only the goods and customs bits copies just those two.
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjGoods Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjGoods, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderCargoNameID)
            End If
        End If
        '海关
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjCustoms, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjCustoms Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjCustoms, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderCustomID)
            End If
        End If
        '客户信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjCustomer, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjCustomer Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjCustomer, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderCustomerID)
            End If
        End If
        '件毛体重
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjHQG, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjHQG Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjHQG, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderQuantityID)
            End If
        End If
        '收发货人
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjShipper, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjShipper Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjShipper, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderShipperID)
            End If
        End If
        '空运信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjAir, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjAir Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjAir, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderAirID)
            End If
        End If
        '货物危险品
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjDanger, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjDanger Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjDanger, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderDangerID)
            End If
        End If
        '库存信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjStock, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjStock Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjStock, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderStockID)
            End If
        End If
        '费用信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjProfit, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjProfit Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjProfit, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderProfitID)
            End If
        End If
        '订舱港口信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjDisVsl, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjDisVsl Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjDisVsl, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderDisVslvoyageID)
            End If
        End If
        'SubQty 分提信息
        If G_objService.SV_IsHBLShare(SysConst.SvcIDOrderBillConstants.svcobjSubQty, intMark) Then
            If intLPart And SysConst.SvcIDOrderBillConstants.svcobjSubQty Then
                CreateShareObject(G_objService, SysConst.SvcIDOrderBillConstants.svcobjSubQty, -1, SysConst.SvcTabShareTypeConstants.SvcTabSShareHBL, lHBLID, 1, lOrderSubQtyID)
            End If
        End If


    End Sub

    '插入托单操作表时，计算并更新milestone数据库表的状态
    Private Sub InsertOrderOperate(ByVal lOBLID As Integer)
        '变量恒值
        If lOrderOperateID > 0 Then Exit Sub
        ' A positive lOrderOperateID means the operate record already exists, so this runs once
        ' per loaded bill. The ID read back after SaveToDB is stored so a later call exits at the
        ' guard.
        Dim objOperate As New SvcOrderOperate
        objOperate.SetService(G_objService)
        objOperate.SaveToDB(0, lOBLID)
        lOrderOperateID = objOperate.OrderOperateID
    End Sub

    ''删除免费分运单,如果分运单只有一个，则同时删除分单
    '传入：orderbillid
    '传出：是否删除成功

    Public Function DeleteFreeHBL(Optional ByVal lKey As Integer = -1) As Boolean

        '定义变量
        Dim blnIsSuccess As Boolean
        Dim strSQL As String
        Dim strHBLIDs As String = ""
        Dim rsTemp As ADODB.Recordset

        ' Any runtime error jumps to Deal_Err, which appends the error text and returns the
        ' default False without clearing the loaded data.
        On Error GoTo Deal_Err
        '处理参数
        If lKey < 0 Then lKey = lOrderBillID
        ' A lKey of -1 means the loaded bill; a key still below 1 means no bill is loaded.
        If lKey < 1 Then
            DeleteFreeHBL = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        '删除分运单
        blnIsSuccess = False
        If G_objService.DB_IsConnect = True Then
            ' The house bill IDs are collected as a comma list, for example "12,15" for two, and
            ' the trailing comma is cut off.
            strSQL = "Select HBillID From SvcHBill Where OrderBillID=" & lKey
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
            While Not rsTemp.EOF
                strHBLIDs = strHBLIDs & rsTemp.Fields(0).Value & ","
                rsTemp.MoveNext()
            End While
            If strHBLIDs <> "" Then strHBLIDs = Left(strHBLIDs, Len(strHBLIDs) - 1)
            ' With exactly one house bill, one batch deletes the order bill, applies the
            ' AddHBLUpdateDetail statements and detaches the house bill with OrderBillID=-1.
            ' Procedure 36 then runs for that house bill.
            If G_objService.SB_SeperateGetCount(strHBLIDs, ",") = 1 Then
                strSQL = "Delete SvcOrderBill Where OrderBillID=" & lKey & vbCrLf
                strSQL = strSQL & AddHBLUpdateDetail(False, CInt(Val(strHBLIDs)))
                strSQL = strSQL & "Update SvcHBill Set OrderBillID=-1 Where OrderBillID=" & lKey
                blnIsSuccess = G_objService.DB_ExecUpdateSQL(strSQL)
                If Val(strHBLIDs) > 0 Then ExecProcedure(G_objService, 36, 1, CInt(strHBLIDs), 0)
            Else
                ' Otherwise any house bills are removed through RemoveHBL, and only if that
                ' succeeds is the bill's HBillID cleared. DeleteOrderBill then removes the bill
                ' itself.
                If strHBLIDs <> "" Then
                    If RemoveHBL(strHBLIDs) Then G_objService.DB_ExecSelectSQL("Update SvcOrderBill Set HBillID=-1 Where OrderBillID=" & lKey)
                End If
                blnIsSuccess = DeleteOrderBill(lKey)
            End If
        Else
            ' Without a connection the function returns False and keeps the loaded data.
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        '清除数据
        ClearData(False)
        DeleteFreeHBL = blnIsSuccess
        Exit Function
        '错误处理
Deal_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function


    '检查托单缺省值
    Private Sub CheckOBLData()

        '查找船名及国籍代码
        If Me.strVessleNo.Length > 0 Then
            ' With a vessel number set, the standard code and name are loaded from vessel
            ' maintenance data and overwrite the current values; if the load fails, the current
            ' values are kept.
            Dim objVessle As New MTMaintain
            objVessle.SetService(G_objService)
            objVessle.MaintainType = SysConst.MaintainTypeConstants.svcVslMag
            If objVessle.LoadFromDB(Me.strVessleNo) Then
                Me.strVessleCode = objVessle.StandarCode
                Me.strVessleName = objVessle.MainName
            End If
        End If

        ' Only empty fields get defaults: sales comes from system value 6150, and department and
        ' class come from login parameters 100 and 106.
        If Me.strSalesNo.Length = 0 Then Me.strSalesNo = G_objService.DB_GetSystemValue(6150)

        '如果没有录入操作部门，则自动填入默认部门
        If Me.strDepartmentNo.Length = 0 Then Me.strDepartmentNo = G_objService.LG_GetParaStr(100)

        '如果没有录入组别，则自动填入默认组别
        If Me.strClassNo.Length = 0 Then Me.strClassNo = G_objService.LG_GetParaStr(106)

        '自动设置航空公司
        SetCarrierByAirCarrierCode()

    End Sub

End Class
