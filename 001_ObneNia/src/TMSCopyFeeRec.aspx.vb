' Lets a user copy an existing fee onto an order bill as a new fee record. On first load it reads
' the bill and source fee IDs from the query string, loads the source fee, overwrites its payee,
' making date, maker and type fields, and fills the form through ShowFrObj. On save, DoSave
' empties the fee object, pulls the edited form values back through SaveToObj, stamps the bill ID
' and inner type, and inserts a new record. Query string values are re-read on each request
' because page fields start fresh on every request.
Imports System.Web
Imports CalvoBex
Imports LanleTec
Imports DorneZo
Imports Fennoza.AWFinMain

Public Class TMSCopyFeeRec
    Inherits WelraVio.SysPageBase '系统页面基类

#Region " Web Form Designer Generated Code "
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '使用 Web 窗体设计器Web 窗体的 CODEGEN。
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Shared by ShowFrObj and SaveToObj, which move data between its Obj_Acc and Obj_Fee parts and
    ''' the form controls.
    ''' </summary>
    Public oFinFee As New FinFee
    ''' <summary>
    ''' Loaded on every request, but only its customer's SubCustomerNo is read, and only on first
    ''' load.
    ''' </summary>
    Dim oOBill As New DorneZo.SvcCBWholeBill
    Dim lOrderBillID As Integer
    Dim lCreditDebitType As Integer
    Dim lAccountType As Integer
    ''' <summary>
    ''' ID of the fee being copied; only used on first load.
    ''' </summary>
    Dim lOrderFeeID As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

        '用于判断应收、应付
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        '用于判断报表、运作
        lAccountType = G_objService.SB_MyVal(Request("AccountType"))
        '运单GUID 确定要复制费用的运单
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        '复制费用的费用GUID
        lOrderFeeID = G_objService.SB_MyVal(Request("OrderFeeID"))

        oFinFee.SetService(G_objService)
        oOBill.SetService(G_objService)

        ' Runs on postbacks too, although only the first-load branch reads the bill.
        Call oOBill.LoadFromDB(lOrderBillID)

        If IsPostBack = False Then
            Call Me.oFinFee.LoadFromDB(lOrderFeeID)                                 '复制的费用id

            ' The payee comes from the bill's customer, not from the copied fee.
            Me.oFinFee.Obj_Acc.FeeObjectNo = oOBill.Obj_Customer.SubCustomerNo         '收款方编号
            Me.oFinFee.Obj_Acc.MakingDate = Now()                                               '制单日期
            Me.oFinFee.Obj_Acc.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)              '制单人编号
            Me.oFinFee.Obj_Acc.AccountType = Me.lAccountType                                    '操作类型
            Me.oFinFee.Obj_Acc.CreditDebitType = Me.lCreditDebitType                            '贷向类型
            ' The form is filled before the check below, so a rejected fee still shows its values
            ' behind the alert.
            Call Me.ShowFrObj()

            ' AccountType was just overwritten with the query value, so this tests the query's
            ' AccountType together with the source fee's ConfirmFlag. For example, AccountType=4
            ' with a confirmed fee passes; anything else alerts and closes the parent dialog.
            If Me.oFinFee.Obj_Acc.AccountType = 4 _
                And Me.oFinFee.Obj_Acc.ConfirmFlag = 1 Then
                ' Only the object is emptied; the controls keep the copied values for the user to
                ' edit and save.
                Call Me.oFinFee.ClearData()                                             '清空费用类中数据
            Else
                Me.m_strErrorMsg = "该费用不符合代收代付和费用确认的逻辑！"
                Me.Response.Write("<script>alert('" & Me.m_strErrorMsg & "');parent.G_DialogClose();</script>")
            End If

        End If
        Me.m_lInputChkIdx = 5007
        Call Me.PrvCheck()

        '单位单价、数量、金额事件
        Me.nmUnitPrice.AttEvents = "onkeyup|calculate()"
        Me.nmUnit.AttEvents = "onkeyup|calculate()"
        Me.ctTaxRateType.AttEvents = "onchange|calculate()"
        Me.nmTotalFeeAmount.AttEvents = "onkeyup|Calculation()"

        '汇率
        Me.ctCurrencyType.AttEvents = "onchange|GetExchRate()"
        Me.mtDepartmentNo.SelPara = "DepartmentNo"

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        '运单GUID 确定要复制费用的运单
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))

        Me.oFinFee.SetService(Me.G_objService)
        ' The object is cleared and marked S_INSERT so saving creates a new fee rather than
        ' changing the copied one.
        Me.oFinFee.ClearData()
        Me.oFinFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S_INSERT
        ' Fields are filled from the form here; the bill ID and inner type are set after so the
        ' form cannot override them.
        Call Me.SaveToObj()                                                     '类赋值
        Me.oFinFee.Obj_Fee.OrderBillID = lOrderBillID                                                   '运单ID
        Me.oFinFee.Obj_Acc.OrderBillID = lOrderBillID                                                   '运单ID
        Me.oFinFee.Obj_Acc.InnerType = 100                                             '内勤费用

        '存入数据库
        If Me.oFinFee.SaveToDBNew = False Then
            Me.m_strErrorMsg = "Save Data Error!" & Me.oFinFee.ErrorMessage
            ' The message is encoded for JavaScript because it includes ErrorMessage text from the
            ' fee object.
            Me.Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(Me.m_strErrorMsg) & "')" & "</script>")
        Else
            Me.m_strErrorMsg = "保存成功！！"
            Me.Response.Write("<script>alert('" & Me.m_strErrorMsg & "');parent.G_DialogClose();</script>")
        End If
    End Function

    ''' <summary>
    ''' Copies the fee fields into their matching controls; SaveToObj does the reverse mapping, so a
    ''' field added here must be added there too.
    ''' </summary>
    Private Sub ShowFrObj()

        mtFeeObjectNo.Value = Me.oFinFee.Obj_Acc.FeeObjectNo        '客户
        dtFeeMakingDate.Value = Me.oFinFee.Obj_Acc.MakingDate       '制单日期
        mtSectionNo.Value = Me.oFinFee.Obj_Acc.SectionNo
        mtFeeTypeNo.Value = Me.oFinFee.Obj_Acc.FeeTypeNo            '费用类型
        ctAccountType.Value = Me.oFinFee.Obj_Acc.AccountType        '操作类型
        mtFeeMakingPersonNo.Value = Me.oFinFee.Obj_Acc.MakingPersonNo          '制单人
        ctCreditDebitType.Value = Me.oFinFee.Obj_Acc.CreditDebitType            '贷向类型
        ctTaxRateType.Value = Me.oFinFee.Obj_Acc.TaxRateType            '税率类型
        nmUnitPrice.Value = Me.oFinFee.Obj_Acc.UnitPrice             '单位价格
        nmUnit.Value = Me.oFinFee.Obj_Acc.Unit             '单位
        nmTotalFeeAmount.Value = Me.oFinFee.Obj_Acc.TotalFeeAmount     '费用总数
        ctCurrencyType.Value = Me.oFinFee.Obj_Acc.CurrencyType          '兑换类型
        nmExchangeRate.Value = Me.oFinFee.Obj_Acc.ExchangeRate       '汇率
        ctInnerFeeType.Value = Me.oFinFee.Obj_Acc.InnerFeeType       '费用分类
        txtOrderFeeNote.Value = Me.oFinFee.Obj_Acc.AccountNote          '描述
        mtDepartmentNo.Value = Me.oFinFee.Obj_Acc.DepartmentNo
        mtCostcenter.Value = Me.oFinFee.Obj_Acc.Costcenter
        mtCostBranchNo.Value = Me.oFinFee.Obj_Acc.CostBranchNo
        ctExternalAuthority.Value = Me.oFinFee.Obj_Acc.ExternalAuthority
        ctAccountPayType.Value = Me.oFinFee.Obj_Acc.AccountPayType               '是否内勤
        nmTotalTaxAmount.Value = Me.oFinFee.Obj_Acc.TotalTaxAmount
        nmTaxAmount.Value = Me.oFinFee.Obj_Acc.TaxAmount
        ' This second assignment replaces the AccountNote value written above, so the note box
        ' shows OrderFeeNote.
        txtOrderFeeNote.Value = Me.oFinFee.Obj_Fee.OrderFeeNote
    End Sub

    ''' <summary>
    ''' Values go from the controls straight into the fee properties, relying on Visual Basic's
    ''' implicit conversion between control values and property types.
    ''' </summary>
    Private Sub SaveToObj()

        Me.oFinFee.Obj_Acc.SectionNo = mtSectionNo.Value
        Me.oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value            '客户编号
        Me.oFinFee.Obj_Acc.MakingDate = dtFeeMakingDate.Value           '制单时间
        Me.oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value                '费用编号
        Me.oFinFee.Obj_Acc.AccountType = ctAccountType.Value            '操作类型
        Me.oFinFee.Obj_Acc.MakingPersonNo = mtFeeMakingPersonNo.Value              '制单人
        Me.oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value            '贷向类型
        Me.oFinFee.Obj_Acc.TaxRateType = ctTaxRateType.Value
        Me.oFinFee.Obj_Acc.UnitPrice = nmUnitPrice.Value             '单位价格
        Me.oFinFee.Obj_Acc.Unit = nmUnit.Value             '单位
        Me.oFinFee.Obj_Acc.TotalFeeAmount = nmTotalFeeAmount.Value     '费用总数
        Me.oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value          '兑换类型
        Me.oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value      '汇率
        Me.oFinFee.Obj_Acc.InnerFeeType = ctInnerFeeType.Value       '费用分类
        Me.oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value          '描述
        Me.oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
        Me.oFinFee.Obj_Acc.Costcenter = mtCostcenter.Value
        Me.oFinFee.Obj_Acc.CostBranchNo = mtCostBranchNo.Value
        Me.oFinFee.Obj_Acc.ExternalAuthority = ctExternalAuthority.Value
        Me.oFinFee.Obj_Acc.AccountPayType = ctAccountPayType.Value                '是否内勤
        Me.oFinFee.Obj_Acc.TotalTaxAmount = nmTotalTaxAmount.Value
        Me.oFinFee.Obj_Acc.TaxAmount = nmTaxAmount.Value
        Me.oFinFee.Obj_Fee.OrderFeeNote = txtOrderFeeNote.Value         '费用描述
        ' Both notes take the same text box value, so after saving AccountNote and OrderFeeNote
        ' are equal.
        Me.oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value          '描述
    End Sub

    Private Sub PrvCheck()

    End Sub
End Class
