Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports AWSystemSvr_CBase
Imports AWSystemSvr_CBase.ServiceBase
Imports Fennoza.AWFinMain
''' <summary>
''' Binds one invoice record, held in oInvo, to the form's controls: ShowFrObj pushes the record's
''' values into the controls and SaveToObj pulls the edited values back, so oInvo must already hold
''' data before ShowFrObj is called.
''' </summary>
Public Class FMSInvoiceRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A fresh SvcInvoice is created with every request, because Web Forms builds a new page object
    ''' each time; nothing in it survives a postback unless it is loaded again.
    ''' </summary>
    Public oInvo As New SvcInvoice
    Public lMainKey As Int32

    Public Sub New()
        ' Page_Load is attached by hand here rather than with a Handles clause, so it runs on
        ' every Load, postbacks included.
        AddHandler Me.Load, AddressOf Page_Load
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

#Region " Web 窗体设计器生成的代码 "
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行。
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Server-side click of the HTML save button; it fires on postback, after the Load event has
    ''' run.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Copies every oInvo field into its matching control, overwriting whatever the user typed, so
    ''' calling it during a postback discards the posted edits.
    ''' </summary>
    Private Sub ShowFrObj()
        With oInvo
            txtInvoiceCode.Value = .InvoiceCode  '账单编号
            ctInvoiceType.Value = .InvoiceType  '收款单状态：业务未申请=0,高级业务员已申请=1,高级业务员已处理=2,初级主管已处理=3,中级主管已处理=4,高级主管已处理=5,总经理已处理=6,已申报=7
            mtLTPersonNo.Value = .LatestPersonNo  '最后操作人
            dtLTDate.Value = .LatestDate  '最后操作日期
            mtAccountObjectNo.Value = .AccountObjectNo  '客户/供应商编码
            txtAccountCode.Value = .AccountCode  '客户/供应商编号
            dtInvoiceDate.Value = .InvoiceDate  '账单日期
            txtObjectName.Value = .ObjectName  '客户/供应商名称
            mtDepartmentNo.Value = .DepartmentNo  '部门
            txtInvoSales.Value = .InvoSales  '开单员
            ctCreditDebitType.Value = .CreditDebitType  '应收/应付：应收=0,应付=1
            ctCurrencyType.Value = .CurrencyType  '币种
            nmTotalFeeAmount.Value = .TotalFeeAmount  '费用金额
            txtDRCode.Value = .DRCode  '提单号
            txtVessleName.Value = .VessleName  '船名
            txtVoyage.Value = .Voyage  '航次
            dtVoyageDate.Value = .VoyageDate  '开航日
            txtJOBNO.Value = .JOBNO  '工作编号
            txtInvoiceNote.Value = .InvoiceNote  '备注
            txtLoadingPortName.Value = .LoadingPortName  '起运港
            txtDeliveryPortName.Value = .DeliveryPortName  '目的港
            ctTaxRate.Value = .TaxRate  '税率
            nmOverFeeAmount.Value = .OverFeeAmount  '委托费
        End With
    End Sub
    ''' <summary>
    ''' Reverse of ShowFrObj: reads each control's current value into oInvo, so the values are the
    ''' posted form's only when this is called during a postback.
    ''' </summary>
    Private Sub SaveToObj()

        With oInvo
            .InvoiceCode = txtInvoiceCode.Value  '账单编号
            .InvoiceType = ctInvoiceType.Value  '收款单状态：业务未申请=0,高级业务员已申请=1,高级业务员已处理=2,初级主管已处理=3,中级主管已处理=4,高级主管已处理=5,总经理已处理=6,已申报=7
            .LatestPersonNo = mtLTPersonNo.Value  '最后操作人
            .LatestDate = dtLTDate.Value  '最后操作日期
            .AccountObjectNo = mtAccountObjectNo.Value  '客户/供应商编码
            .AccountCode = txtAccountCode.Value  '客户/供应商编号
            .InvoiceDate = dtInvoiceDate.Value  '账单日期
            .ObjectName = txtObjectName.Value  '客户/供应商名称
            .DepartmentNo = mtDepartmentNo.Value  '部门
            .InvoSales = txtInvoSales.Value  '开单员
            .CreditDebitType = ctCreditDebitType.Value  '应收/应付：应收=0,应付=1
            .CurrencyType = ctCurrencyType.Value  '币种
            .TotalFeeAmount = nmTotalFeeAmount.Value  '费用金额
            .DRCode = txtDRCode.Value  '提单号
            .VessleName = txtVessleName.Value  '船名
            .Voyage = txtVoyage.Value  '航次
            .VoyageDate = dtVoyageDate.Value  '开航日
            .JOBNO = txtJOBNO.Value  '工作编号
            .InvoiceNote = txtInvoiceNote.Value  '备注
            .LoadingPortName = txtLoadingPortName.Value  '起运港
            .DeliveryPortName = txtDeliveryPortName.Value  '目的港
            ' OverFeeAmount is shown by ShowFrObj but not read back here, so oInvo keeps whatever
            ' value it already held for it.
            .TaxRate = ctTaxRate.Value  '税率

        End With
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
        If m_lKeyID <= 0 Then PageAfterSaveInit(oInvo.InvoiceID)
        Return True
    End Function
End Class
