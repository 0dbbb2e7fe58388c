Imports DorneZo
''' <summary>
''' Moves one inbound record between business objects and the page's controls. ShowFrObj and
''' ShowInItem fill the header and item controls from oInMain and oInItem, and SaveToObj and
''' SaveInItem copy the edited control values back into the same objects. ASP.NET builds a new page
''' instance for each request, so these objects start empty on every request and keep only what is
''' loaded or copied into them during that request. A server click on BtnSave passes control to
''' DoSave.
''' </summary>
Public Class FMSWMSInMainIm
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Created with the page, so each postback gets new instances; anything a save needs must first
    ''' be copied in from the controls.
    ''' </summary>
    Public oInMain As New WMSInMain
    Public oInItem As New WMSInItem
    Public OBL As New SvcCBPartBill
    Public oms As New OMSLSOrder

    Public lInItemID As Integer
    Public HBID As Integer
    Public lIOType As Integer

#Region "页面创建及控件初始化"
    Public Sub New()
        MyBase.New()
        ' Load is hooked here rather than with a Handles clause, so Page_Load runs on every
        ' request once the page is built.
        AddHandler Load, AddressOf Page_Load
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
#End Region

#Region "页面载入及事件处理"
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInMain.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oInMain.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
            End If
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub


#End Region

#Region "数据绑定"
    Private Sub ShowFrObj()
        txtInMainFlowNo.Value = oInMain.InMainFlowNo
        mtMakingPersonNo.Value = oInMain.MakingPersonNo
        dtMakingDate.Value = oInMain.MakingDate
        mtWareHouseNo.Value = oInMain.WareHouseNo
        mtLatestPersonNo.Value = oInMain.LatestPersonNo
        dtLatestDate.Value = oInMain.LatestDate
        ctAirSeaType.Value = oInMain.AirSeaType
        ctImExType.Value = oInMain.ImExType
        ctFCLLCLFalg.Value = oInMain.FCLLCLFalg
        ctInMainType.Value = oInMain.InMainType
        dtInMainDate.Value = oInMain.InMainDate
        ' The flow number and the three totals only go from the object to the controls; SaveToObj
        ' never reads them back, so edits in those boxes do not reach oInMain.
        nmTotalQty.Value = oInMain.TotalQty
        nmTotalWt.Value = oInMain.TotalWt
        nmTotalVol.Value = oInMain.TotalVol
        txtMark.Value = oInMain.Mark
        mtDepartmentNo.Value = oInMain.DepartmentNo
        txtInMainNote.Value = oInMain.InMainNote
        dtManifestDate.Value = oInMain.ManifestDate
        dtATADate.Value = oInMain.ATADate
    End Sub
    ''' <summary>
    ''' Writes the same fields ShowFrObj shows, except InMainFlowNo, TotalQty, TotalWt and TotalVol,
    ''' which keep whatever oInMain already held.
    ''' </summary>
    Private Sub SaveToObj()
        oInMain.MakingPersonNo = mtMakingPersonNo.Value
        oInMain.MakingDate = dtMakingDate.Value
        oInMain.WareHouseNo = mtWareHouseNo.Value
        oInMain.LatestPersonNo = mtLatestPersonNo.Value
        oInMain.LatestDate = dtLatestDate.Value
        oInMain.AirSeaType = ctAirSeaType.Value
        oInMain.ImExType = ctImExType.Value
        oInMain.FCLLCLFalg = ctFCLLCLFalg.Value
        oInMain.InMainType = ctInMainType.Value
        oInMain.InMainDate = dtInMainDate.Value
        oInMain.Mark = txtMark.Value
        oInMain.DepartmentNo = mtDepartmentNo.Value
        oInMain.InMainNote = txtInMainNote.Value
        oInMain.ManifestDate = dtManifestDate.Value
        oInMain.ATADate = dtATADate.Value

    End Sub
    Private Sub ShowInItem()
        txtHBillCode.Value = oInItem.HBillCode
        txtInItemCode.Value = oInItem.InItemCode
        nmInItemQty.Value = oInItem.InItemQty
        nmInItemWT.Value = oInItem.InItemWt
        nmInItemVol.Value = oInItem.InItemVol
        txtLocationNo.Value = oInItem.LocationNo
        mtPackageNo.Value = oInItem.PackageNo
        nmBadQtyCount.Value = oInItem.BadQtyCount
        txtWearHouseSize.Value = oInItem.WarehouseSize
        txtPackageNote.Value = oInItem.PackageNote
        txtBadQtyNote.Value = oInItem.BadQtyNote
        txtWHDescNote.Value = oInItem.WHDescNote

    End Sub
    ''' <summary>
    ''' Mirrors ShowInItem field for field, so all twelve item values survive a show-then-save round
    ''' trip.
    ''' </summary>
    Private Sub SaveInItem()
        oInItem.HBillCode = txtHBillCode.Value
        oInItem.InItemCode = txtInItemCode.Value
        oInItem.InItemQty = nmInItemQty.Value
        oInItem.InItemWt = nmInItemWT.Value
        oInItem.InItemVol = nmInItemVol.Value
        oInItem.LocationNo = txtLocationNo.Value
        oInItem.PackageNo = mtPackageNo.Value
        oInItem.BadQtyCount = nmBadQtyCount.Value
        oInItem.WarehouseSize = txtWearHouseSize.Value
        oInItem.PackageNote = txtPackageNote.Value
        oInItem.BadQtyNote = txtBadQtyNote.Value
        oInItem.WHDescNote = txtWHDescNote.Value

    End Sub


#End Region

    Private Function DoSave() As Boolean
        oInMain.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oInMain.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oInMain.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oInMain.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oInMain.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oInMain.InMainID)
        Return True
    End Function
End Class
