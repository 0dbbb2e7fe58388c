' Moves an outbound plan (WMSOutPreMain) through its picking and confirmation states, and reverses
' them. Each public action first reloads the plan with LoadDataFromDB, which fills the status
' fields its guards read. It then validates every WMSOutPreItem line, writes the new flags with a
' single UPDATE, and logs the transition through G_MakeLogWMS. Confirming can also create
' receivable and payable fees, or send a WeChat push. Cancelling the confirmation deletes fee and
' account rows that are not yet settled, and for type 5 plans it restores pallet barcodes. Two
' private helpers release pallet-detail locations and recompute out and allocated quantities on
' inbound details.
Imports System.Data

Partial Public Class WMSOutPreMain
    Inherits CalvoBex.SysBaseCargo


#Region "属性"

    ''' <summary>
    ''' Sets PickingFlag to 1 only when the plan is complete, not yet picked, not yet shipped, and
    ''' every line's ready item quantity equals its planned item quantity. Because the function
    ''' returns Boolean, the Return 0 statements come back as False, and strErrorMsg carries the
    ''' reason.
    ''' </summary>
    Public Function MakeOutPicking(ByVal lKeyID As Integer) As Boolean
        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If


        ' The key is stored before the checks, so the UPDATE and the log entry below use the id
        ' the caller requested.
        lOutPreMainID = lKeyID


        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划信息不完整，请检查！"
            Return 0
        End If

        If lPickingFlag = 1 Then
            strErrorMsg = "该订单为已拣货，不可重复操作！"
            Return 0
        End If
        ' The confirmed-plan block is enforced only when system setting 21061 holds a positive
        ' value. When it does not, a confirmed plan can still be picked.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21061)) > 0 Then
            If lPreConfirmFlag = 1 Then
                strErrorMsg = "该订单已发货确认，不可拣货！"
                Return 0
            End If

        End If
        ' A positive OutMainID means an actual outbound record already exists, so picking is
        ' refused whatever the settings say.
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可拣货！"
            Return 0
        End If
        Dim strQuery As String
        Dim objRs As ADODB.Recordset
        strQuery = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        objRs = G_objService.DB_ExecSelectSQL(strQuery, False)
        If objRs.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可拣货！"
            Return 0
        End If
        Dim decPlanPkgQty, decPlanItemQty, decReadyPkgQty, decReadyItemQty As Decimal
        Dim objRs2 As ADODB.Recordset
        While Not objRs.EOF
            decPlanPkgQty = G_objService.SB_MyTrim(objRs.Fields.Item("OutPrePackageQty").Value)
            decPlanItemQty = G_objService.SB_MyTrim(objRs.Fields.Item("OutPreItemQty").Value)
            decReadyPkgQty = G_objService.SB_MyTrim(objRs.Fields.Item("ReadyPkgQty").Value)
            decReadyItemQty = G_objService.SB_MyTrim(objRs.Fields.Item("ReadyItemQty").Value)
            ' Only item quantities are compared; the package quantities are read but never
            ' checked. For example, planned 10 and ready 8 fails as not fully allocated, and
            ' planned 10 and ready 12 fails as over-allocated.
            If decPlanItemQty > decReadyItemQty Then
                strErrorMsg = "此订单还没有完全配完货，不能确认拣货！"
                Return 0
            ElseIf decPlanItemQty < decReadyItemQty Then
                strErrorMsg = "配货数大于订单数，请修改后确认拣货！"
                Return 0
            End If
            If (G_objService.SB_MyTrim(objRs.Fields.Item("OutPreItemCargoNo").Value).Length = 0) Then
                strErrorMsg = "货物名为空不能出库！"
                Return False
            End If
            ' Counts the inbound-detail barcode rows tied to this plan line. The count must equal
            ' the planned item quantity, or be zero when no barcodes are attached; with planned
            ' 10, a count of 10 or 0 passes and 7 fails.
            objRs2 = G_objService.DB_ExecSelectSQL("Select count(*)  from WMSInItemDtl Where  WMSInItemDtl.OutPreItemID=" & G_objService.SB_MyTrim(objRs.Fields.Item("OutPreItemID").Value), False)
            If (Not objRs2.EOF) Then
                If (objRs2.Fields.Item(0).Value <> decPlanItemQty And objRs2.Fields.Item(0).Value <> 0) Then
                    strErrorMsg = "货物明细数量与条形码个数不一致,请新增或者删除条形码"
                    Return False
                End If
            End If
            objRs.MoveNext()
        End While
        ' The operator value from LG_GetParaStr(101) has its single quotes doubled so it stays
        ' inside the SQL string literal. PickingDate is taken from the database server's clock.
        strQuery = "Update WMSOutPreMain Set PickingFlag=1,PickingDate=GETDATE(),PickingPerson='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where OutPreMainID=" & lOutPreMainID
        If G_objService.DB_ExecUpdateSQL(strQuery, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "出库计划(WMSOutPreMain)确认拣货 N->Y", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
        End If
    End Function


    ''' <summary>
    ''' Clears the picking flag, date and person. It is refused when the plan is not picked, and
    ''' also when setting 21061 is positive and the plan is already confirmed.
    ''' </summary>
    Public Function MakeOutPickingCancel(ByVal lKeyID As Integer) As Boolean
        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If


        lOutPreMainID = lKeyID


        If lPickingFlag = 0 Then
            strErrorMsg = "此出库计划当前状态为未确认拣货！"
            Return 0
        End If
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21061)) > 0 Then
            If lPreConfirmFlag = 1 Then
                strErrorMsg = "此出库计划已发货确认，不可取消确认拣货！"
                Return 0
            End If
        End If
        Dim strQuery As String
        ' The date '1900-01-01' and an empty person are the cleared state, mirroring what
        ' MakeOutPicking writes.
        strQuery = "Update WMSOutPreMain Set PickingFlag=0,PickingDate='1900-01-01',PickingPerson='' Where OutPreMainID=" & lOutPreMainID
        If G_objService.DB_ExecUpdateSQL(strQuery, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "出库计划(WMSOutPreMain)取消确认拣货 Y->N", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return 1
        Else
            Return 0
        End If


    End Function


    ''' <summary>
    ''' Loads the plan and runs only the receivable-fee generation step of MakeOutConfirm, without
    ''' any status checks or status update.
    ''' </summary>
    Public Function MakeOutConfirmTEST(ByVal lKeyID As Integer, Optional ByVal lOutPayType As Integer = 1) As Boolean

        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If


        lOutPreMainID = lKeyID


        Dim objMtFeeFM As FunMakeFeeFM
        objMtFeeFM = New FunMakeFeeFM
        objMtFeeFM.SetService(G_objService)
        If Not objMtFeeFM.MakeFeeOutPreMain(lOutPreMainID, True) Then
            strErrorMsg = "出库应收费用自动生成失败！"
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Marks the plan as confirmed (OutPreMainStatus=2, PreConfirmFlag=1) after the same per-line
    ''' quantity checks used for picking, then optionally generates fees. When setting 21060 is
    ''' positive, the plan must already be picked.
    ''' </summary>
    Public Function MakeOutConfirm(ByVal lKeyID As Integer, Optional ByVal lOutPayType As Integer = 1) As Boolean
        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If


        lOutPreMainID = lKeyID

        If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21060)) > 0) Then
            If (lPickingFlag = 0) Then
                strErrorMsg = "该订单未拣货确认，不可生成实际出库！"
                Return 0
            End If
        End If

        If lPreConfirmFlag = 1 Then
            strErrorMsg = "该订单已出库审核，不可重复操作！"
            Return 0
        End If
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可出库审核！"
            Return 0
        End If

        Dim strQuery As String
        Dim objRs As ADODB.Recordset
        strQuery = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        objRs = G_objService.DB_ExecSelectSQL(strQuery, False)
        If objRs.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可出库审核！"
            Return 0
        End If
        Dim decPlanPkgQty, decPlanItemQty, decReadyPkgQty, decReadyItemQty As Decimal
        Dim objRs2 As ADODB.Recordset
        While Not objRs.EOF
            ' SB_MyVal is used here, so empty or null quantity fields take part in the comparison
            ' as numbers.
            decPlanPkgQty = G_objService.SB_MyVal(objRs.Fields.Item("OutPrePackageQty").Value)
            decPlanItemQty = G_objService.SB_MyVal(objRs.Fields.Item("OutPreItemQty").Value)
            decReadyPkgQty = G_objService.SB_MyVal(objRs.Fields.Item("ReadyPkgQty").Value)
            decReadyItemQty = G_objService.SB_MyVal(objRs.Fields.Item("ReadyItemQty").Value)
            If decPlanItemQty > decReadyItemQty Then
                strErrorMsg = "此订单还没有完全配完货，不能出库审核！"
                Return 0
            ElseIf decPlanItemQty < decReadyItemQty Then
                strErrorMsg = "配货数大于订单数，请修改后出库审核！"
                Return 0
            End If


            If (G_objService.SB_MyTrim(objRs.Fields.Item("OutPreItemCargoNo").Value).Length = 0) Then
                strErrorMsg = "货物名为空不能出库审核！"
                Return False
            End If

            ' Sums the barcode quantities allocated to this plan line through its out details and
            ' their linked inbound details. A non-zero sum must equal the planned item quantity;
            ' for example, sum 10 with plan 10 passes, sum 0 passes, and sum 6 fails.
            strQuery = "Select SUM(DtlBarCodeQty)  from WMSOutPreItemDtlBC,WMSInItemDtl,WMSOutPreItemDtl"
            strQuery = strQuery & " Where WMSOutPreItemDtlBC.InItemDtlID = WMSInItemDtl.ItemDtlID And WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID=" & G_objService.SB_MyTrim(objRs.Fields.Item("OutPreItemID").Value)

            objRs2 = G_objService.DB_ExecSelectSQL(strQuery, False)
            If Not objRs2.EOF Then
                If G_objService.SB_MyVal(objRs2.Fields.Item(0).Value) <> decPlanItemQty And G_objService.SB_MyVal(objRs2.Fields.Item(0).Value) <> 0 Then
                    strErrorMsg = "货物明细数量与条形码个数不一致,请新增或者删除条形码"
                    Return False
                End If
            End If


            objRs.MoveNext()
        End While


        ' The status update and its log entry happen before any fee work. A later fee failure
        ' returns False, but the plan remains confirmed.
        strQuery = "Update WMSOutPreMain Set OutPreMainStatus=2,PreConfirmFlag=1,PreConfirmDate=GETDATE(),PreConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where OutPreMainID=" & lOutPreMainID
        If G_objService.DB_ExecUpdateSQL(strQuery, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "出库计划(WMSOutPreMain)出库审核 N->Y", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            ' Fees are generated only when the caller passes lOutPayType 1 and the plan's own
            ' lOutFeePayType is not 2. In every other case the Else branch runs the WeChat push
            ' instead.
            If lOutPayType = 1 And lOutFeePayType <> 2 Then
                Dim objMtFeeFM As FunMakeFeeFM
                objMtFeeFM = New FunMakeFeeFM
                objMtFeeFM.SetService(G_objService)
                ' When setting 21062 is not positive, no fees are made and the function returns
                ' True straight away.
                If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21062)) > 0) Then
                    ' The True argument asks for receivable fees; the False call below asks for
                    ' payable fees. After each call, oDestFeeList is handed to SubMakeOrderFee
                    ' together with the plan's order bill.
                    If Not objMtFeeFM.MakeFeeOutPreMain(lOutPreMainID, True) Then
                        strErrorMsg = "出库应收费用自动生成失败！"
                        Return 0
                    End If

                    SubMakeOrderFee(lOrderBillID, lOutPreMainID, objMtFeeFM.oDestFeeList)

                    ' Plans of type 5 get receivable fees only; other types also get payable fees
                    ' when setting 21065 is positive.
                    If lOutPreMainType <> 5 Then
                        If (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21065)) > 0) Then
                            If Not objMtFeeFM.MakeFeeOutPreMain(lOutPreMainID, False) Then
                                strErrorMsg = "出库应付费用自动生成失败！"
                                Return 0
                            End If

                            SubMakeOrderFee(lOrderBillID, lOutPreMainID, objMtFeeFM.oDestFeeList)
                        End If

                        Return True
                    End If
                End If

                Return True
            Else
                ' The push is best effort. A failed push, or an exception, is only written to the
                ' debug log, and confirmation still returns True.
                If lOutPreMainType <> 5 Then
                    Try
                        Dim objWXPush As WMSWeChatMsgPush
                        objWXPush = New WMSWeChatMsgPush
                        objWXPush.SetService(G_objService)
                        If Not objWXPush.MakeOutOrderOverPush(lOutPreMainID, 4) Then
                            G_objService.Sys_WriteDebug("WXPushErr--已办单", "微信推送失败," & objWXPush.ErrorMessage)
                        End If
                    Catch ex As Exception
                        G_objService.Sys_WriteDebug("WXPush--已办单", ex.Message)
                    End Try
                End If

                Return True
            End If
        Else
        End If
    End Function
    ''' <summary>
    ''' Returns a warning text about an extra storage charge, or an empty string when no matching
    ''' row exists. The plan date must be later than the stock cut-off date, and a fee type '066'
    ''' tier must match the plan quantity divided by 1000.
    ''' </summary>
    Public Function checkCarFee(ByVal lKeyID As Integer) As String
        Dim strQuery As String = "select DATEDIFF(DD,StockCutDate,OutPreMainDate) as days,TsInputFee.UnitPrice*(OutPreMainQuantity/1000) as fee "
        strQuery = strQuery + " from WMSOutPreMain "
        strQuery = strQuery + " inner join WMSOutPreItem on WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strQuery = strQuery + " inner join WMSOutPreItemDtl on WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID "
        strQuery = strQuery + " inner join WMSInItem on WMSInItem.InItemID=WMSOutPreItemDtl.InItemID "
        strQuery = strQuery + " inner join WMSInMain on WMSInMain.InMainID=WMSInItem.InMainID "
        strQuery = strQuery + " inner join SvcOrderBill on SvcOrderBill.OrderBillID=WMSOutPreMain.OrderBillID "
        strQuery = strQuery + " inner join SvcOrderStock on SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID "
        strQuery = strQuery + " left join MTFeeGroup on WMSInMain.InFeeGrpNo=MTFeeGroup.FeeGroupNo "
        strQuery = strQuery + " left join TsInputFee on MTFeeGroup.FeeGroupNo=TsInputFee.FeeGroupNo "
        strQuery = strQuery + " where "
        ' The tier bounds are compared against the quantity in thousands: the lower bound is
        ' exclusive and the upper bound inclusive. For example, quantity 5000 gives 5, which falls
        ' in a tier of 0 to 5 but not in one of 5 to 10.
        strQuery = strQuery + " OutPreMainQuantity/1000>TsInputFee.StkFromDayCount and OutPreMainQuantity/1000<=TsInputFee.StkToDayCount "
        strQuery = strQuery + " and TsInputFee.FeeTypeNo='066' "
        strQuery = strQuery + " and DATEDIFF(DD,StockCutDate,OutPreMainDate)>0 "
        strQuery = strQuery & " and WMSOutPreMain.OutPreMainID=" & lKeyID
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strQuery, False)
        If dt.Rows.Count > 0 Then
            ' Only the first row is used. The charge is the day count times UnitPrice times the
            ' quantity in thousands; for example, 3 days × 2 × (5000/1000) = 30.
            Dim dtDay As Double = G_objService.SB_MyVal(dt.Rows(0)("days")) * G_objService.SB_MyVal(dt.Rows(0)("fee"))
            Return "审核日期已超出截止日期" + G_objService.SB_MyTrim(dt.Rows(0)("days")) + "天,需要收取" + G_objService.SB_MyTrim(dtDay) + "元仓储费！"
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Reverses MakeOutConfirm. It is refused if the plan is not confirmed or already has an actual
    ''' outbound record, and also if any linked fee or account has progressed past creation.
    ''' </summary>
    Public Function MakeOutConfirmCancel(ByVal lKeyID As Integer) As Boolean
        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If
        lOutPreMainID = lKeyID


        If lPreConfirmFlag = 0 Then
            strErrorMsg = "此出库计划当前状态为未出库审核！"
            Return 0
        End If

        If lOutMainID > 0 Then
            strErrorMsg = "此出库计划已实际出库，不可取消出库审核！"
            Return 0
        End If


        'Del Account,OrderFee if Needed
        Dim strCmd As String = "Select OrderFeeID,SvcOrderFee.AccountID,CheckNoteID,SvcAccount.PrintFlag,OverFlag,ReceiveFlag,CheckFlag,ConfirmFlag From SvcOrderFee,SvcAccount Where SvcOrderFee.AccountID=SvcAccount.AccountID And SvcOrderFee.OutPreMainID=" & lKeyID
        Dim objRs As New ADODB.Recordset
        ' A static, read-only cursor is requested so the recordset can be rewound with MoveFirst
        ' for the second pass.
        G_objService.DB_GetRecordSet(objRs, strCmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If Not objRs.EOF Then
            ' The first pass checks every linked fee before anything is deleted. A single printed,
            ' checked, received, settled, confirmed or check-noted row blocks the whole
            ' cancellation.
            While Not objRs.EOF
                If G_objService.SB_MyVal(objRs.Fields.Item("CheckNoteID").Value) > 0 _
                    Or G_objService.SB_MyVal(objRs.Fields.Item("PrintFlag").Value) > 0 _
                Or G_objService.SB_MyVal(objRs.Fields.Item("CheckFlag").Value) > 0 _
                Or G_objService.SB_MyVal(objRs.Fields.Item("ReceiveFlag").Value) > 0 _
                Or G_objService.SB_MyVal(objRs.Fields.Item("OverFlag").Value) > 0 _
                Or G_objService.SB_MyVal(objRs.Fields.Item("ConfirmFlag").Value) > 0 Then
                    strErrorMsg = "已有账单已经确认、开票、对账、签收或者销账，不可操作！"
                    Return False
                End If
                objRs.MoveNext()
            End While
            strCmd = ""
            objRs.MoveFirst()
            ' The second pass collects every delete into one batch, one statement per line, and
            ' runs it with one call. Its result is not checked before the status is reset.
            While Not objRs.EOF
                If G_objService.SB_MyVal(objRs.Fields.Item("AccountID").Value) > 0 Then strCmd += "Delete SvcAccount Where AccountID=" & G_objService.SB_MyVal(objRs.Fields.Item("AccountID").Value) & vbCrLf
                If G_objService.SB_MyVal(objRs.Fields.Item("OrderFeeID").Value) > 0 Then strCmd += "Delete SvcOrderFee Where OrderFeeID=" & G_objService.SB_MyVal(objRs.Fields.Item("OrderFeeID").Value) & vbCrLf
                objRs.MoveNext()
            End While
            If strCmd.Length > 0 Then G_objService.DB_ExecUpdateSQL(strCmd, False)
        End If
        strCmd = "Update WMSOutPreMain Set OutPreMainStatus=0,PreConfirmFlag=0,PreConfirmDate='1900-01-01',PreConfirmPersonNo='' Where OutPreMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strCmd, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "出库计划(WMSOutPreMain)取消出库审核 Y->N", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            ' For type 5 plans, each pallet behind the plan's out details is visited once thanks
            ' to GROUP BY. The last "-1" in its barcode is removed, so "P100-1" becomes "P100".
            If lOutPreMainType = 5 Then
                Dim objPallet As WMSPallet
                Dim lPalletID As Integer
                Dim objRs_1 As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select WMSPalletDtl.PalletID From  WMSOutPreItemDtl,WMSPalletDtl,WMSOutPreItem Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=" & lKeyID & " Group By WMSPalletDtl.PalletID", False)
                While Not objRs_1.EOF
                    objPallet = New WMSPallet
                    objPallet.SetService(G_objService)
                    lPalletID = G_objService.SB_MyVal(objRs_1.Fields("PalletID").Value)
                    If objPallet.LoadFromDB(lPalletID) Then
                        If (objPallet.PalletBarCode.LastIndexOf("-1") >= 0) Then
                            objPallet.PalletBarCode = objPallet.PalletBarCode.Remove(objPallet.PalletBarCode.LastIndexOf("-1"), 2)
                            objPallet.SaveToDB(-1)
                        End If
                    End If
                    objRs_1.MoveNext()
                End While
            End If
            Return 1
        Else
            Return 0
        End If

    End Function
    'Delete Release DtlLocation
    Private Function SubMakePalletDtlRelease(ByVal lMyOutMainID As Integer) As Boolean
        Dim objMTLocation As MTLocation
        objMTLocation = New MTLocation
        objMTLocation.SetService(G_objService)
        Dim objPalletDtl As WMSPalletDtl
        objPalletDtl = New WMSPalletDtl
        objPalletDtl.SetService(G_objService)
        Dim strCmd As String = "Select PalletDtlID From WMSOutItem Where (WMSOutItem.OutMainID=" & lMyOutMainID & ")  Group By PalletDtlID"
        Dim objRSGroup As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strCmd, False)
        Dim lPalletDtlID As Integer
        While Not objRSGroup.EOF
            lPalletDtlID = G_objService.SB_MyVal(objRSGroup.Fields.Item("PalletDtlID").Value)
            If lPalletDtlID > 0 Then
                objMTLocation.MakeLocationRelease(lPalletDtlID, 0)
                objPalletDtl.CheckTotal(lPalletDtlID)
            End If
            objRSGroup.MoveNext()
        End While
        Return 1
    End Function

    ''' <summary>
    ''' Recomputes DtlOutQty and DtlAllocateQty on the inbound details belonging to the given pallet
    ''' details. The out quantity counts barcode quantities only from plans that already have an
    ''' actual outbound record (OutMainID&gt;0). The allocated quantity counts them from all plans.
    ''' </summary>
    Private Function SubMakeItemDtlOut(ByVal ArrPalletDtlID() As Integer) As Boolean
        Dim strTemp As String = ""
        Dim iLoop As Integer
        For iLoop = 0 To ArrPalletDtlID.Length - 1
            If G_objService.SB_MyVal(ArrPalletDtlID(iLoop)) > 0 Then
                ' Builds a chain such as " OR PalletDtlID=5 OR PalletDtlID=7", skipping ids of
                ' zero or below.
                strTemp += " OR PalletDtlID=" & ArrPalletDtlID(iLoop)
            End If
        Next
        If strTemp.Length > 0 Then
            ' Dropping the first four characters removes the leading " OR ", giving
            ' "(PalletDtlID=5 OR PalletDtlID=7)".
            strTemp = "(" & Microsoft.VisualBasic.Right(strTemp, strTemp.Length - 4) & ")"
        End If
        Dim strCmd As String
        strCmd = "Update WMSInItemDtl Set DtlOutQty=("
        ' ISNULL turns a detail that has no barcode rows into 0 instead of NULL.
        strCmd += "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strCmd += " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
        strCmd += " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strCmd += " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID And WMSOutPreMain.OutMainID>0"
        strCmd += "),"
        strCmd += "DtlAllocateQty =("
        strCmd += "Select ISNULL(SUM(DtlBarCodeQty),0) from WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain"
        strCmd += " Where WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID And WMSOutPreItemDtl.OutPreItemID = WMSOutPreItem.OutPreItemID"
        strCmd += " And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID "
        strCmd += " And WMSOutPreItemDtlBC.InItemDtlID =WMSInItemDtl.ItemDtlID"
        strCmd += ")"
        strCmd += " Where " & strTemp

        G_objService.DB_ExecUpdateSQL(strCmd, False)
    End Function
#End Region

End Class
