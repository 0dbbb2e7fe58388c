Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Data.SqlClient
Imports CalvoBex
Imports WelraVio
Imports AWWebConst
Imports AWFinBase
Imports DorneZo
Partial Public Class TMSSpecialFeeRec
    Inherits SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs during the Init event, before the Load handler attached in the constructor.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' oFinFee is created fresh for each page instance. ShowFrObj and SaveToObj both cast its
    ''' Obj_Acc to LanleTec.SvcAccount, so a different object type there raises an
    ''' InvalidCastException.
    ''' </summary>
    Public oFinFee As New Fennoza.AWFinMain.FinFee
    Public oOBill As New DorneZo.SvcCBWholeBill
    Public omte As New Fennoza.AWSysPrevlige.MTEmployee
    Public lMainKey As Integer
    Public lOrdetBillID As Integer
    Public dtETD As Date
    ''' <summary>
    ''' These private fields start at their defaults for every request. lMyTrkCarBillID starts at -1
    ''' and lMyAccFeeCategoryType at 0 until other code sets them.
    ''' </summary>
    Dim lCreditDebitType As Integer
    Dim lAccountType As Integer
    Dim lMyTrkCarBillID As Integer = -1
    Public Title As String = "订单特殊费用页面"
    Dim lMyAccFeeCategoryType As Integer = 0

    Public Sub New()
        ' Page_Load is attached here rather than with Handles, so it runs on every request,
        ' including the postback raised by BtnSave.
        AddHandler Me.Load, AddressOf Page_Load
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
    ''' The save runs through the server-side click of the HTML input button BtnSave, not through
    ''' BtnSave1.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies every account field from oFinFee onto its matching control. It is the reverse of
    ''' SaveToObj, so a field added to one method must be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FeeObjectNo
        dtFeeMakingDate.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).MakingDate
        mtSectionNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).SectionNo
        mtFeeTypeNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FeeTypeNo
        ctAccountType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).AccountType
        mtFeeMakingPersonNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).MakingPersonNo
        ctCreditDebitType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CreditDebitType
        ctTaxRateType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).TaxRateType
        ' The numeric controls take Double, so the four amounts are converted with CDbl for
        ' display. SaveToObj converts them back with CDec.
        nmUnitPrice.Value = CDbl(CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).UnitPrice)
        nmUnit.Value = CDbl(CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).Unit)
        ' The total is shown exactly as stored and is not recalculated from unit price and
        ' quantity here.
        nmTotalFeeAmount.Value = CDbl(CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).TotalFeeAmount)
        ctCurrencyType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CurrencyType
        nmExchangeRate.Value = CDbl(CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).ExchangeRate)
        ctInnerFeeType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).InnerFeeType
        txtOrderFeeNote.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).AccountNote
        mtDepartmentNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).DepartmentNo
        mtCostcenter.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).Costcenter
        mtCostBranchNo.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CostBranchNo
        ctExternalAuthority.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).ExternalAuthority
        ctFinItemProjectType.Value = CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FinItemProjectType
    End Sub

    ''' <summary>
    ''' Writes the control values back into the in-memory account only; nothing in this method
    ''' persists them.
    ''' </summary>
    Private Sub SaveToObj()
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).SectionNo = mtSectionNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FeeObjectNo = mtFeeObjectNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).MakingDate = dtFeeMakingDate.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FeeTypeNo = mtFeeTypeNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).AccountType = ctAccountType.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).MakingPersonNo = mtFeeMakingPersonNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CreditDebitType = ctCreditDebitType.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).TaxRateType = ctTaxRateType.Value
        ' CDec converts the Double read from the control, so an entered 12.5 is stored as the
        ' decimal 12.5.
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).UnitPrice = CDec(nmUnitPrice.Value)
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).Unit = CDec(nmUnit.Value)
        ' The total is taken as entered, independent of the unit price and quantity set on the two
        ' lines above.
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).TotalFeeAmount = CDec(nmTotalFeeAmount.Value)
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CurrencyType = ctCurrencyType.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).ExchangeRate = CDec(nmExchangeRate.Value)
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).InnerFeeType = ctInnerFeeType.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).AccountNote = txtOrderFeeNote.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).DepartmentNo = mtDepartmentNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).Costcenter = mtCostcenter.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).CostBranchNo = mtCostBranchNo.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).ExternalAuthority = ctExternalAuthority.Value
        CType(oFinFee.Obj_Acc, LanleTec.SvcAccount).FinItemProjectType = ctFinItemProjectType.Value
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
