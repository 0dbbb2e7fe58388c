Imports DorneZo
Imports WelraVio
Imports WelraVio.CustomControls
Partial Public Class FMSLSOrderItemRec
    Inherits SysPageBase
    ''' <summary>
    ''' The single line-item object that ShowFrObj fills the controls from and SaveToObj writes the
    ''' controls back into; a new one is created with each page instance.
    ''' </summary>
    Protected oItem As OMSLSOrderItem = New OMSLSOrderItem
    Protected ohbl As SvcCBPartBill = New SvcCBPartBill
    Private oLs As OMSLSOrder = New OMSLSOrder
    Dim lOMSLSOrderID As Integer ' 货物缺省信息编号
    Dim lMainKey As Integer
    Public lType As Integer '0:尾部订单的货物；1：运抵货物的订单货物；2：空运提单
    Dim hbid As Integer

    ''' <summary>
    ''' Wires Page_Load to the Load event when the page object is built, so it runs on every
    ''' request, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oItem.SetService(G_objService)
        lMainKey = m_lKeyID
        lOMSLSOrderID = m_lFatherID
        lType = G_objService.SB_MyVal(Request("Type"))
        If lMainKey > 0 Then
            If oItem.LoadFromDB(lMainKey) Then lOMSLSOrderID = oItem.OMSLSOrderID Else m_strErrorMsg = "Load Data Error!" & oItem.ErrorMessage
        End If
        If Not IsPostBack Then ShowFrObj()
    End Sub

    '保存货物后按删除时的做法重算预订单合计
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveToObj()
        If lMainKey <= 0 Then
            oItem.OMSLSOrderID = lOMSLSOrderID
            oItem.MakingDate = Now
        End If
        If Not oItem.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
        ElseIf oItem.ChkLSQTY(lOMSLSOrderID) = False Then
            m_strErrorMsg = oItem.ErrorMessage
        ElseIf lMainKey <= 0 Then
            PageAfterSaveInit(oItem.OMSLSOrderItemID)
        End If
    End Sub

    '刷新字段
    Private Sub ShowFrObj()

        ' Copies each oItem property into its matching control, so oItem must already hold the
        ' record before this is called or the form shows the new object's values.
        With oItem
            txtPOSONo.Value = .POSONo
            mtMatnrNo.Value = .MatnrNo
            txtCargoNo.Value = .CargoNo
            nmOrderQty.Value = .OrderQty
            nmOrderNetWT.Value = .OrderNetWT
            ctUnitType.Value = .UnitType
            ctCurrencyType.Value = .CurrencyType
            nmUnitPrice.Value = .UnitPrice
            nmAmount.Value = .Amount
            nmRalUnitPrice.Value = .RalUnitPrice
            nmTolAmount.Value = .TolAmount
            txtUNO.Value = .UNo
            txtCargoNameE.Value = .CargoNameE
            txtCargoName.Value = .CargoName
            txtGRemarks.Value = .GRemarks
            mtPackageNo.Value = .PackageNo
            MTOrgCountryNo.Value = .OrgCountryNo
            txtClassNo.Value = .classNo
            nmOrderVol.Value = .OrderVol
            txtDNSNNo.Value = .DNSNNo
            txtInvoCode.Value = .InvoCode
            txtShipmentNumber.Value = .ShipmentNumber
            txtDeliveryNumber.Value = .DeliveryNumber
        End With
    End Sub
    ''' <summary>
    ''' Mirror of ShowFrObj: reads every control back into the same oItem property, changing nothing
    ''' but oItem; a field added to one method needs the matching line in the other.
    ''' </summary>
    Private Sub SaveToObj()
        With oItem
            .POSONo = txtPOSONo.Value
            .MatnrNo = mtMatnrNo.Value
            .CargoNo = txtCargoNo.Value
            ' The numeric controls feed quantity, weight, prices and amounts; no amount is
            ' computed from quantity and price here, each value is taken as entered.
            .OrderQty = nmOrderQty.Value
            .OrderNetWT = nmOrderNetWT.Value
            .UnitType = ctUnitType.Value
            .CurrencyType = ctCurrencyType.Value
            .UnitPrice = nmUnitPrice.Value
            .Amount = nmAmount.Value
            .RalUnitPrice = nmRalUnitPrice.Value
            .TolAmount = nmTolAmount.Value
            .UNo = txtUNO.Value
            .CargoNameE = txtCargoNameE.Value
            .CargoName = txtCargoName.Value
            .GRemarks = txtGRemarks.Value
            .PackageNo = mtPackageNo.Value
            .OrgCountryNo = MTOrgCountryNo.Value
            .classNo = txtClassNo.Value
            .OrderVol = nmOrderVol.Value
            .DNSNNo = txtDNSNNo.Value
            .InvoCode = txtInvoCode.Value
            .ShipmentNumber = txtShipmentNumber.Value
            .DeliveryNumber = txtDeliveryNumber.Value
        End With
    End Sub

End Class
