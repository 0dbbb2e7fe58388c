Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Fennoza.AWWMSMain
Imports WelraVio
''' <summary>
''' Lists inbound stock narrowed to one customer and warehouse. Those codes come from a service
''' order (OrderBillID) or, when no order is given, from an outbound forecast header (OutPreMainID).
''' Page_Load reads both IDs from the request and looks up the codes. It builds a filter prefixed
''' with AND and adds CtlQuery1's own conditions. It also hands both IDs to the list's buttons.
''' </summary>
Public Class WMSOutPoList
    Inherits SysPageBase
    Public lOrderBillID As Integer = -1
    Public lOutPreMainID As Integer = -1
    Public oWMSOutPreMain As New WMSOutPreMain
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是设计器所必需的。
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "


#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSQL As String = ""
        lOutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
        ' SB_MyVal results below 1, such as 0 from a missing parameter, become -1, so the branches
        ' below and the button parameters share a single "absent" value.
        If lOutPreMainID < 1 Then
            lOutPreMainID = -1
        End If
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        If lOrderBillID < 1 Then
            lOrderBillID = -1
        End If

        oWMSOutPreMain.SetService(G_objService)
        oWMSOutPreMain.LoadFromDB(lOutPreMainID)
        If oWMSOutPreMain.OutMainID > 0 Then
            PageLockForm()
        End If

        ' An order ID takes precedence when both are supplied; the forecast header is read only
        ' when no order ID is given.
        If lOrderBillID > 0 Then
            Dim oRs As ADODB.Recordset
            Dim oField As ADODB.Field
            ' The order ID is an integer, so it is concatenated straight into the SQL without
            ' quoting.
            oRs = G_objService.DB_ExecSelectSQL("select SvcOrderCustomer.CustomerNo,SvcOrderStock.StockCompanyNo from SvcOrderBill,SvcOrderCustomer,SvcOrderStock where SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID and  SvcOrderStock.OrderStockid=SvcOrderBill.OrderStockid and SvcOrderBill.OrderBillID=" & lOrderBillID, False)
            ' With no matching row, sSQL stays empty and the list is filtered by CtlQuery1's
            ' conditions alone.
            If oRs.EOF = False Then
                oField = oRs.Fields("CustomerNo")
                ' Single quotes are doubled before the value goes inside a quoted SQL literal. The
                ' leading "and" lets the fragment be appended to an existing WHERE clause.
                sSQL = "  and  WMSInMain.InCustomerNo='" & Replace(Convert.ToString(oField.Value), "'", "''") & "'"
                oField = oRs.Fields("StockCompanyNo")
                sSQL = sSQL & " and WMSInMain.WareHouseNo= '" & Replace(Convert.ToString(oField.Value), "'", "''") & "'"
            End If
        ElseIf lOutPreMainID > 0 Then
            Dim oRs As ADODB.Recordset
            Dim oField As ADODB.Field
            oRs = G_objService.DB_ExecSelectSQL("select PreOutCustomerNo,WareHouseNo from WMSOutPreMain where OutPreMainid=" & lOutPreMainID, False)
            If oRs.EOF = False Then
                oField = oRs.Fields("PreOutCustomerNo")
                sSQL = "  and  WMSInMain.InCustomerNo='" & Replace(Convert.ToString(oField.Value), "'", "''") & "'"
                oField = oRs.Fields("WareHouseNo")
                sSQL = sSQL & " and WMSInMain.WareHouseNo= '" & Replace(Convert.ToString(oField.Value), "'", "''") & "'"
            End If

        End If
        '根据订单ID获得一些缺省值用来做初始条件
        Ctllistview1.AttSQL = sSQL & CtlQuery1.GetQrySQL()
        ' The buttons receive the IDs as normalised, so they get -1 whenever a parameter was
        ' absent.
        Ctllistview1.BtnPara(0) = lOrderBillID
        Ctllistview1.BtnPara(1) = lOutPreMainID
        PrvCheck()
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
