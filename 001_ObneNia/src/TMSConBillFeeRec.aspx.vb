''' <summary>
''' Page for editing one fee record held in oFinFee; Page_Load reads the query parameters on every
''' request, fills the form only on the first request, and applies the locks on every request.
''' </summary>
Public Class TMSConBillFeeRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Both objects are created anew with each page instance and receive G_objService in Page_Load
    ''' before any other use, so nothing they hold survives a postback.
    ''' </summary>
    Public oFinFee As New Fennoza.AWFinMain.FinFee
    Public oOBill As New DorneZo.SvcCBWholeBill

    ''' <summary>
    ''' Taken from the MainKey query parameter; a value above zero opens an existing fee, any other
    ''' value starts a new fee with defaults.
    ''' </summary>
    Public lMainKey As Integer
    ''' <summary>
    ''' Starts from the OrderBillID query parameter but is replaced by the loaded fee's own
    ''' OrderBillID when an existing fee is opened.
    ''' </summary>
    Public lMyOrderBillID As Integer 'lOrderBillID
    Dim lCreditDebitType As Integer
    Dim lMyConBillID As Integer = 0   '所属 lConBillID


    ''' <summary>
    ''' Parameters are parsed and services attached before any load, and the lock checks come after
    ''' loading or defaulting so they see the record's flags; on a postback nothing is loaded, so
    ''' those checks read a freshly created FinFee.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        lMyConBillID = G_objService.SB_MyVal(Request("ConBillID"))

        lMyOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        oFinFee.SetService(G_objService)
        oOBill.SetService(G_objService)
        ' Controls are filled only on the first request; on postback they keep their posted
        ' values.
        If Not IsPostBack Then

            If lMainKey > 0 Then
                If oFinFee.LoadFromDB(lMainKey) = True Then
                    lMyOrderBillID = oFinFee.Obj_Acc.OrderBillID
                    ShowFrObj()
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response, and the controls are left unfilled.
                    m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                    Response.Write(oFinFee.ErrorMessage)
                End If

            Else
                ' Defaults for a new fee: maker, department and section come from login
                ' parameters, the credit/debit side comes from the query string, and the exchange
                ' rate starts at 1.
                oFinFee.Obj_Acc.ExternalAuthority = 1
                oFinFee.Obj_Acc.MakingDate = Now
                oFinFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                oFinFee.Obj_Acc.SectionNo = G_objService.LG_GetParaStr(111)
                oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
                oFinFee.Obj_Acc.CostBranchNo = oOBill.Obj_OrderBill.DepartmentNo
                oFinFee.Obj_Acc.ExchangeRate = 1
                ' Sets DepartmentNo again with the same login parameter used above, so the value
                ' does not change.
                oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                oFinFee.Obj_Acc.TaxRateType = 1090
                mtSectionNo.AttSQL = "And Innertype=2 And DepartmentNo='" & Replace(mtFeeObjectNo.Value, "'", "''") & "'"
                ShowFrObj()
            End If
        Else
        End If
        ' An account type of 3 freezes only the account-type selector, while a nonzero internal
        ' fee type locks the whole form.
        If oFinFee.Obj_Acc.AccountType = 3 Then
            ctAccountType.Locked = True
        End If
        If oFinFee.Obj_Acc.InnerFeeType <> 0 Then
            PageLockForm()
        End If
        m_lInputChkIdx = 5007
        PrvCheck()

        ' Each string pairs a browser event with a script function, separated by "|": price,
        ' quantity and tax rate recalculate through calculate(), the total through Calculation(),
        ' and a currency change calls GetExchRate().
        nmUnitPrice.AttEvents = "onkeyup|calculate()"
        nmUnit.AttEvents = "onkeyup|calculate()"
        ctTaxRateType.AttEvents = "onchange|calculate()"

        nmTotalFeeAmount.AttEvents = "onkeyup|Calculation()"
        ctCurrencyType.AttEvents = "onchange|GetExchRate()"

        mtDepartmentNo.SelPara = "DepartmentNo"
        ' A single nonzero flag among the seven is enough to lock; Or evaluates every operand,
        ' since it does not short-circuit.
        If oFinFee.Obj_Acc.CheckFlag <> 0 Or oFinFee.Obj_Acc.PayFlag <> 0 Or oFinFee.Obj_Acc.PrintFlag <> 0 Or
                oFinFee.Obj_Acc.OverFlag <> 0 Or oFinFee.Obj_Acc.FinOverFlag <> 0 Or oFinFee.Obj_Acc.FinCloseFlag <> 0 Or
                oFinFee.Obj_Acc.ConfirmFlag <> 0 Then
            PageLockForm()
        End If
    End Sub

    ''' <summary>
    ''' The save button posts back and hands all work to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub


    ''' <summary>
    ''' Copies the record into the controls field by field; SaveToObj does the reverse.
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
        txtOrderFeeNote.Value = oFinFee.Obj_Acc.AccountNote

        mtDepartmentNo.Value = oFinFee.Obj_Acc.DepartmentNo
        mtCostcenter.Value = oFinFee.Obj_Acc.Costcenter
        mtCostBranchNo.Value = oFinFee.Obj_Acc.CostBranchNo

        ctExternalAuthority.Value = oFinFee.Obj_Acc.ExternalAuthority
        ctAccountPayType.Value = oFinFee.Obj_Acc.AccountPayType
        nmTotalTaxAmount.Value = oFinFee.Obj_Acc.TotalTaxAmount
        nmTaxAmount.Value = oFinFee.Obj_Acc.TaxAmount
        ' The note box is filled twice; this second assignment wins, so the form shows
        ' Obj_Fee.OrderFeeNote rather than AccountNote.
        txtOrderFeeNote.Value = oFinFee.Obj_Fee.OrderFeeNote

    End Sub

    ''' <summary>
    ''' Copies the control values back into the record; the one note box feeds both OrderFeeNote and
    ''' AccountNote, so the two always receive the same text.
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
        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value

        oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
        oFinFee.Obj_Acc.Costcenter = mtCostcenter.Value
        oFinFee.Obj_Acc.CostBranchNo = mtCostBranchNo.Value

        oFinFee.Obj_Acc.ExternalAuthority = ctExternalAuthority.Value
        oFinFee.Obj_Acc.AccountPayType = ctAccountPayType.Value
        oFinFee.Obj_Acc.TotalTaxAmount = nmTotalTaxAmount.Value
        oFinFee.Obj_Acc.TaxAmount = nmTaxAmount.Value

        oFinFee.Obj_Fee.OrderFeeNote = txtOrderFeeNote.Value
        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
    End Sub

    Private Sub PrvCheck()


    End Sub

    Private Function DoSave() As Boolean
        oFinFee.SetService(G_objService)
        If lMainKey > 0 AndAlso Not oFinFee.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oFinFee.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If Not oFinFee.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID)
        Return True
    End Function
End Class
