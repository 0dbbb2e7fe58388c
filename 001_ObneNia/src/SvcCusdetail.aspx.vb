Imports CalvoBex
Imports WelraVio
Imports DorneZo

Public Class FMSSvcCusdetail
    Inherits SysPageBase

    ''' <summary>
    ''' The goods line being edited: ShowFrObj copies its fields into the controls, and SaveToObj
    ''' copies them back. A new page instance is built for each request, so this object starts fresh
    ''' every time and must be reloaded before ShowFrObj shows anything real.
    ''' </summary>
    Protected oItem As New SvcCusDetail
    Protected ohbl As New SvcCBPartBill
    Private oLs As New OMSLSOrder
    Private lCusbillID As Integer
    Private lMainKey As Integer
    Public lType As Integer '1-02出口,03进口,02转关
    Private hbid As Integer

    Public Sub New()
        ' Page_Load is attached here to the page's Load event rather than through a Handles
        ' clause.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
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
    ''' Copies each property of oItem into the control of the same meaning, one to one. A field
    ''' added to the goods line needs a control declaration, a line here and the matching line in
    ''' SaveToObj.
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
        txtExemption.Value = oItem.Exemption
        txttariff.Value = oItem.tariff
        txtincrement.Value = oItem.increment
        txtcertificate.Value = oItem.certificate
    End Sub

    ''' <summary>
    ''' Mirror of ShowFrObj: reads every control back into oItem in the same pairing. It changes
    ''' only the object in memory, and nothing in this method writes it to storage.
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
        oItem.Exemption = txtExemption.Value
        oItem.tariff = txttariff.Value
        oItem.increment = txtincrement.Value
        oItem.certificate = txtcertificate.Value
    End Sub


End Class
