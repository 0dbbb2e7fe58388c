Imports CalvoBex

Imports CalvoBex.SysConst


Imports AWSvcMain

Partial Public Class MTTsInputFeeWMS
	Inherits WelraVio.SysPageBase

	''' <summary>
	''' The charge entry being edited: ShowFrObj copies it into the controls, and SaveToObj and
	''' DoNew copy control values back into it.
	''' </summary>
	Public oDan As New TsInputFee
	Public strMainNo As String
	Public lCreditDebitType As String
	Public oMTFeeGroup As New MTFeeGroup

	''' <summary>
	''' Page_Load is attached to the Load event here instead of through a Handles clause, so it runs
	''' on every request.
	''' </summary>
	Public Sub New()
		AddHandler Me.Load, AddressOf Page_Load
	End Sub

	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
		oDan.SetService(G_objService)
		If Not IsPostBack Then
			If m_lKeyID > 0 Then
				If oDan.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oDan.ErrorMessage
			End If
		End If
	End Sub

	Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
		DoSave()

	End Sub

	Private Sub BtnNew_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
		DoNew()
	End Sub


	Private Function DoNew() As Boolean
		' A status of NEW1 and a key of -1 in ViewState mark the form as holding an unsaved entry
		' across postbacks.
		ViewState("VS_ObjStatus") = SysObjStatusConstants.NEW1
		ViewState("VS_IDKey") = -1
		' Only on a postback are the current selections copied into oDan, so they carry over into
		' the new entry. Fee type number, discount, fee rule, input fee type and the storage-day
		' range are not copied, so they show oDan's own values. On a first load the form shows
		' oDan's initial values.
		If IsPostBack = True Then
			oDan.FeeObjectType = Me.ctFeeObjectType.Value
			oDan.CreditDebitType = Me.ctCreditDebitType.Value
			oDan.CurrencyType = Me.ctCurrencyType.Value
			oDan.AccountType = Me.ctAccountType.Value
			oDan.FeePayType = Me.ctFeePayType.Value
			oDan.UnitType = Me.ctUnitType.Value
			oDan.Note = Me.txtNote.Value
			oDan.UnitPrice = Me.nmUnitPrice.Value
			oDan.TaxAmount = Me.ctTaxAmount.Value
			oDan.DefObjectNo = Me.mtDefObjectNo.Value
			oDan.MinFee = Me.nmMinFee.Value
			oDan.UnitType1 = Me.ctUnitType1.Value
			oDan.CarType = Me.ctCarType.Value
			oDan.UnitPriceCC = Me.nmUnitPriceCC.Value
			oDan.ProfitCenterNo = Me.mtProfitCenterNo.Value
			oDan.DepartmentNo = Me.mtDepartmentNo.Value

		End If
		ShowFrObj()
	End Function


	''' <summary>
	''' Copies every field of oDan into its control. It mirrors SaveToObj, so a field added to one
	''' should be added to the other.
	''' </summary>
	Private Sub ShowFrObj()
		Me.mtFeeTypeNo.Value = oDan.FeeTypeNo
		Me.ctCurrencyType.Value = oDan.CurrencyType
		Me.ctCreditDebitType.Value = oDan.CreditDebitType
		Me.ctAccountType.Value = oDan.AccountType
		Me.ctFeePayType.Value = oDan.FeePayType
		Me.ctFeeObjectType.Value = oDan.FeeObjectType
		Me.nmUnitPrice.Value = oDan.UnitPrice
		Me.ctUnitType.Value = oDan.UnitType
		Me.txtNote.Value = oDan.Note
		Me.nmMinFee.Value = oDan.MinFee
		Me.nmDiscount.Value = oDan.Discount

		Me.ctUnitType1.Value = oDan.UnitType1
		Me.mtDefObjectNo.Value = oDan.DefObjectNo
		Me.ctTaxAmount.Value = oDan.TaxAmount
		Me.txtFeeRule.Value = oDan.FeeRule
		Me.ctInputFeeType.Value = oDan.InputFeeType
		Me.nmStkFromDayCount.Value = oDan.StkFromDayCount
		Me.nmStkToDayCount.Value = oDan.StkToDayCount
		Me.ctCarType.Value = oDan.CarType
		Me.nmUnitPriceCC.Value = oDan.UnitPriceCC
		Me.mtProfitCenterNo.Value = oDan.ProfitCenterNo
		Me.mtDepartmentNo.Value = oDan.DepartmentNo

	End Sub


	''' <summary>
	''' Reads every control back into oDan, the reverse of ShowFrObj.
	''' </summary>
	Private Sub SaveToObj()
		oDan.FeeTypeNo = Me.mtFeeTypeNo.Value
		oDan.CurrencyType = Me.ctCurrencyType.Value
		oDan.CreditDebitType = Me.ctCreditDebitType.Value
		oDan.AccountType = Me.ctAccountType.Value
		oDan.FeePayType = Me.ctFeePayType.Value
		oDan.FeeObjectType = Me.ctFeeObjectType.Value
		oDan.UnitPrice = Me.nmUnitPrice.Value
		oDan.UnitType = Me.ctUnitType.Value
		oDan.Note = Me.txtNote.Value
		oDan.MinFee = Me.nmMinFee.Value
		oDan.Discount = Me.nmDiscount.Value

		oDan.UnitType1 = Me.ctUnitType1.Value
		oDan.DefObjectNo = Me.mtDefObjectNo.Value
		oDan.TaxAmount = Me.ctTaxAmount.Value
		oDan.FeeRule = Me.txtFeeRule.Value
		oDan.InputFeeType = Me.ctInputFeeType.Value
		' The value is first rounded to 3 decimals, then CInt rounds half to even. For example,
		' 2.4996 becomes 2.5 and then 2, while 3.5 becomes 4.
		oDan.StkFromDayCount = CInt(Math.Round(Me.nmStkFromDayCount.Value, 3))
		oDan.StkToDayCount = CInt(Math.Round(Me.nmStkToDayCount.Value, 3))
		oDan.CarType = Me.ctCarType.Value
		oDan.UnitPriceCC = Me.nmUnitPriceCC.Value

		oDan.ProfitCenterNo = Me.mtProfitCenterNo.Value
		oDan.DepartmentNo = Me.mtDepartmentNo.Value

	End Sub
    Private Function DoSave() As Boolean
        oDan.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oDan.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oDan.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oDan.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oDan.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oDan.InputFeeID)
        Return True
    End Function
End Class
