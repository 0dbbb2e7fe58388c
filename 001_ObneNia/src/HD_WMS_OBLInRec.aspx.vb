' Loads one whole-bill record through an AWSvcMain.SvcCBWholeBill object and copies its order bill
' codes, customer number, stock company number and barcode into the page's input controls.
' Page_Load binds the service, loads by m_lKeyID and calls ShowFrObj only when the load succeeds,
' so on failure the fields stay unfilled and the error text is shown instead.
Imports System.Web.UI
Imports SelriLio.CustomControls
Imports System.Data.OleDb
Imports System.String

Partial Public Class HD_WMS_OBLInRec
    Inherits SelriLio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Public oOBL As New AWSvcMain.SvcCBWholeBill

    ''' <summary>
    ''' Load is wired here with AddHandler rather than a Handles clause, so Page_Load is attached as
    ''' soon as the page object is constructed.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        lLoginType = GetLoginType(G_objService, strUID)
        oOBL.SetService(G_objService)
        If oOBL.LoadFromDB(m_lKeyID) Then
            ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" + oOBL.ErrorMessage
            Response.Write(oOBL.ErrorMessage)
        End If
    End Sub

#Region " Web Form Designer Generated Code "
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub
#End Region

    Private Sub ShowFrObj()
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        txtSubOrderBillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        mtWareHouseNo.Value = oOBL.Obj_Stock.StockCompanyNo
        txtMBarCode.Value = oOBL.Obj_OrderBill.MBarCode
    End Sub

End Class
