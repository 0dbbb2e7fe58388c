Option Explicit On
Option Strict On

Imports DorneZo

Partial Public Class TMSInvoiceRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' oInvo is the invoice state shared by ShowFrObj, which copies its current values into the
    ''' controls, and SaveToObj, which copies the controls back into it.
    ''' </summary>
    Public oInvo As New Fennoza.AWFinMain.SvcInvoice
    Public lMainKey As Integer

    Public Sub New()
        ' Page_Load is attached here in the constructor, not through a Handles clause, so removing
        ' this line would stop it from running.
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
        Call PrvCheck()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The button only hands off to DoSave. None of the mapping between the object and the controls
    ''' happens here.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    ''' <summary>
    ''' Fills every control from oInvo. Only the four tax and bank fields have a fallback source.
    ''' </summary>
    Private Sub ShowFrObj()
        txtInvoiceCode.Value = oInvo.InvoiceCode
        ctInvoiceType.Value = oInvo.InvoiceType
        mtLTPersonNo.Value = oInvo.LatestPersonNo
        dtLTDate.Value = oInvo.LatestDate
        mtAccountObjectNo.Value = oInvo.AccountObjectNo
        txtAccountCode.Value = oInvo.AccountCode
        dtInvoiceDate.Value = oInvo.InvoiceDate
        txtObjectName.Value = oInvo.ObjectName
        mtDepartmentNo.Value = oInvo.DepartmentNo
        txtInvoSales.Value = oInvo.InvoSales
        ctCreditDebitType.Value = oInvo.CreditDebitType
        ctCurrencyType.Value = oInvo.CurrencyType
        nmTotalFeeAmount.Value = CDbl(oInvo.TotalFeeAmount)
        txtDRCode.Value = oInvo.DRCode
        txtVessleName.Value = oInvo.VessleName
        txtVoyage.Value = oInvo.Voyage
        dtVoyageDate.Value = oInvo.VoyageDate
        txtJOBNO.Value = oInvo.JOBNO
        txtInvoiceNote.Value = oInvo.InvoiceNote
        txtLoadingPortName.Value = oInvo.LoadingPortName
        txtDeliveryPortName.Value = oInvo.DeliveryPortName
        mtSectionNo.Value = oInvo.SectionNo
        ' CInt rounds half to even, so a stored rate of 6.5 shows as 6 and 7.5 shows as 8.
        ' SaveToObj writes that whole number back through CDec, so a fractional rate does not
        ' survive an edit.
        ctTaxRate.Value = CInt(oInvo.TaxRate)
        nmOverFeeAmount.Value = CDbl(oInvo.OverFeeAmount)

        Dim lsSql As String = ""
        Dim ds0 As ADODB.Recordset
        Dim lsTaxCode As String = ""
        Dim lsEMail3 As String = ""
        Dim lsRMBBankName As String = ""
        Dim lsRMBBankCode As String = ""

        ' The invoice's own tax data wins whenever TaxCode is non-empty. The customer master is
        ' read only when TaxCode is empty and an account object has been chosen. That check reads
        ' the control value set from oInvo a few lines earlier.
        If oInvo.TaxCode <> "" Then
            txtTaxCode.Value = oInvo.TaxCode
            txtEMail3.Value = oInvo.TaxAddress
            txtRMBBankCode.Value = oInvo.RMBBankCode
            txtRMBBankName.Value = oInvo.RMBBankName
        Else
            If mtAccountObjectNo.Value <> "" Then
                '查询最新的taxaddress车牌1、开户行、账号
                lsSql = " select * from MTObject where ObjectNo ='" & Replace(mtAccountObjectNo.Value, "'", "''") & "' "
                ' Single quotes in the object number are doubled so the value fits inside the
                ' quoted SQL literal.
                ds0 = G_objService.DB_ExecSelectSQL(lsSql, False)
                ' Only the first matching row is used. If there is no row, the four tax controls
                ' keep whatever values they already held.
                If Not ds0.EOF Then
                    lsTaxCode = G_objService.SB_MyTrim(ds0.Fields("TaxCode").Value)
                    lsEMail3 = G_objService.SB_MyTrim(ds0.Fields("EMail3").Value)
                    lsRMBBankName = G_objService.SB_MyTrim(ds0.Fields("RMBBankName").Value)
                    lsRMBBankCode = G_objService.SB_MyTrim(ds0.Fields("RMBBankCode").Value)
                    ' The EMail3 column goes into txtEMail3, and SaveToObj stores that control as
                    ' TaxAddress. So the master's EMail3 becomes the invoice's tax address.
                    txtTaxCode.Value = lsTaxCode
                    txtEMail3.Value = lsEMail3
                    txtRMBBankCode.Value = lsRMBBankCode
                    txtRMBBankName.Value = lsRMBBankName
                End If

            End If
        End If

        txtChkNoteFlowCode.Value = oInvo.ChkNoteFlowCode

    End Sub

    ''' <summary>
    ''' InvoiceCode, TotalFeeAmount and OverFeeAmount are shown but never written back, so the
    ''' object keeps their loaded values.
    ''' </summary>
    Private Sub SaveToObj()

        oInvo.InvoiceType = ctInvoiceType.Value
        oInvo.LatestPersonNo = mtLTPersonNo.Value
        oInvo.LatestDate = dtLTDate.Value
        oInvo.AccountObjectNo = mtAccountObjectNo.Value
        oInvo.AccountCode = txtAccountCode.Value
        oInvo.InvoiceDate = dtInvoiceDate.Value
        oInvo.ObjectName = txtObjectName.Value
        oInvo.DepartmentNo = mtDepartmentNo.Value
        oInvo.InvoSales = txtInvoSales.Value
        oInvo.CreditDebitType = ctCreditDebitType.Value
        oInvo.CurrencyType = ctCurrencyType.Value
        oInvo.DRCode = txtDRCode.Value
        oInvo.VessleName = txtVessleName.Value
        oInvo.Voyage = txtVoyage.Value
        oInvo.VoyageDate = dtVoyageDate.Value
        oInvo.JOBNO = txtJOBNO.Value
        oInvo.InvoiceNote = txtInvoiceNote.Value
        oInvo.LoadingPortName = txtLoadingPortName.Value
        oInvo.DeliveryPortName = txtDeliveryPortName.Value
        ' InnerType is forced to 2 on every save, whatever value was loaded.
        oInvo.InnerType = 2

        oInvo.TaxRate = CDec(ctTaxRate.Value)
        oInvo.SectionNo = mtSectionNo.Value
        oInvo.ChkNoteFlowCode = txtChkNoteFlowCode.Value
        oInvo.TaxCode = txtTaxCode.Value
        oInvo.TaxAddress = txtEMail3.Value
        oInvo.RMBBankCode = txtRMBBankCode.Value
        oInvo.RMBBankName = txtRMBBankName.Value
    End Sub

    Private Sub PrvCheck()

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
        If m_lKeyID <= 0 Then PageAfterSaveInit(oInvo.InvoiceID.ToString)
        Return True
    End Function
End Class
