Public Class WMSFeeInvoiceRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the invoice for the current request; ShowFrObj copies its fields into the controls,
    ''' and SaveToObj copies the edited control values back into it.
    ''' </summary>
    Public oInvo As New Fennoza.AWFinMain.SvcInvoice
    Dim lKey As Integer

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oInvo to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInvo.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oInvo.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oInvo.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub
    ''' <summary>
    ''' Response.Redirect with only a URL also ends the current response, so the caller's code after
    ''' this call does not run.
    ''' </summary>
    Private Function DoLog() As Boolean
        Response.Redirect("SvcAcountLog.aspx")
    End Function

    ''' <summary>
    ''' Fills the form from oInvo, then looks up the account object's MTObject row to fill the bank,
    ''' tax code, e-mail and VAT note fields that the invoice itself does not carry.
    ''' </summary>
    Private Sub ShowFrObj()
        ctCreditDebitType.Value = oInvo.CreditDebitType
        dtMakingDate.Value = oInvo.MakingDate
        mtMakingPersonNo.Value = oInvo.MakingPersonNo
        txtAccountCode.Value = oInvo.AccountCode
        ctAccountType.Value = oInvo.AccountType
        ctStatusInvoiceType.Value = oInvo.StatusInvoiceType
        txtSubAccountCode.Value = oInvo.SubAccountCode
        txtCallCode.Value = oInvo.CallCode
        txtCheckCode.Value = oInvo.CheckCode
        mtAccountObjectNo.Value = oInvo.AccountObjectNo
        mtSalesNo.Value = oInvo.SalesNo
        mtTitleObjectNo.Value = oInvo.TitleObjectNo
        dtMakingDate.Value = oInvo.MakingDate
        txtObjectName.Value = oInvo.ObjectName
        mtDepartmentNo.Value = oInvo.DepartmentNo
        nmTotalFeeAmount.Value = oInvo.TotalFeeAmount
        ctCreditDebitType.Value = oInvo.CreditDebitType
        ctCurrencyType.Value = oInvo.CurrencyType
        txtInvoHBLCode.Value = oInvo.InvoHBLCode
        txtInvoiceCode.Value = oInvo.InvoiceCode
        nmOverFeeAmount.Value = oInvo.OverFeeAmount
        txtInvoiceNote.Value = oInvo.InvoiceNote
        txtMBLCode.Value = oInvo.DRCode
        ' This later assignment overwrites the InvoHBLCode value set above, so the control shows
        ' BLCode.
        txtInvoHBLCode.Value = oInvo.BLCode
        txtVessleName.Value = oInvo.VessleName
        txtVoyage.Value = oInvo.Voyage
        dtShippingDate.Value = oInvo.ShippingDate
        txtAllContainerChar.Value = oInvo.ConNote
        txtCargoNameC.Value = oInvo.CargoNameC
        txtLoadingPortName.Value = oInvo.LoadingPortName
        txtDeliveryPortName.Value = oInvo.DeliveryPortName
        nmQuantityCount.Value = oInvo.QtyCount
        nmWeightCount.Value = oInvo.WTCount
        nmVolumnCount.Value = oInvo.VolCount
        txtPackage.Value = oInvo.Package
        ctAccountPayType.Value = oInvo.AccountPayType
        ctTaxRate.Value = oInvo.TaxRate
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        ' Doubling each single quote keeps the value inside the SQL literal, so O'Neil becomes
        ' O''Neil.
        strSQL = "select * from MTObject where MTObject.ObjectNo='" + Replace(oInvo.AccountObjectNo, "'", "''") + "'"
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no MTObject row matches, the bank, tax code, e-mail and VAT note controls keep
        ' whatever values they already had.
        If rs.EOF <> True Then
            ' A currency type of 0 selects the RMB bank columns and any other value selects the
            ' USD ones; the caption indexes change too, so the labels follow the chosen currency.
            If oInvo.CurrencyType = 0 Then

                txtRMBBankCode.CaptionIndex = 5738
                txtRMBBankName.CaptionIndex = 5737
                txtRMBBankCode.Value = G_objService.SB_MyTrim(rs.Fields("RMBBankCode").Value)
                txtRMBBankName.Value = G_objService.SB_MyTrim(rs.Fields("RMBBankName").Value)
            Else
                txtRMBBankCode.CaptionIndex = 5736
                txtRMBBankName.CaptionIndex = 5735
                txtRMBBankCode.Value = G_objService.SB_MyTrim(rs.Fields("USDBankCode").Value)
                txtRMBBankName.Value = G_objService.SB_MyTrim(rs.Fields("USDBankName").Value)
            End If
            ' Tax code, e-mail and VAT note are read the same way for every currency.
            txtTaxCode.Value = G_objService.SB_MyTrim(rs.Fields("TaxCode").Value)
            txtEmail3.Value = G_objService.SB_MyTrim(rs.Fields("Email3").Value)
            txtVATNote.Value = G_objService.SB_MyTrim(rs.Fields("VATNote").Value)
        End If
    End Sub
    ''' <summary>
    ''' Reverses ShowFrObj; the total and over-fee amounts are shown but never copied back, so edits
    ''' to them are not stored on oInvo.
    ''' </summary>
    Private Sub SaveToObj()
        oInvo.CreditDebitType = ctCreditDebitType.Value
        oInvo.MakingDate = dtMakingDate.Value
        oInvo.MakingPersonNo = mtMakingPersonNo.Value
        oInvo.AccountCode = txtAccountCode.Value
        oInvo.AccountType = ctAccountType.Value
        oInvo.AccountPayType = ctAccountPayType.Value
        oInvo.StatusInvoiceType = ctStatusInvoiceType.Value
        oInvo.SubAccountCode = txtSubAccountCode.Value
        oInvo.CallCode = txtCallCode.Value
        oInvo.CheckCode = txtCheckCode.Value
        oInvo.AccountObjectNo = mtAccountObjectNo.Value
        oInvo.SalesNo = mtSalesNo.Value
        oInvo.MakingDate = dtMakingDate.Value
        oInvo.TitleObjectNo = mtTitleObjectNo.Value
        oInvo.MakingDate = dtMakingDate.Value
        oInvo.ObjectName = txtObjectName.Value
        oInvo.DepartmentNo = mtDepartmentNo.Value
        oInvo.CurrencyType = ctCurrencyType.Value
        oInvo.InvoHBLCode = txtInvoHBLCode.Value
        oInvo.InvoiceCode = txtInvoiceCode.Value
        ' Writes straight to the database as soon as SaveToObj runs, not through oInvo, stamping
        ' the typed invoice code onto every SvcAccount row linked to invoice m_lKeyID through
        ' SvcInvoAcc.
        G_objService.DB_ExecUpdateSQL("Update SvcAccount set InvoiceCode='" + Replace(txtInvoiceCode.Value, "'", "''") + "' From SvcAccount,SvcInvoAcc,SvcInvoice where SvcInvoAcc.InvoiceID=SvcInvoice.InvoiceID And SvcInvoAcc.AccountID=SvcAccount.AccountID and SvcInvoice.InvoiceID=" & m_lKeyID, False)


        oInvo.InvoiceNote = txtInvoiceNote.Value
        oInvo.DRCode = txtMBLCode.Value
        ' The same control feeds both InvoHBLCode and BLCode, so after saving the two always hold
        ' the same value.
        oInvo.BLCode = txtInvoHBLCode.Value
        oInvo.VessleName = txtVessleName.Value
        oInvo.Voyage = txtVoyage.Value
        oInvo.ShippingDate = dtShippingDate.Value
        oInvo.ConNote = txtAllContainerChar.Value
        oInvo.CargoNameC = txtCargoNameC.Value
        oInvo.LoadingPortName = txtLoadingPortName.Value
        oInvo.DeliveryPortName = txtDeliveryPortName.Value
        oInvo.QtyCount = nmQuantityCount.Value
        oInvo.WTCount = nmWeightCount.Value
        oInvo.VolCount = nmVolumnCount.Value
        oInvo.Package = txtPackage.Value
        oInvo.TaxRate = ctTaxRate.Value
    End Sub
    Private Function DoSave() As Boolean
        oInvo.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oInvo.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oInvo.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oInvo.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oInvo.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oInvo.InvoiceID)
        Return True
    End Function
End Class
