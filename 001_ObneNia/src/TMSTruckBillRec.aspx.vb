Imports CalvoBex.VirtualPathMapping
Imports CalvoBex
Imports WelraVio
Imports AlleVel
Imports LanleTec
Imports Newtonsoft.Json

Partial Public Class TMSTruckBillRec
    Inherits SysPageBase

    ''' <summary>
    ''' Holds the truck bill for the current request; the save handler reloads it from the database,
    ''' so it carries no state between postbacks.
    ''' </summary>
    Private oTruckBill As New SvcTruckBill
    ''' <summary>
    ''' Only ShowFrObj reads it, for the cargo type; SaveToObj writes nothing to it, so the cargo
    ''' type shown on the form is never saved from this page.
    ''' </summary>
    Private oOBL As New SvcCBWholeBill

    Public Sub New()
        ' Page_Load is attached here instead of with a Handles clause, and it runs on every
        ' request before BtnSave's ServerClick handler.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the truck bill and its order to the service; the first request shows the stored truck bill
    ''' (MainKey) with the cargo type of its order.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTruckBill.SetService(G_objService)
        oOBL.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTruckBill.LoadFromDB(m_lKeyID) Then
                    oOBL.LoadFromDB(oTruckBill.OrderBillID)
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTruckBill.ErrorMessage
                End If
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' A key of zero or less, or a failed load, ends the click with no save and no error
        ' message.
        If m_lKeyID > 0 Then
            ' The stored record is loaded before SaveToObj so that fields the form does not edit
            ' keep their database values when it is saved.
            If oTruckBill.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oTruckBill.SaveToDB() = True Then
                    ' After a successful save the page state in view state becomes read-only.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SysObjStatus_ReadOnly
                Else
                    ' The status number and the bill's own error text are joined directly, with no
                    ' separator around "Save Data Error!".
                    m_strErrorMsg = "objStatus=" & CStr(oTruckBill.ObjStatus) & "Save Data Error!" & oTruckBill.ErrorMessage
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the loaded bill into the controls. oTruckBill must be loaded first, and oOBL must be
    ''' loaded too, because it supplies the cargo type.
    ''' </summary>
    Private Sub ShowFrObj()
        txtTruckBillCode.Value = oTruckBill.TruckBillCode
        ctCargoType.Value = oOBL.Obj_Quantity.CargoType
        ctStatusTruckFlag.Value = oTruckBill.StatusTruckFlag
        nuBadQtyCount.Value = oTruckBill.BadQtyCount
        ctTransportType.Value = oTruckBill.TransportType
        mtMakingPersonNo.Value = oTruckBill.MakingPersonNo
        dtMakingDate.Value = oTruckBill.MakingDate
        mtTrkCustomerNo.Value = oTruckBill.TrkCustomerNo
        txtCargoAddress.Value = oTruckBill.CargoAddress
        mtCusWearHouseNo.Value = oTruckBill.CusWearHouseNo
        txtCusWHAddress.Value = oTruckBill.CusWHAddress
        mtArrangePersonNo.Value = oTruckBill.ArrangePersonNo
        dtArrangeDate.Value = oTruckBill.ArrangeDate
        dtProcessFrmDate.Value = oTruckBill.ProcessFrmDate
        dtProcessToDate.Value = oTruckBill.ProcessToDate
        dtOverDate.Value = oTruckBill.OverDate
        nmTrkQtyCount.Value = oTruckBill.TrkQtyCount
        nmCarQtyCount.Value = oTruckBill.CarQtyCount
        nmTrkVolumnCount.Value = oTruckBill.TrkVolumnCount
        nmTrkWeightCount.Value = oTruckBill.TrkWeightCount
        txtLinkManNo1.Value = oTruckBill.LinkManNo1
        txtLinkTel1.Value = oTruckBill.LinkTel1
    End Sub

    ''' <summary>
    ''' Reverses ShowFrObj for every field except the cargo type, overwriting what LoadFromDB just
    ''' read.
    ''' </summary>
    Private Sub SaveToObj()
        oTruckBill.TruckBillCode = txtTruckBillCode.Value
        oTruckBill.StatusTruckFlag = ctStatusTruckFlag.Value
        oTruckBill.BadQtyCount = nuBadQtyCount.Value
        oTruckBill.TransportType = ctTransportType.Value
        oTruckBill.MakingPersonNo = mtMakingPersonNo.Value
        oTruckBill.MakingDate = dtMakingDate.Value
        oTruckBill.TrkCustomerNo = mtTrkCustomerNo.Value
        oTruckBill.CargoAddress = txtCargoAddress.Value
        oTruckBill.CusWearHouseNo = mtCusWearHouseNo.Value
        oTruckBill.CusWHAddress = txtCusWHAddress.Value
        oTruckBill.ArrangePersonNo = mtArrangePersonNo.Value
        oTruckBill.ArrangeDate = dtArrangeDate.Value
        oTruckBill.ProcessFrmDate = dtProcessFrmDate.Value
        oTruckBill.ProcessToDate = dtProcessToDate.Value
        oTruckBill.OverDate = dtOverDate.Value
        oTruckBill.TrkQtyCount = nmTrkQtyCount.Value
        oTruckBill.CarQtyCount = nmCarQtyCount.Value
        oTruckBill.TrkVolumnCount = nmTrkVolumnCount.Value
        oTruckBill.TrkWeightCount = nmTrkWeightCount.Value
        oTruckBill.LinkManNo1 = txtLinkManNo1.Value
        oTruckBill.LinkTel1 = txtLinkTel1.Value
    End Sub

End Class
