' Edits one input fee record held in oDan. On first load with a positive key, the record is read
' and copied into the form controls. New switches the page to insert mode and, on postback,
' carries selected form fields over before redisplaying. Save reloads an existing record, copies
' every form value onto it and writes it, then initializes the page from the assigned ID when it
' was an insert. ShowFrObj and SaveToObj are the two directions of one field mapping.
Imports CalvoBex
Public Class MTTsInputFee
    Inherits WelraVio.SysPageBase

    Public oDan As New AWSvcMain.TsInputFee '主票
    Public strMainNo As String '主票单号
    Public lCreditDebitType As String '明细类型

    ''' <summary>
    ''' Load is wired with AddHandler here, not with a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The service must be attached before LoadFromDB, and DoSave attaches it again before its
        ' own load.
        oDan.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                ' On failure the object's own message is appended to m_strErrorMsg, and the
                ' controls keep their defaults.
                If oDan.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oDan.ErrorMessage
            End If
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub BtnNew_ServerClick(sender As Object, e As EventArgs) Handles BtnNew.ServerClick
        DoNew()
    End Sub

    Private Function DoNew() As Boolean

        ' Marks the page as inserting, with -1 as the key meaning no record.
        ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Insert
        ViewState("VS_IDKey") = -1

        ' On postback only these fields carry over into the new record. Fee type number, discount,
        ' fee rule, input fee type and the day counts are not copied, so ShowFrObj shows whatever
        ' oDan holds for them.
        If Page.IsPostBack = True Then
            oDan.FeeObjectType = ctFeeObjectType.Value
            oDan.CreditDebitType = ctCreditDebitType.Value
            oDan.CurrencyType = ctCurrencyType.Value
            oDan.AccountType = ctAccountType.Value
            oDan.FeePayType = ctFeePayType.Value
            oDan.UnitType = ctUnitType.Value
            oDan.Note = txtNote.Value
            oDan.UnitPrice = nmUnitPrice.Value
            oDan.TaxAmount = ctTaxAmount.Value
            oDan.DefObjectNo = mtDefObjectNo.Value
            oDan.MinFee = nmMinFee.Value
            oDan.UnitType1 = ctUnitType1.Value
            oDan.CarType = ctCarType.Value
            oDan.UnitPriceCC = nmUnitPriceCC.Value
        End If

        ShowFrObj()

        ' Always returns False.
        Return False
    End Function

    Private Sub ShowFrObj()

        mtFeeTypeNo.Value = oDan.FeeTypeNo
        ctCurrencyType.Value = oDan.CurrencyType
        ctCreditDebitType.Value = oDan.CreditDebitType
        ctAccountType.Value = oDan.AccountType
        ctFeePayType.Value = oDan.FeePayType
        ctFeeObjectType.Value = oDan.FeeObjectType
        nmUnitPrice.Value = oDan.UnitPrice
        ctUnitType.Value = oDan.UnitType
        txtNote.Value = oDan.Note
        nmMinFee.Value = oDan.MinFee
        nmDiscount.Value = oDan.Discount
        ctUnitType1.Value = oDan.UnitType1
        mtDefObjectNo.Value = oDan.DefObjectNo
        ctTaxAmount.Value = oDan.TaxAmount
        txtFeeRule.Value = oDan.FeeRule
        ctInputFeeType.Value = oDan.InputFeeType
        nmStkFromDayCount.Value = oDan.StkFromDayCount
        nmStkToDayCount.Value = oDan.StkToDayCount
        ctCarType.Value = oDan.CarType
        nmUnitPriceCC.Value = oDan.UnitPriceCC

    End Sub

    Private Sub SaveToObj()

        oDan.FeeTypeNo = mtFeeTypeNo.Value
        oDan.CurrencyType = ctCurrencyType.Value
        oDan.CreditDebitType = ctCreditDebitType.Value
        oDan.AccountType = ctAccountType.Value
        oDan.FeePayType = ctFeePayType.Value
        oDan.FeeObjectType = ctFeeObjectType.Value
        oDan.UnitPrice = nmUnitPrice.Value
        oDan.UnitType = ctUnitType.Value
        oDan.Note = txtNote.Value
        oDan.MinFee = nmMinFee.Value
        oDan.Discount = nmDiscount.Value
        oDan.UnitType1 = ctUnitType1.Value
        oDan.DefObjectNo = mtDefObjectNo.Value
        oDan.TaxAmount = ctTaxAmount.Value
        oDan.FeeRule = txtFeeRule.Value
        oDan.InputFeeType = ctInputFeeType.Value
        ' Math.Round keeps 3 decimals, and CInt then rounds to a whole number half to even, so 2.5
        ' becomes 2 and 3.5 becomes 4.
        oDan.StkFromDayCount = CInt(Math.Round(nmStkFromDayCount.Value, 3))
        oDan.StkToDayCount = CInt(Math.Round(nmStkToDayCount.Value, 3))
        oDan.CarType = ctCarType.Value
        oDan.UnitPriceCC = nmUnitPriceCC.Value

    End Sub

    Private Function DoSave() As Boolean
        oDan.SetService(G_objService)
        ' An existing record is reloaded first so that SaveToDB writes the form values over it,
        ' and a load failure stops before anything is saved.
        If m_lKeyID > 0 AndAlso Not oDan.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oDan.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oDan.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oDan.ErrorMessage
            Return False
        End If
        ' Only a new record (key not positive) reinitializes the page, using the InputFeeID
        ' assigned by the save.
        If m_lKeyID <= 0 Then PageAfterSaveInit(oDan.InputFeeID)
        Return True
    End Function
End Class
