Imports Fennoza.AWSysPrevlige
Imports Fennoza.AWFinMain
Partial Public Class TMSFeeRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the fee record that the page edits. ShowFrObj reads its Obj_Acc and Obj_Fee parts into
    ''' the controls, and SaveToObj writes the controls back into those same two parts.
    ''' </summary>
    Public oFinFee As New FinFee
    Public oOBill As New DorneZo.SvcCBWholeBill
    Public omte As New MTEmployee
    Public lMainKey As Integer
    Public lOrdetBillID As Integer
    Dim lCreditDebitType As Integer
    Dim lAccountType As Integer
    Dim lMyTrkCarBillID As Integer = -1 
    Dim lMyAccFeeCategoryType As Integer = 0 
    Public dtETD As Date
    Public Title As String = "订单费用页面"
#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Each of these controls is paired with one record field through its Value property in both
    ''' ShowFrObj and SaveToObj. A new field must be added to both methods, or it will show without
    ''' saving, or save without showing.
    ''' </summary>
    Protected WithEvents mtFeeObjectNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtFeeMakingDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtFeeTypeNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctAccountType As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtFeeMakingPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCreditDebitType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctTaxRateType As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtDepartmentNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctInnerFeeType As WelraVio.CustomControls.CtlConst
    Protected WithEvents nmUnitPrice As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmUnit As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmTotalFeeAmount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctCurrencyType As WelraVio.CustomControls.CtlConst
    Protected WithEvents nmExchangeRate As WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctAccountPayType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctExternalAuthority As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCostcenter As WelraVio.CustomControls.CtlMT
    Protected WithEvents nmTotalTaxAmount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmTaxAmount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents mtTrkCarBillID As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtCostBranchNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtSectionNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtOrderFeeNote As WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    ''' <summary>
    ''' This plain HTML button's ServerClick event is the one handled below to start a save.
    ''' </summary>
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' InitializeComponent has an empty body, so this Init handler does no setup of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '如果不修改，不要删除此代码
        InitializeComponent()
        

    End Sub

#End Region

    ''' <summary>
    ''' Page_Load is attached to the Load event here, not through a Handles clause. It therefore
    ''' runs on every request, before postback events such as the BtnSave click.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oFinFee to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oFinFee.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oFinFee.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' The save work is left to DoSave, so this handler adds nothing before or after it.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies the record into the controls, account-level fields first and then the fee-level
    ''' fields. Because of this order, a later assignment to the same control wins.
    ''' </summary>
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = oFinFee.Obj_Acc.FeeObjectNo
        dtFeeMakingDate.Value = oFinFee.Obj_Acc.MakingDate
        mtSectionNo.Value = oFinFee.Obj_Acc.SectionNo
        mtFeeTypeNo.Value = oFinFee.Obj_Acc.FeeTypeNo
                 
        ctAccountType.Value = oFinFee.Obj_Acc.AccountType
        mtFeeMakingPersonNo.Value = oFinFee.Obj_Acc.MakingPersonNo
        ctCreditDebitType.Value = oFinFee.Obj_Acc.CreditDebitType
        ctTaxRateType.Value = oFinFee.Obj_Acc.TaxRateType
        nmUnitPrice.Value = oFinFee.Obj_Acc.UnitPrice
        nmUnit.Value = oFinFee.Obj_Acc.Unit
        nmTotalFeeAmount.Value = oFinFee.Obj_Acc.TotalFeeAmount
        ctCurrencyType.Value = oFinFee.Obj_Acc.CurrencyType
        nmExchangeRate.Value = oFinFee.Obj_Acc.ExchangeRate
        ctInnerFeeType.Value = oFinFee.Obj_Acc.InnerFeeType
        ' This value does not last, because the same text box is set again from
        ' Obj_Fee.OrderFeeNote near the end of the method.
        txtOrderFeeNote.Value = oFinFee.Obj_Acc.AccountNote
                
         
        mtDepartmentNo.Value = oFinFee.Obj_Acc.DepartmentNo
        mtCostcenter.Value = oFinFee.Obj_Acc.Costcenter
        mtCostBranchNo.Value = oFinFee.Obj_Acc.CostBranchNo
        ctExternalAuthority.Value = oFinFee.Obj_Acc.ExternalAuthority
        ctAccountPayType.Value = oFinFee.Obj_Acc.AccountPayType
        nmTotalTaxAmount.Value = oFinFee.Obj_Acc.TotalTaxAmount
        nmTaxAmount.Value = oFinFee.Obj_Acc.TaxAmount

        ' The note box therefore shows the fee note, not the account note. For example, with
        ' AccountNote "A" and OrderFeeNote "B", the box shows "B".
        txtOrderFeeNote.Value = oFinFee.Obj_Fee.OrderFeeNote
        mtTrkCarBillID.Value = oFinFee.Obj_Fee.TrkCarBillID

    End Sub
    ''' <summary>
    ''' Writes the controls back into the existing oFinFee parts, field by field. Fields that this
    ''' page does not show keep whatever values the record held before the call.
    ''' </summary>
    Private Sub SaveToObj()

        oFinFee.Obj_Acc.SectionNo = mtSectionNo.Value
        oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
        oFinFee.Obj_Acc.MakingDate = dtFeeMakingDate.Value
        oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value
        oFinFee.Obj_Acc.AccountType = ctAccountType.Value
        oFinFee.Obj_Acc.MakingPersonNo = mtFeeMakingPersonNo.Value
        oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value
        oFinFee.Obj_Acc.TaxRateType = ctTaxRateType.Value
        oFinFee.Obj_Acc.UnitPrice = nmUnitPrice.Value
        oFinFee.Obj_Acc.Unit = nmUnit.Value
        oFinFee.Obj_Acc.TotalFeeAmount = nmTotalFeeAmount.Value
        oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value
        oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value
        oFinFee.Obj_Acc.InnerFeeType = ctInnerFeeType.Value
        ' AccountNote gets the text box value here and gets the same value again below. The repeat
        ' has no further effect.
        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
        
        oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
        oFinFee.Obj_Acc.Costcenter = mtCostcenter.Value
        oFinFee.Obj_Acc.CostBranchNo = mtCostBranchNo.Value
        oFinFee.Obj_Acc.ExternalAuthority = ctExternalAuthority.Value
        oFinFee.Obj_Acc.AccountPayType = ctAccountPayType.Value
        oFinFee.Obj_Acc.TotalTaxAmount = nmTotalTaxAmount.Value
        oFinFee.Obj_Acc.TaxAmount = nmTaxAmount.Value
        ' After a save, OrderFeeNote and AccountNote both hold the text box value. In the earlier
        ' example the box showed "B", so a save leaves both notes as "B".
        oFinFee.Obj_Fee.OrderFeeNote = txtOrderFeeNote.Value
        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
        ' The truck bill link is taken directly from the mtTrkCarBillID control, the same control
        ' that ShowFrObj filled from Obj_Fee.TrkCarBillID.
        oFinFee.Obj_Fee.TrkCarBillID = mtTrkCarBillID.Value
       
    End Sub
    Private Sub PrvCheck()
    End Sub
    Private Function DoSave() As Boolean
        oFinFee.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oFinFee.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oFinFee.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oFinFee.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID)
        Return True
    End Function
End Class
