Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

' SaveToDB and MakeFee stand in neither version of WMSOutMain; they are written here, SaveToDB
' from the class's own GetInsertSQL/GetUpdateSQL, SubSetFlowNo and status handling, MakeFee on its
' storage-fee helpers SubMakeStkFeeLoadRule / SubMakeStkFeeMakePri.
Partial Public Class WMSOutMain

    ''' <summary>
    ''' 保存: a new record (or a new one already edited) gets its flow numbers and is inserted, an
    ''' edited loaded one is updated, an unchanged one is left as it is.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_New
                SubSetFlowNo()
                lOutMainID = G_objService.DB_GetInsertID(GetInsertSQL(), False)
                If lOutMainID <= 0 Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.Status_Modify
                If Not G_objService.DB_ExecUpdateSQL(GetUpdateSQL(), False) Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.Status_Load
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Return False
        End Select
        lObjStatus = SysObjStatusConstants.Status_Load
        Return True
    End Function
    ''' <summary>
    ''' 生成出库账单和明细: handling fees of the outbound (TsInputFee type 201, this car type first, else
    ''' car type 0) from the income group OutFeeGrpNo and, when bIsShowCost, from the plan's cost group
    ''' strCostGrpNo, priced through FunMakeFeeBase with the outbound totals; then the storage fee of
    ''' every outbound line by the tiers (type 202) of its receipt's InFeeGrpNo (income, to the
    ''' receipt's fee object) and, when bIsShowCost, InCostGrpNo (cost, to the warehouse). Each fee is
    ''' saved on the outbound's order bill. bIncludeDraftBill is kept for the caller.
    ''' </summary>
    Public Function MakeFee(ByVal lMyOutMainID As Integer, ByVal lMyOutPreMainID As Integer, ByVal bIsShowCost As Boolean,
                            ByVal bIncludeDraftBill As Boolean, ByVal strCostGrpNo As String) As Boolean
        If Not LoadFromDB(lMyOutMainID) Then Return False
        Dim oFees As New ArrayList
        For Each strGrpNo As String In New String() {strOutFeeGrpNo, If(bIsShowCost, strCostGrpNo, "")}
            If strGrpNo.Length > 0 Then
                Dim oRuleList As New AWSvcMain.FunFeeItems
                If Not LoadFrmFeeGrp(G_objService, strGrpNo, oRuleList, 0, "", -1, " And InputFeeType=201 And CarType=" & lOutMainCarType) Then
                    LoadFrmFeeGrp(G_objService, strGrpNo, oRuleList, 0, "", -1, " And InputFeeType=201 And CarType=0")
                End If
                Dim oMakeFee As New FunMakeFeeBase
                oMakeFee.SetService(G_objService)
                oMakeFee.lQuantity = cOutMainQuantity
                oMakeFee.cWeight = cOutMainWT
                oMakeFee.cVolumn = cOutMainVol
                oMakeFee.cFeeWeight = cOutMainFeeWT
                oMakeFee.cWMSPalletCount = lOutMainPalletCount
                oMakeFee.cWMSPkgQty = cOutMainPkgQty
                oMakeFee.lCarType = lOutMainCarType
                oMakeFee.strCustomerNo = strOutCustomerNo
                oMakeFee.strFeeObjectNo = strOutCustomerNo
                oMakeFee.strStockCompanyNo = strWareHouseNo
                oMakeFee.strWMSOutBuyerNo = strBuyerNo
                oMakeFee.strWMSOutBuyAgentNo = strBuyAgentNo
                oMakeFee.strWMSOutVenderNo = strVenderNo
                oMakeFee.lOut1ID = lMyOutMainID
                oMakeFee.MakeAutoFee(oRuleList)
                oFees.AddRange(oMakeFee.oDestFeeList)
            End If
        Next

        Dim oRule As New DataTable
        oRule.Columns.Add("FeeTypeNo", GetType(String))
        oRule.Columns.Add("StkFromDayCount", GetType(Integer))
        oRule.Columns.Add("StkToDayCount", GetType(Integer))
        oRule.Columns.Add("UnitPrice", GetType(Decimal))
        oRule.Columns.Add("InputFeeID", GetType(Integer))
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select WMSInMain.InMainID,WMSInMain.InMainDate,WMSInMain.InFeeGrpNo,WMSInMain.InCostGrpNo,WMSInMain.FeeObjectNo,WMSInItem.InItemID,WMSInItem.FeeBeginDate,WMSInItem.FeeDbtCutDate,WMSOutMain.OutMainDate,WMSOutItem.OutItemQty AS OutQty" _
            & " From WMSOutItem,WMSOutMain,WMSInItem,WMSInMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSOutMain.OutMainID=?", lMyOutMainID)
        Do While Not rs.EOF
            For Each bIncome As Boolean In New Boolean() {True, False}
                Dim strGrpNo As String = G_objService.SB_MyTrim(rs.Fields(If(bIncome, "InFeeGrpNo", "InCostGrpNo")).Value)
                If strGrpNo.Length > 0 And (bIncome Or bIsShowCost) Then
                    SubMakeStkFeeLoadRule(strGrpNo, oRule)
                    If oRule.Rows.Count > 0 Then
                        Dim oItem As New AWSvcMain.FunFeeItem
                        SubMakeStkFeeMakePri(oItem, oRule, rs)
                        Dim oFee As New AWSvcMain.SvcOrderFee
                        oFee.SetService(G_objService)
                        oFee.FeeTypeNo = oRule.Rows(0)("FeeTypeNo")
                        oFee.FeeObjectNo = If(bIncome, G_objService.SB_MyTrim(rs.Fields("FeeObjectNo").Value), strWareHouseNo)
                        oFee.CreditDebitType = If(bIncome, 1, 0)
                        oFee.Unit = oItem.Unit
                        oFee.UnitPrice = oItem.UnitPrice
                        ' SubMakeStkFeeMakePri leaves the whole storage charge in Unit.
                        oFee.FeeAmount = oItem.Unit
                        oFee.FeeNote = oItem.FeeNote
                        oFee.InMainID = G_objService.SB_MyVal(rs.Fields("InMainID").Value)
                        oFee.Out1ID = G_objService.SB_MyVal(rs.Fields("InItemID").Value)
                        oFee.MakingDate = Now
                        oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        If oFee.FeeAmount <> 0 Then oFees.Add(oFee)
                    End If
                End If
            Next
            rs.MoveNext()
        Loop

        For Each oFee As AWSvcMain.SvcOrderFee In oFees
            oFee.OrderBillID = lOrderBillID
            oFee.OutMainID = lMyOutMainID
            oFee.OutPreMainID = lMyOutPreMainID
            If Not oFee.SaveToDB() Then G_objService.Sys_WriteDebug("WMSOutMain.MakeFee", "OutMainID=" & lMyOutMainID & " " & oFee.ErrorMessage)
        Next
        Return True
    End Function
End Class
