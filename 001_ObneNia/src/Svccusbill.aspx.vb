Imports DorneZo
Partial Public Class FMSSvccusbill
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Created anew with each page instance, so on every request it starts as an empty SvcCusDetail
    ''' until something fills it; ShowFrObj reads from it and SaveToObj writes into it.
    ''' </summary>
    Protected oItem As SvcCusDetail = New SvcCusDetail
    Protected ohbl As SvcCBPartBill = New SvcCBPartBill
    Private lOMSLSOrderID As Integer
    Private lMainKey As Integer
    Public lType As Integer
    Private hbid As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oItem.SetService(G_objService)
        lMainKey = m_lKeyID
        lType = G_objService.SB_MyVal(Request("Type"))
        If lMainKey > 0 AndAlso Not oItem.LoadFromDB(lMainKey) Then m_strErrorMsg = "Load Data Error!" & oItem.ErrorMessage
        If Not IsPostBack Then ShowFrObj()
    End Sub

    '报关单明细:新增时挂在FatherKey报关单下
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveToObj()
        If lMainKey <= 0 Then
            oItem.CusBillID = m_lFatherID
            oItem.MakingDate = Now
        End If
        If Not oItem.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
        ElseIf lMainKey <= 0 Then
            PageAfterSaveInit(oItem.CusDetailID)
        End If
    End Sub
    ''' <summary>
    ''' Pushes each field of oItem into its matching form control, one control per property; it
    ''' reads nothing back, so call it after oItem is loaded and before the page renders.
    ''' </summary>
    Private Sub ShowFrObj()
        txtPOSONo.Value = oItem.POSONo
        mtMatnrNo.Value = oItem.MatnrNo
        txtCargoNo.Value = oItem.CargoNo
        nmOrderQty.Value = oItem.OrderQty
        nmOrderNetWT.Value = oItem.OrderNetWT
        ctUnitType.Value = oItem.UnitType
        ctCurrencyType.Value = oItem.CurrencyType
        nmUnitPrice.Value = oItem.UnitPrice
        nmAmount.Value = oItem.Amount
        nmRalUnitPrice.Value = oItem.RalUnitPrice
        nmTolAmount.Value = oItem.TolAmount
        txtUNO.Value = oItem.UNo
        txtCargoNameE.Value = oItem.CargoNameE
        txtCargoName.Value = oItem.CargoName
        txtGRemarks.Value = oItem.GRemarks
        mtPackageNo.Value = oItem.PackageNo
        MTOrgCountryNo.Value = oItem.OrgCountryNo
        txtClassNo.Value = oItem.classNo
        nmOrderVol.Value = oItem.OrderVol
        txtDNSNNo.Value = oItem.DNSNNo
        txtInvoCode.Value = oItem.InvoCode
    End Sub

    ''' <summary>
    ''' Mirror of ShowFrObj: reads the same controls back into oItem, overwriting every listed
    ''' property. A field added to one method must be added to the other, or it will show but not
    ''' save, or save without showing.
    ''' </summary>
    Private Sub SaveToObj()
        oItem.POSONo = txtPOSONo.Value
        oItem.MatnrNo = mtMatnrNo.Value
        oItem.CargoNo = txtCargoNo.Value
        oItem.OrderQty = nmOrderQty.Value
        oItem.OrderNetWT = nmOrderNetWT.Value
        oItem.UnitType = ctUnitType.Value
        oItem.CurrencyType = ctCurrencyType.Value
        oItem.UnitPrice = nmUnitPrice.Value
        oItem.Amount = nmAmount.Value
        oItem.RalUnitPrice = nmRalUnitPrice.Value
        oItem.TolAmount = nmTolAmount.Value
        oItem.UNo = txtUNO.Value
        oItem.CargoNameE = txtCargoNameE.Value
        oItem.CargoName = txtCargoName.Value
        oItem.GRemarks = txtGRemarks.Value
        oItem.PackageNo = mtPackageNo.Value
        oItem.OrgCountryNo = MTOrgCountryNo.Value
        oItem.classNo = txtClassNo.Value
        oItem.OrderVol = nmOrderVol.Value
        oItem.DNSNNo = txtDNSNNo.Value
        oItem.InvoCode = txtInvoCode.Value
    End Sub

End Class
