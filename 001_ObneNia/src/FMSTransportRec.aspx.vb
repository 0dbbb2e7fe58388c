Imports System.Data.SqlClient
Imports WelraVio
Imports WelraVio.CustomControls
Imports AWFinMain
Imports AWSysPrevlige
Imports CalvoBex
Imports AlleVel
Imports DorneZo
Imports AWTruckMain

Partial Public Class FMSTransportRec
    Inherits SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Public oTruck As New SvcTruckBill
    Public oOBL As New SvcCBWholeBill
    Public oHBill As New SvcHBill

    Public lOrderBillID As Integer
    Public lMainKey As Integer
    Public lHBillID As Integer
    Public ISKC1 As Integer

    Public lOK As Integer = 0

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Page_Init runs in the Init stage, before view state and posted values are applied, and only
    ''' calls InitializeComponent, which has an empty body.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        '
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' A click on the HTML input button is raised as ServerClick on postback, and the handler
    ''' passes control straight to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oTruck.SetService(G_objService)
        lMainKey = m_lKeyID
        lHBillID = m_lFatherID
        If oHBill.SetService(G_objService) AndAlso oHBill.LoadFromDB(lHBillID) Then lOrderBillID = oHBill.OrderBillID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oTruck.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oTruck.ErrorMessage
            Else
                oTruck.HBillID = lHBillID
                oTruck.OrderBillID = lOrderBillID
                oTruck.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oTruck.MakingDate = Now
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Function DoSave() As Boolean
        If lMainKey > 0 AndAlso Not oTruck.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oTruck.ErrorMessage
            Return False
        End If
        SaveToObj()
        If lMainKey <= 0 Then
            oTruck.HBillID = lHBillID
            oTruck.OrderBillID = lOrderBillID
        End If
        oTruck.LatestPersonNo = G_objService.LG_GetParaStr(101)
        oTruck.LatestDate = Now
        If oTruck.TruckBillCode = "" Then oTruck.TruckBillCode = oTruck.MakeTruckCode()
        If Not oTruck.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTruck.ErrorMessage
            Return False
        End If
        lOK = 1
        If lMainKey <= 0 Then PageAfterSaveInit(oTruck.TruckBillID)
        Return True
    End Function

    ''' <summary>
    ''' ShowFrObj copies each order property from oTruck into its matching control, so oTruck must
    ''' already hold the order when it runs. Each line sets one control from one property, so the
    ''' lines can run in any order. The cargo type, air or sea type, import or export type, master
    ''' code and bill code controls are never filled here.
    ''' </summary>
    Private Sub ShowFrObj()
        txtTruckBillCode.Value = oTruck.TruckBillCode
        ctStatusTruckFlag.Value = oTruck.StatusTruckFlag
        ctTransportType.Value = oTruck.TransportType
        mtMakingPersonNo.Value = oTruck.MakingPersonNo
        dtMakingDate.Value = oTruck.MakingDate
        mtLatestPersonNo.Value = oTruck.LatestPersonNo
        dtLatestDate.Value = oTruck.LatestDate
        mtTrkCustomerNo.Value = oTruck.TrkCustomerNo
        mtCusWearHouseNo.Value = oTruck.CusWearHouseNo
        mtDisPersonNo.Value = oTruck.DisPersonNo
        dtDisDate.Value = oTruck.DisDate
        dtProcessFrmDate.Value = oTruck.ProcessFrmDate
        dtProcessToDate.Value = oTruck.ProcessToDate
        ctOverFlag.Value = oTruck.OverFlag
        dtOverDate.Value = oTruck.OverDate
        nmTrkQtyCount.Value = oTruck.TrkQtyCount
        nmCarQtyCount.Value = oTruck.CarQtyCount
        nmTrkWeightCount.Value = oTruck.TrkWeightCount
        nmTrkVolumnCount.Value = oTruck.TrkVolumnCount
        txtTrkTel.Value = oTruck.TrkTel
        txtTrkLinkMan.Value = oTruck.TrkLinkMan
        mtTrkOPNo.Value = oTruck.TrkOPNo
        dtSendBegDate.Value = oTruck.SendBegDate
        txtTrkSendName.Value = oTruck.TrkSendName
        txtWMSNote.Value = oTruck.WMSNote
        txtTrkResultDoc.Value = oTruck.TrkResultDoc
        txtTruckNote.Value = oTruck.TruckNote
        dtActDepDate.Value = oTruck.ActDepDate
        nmBadQty.Value = oTruck.BadQty
        txtLoadingAddress.Value = oTruck.LoadingAddress
        txtSendingAddress.Value = oTruck.SendingAddress

    End Sub

    ''' <summary>
    ''' SaveToObj does the reverse of ShowFrObj. It reads each control's current value and writes it
    ''' over the same property on oTruck, so it must run after posted values are loaded and before
    ''' oTruck is saved. BadQty is filled by ShowFrObj but is not copied back here.
    ''' </summary>
    Private Sub SaveToObj()

        ' The bill code also comes from the text box, so whatever the user has typed there
        ' replaces the object's code.
        oTruck.TruckBillCode = txtTruckBillCode.Value
        oTruck.StatusTruckFlag = ctStatusTruckFlag.Value
        oTruck.TransportType = ctTransportType.Value
        oTruck.MakingPersonNo = mtMakingPersonNo.Value
        oTruck.MakingDate = dtMakingDate.Value
        oTruck.LatestPersonNo = mtLatestPersonNo.Value
        oTruck.LatestDate = dtLatestDate.Value
        oTruck.TrkCustomerNo = mtTrkCustomerNo.Value
        oTruck.CusWearHouseNo = mtCusWearHouseNo.Value
        oTruck.DisPersonNo = mtDisPersonNo.Value
        oTruck.DisDate = dtDisDate.Value
        oTruck.ProcessFrmDate = dtProcessFrmDate.Value
        oTruck.ProcessToDate = dtProcessToDate.Value
        oTruck.OverFlag = ctOverFlag.Value
        oTruck.OverDate = dtOverDate.Value
        oTruck.TrkQtyCount = nmTrkQtyCount.Value
        oTruck.CarQtyCount = nmCarQtyCount.Value
        oTruck.TrkWeightCount = nmTrkWeightCount.Value
        oTruck.TrkVolumnCount = nmTrkVolumnCount.Value
        oTruck.TrkTel = txtTrkTel.Value
        oTruck.TrkLinkMan = txtTrkLinkMan.Value
        oTruck.TrkOPNo = mtTrkOPNo.Value
        oTruck.SendBegDate = dtSendBegDate.Value
        oTruck.TrkSendName = txtTrkSendName.Value
        oTruck.WMSNote = txtWMSNote.Value
        oTruck.TrkResultDoc = txtTrkResultDoc.Value
        oTruck.TruckNote = txtTruckNote.Value
        oTruck.ActDepDate = dtActDepDate.Value
        ' The two addresses are written in the reverse order from ShowFrObj. Each is a separate
        ' property, so the order has no effect.
        oTruck.SendingAddress = txtSendingAddress.Value
        oTruck.LoadingAddress = txtLoadingAddress.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
