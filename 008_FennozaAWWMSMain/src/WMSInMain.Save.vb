Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

' MakeInConfirmCancel stands only in the second version WMSInMain.2.vb (left out of the build);
' it is carried here unchanged so that WMSOPOutSale and the pages can undo a receipt confirmation.
' SaveToDB and MakeFee stand in neither version. SaveToDB is written from the class's own GetInsertSQL/GetUpdateSQL,
' SubSetFlowNo, SubMakeLogUpdate and status handling. lInPreMainID is the notice the caller links
' the receipt to afterwards (InMainRecNew); the save itself does not need it.
Partial Public Class WMSInMain

    '取消确认入库完成
    Public Function MakeInConfirmCancel(ByVal lKeyID As Integer) As Boolean
        ' Undoes completion for a receipt that has no outbound quantity, no pre-outbound
        ' allocation and no outbound items.
        Dim bolSuccess As Boolean = False
        Dim objTmp As New WMSInMain

        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            bolSuccess = False
        ElseIf objTmp.InMainOutQty > 0 Then
            strErrorMsg = "此单已有出库，不可取消入库!"
            bolSuccess = False
        ElseIf objTmp.ConfirmFlag = 0 Then
            strErrorMsg = "此记录未入库完成！"
            bolSuccess = False
        Else
            '检查此入库是否有出库信息
            Dim rs As ADODB.Recordset
            Dim strSQL As String

            ' Any pre-outbound allocation detail against an item of this receipt blocks the undo.
            ' The outbound-item query below blocks it in the same way.
            strSQL = "Select WMSOutPreItemDtl.OutPreItemDtlID from WMSOutPreItemDtl,WMSInItem,WMSInMain where " _
            & "WMSOutPreItemDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
            & "And (WMSInMain.InMainID=" & lKeyID & ")"

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If rs.EOF = False Then
                strErrorMsg = "此入库记录有已配货，不可取消入库!"
                Return False
            End If

            strSQL = "Select WMSOutItem.OutItemID from WMSOutItem,WMSInItem,WMSInMain where " _
            & "WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
            & "And (WMSInMain.InMainID=" & lKeyID & ")"

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If rs.EOF = False Then
                strErrorMsg = "此入库记录有已配货，不可取消入库!"
                Return False
            End If

            '置所有的入库项为未入库完成状态
            strSql = "Update WMSInItem Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where InMainID=" & CStr(lKeyID)

            ' Unlike MakeInConfirm, this resets every item of the receipt, including ones
            ' completed on their own through MakeItemConfirm.
            G_objService.DB_ExecUpdateSQL(strSql, False)

            ' Pallets are un-cleared before the header is reset. Neither result is checked.
            strSql = "Update WMSPallet Set ClearFlag=0,ClearDate='1900-01-01',ClearPersonNo=''  where InMainID=" & CStr(lKeyID)

            G_objService.DB_ExecUpdateSQL(strSql, False)

            '设置主表的状态
            strSql = "Update WMSInMain Set InMainStatus=0,ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='',StatusDate='1900-01-01',StatusPersonNo='' Where InMainID=" & CStr(lKeyID)

            ' bolSuccess depends only on this header update. The pallet, total, order and price
            ' steps below run either way.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, _
               "取消入库完成(ConfirmFlag):Y->N", objTmp.OrderBillID, -1, objTmp.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

                bolSuccess = True
            End If

            '关联托盘解

            Dim objPallet As New WMSPallet
            Dim objLC As New MTLocation
            objPallet.SetService(G_objService)
            objLC.SetService(G_objService)
            Dim rs1 As ADODB.Recordset
            rs1 = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID='" & CStr(lKeyID) & "' Order By LocationNo", False)
            ' Locations are released with code 5 only when system value 21064 is 0.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21064)) = 0 Then
                Do Until rs1.EOF = True
                    objLC.MakeLocationRelease(G_objService.SB_MyTrim(rs1.Fields("LocationNo").Value), 5)
                    rs1.MoveNext()
                Loop
            End If

            Do Until rs1.EOF = True
                objPallet.Delete( _
                    CInt(G_objService.SB_MyTrim(rs1.Fields("PalletID").Value)))
                rs1.MoveNext()
            Loop

            '检查上次的条码数量是否正确
            Call CheckTotal(lKeyID)

            If objTmp.OrderBillID > 0 Then
                '检查订单是否完成

                Dim objOBL As New WMSFunMain
                objOBL.SetService(G_objService)
                objOBL.MakeCheckOBLIn(0, objTmp.OrderBillID)
            End If


            '计算单货品的平均价格
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041)) > 0 Then
                Call SubCacuAvgPri(lKeyID)
            End If

            ' Only this branch returns bolSuccess. The failing branches above reach End Function
            ' and return the Boolean default, False.
            Return bolSuccess

        End If
    End Function
    ''' <summary>
    ''' 保存: a new record (or a new one already edited) gets its flow numbers and is inserted, an
    ''' edited loaded one is updated, after its change log is written, an unchanged one is left as it is.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lInPreMainID As Integer = -1) As Boolean
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New, SysObjStatusConstants.SysObjStatus_NewChanged
                SubSetFlowNo()
                lInMainID = G_objService.DB_GetInsertID(GetInsertSQL(), False)
                If lInMainID <= 0 Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.SysObjStatus_ExistChanged
                SubMakeLogUpdate()
                If Not G_objService.DB_ExecUpdateSQL(GetUpdateSQL(), False) Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.SysObjStatus_Exist
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Return False
        End Select
        lObjStatus = SysObjStatusConstants.SysObjStatus_Exist
        Return True
    End Function
    ''' <summary>
    ''' 生成入库费用: the receipt's income group (InFeeGrpNo, fee object from the receipt) and cost
    ''' group (InCostGrpNo) are priced through FunMakeFeeBase with the receipt's totals, from their
    ''' inbound items (TsInputFee type 200), and each fee is saved on the receipt's order bill.
    ''' bAmount (system value 21037) is kept for the caller. A fee that fails is logged and skipped.
    ''' </summary>
    Public Function MakeFee(ByVal lKeyID As Integer, ByVal bAmount As Boolean) As Boolean
        If Not LoadFromDB(lKeyID) Then Return False
        For Each strGrpNo As String In New String() {strInFeeGrpNo, strInCostGrpNo}
            If strGrpNo.Length > 0 Then
                Dim oRuleList As New AWSvcMain.FunFeeItems
                LoadFrmFeeGrp(G_objService, strGrpNo, oRuleList, 0, "", -1, " And InputFeeType=200")
                Dim oMakeFee As New FunMakeFeeBase
                oMakeFee.SetService(G_objService)
                oMakeFee.lQuantity = cInMainQty
                oMakeFee.cWeight = cInMainWT
                oMakeFee.cVolumn = cInMainVol
                oMakeFee.cFeeWeight = cInMainFeeWT
                oMakeFee.cWMSPalletCount = lInMainPalletCount
                oMakeFee.cWMSPkgQty = cInMainPkgQty
                oMakeFee.strCustomerNo = strInCustomerNo
                oMakeFee.strFeeObjectNo = strFeeObjectNo
                oMakeFee.strStockCompanyNo = strWareHouseNo
                oMakeFee.strWMSInVenderNo = strVenderNo
                oMakeFee.strWMSInBuyAgentNo = strBuyAgentNo
                oMakeFee.lOut1ID = lInMainID
                oMakeFee.MakeAutoFee(oRuleList)
                For Each oFee As AWSvcMain.SvcOrderFee In oMakeFee.oDestFeeList
                    oFee.OrderBillID = lOrderBillID
                    oFee.InMainID = lInMainID
                    If Not oFee.SaveToDB() Then G_objService.Sys_WriteDebug("WMSInMain.MakeFee", "InMainID=" & lInMainID & " " & oFee.ErrorMessage)
                Next
            End If
        Next
        Return True
    End Function
End Class
