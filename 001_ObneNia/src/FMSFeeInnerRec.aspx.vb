Imports Fennoza.AWFinMain
Imports Fennoza.AWSysPrevlige
Imports DorneZo

Partial Public Class FMSFeeInnerRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' oFinFee is the fee entry for this page: ShowFrObj copies its Obj_Acc fields into the
    ''' controls, and SaveToObj copies the controls back before saving.
    ''' </summary>
    Public oFinFee As New FinFee
    Public oHBill As New SvcCBPartBill
    Public omte As New MTEmployee
    Public lMainKey As Integer
    Public lHBillID As Integer
    Public dtETD As Date

    Private lCreditDebitType As Integer
    Private lAccountType As Integer
    Private laccID As Integer

    ''' <summary>
    ''' Page_Load is wired to Load here instead of through a Handles clause. It runs on every
    ''' request before postback events such as BtnSave's ServerClick.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oFinFee.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oFinFee.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' The HTML input button posts back to the server, which routes the click to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Fields map one-to-one from Obj_Acc to the controls. The amount control shows TotalFeeAmount,
    ''' and the print flag is derived from InnerFeeType.
    ''' </summary>
    Private Sub ShowFrObj()
        mtFeeObjectNo.Value = oFinFee.Obj_Acc.FeeObjectNo
        mtFeeMakingPersonNo.Value = oFinFee.Obj_Acc.MakingPersonNo
        mtFeeTypeNo.Value = oFinFee.Obj_Acc.FeeTypeNo
        ctAccountType.Value = oFinFee.Obj_Acc.AccountType
        ctCreditDebitType.Value = oFinFee.Obj_Acc.CreditDebitType
        mtCostCenter.Value = oFinFee.Obj_Acc.Costcenter
        mtDepartmentNo.Value = oFinFee.Obj_Acc.DepartmentNo
        ctCurrencyType.Value = oFinFee.Obj_Acc.CurrencyType
        nmExchangeRate.Value = oFinFee.Obj_Acc.ExchangeRate
        nmAmount.Value = oFinFee.Obj_Acc.TotalFeeAmount

        ' Only InnerFeeType 1 shows the print flag as 1. Any other value, such as 2 or 0, shows 0.
        If oFinFee.Obj_Acc.InnerFeeType = 1 Then
            ctIsPrintFlag.Value = 1
        Else
            ctIsPrintFlag.Value = 0
        End If

        txtOrderFeeNote.Value = oFinFee.Obj_Acc.AccountNote
    End Sub

    Private Sub ShowFrObj1()


    End Sub

    ''' <summary>
    ''' The fee is stored as a single unit at the entered amount. For example, an amount of 350 sets
    ''' Unit 1, UnitPrice 350 and TotalFeeAmount 350.
    ''' </summary>
    Private Sub SaveToObj()
        oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
        oFinFee.Obj_Acc.MakingPersonNo = mtFeeMakingPersonNo.Value
        oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value
        oFinFee.Obj_Acc.AccountType = ctAccountType.Value
        oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value
        oFinFee.Obj_Acc.Costcenter = mtCostCenter.Value
        oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
        oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value
        oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value
        oFinFee.Obj_Acc.UnitPrice = nmAmount.Value
        oFinFee.Obj_Acc.Unit = 1

        oFinFee.Obj_Acc.TotalFeeAmount = nmAmount.Value

        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
        ' A flag of 0 maps to InnerFeeType 2, and any other flag maps to 1. So an entry loaded
        ' with InnerFeeType 0 shows flag 0 and is saved back as 2.
        If ctIsPrintFlag.Value = 0 Then
            oFinFee.Obj_Acc.InnerFeeType = 2
        Else
            oFinFee.Obj_Acc.InnerFeeType = 1
        End If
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
