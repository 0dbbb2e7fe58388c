' Shows a bill's header for a scanned page, opened with OrderBillID in the request. On the first
' request only, if the bill loads, ShowFrObj copies the bill and customer fields into the form.
Imports System.Web.Script.Serialization
Imports WelraVio
Imports CalvoBex
Imports AWSvcMain

Partial Public Class ScanHBill
    Inherits SysPageBase

    Public oHBill As New SvcHBill
    Public oOBL As New SvcCBWholeBill

    Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oOBL.SetService(G_objService)
        ' And still runs LoadFromDB on postbacks, but ShowFrObj runs only on a first request whose
        ' load succeeds.
        If oOBL.LoadFromDB(G_objService.SB_MyVal(Request("OrderBillID"))) And Not IsPostBack Then ShowFrObj()
    End Sub

    Public Sub SetDataByCustomer(ByVal lInMainID As Integer)

    End Sub

    Private Sub ShowFrObj()
        txtOrderBillCode.Value = (oOBL.Obj_OrderBill.OrderBillCode)
        txtVessleName.Value = (oOBL.Obj_OrderBill.VessleName)
        txtVoyage.Value = (oOBL.Obj_OrderBill.Voyage)
        dtShippingDate.Value = (oOBL.Obj_OrderBill.ShippingDate)

        ' The customer number comes from the bill's customer object, not from its order bill.
        mtCustomerNo.Value = (oOBL.Obj_Customer.CustomerNo)
    End Sub

End Class
