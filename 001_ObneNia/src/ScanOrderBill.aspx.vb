' Shows an order bill and its truck bill side by side and records the delivery result. Page_Load
' is attached in the constructor and runs before the button's ServerClick. It therefore reloads
' oTruck from the database on every request. The save handler then overlays only the edited result
' fields and saves that record.
Imports CalvoBex.CompConst
Imports CalvoBex.DBConst
Imports System.Web
Imports CalvoBex.MyString
Imports CalvoBex.CRVTool
Imports CalvoBex.Encrypt

Partial Public Class ScanOrderBill
    Inherits WelraVio.SysPageBase

    Public oOBL As New AWSvcMain.SvcCBWholeBill
    Public strOrderBillCode As String
    Public lTruckBillID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False

    Public Sub New()
        ' Page_Load has no Handles clause, so this AddHandler is what connects it to the Load
        ' event.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    ''' <summary>
    ''' This is a fresh instance per request, so a save only works if Page_Load has loaded it first.
    ''' </summary>
    Private oTruck As New AWSvcMain.SvcTruckBill
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        lTruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
        strUID = G_objService.SB_MyTrim(Request("UID"))
        oOBL.SetService(G_objService)
        oTruck.SetService(G_objService)
        ' If the order bill does not load, strOrderBillCode stays Nothing.
        If oOBL.LoadFromDB(lOrderBillID) Then strOrderBillCode = oOBL.Obj_OrderBill.OrderBillCode
        ' The non-short-circuit And still runs LoadFromDB on postbacks, which gives the save
        ' handler a loaded record. The form is filled only on the first request, so edits posted
        ' back are not replaced.
        If oTruck.LoadFromDB(lTruckBillID) And Not IsPostBack Then
            txtOrderBillCode.Value = strOrderBillCode
            dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
            dtArriveDate.Value = oOBL.Obj_OrderBill.ArriveDate
            mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
            nmTrkQtyCount.Value = oTruck.TrkQtyCount
            mtDeliveryCityNo.Value = oTruck.DeliveryCityNo
            mtDeliveryAreaNo.Value = oTruck.DeliveryAreaNo
            txtDeliveryDestination.Value = oTruck.DeliveryDestination
            ctTransferResult.Value = oTruck.TransferResult
            dtTrkResultDate.Value = oTruck.TrkResultDate
            txtTrkResultNote.Value = oTruck.TrkResultNote
        End If
    End Sub

    '回单:保存派送结果
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' SaveToObj must run first so the posted values reach oTruck. bSaveOK keeps the result of
        ' SaveToDB.
        SaveToObj()
        bSaveOK = oTruck.SaveToDB(1, -1)
    End Sub

    ''' <summary>
    ''' Only these three fields are copied. Every other truck bill field keeps the value loaded in
    ''' Page_Load.
    ''' </summary>
    Private Sub SaveToObj()
        oTruck.TransferResult = ctTransferResult.Value
        oTruck.TrkResultDate = dtTrkResultDate.Value
        oTruck.TrkResultNote = txtTrkResultNote.Value
    End Sub
End Class
