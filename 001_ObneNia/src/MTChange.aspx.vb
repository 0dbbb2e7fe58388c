Imports CalvoBex.CmnFunc
Partial Public Class MTChange
    Inherits WelraVio.SysPageBase
    Public bOK As Boolean = False
    Public lType As Integer
    Public strMTNo As String

    Public Sub New()
        ' Registering Page_Load here makes it run on every request without a Handles clause, so
        ' adding Handles MyBase.Load to Page_Load as well would make it run twice per request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' These two CtlMT fields are declared here in the code-behind, separately from the four mt*
    ''' pickers declared in the designer partial class.
    ''' </summary>
    Protected WithEvents Ctlmt1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlmt2 As WelraVio.CustomControls.CtlMT
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Page_Init only calls InitializeComponent, which is empty, so nothing is set up at the Init
    ''' stage.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Builds, but does not run, one text batch of UPDATE statements that repoint every listed
    ''' business-partner column from strOld to strNewNo, with each statement on its own
    ''' CRLF-terminated line. Nothing here touches the database, so running the batch and wrapping
    ''' it in a transaction are the caller's job.
    ''' </summary>
    Private Function GetUpdateObject(bDel As Boolean, strNewNo As String, strOld As String) As String
        Dim strSql As String
        ' Single quotes are doubled before any concatenation so that each value stays inside its
        ' quoted literal; for example, O'Neil becomes 'O''Neil' in every WHERE and SET clause.
        strNewNo = Replace(strNewNo, "'", "''")
        strOld = Replace(strOld, "'", "''")
        '删除原对象
        If bDel = True Then
            ' The old code is deactivated by setting ValidFlag to 0 rather than deleted, so the
            ' master row survives. When bDel is False, strSql is still Nothing at the next line,
            ' and VB's & operator treats Nothing as an empty string, so the batch simply starts
            ' with the first UPDATE.
            strSql = "Update MTObject set ValidFlag=0 Where ObjectNo='" & strOld & "'" & vbCrLf
        End If
        '更新委派
        strSql = strSql & "Update SvcOrderBill Set AgentNo='" & strNewNo & "' Where AgentNo='" & strOld & "'" & vbCrLf
        ' Each column gets its own statement, so a row that holds the old code in several columns
        ' (AgentNo, CarrierNo and OrderAgentNo here) has every one of them rewritten. If strNewNo
        ' equals strOld, every statement matches rows but changes nothing.
        strSql = strSql & "Update SvcOrderBill Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderBill Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcOrderCustom Set CustomAgentNo='" & strNewNo & "' Where CustomAgentNo='" & strOld & "'" & vbCrLf
        '发票关联
        strSql = strSql & "Update SvcOrderCustomDoc Set DocCompanyNo='" & strNewNo & "' Where DocCompanyNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcOrderCustomer Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderCustomer Set SubCustomerNo='" & strNewNo & "' Where SubCustomerNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcOrderDanger Set CarrierAgentNo='" & strNewNo & "' Where CarrierAgentNo='" & strOld & "'" & vbCrLf
        ' FeeObjectNo is the party charged on a fee line. GetUpdateFeeType rewrites FeeTypeNo on
        ' this same table, so the two batches touch different columns and can be combined without
        ' interfering.
        strSql = strSql & "Update SvcOrderFee Set FeeObjectNo='" & strNewNo & "' Where FeeObjectNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcOrderShipper Set ConsigneeNo='" & strNewNo & "' Where ConsigneeNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderDisVslvoyage Set DischargeAgentNo='" & strNewNo & "' Where DischargeAgentNo='" & strOld & "'" & vbCrLf
        '更新科目
        strSql = strSql & "Update SvcAccount Set AccountObjectNo='" & strNewNo & "' Where AccountObjectNo='" & strOld & "'" & vbCrLf
        ' AccountObjectNo and TitleObjectNo are replaced independently, so a record may end up
        ' with the new code in one column and an unrelated code in the other.
        strSql = strSql & "Update SvcAccount Set TitleObjectNo='" & strNewNo & "' Where TitleObjectNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcTruckBill Set TruckCompanyNo='" & strNewNo & "' Where TruckCompanyNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderStock Set StockCompanyNo='" & strNewNo & "' Where StockCompanyNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update StkCargoDetail Set StkCustomerNo='" & strNewNo & "' Where StkCustomerNo='" & strOld & "'" & vbCrLf

        '更新价格表
        strSql = strSql & "Update PriAir Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update PriAir Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriSea Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update PriSea Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriSeaPort Set AgentNo='" & strNewNo & "' Where AgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriTruck Set TruckCompanyNo='" & strNewNo & "' Where TruckCompanyNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriCustomer Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update PriCustomer Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        ' This is the partner column of PriCustomerFee; its FeeTypeNo column is handled by
        ' GetUpdateFeeType.
        strSql = strSql & "Update PriCustomerFee Set FeeObjectNo='" & strNewNo & "' Where FeeObjectNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriceMain Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update PriceMain Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PricePort Set DisAgentNo='" & strNewNo & "' Where DisAgentNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcPreOrder Set AgentNo='" & strNewNo & "' Where AgentNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcPreOrder Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcInvoice Set AccountObjectNo='" & strNewNo & "' Where AccountObjectNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcInvoice Set TitleObjectNo='" & strNewNo & "' Where TitleObjectNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcOrderVslvoyage Set AgentNo='" & strNewNo & "' Where AgentNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderVslvoyage Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcOrderVslvoyage Set OrderAgentNo='" & strNewNo & "' Where OrderAgentNo='" & strOld & "'" & vbCrLf

        ' Master-data tables (departments and employees) are repointed too, not just transactional
        ' records.
        strSql = strSql & "Update MTDepartment Set CompanyNo='" & strNewNo & "' Where CompanyNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update MTEmployee Set MTCustomerNo='" & strNewNo & "' Where MTCustomerNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update VslSchedule Set CarrierNo='" & strNewNo & "' Where CarrierNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update TsCargoName Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update TsCargoName Set ConsigneeNo='" & strNewNo & "' Where ConsigneeNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update TsShipper Set ConsigneeNo='" & strNewNo & "' Where ConsigneeNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update TsShipper Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update PriceDischarge Set DestAgentNo='" & strNewNo & "' Where DestAgentNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcConDetail Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcCusBill Set OwnCorpNo='" & strNewNo & "' Where OwnCorpNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcCusBill Set TradeCorpNo='" & strNewNo & "' Where TradeCorpNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcCusBill Set AgentNo='" & strNewNo & "' Where AgentNo='" & strOld & "'" & vbCrLf

        strSql = strSql & "Update SvcExpress Set ExpressCorpNo='" & strNewNo & "' Where ExpressCorpNo='" & strOld & "'" & vbCrLf
        strSql = strSql & "Update SvcExpress Set CustomerNo='" & strNewNo & "' Where CustomerNo='" & strOld & "'" & vbCrLf

        ' The statements only match the old value, so their order among themselves does not change
        ' the outcome apart from the optional ValidFlag update placed first.
        Return strSql
    End Function
    ''' <summary>
    ''' Uses the same pattern as GetUpdateObject, but for fee-type codes. The same quote doubling,
    ''' the same Nothing-as-empty start when bDel is False, and the same text-only return apply.
    ''' </summary>
    Private Function GetUpdateFeeType(bDel As Boolean, strNewNo As String, strOld As String) As String
        Dim strSql As String
        strNewNo = Replace(strNewNo, "'", "''")
        strOld = Replace(strOld, "'", "''")
        '删除原对象
        If bDel = True Then
            ' The old fee type is kept in MTFeeType and only flagged invalid with ValidFlag 0, so
            ' any rows missing from the four updates below still resolve to an existing code.
            strSql = "Update MTFeeType set ValidFlag=0 Where FeeTypeNo='" & strOld & "'" & vbCrLf
        End If

        '更新订单
        strSql = strSql & "Update SvcOrderFee Set FeeTypeNo='" & strNewNo & "' Where FeeTypeNo='" & strOld & "'" & vbCrLf
        '更新价格表
        strSql = strSql & "Update PriCustomerFee Set FeeTypeNo='" & strNewNo & "' Where FeeTypeNo='" & strOld & "'" & vbCrLf
        '更新财务
        strSql = strSql & "Update SvcInvoiceFee Set FeeTypeNo='" & strNewNo & "' Where FeeTypeNo='" & strOld & "'" & vbCrLf
        '更新录入类费用
        strSql = strSql & "Update TsInputFee Set FeeTypeNo='" & strNewNo & "' Where FeeTypeNo='" & strOld & "'" & vbCrLf
        ' The returned batch covers order fees, customer price fees, invoice fees and TsInputFee,
        ' one statement per table, each on its own line.
        Return strSql
    End Function
    '旧编号的业务数据改到新编号下, 旧资料作废
    Private Sub DoSave()
        Dim strSql As String
        If mtOldOjbectNo.Value.Length > 0 And mtNewOjbectNo.Value.Length > 0 Then
            strSql = GetUpdateObject(True, mtNewOjbectNo.Value, mtOldOjbectNo.Value)
        Else
            strSql = GetUpdateFeeType(True, mtNewFeeTypeNo.Value, mtOldFeeTypeNo.Value)
        End If
        bOK = G_objService.DB_ExecUpdateSQL(strSql)
        If Not bOK Then m_strErrorMsg = "Save Data Error!"
    End Sub
End Class
