Imports Fennoza.AWSysPrevlige
Imports CalvoBex
Imports WelraVio
Imports Fennoza.AWTruckMain
Imports Fennoza.AWFinMain
Partial Public Class TMSCarFeeRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' A single fee object is reused for every order. Each row clears it, refills it and saves it
    ''' as a new record.
    ''' </summary>
    Public oFinFee As New Fennoza.AWFinMain.FinFee
    Public oOBill As New DorneZo.SvcCBWholeBill
    Public omte As New Fennoza.AWSysPrevlige.MTEmployee

    Public lMainKey As Integer '主客户IDKEY

    Public lOrdetBillID As Integer '关单OrdetBillID

    Public dtETD As DateTime
    Public Title As String = "运单分摊费用页面"

    Private lCreditDebitType As Integer '借贷方向
    Private lAccountType As Integer '费用性质

    ''' <summary>
    ''' Trip bill whose fee is split. The weight query and every saved fee record use it.
    ''' </summary>
    Private lMyTrkCarBillID As Integer = -1
    Private oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill

#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()

    End Sub

#End Region


    '运单(TrkCarBillID)分摊费用:首次进入按传入的借贷方向与费用性质给出缺省值
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oFinFee.SetService(G_objService)
        oTrkCarBill.SetService(G_objService)
        lMainKey = m_lKeyID
        lMyTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        lAccountType = G_objService.SB_MyVal(Request("AccountType"))
        If Not IsPostBack Then
            oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
            oFinFee.Obj_Acc.AccountType = lAccountType
            oFinFee.Obj_Acc.ExchangeRate = 1
            oFinFee.Obj_Acc.MakingDate = Now
            oFinFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
            ShowFrObj()
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim lCurrencyType As Integer
        Dim dtExchangeDate As DateTime
        Dim gdUnitPrice As Decimal = 0.0
        Dim GCarID As String = ""
        Dim GroupKey As String = ""
        Dim sInputOrder As String = ""
        Dim bIsExists As Boolean
        Dim totalweight As Decimal
        ' The split runs only when the trip bill loads and the unit field is above zero. The unit
        ' field, not a value from the loaded bill, is the weight each order's share is divided by.
        ' If the load fails, totalweight stays 0 and nothing is saved.
        If oTrkCarBill.LoadFromDB(Me.lMyTrkCarBillID) = True Then
            totalweight = CDec(Me.nmUnit.Value)
        End If
        If totalweight > 0 Then
            Dim strSQL = ""
            Dim dt As DataTable = Nothing
            Dim TotalfeeAmount As Decimal = Nothing '费用合计
            Dim SplitfeeAmount As Decimal = Nothing '分摊费用
            Dim TotalfeeTaxAmount As Decimal = Nothing '增值税合计
            Dim TaxfeeAmount As Decimal = Nothing '增值税金额
            Dim TotalTaxAmount As Decimal = Nothing '增值税合计
            Dim TaxAmount As Decimal = Nothing '增值税金额
            Dim orderbillid = ""
            Dim SplitWeight As Decimal = Nothing
            Dim EndWeight As Decimal = Nothing
            Dim TotalSplitfeeAmount As Decimal = Nothing
            Dim wtU As Decimal = Nothing
            Dim UnitPrice As Decimal = Nothing
            Dim ToatlU As Decimal = Nothing
            Dim Ordercount As Integer = 0

            ' The totals are read once from the form before the loop. Every order's share is taken
            ' from these same totals.
            TotalfeeAmount = CDec(nmTotalFeeAmount.Value)
            TotalTaxAmount = CDec(nmTotalTaxAmount.Value)
            TaxAmount = CDec(nmTaxAmount.Value)

            '计算已分摊的总件数
            strSQL = ""
            ' One row per transport order on the trip. The weight is the order's weight minus its
            ' bad weight.
            strSQL += vbCrLf + "Select "
            strSQL += vbCrLf + "	(TransBillWT-TansBillBadWT) TransBillWT"
            strSQL += vbCrLf + "	,TrkTransBill.OrderBillID"
            strSQL += vbCrLf + "From "
            strSQL += vbCrLf + "	TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID=TrkTransBill.TrkCarBillID"
            strSQL += vbCrLf + "Where "
            strSQL += vbCrLf + "	TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1            '获取分摊件数和关单ID
                        ' Ordercount takes the row's OrderBillID and is later stored as
                        ' OrderBillID on both records.
                        Ordercount = dt.Rows(i).Item("OrderBillID")
                        ' This is the order's share of the unit total. The division is safe
                        ' because totalweight is above zero here.
                        SplitWeight = dt.Rows(i).Item("TransBillWT") / totalweight
                        ' FormatNumber rounds each share to 2 decimals. For example, a fee of 100
                        ' split over three orders of 10 each, with unit total 30, gives 33.33 per
                        ' order.
                        SplitfeeAmount = FormatNumber(TotalfeeAmount * SplitWeight, 2)
                        TotalSplitfeeAmount = FormatNumber(TotalTaxAmount * SplitWeight, 2)
                        TaxfeeAmount = FormatNumber(TaxAmount * SplitWeight, 2)
                        wtU = FormatNumber((nmUnit.Value * SplitWeight), 2)

                        ' Despite its name, EndWeight is the running sum of rounded fee shares,
                        ' not of weights.
                        EndWeight = EndWeight + SplitfeeAmount

                        ' Only the last row absorbs rounding, and only for the fee amount and
                        ' units. Tax shares keep their own rounded values. In the example,
                        ' EndWeight reaches 99.99, so the last order gets 33.33 + 0.01 = 33.34.
                        If i = dt.Rows.Count - 1 Then
                            If TotalfeeAmount <> EndWeight Then
                                SplitfeeAmount = SplitfeeAmount + (TotalfeeAmount - EndWeight)
                            End If
                            ' ToatlU holds the units given to earlier rows. If it plus this row's
                            ' units differs from the unit total, the last row gets the unit total
                            ' minus ToatlU. In the example, the third row gets 30 − 20 = 10.
                            If ToatlU + wtU <> CDec(nmUnit.Value) Then
                                wtU = nmUnit.Value - ToatlU
                            End If

                        End If

                        ' The sum is taken after any last-row adjustment, so it includes the
                        ' adjusted value.
                        ToatlU = ToatlU + wtU
                        '写入关单和调整运费记录
                        Me.oFinFee.SetService(Me.G_objService)
                        Me.oFinFee.ClearData()
                        Me.oFinFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
                        ' SaveToObj must run after ClearData and before the per-order assignments
                        ' below. Those assignments overwrite the credit/debit type SaveToObj
                        ' copied from the form, forcing it to 0.
                        Me.SaveToObj()
                        Me.oFinFee.Obj_Fee.OrderBillID = Ordercount
                        Me.oFinFee.Obj_Fee.TrkCarBillID = Me.lMyTrkCarBillID
                        Me.oFinFee.Obj_Acc.OrderBillID = Ordercount
                        ' The inner type 100 marks the record as an allocated fee.
                        Me.oFinFee.Obj_Acc.InnerType = 100 '分摊费用
                        Me.oFinFee.Obj_Acc.CreditDebitType = 0 '应收
                        Me.oFinFee.Obj_Acc.UnitPrice = nmUnitPrice.Value
                        Me.oFinFee.Obj_Acc.Unit = wtU
                        Me.oFinFee.Obj_Acc.TotalFeeAmount = FormatNumber(SplitfeeAmount, 2)
                        Me.oFinFee.Obj_Fee.CreditDebitType = 0 '应收
                        Me.oFinFee.Obj_Fee.UnitPrice = nmUnitPrice.Value
                        Me.oFinFee.Obj_Fee.Unit = wtU
                        Me.oFinFee.Obj_Fee.FeeAmount = FormatNumber(SplitfeeAmount, 2)

                        Me.oFinFee.Obj_Acc.TotalTaxAmount = FormatNumber(TotalSplitfeeAmount, 2) '增加合计增值税
                        Me.oFinFee.Obj_Acc.TaxAmount = FormatNumber(TaxfeeAmount, 2) '增值税
                        ' Every record stores the whole trip fee as its original amount, not its
                        ' own share.
                        Me.oFinFee.Obj_Fee.InitAmount = FormatNumber(TotalfeeAmount, 2) '原始金额

                        ' On a failed save the loop stops and an alert is written. Records saved
                        ' for earlier orders are not undone here.
                        If Not Me.oFinFee.SaveToDBNew Then
                            sInputOrder = "费用分摊保存失败"
                            Me.m_strErrorMsg = sInputOrder & Me.oFinFee.ErrorMessage
                            Response.Write("<script>alert('" & sInputOrder & "');</script>")
                            Exit Sub
                        End If
                    Next
                    ' This message goes out only after every order's record has saved. The script
                    ' then closes the parent dialog with 1.
                    Me.m_strErrorMsg = "Save data successfully!" & Me.oFinFee.ErrorMessage
                    Response.Write("<script>alert('" & Me.m_strErrorMsg & "');  parent.G_DialogClose(1);</script>")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the fee's account fields back into the form controls, including unit price, units and
    ''' total. It mirrors SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = Me.oFinFee.Obj_Acc.FeeObjectNo
        dtFeeMakingDate.Value = Me.oFinFee.Obj_Acc.MakingDate
        mtSectionNo.Value = Me.oFinFee.Obj_Acc.SectionNo

        mtFeeTypeNo.Value = Me.oFinFee.Obj_Acc.FeeTypeNo '费用代码
        ctAccountType.Value = Me.oFinFee.Obj_Acc.AccountType
        mtFeeMakingPersonNo.Value = Me.oFinFee.Obj_Acc.MakingPersonNo '业务员

        ctCreditDebitType.Value = Me.oFinFee.Obj_Acc.CreditDebitType
        ctTaxRateType.Value = Me.oFinFee.Obj_Acc.TaxRateType

        nmUnitPrice.Value = Me.oFinFee.Obj_Acc.UnitPrice
        nmUnit.Value = Me.oFinFee.Obj_Acc.Unit
        nmTotalFeeAmount.Value = Me.oFinFee.Obj_Acc.TotalFeeAmount
        ctCurrencyType.Value = Me.oFinFee.Obj_Acc.CurrencyType
        nmExchangeRate.Value = Me.oFinFee.Obj_Acc.ExchangeRate
        ctInnerFeeType.Value = Me.oFinFee.Obj_Acc.InnerFeeType

        txtOrderFeeNote.Value = Me.oFinFee.Obj_Acc.AccountNote
        mtDepartmentNo.Value = Me.oFinFee.Obj_Acc.DepartmentNo '费用所属部门
        mtCostcenter.Value = Me.oFinFee.Obj_Acc.Costcenter '成本中心
        mtCostBranchNo.Value = Me.oFinFee.Obj_Acc.CostBranchNo

        ctExternalAuthority.Value = Me.oFinFee.Obj_Acc.ExternalAuthority

    End Sub
    ''' <summary>
    ''' Copies the header fields that all split records share from the form into the fee object. The
    ''' account part gets the full set. The fee part gets only the making date, maker, fee type and
    ''' fee object. Units, amounts and order IDs are set by the caller.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oFinFee.Obj_Acc.SectionNo = mtSectionNo.Value

        Me.oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
        Me.oFinFee.Obj_Acc.MakingDate = dtFeeMakingDate.Value

        Me.oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value '费用代码
        Me.oFinFee.Obj_Acc.AccountType = ctAccountType.Value
        Me.oFinFee.Obj_Acc.MakingPersonNo = mtFeeMakingPersonNo.Value '业务员

        Me.oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value
        Me.oFinFee.Obj_Acc.TaxRateType = ctTaxRateType.Value
        Me.oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value
        Me.oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value
        Me.oFinFee.Obj_Acc.InnerFeeType = ctInnerFeeType.Value
        Me.oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
        Me.oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value '费用所属部门
        Me.oFinFee.Obj_Acc.Costcenter = Me.mtCostcenter.Value '成本中心
        Me.oFinFee.Obj_Acc.CostBranchNo = mtCostBranchNo.Value

        Me.oFinFee.Obj_Acc.ExternalAuthority = Me.ctExternalAuthority.Value

        '给Obj_Fee
        Me.oFinFee.Obj_Fee.MakingDate = Me.dtFeeMakingDate.Value
        Me.oFinFee.Obj_Fee.MakingPersonNo = mtFeeMakingPersonNo.Value '业务员
        Me.oFinFee.Obj_Fee.MakingPersonNo = mtFeeMakingPersonNo.Value '业务员
        Me.oFinFee.Obj_Fee.FeeTypeNo = mtFeeTypeNo.Value '费用代码
        Me.oFinFee.Obj_Fee.FeeObjectNo = mtFeeObjectNo.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
