Partial Public Class BMSInvoiceRecl
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Invoice object shared by ShowFrObj and SaveToObj: the first copies its properties into the
    ''' controls and the second copies control values back onto it, so both must work on the same
    ''' instance.
    ''' </summary>
    Public oInvo As New Fennoza.AWFinMain.SvcInvoice()
    Public MatchIndex As Integer
    Public lMainKey As Integer
    Dim strTabInvisible As String = ""

    Public Sub New()
        ' Wires Page_Load to the Load event through AddHandler rather than through a Handles
        ' clause.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

#Region "   Web 窗体设计器生成的代码   "
    'Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub
#End Region
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInvo.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oInvo.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oInvo.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub
    '刷新:按主键重新装载发票并显示
    Private Sub Btnfrish_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnfrish.ServerClick
        If oInvo.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oInvo.ErrorMessage
    End Sub
    Private Function DoSave() As Boolean
        If Not oInvo.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oInvo.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If oInvo.SaveToDB() Then Return True
        m_strErrorMsg = "Save Data Error!" & oInvo.ErrorMessage
        Return False
    End Function
    Private Sub ShowFrObj()
        ' Flags are held as integers, and only 1 turns a box on, so 0, 2 or any other value shows
        ' as unchecked.
        ISFMSFlag.Checked = IIf(oInvo.ISFMSFlag = 1, True, False)
        ISWMSFlag.Checked = IIf(oInvo.ISWMSFlag = 1, True, False)
        ISTMSFlag.Checked = IIf(oInvo.ISTMSFlag = 1, True, False)
        txtInvoiceCode.Value = oInvo.InvoiceCode
        ctInvoiceType.Value = oInvo.InvoiceType
        mtLTPersonNo.Value = oInvo.LatestPersonNo
        dtLTDate.Value = oInvo.LatestDate
        mtAccountObjectNo.Value = oInvo.AccountObjectNo
        ctInteriorInvoiceType.Value = oInvo.InteriorInvoiceType
        txtObjectName.Value = oInvo.ObjectName
        mtDepartmentNo.Value = oInvo.DepartmentNo
        txtInvoSales.Value = oInvo.InvoSales
        ctCreditDebitType.Value = oInvo.CreditDebitType
        ctCurrencyType.Value = oInvo.CurrencyType
        nmTotalFeeAmount.Value = oInvo.TotalFeeAmount
        txtDRCode.Value = oInvo.DRCode
        txtVessleName.Value = oInvo.VessleName
        txtVoyage.Value = oInvo.Voyage
        dtVoyageDate.Value = oInvo.VoyageDate
        txtJOBNO.Value = oInvo.JOBNO
        txtInvoiceNote.Value = oInvo.InvoiceNote
        txtLoadingPortName.Value = oInvo.LoadingPortName
        txtDeliveryPortName.Value = oInvo.DeliveryPortName
        mtSectionNo.Value = oInvo.SectionNo
        ctTaxRate.Value = oInvo.TaxRate
        nmOverFeeAmount.Value = oInvo.OverFeeAmount
        ctInvoiceSpecies.Value = oInvo.InvoiceSpecies

        Dim strInvoiceCode As String = ""
        Dim strTaxCode As String = ""
        Dim strEMail3 As String = ""
        Dim strRMBBankName As String = ""
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        ' When the invoice has its own TaxCode, all four tax and bank fields come from the
        ' invoice, even if some of them are empty. The customer record is read only when TaxCode
        ' is empty.
        If oInvo.TaxCode <> "" Then
            txtTaxCode.Value = oInvo.TaxCode
            txtEMail3.Value = oInvo.TaxAddress
            txtRMBBankCode.Value = oInvo.RMBBankCode
            txtRMBBankName.Value = oInvo.RMBBankName
        Else
            ' The lookup uses the account object number just copied into the control from
            ' oInvo.AccountObjectNo. With no number, or no matching MTObject row, the four fields
            ' are left as they were.
            If mtAccountObjectNo.Value <> "" Then
                ' Single quotes are doubled, so A'B becomes A''B and the value stays inside the
                ' quoted SQL literal.
                strSQL = " select * from MTObject where ObjectNo ='" + Replace(mtAccountObjectNo.Value, "'", "''") + "' "
                rs = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not rs.EOF Then
                    strTaxCode = G_objService.SB_MyTrim(rs.Fields("TaxCode").Value)
                    strEMail3 = G_objService.SB_MyTrim(rs.Fields("EMail3").Value)
                    strRMBBankName = G_objService.SB_MyTrim(rs.Fields("RMBBankName").Value)
                    ' The RMBBankCode column is read into strInvoiceCode and shown in
                    ' txtRMBBankCode. Despite the variable's name, it holds the bank code.
                    strInvoiceCode = G_objService.SB_MyTrim(rs.Fields("RMBBankCode").Value)
                    txtTaxCode.Value = strTaxCode
                    txtEMail3.Value = strEMail3
                    txtRMBBankCode.Value = strInvoiceCode
                    txtRMBBankName.Value = strRMBBankName
                End If
            End If
        End If
        txtChkNoteFlowCode.Value = oInvo.ChkNoteFlowCode
        ctCumulativesum.Value = oInvo.Cumulativesum

    End Sub
    ''' <summary>
    ''' Reverses ShowFrObj. InvoiceCode, CreditDebitType, TotalFeeAmount and OverFeeAmount are shown
    ''' but not copied back, so edits to those controls never reach oInvo here.
    ''' </summary>
    Private Sub SaveToObj()
        ' Checked maps to 1 and unchecked to 0, so a flag value other than 0 or 1 that ShowFrObj
        ' read is written back as 0.
        oInvo.ISFMSFlag = IIf(ISFMSFlag.Checked, 1, 0)
        oInvo.ISWMSFlag = IIf(ISWMSFlag.Checked, 1, 0)
        oInvo.ISTMSFlag = IIf(ISTMSFlag.Checked, 1, 0)
        oInvo.InvoiceType = ctInvoiceType.Value
        oInvo.LatestPersonNo = mtLTPersonNo.Value
        oInvo.LatestDate = dtLTDate.Value
        oInvo.AccountObjectNo = mtAccountObjectNo.Value
        oInvo.InteriorInvoiceType = ctInteriorInvoiceType.Value
        oInvo.ObjectName = txtObjectName.Value
        oInvo.DepartmentNo = mtDepartmentNo.Value
        oInvo.InvoSales = txtInvoSales.Value
        oInvo.CurrencyType = ctCurrencyType.Value
        oInvo.DRCode = txtDRCode.Value
        oInvo.VessleName = txtVessleName.Value
        oInvo.Voyage = txtVoyage.Value
        oInvo.VoyageDate = dtVoyageDate.Value
        oInvo.JOBNO = txtJOBNO.Value
        oInvo.InvoiceNote = txtInvoiceNote.Value
        oInvo.LoadingPortName = txtLoadingPortName.Value
        oInvo.DeliveryPortName = txtDeliveryPortName.Value
        oInvo.TaxRate = ctTaxRate.Value
        oInvo.SectionNo = mtSectionNo.Value
        oInvo.InvoiceSpecies = ctInvoiceSpecies.Value
        oInvo.ChkNoteFlowCode = txtChkNoteFlowCode.Value
        ' Tax and bank values that ShowFrObj filled in from the customer record are written onto
        ' the invoice here. Once oInvo is saved with a non-empty TaxCode, later displays take
        ' these values from the invoice and skip the lookup.
        oInvo.TaxCode = txtTaxCode.Value
        oInvo.TaxAddress = txtEMail3.Value
        oInvo.RMBBankCode = txtRMBBankCode.Value
        oInvo.RMBBankName = txtRMBBankName.Value
        oInvo.Cumulativesum = ctCumulativesum.Value

    End Sub
    Private Sub PrvCheck()

    End Sub

End Class
