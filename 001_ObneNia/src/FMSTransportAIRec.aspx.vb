Partial Public Class FMSTransportAIRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The order object is created fresh with each page instance, so on every postback it holds
    ''' only what the code loads into it or what SaveToObj copies in from the controls.
    ''' </summary>
    Public oTruck As New DorneZo.SvcTruckBill
    Public lMainKey As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs at the page's Init stage, before Load and before postback events such as the save click
    ''' are raised.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fires only after the posted form values have been loaded into the controls, so DoSave works
    ''' with what the user entered.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oTruck.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oTruck.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oTruck.ErrorMessage
            Else
                oTruck.HBillID = m_lFatherID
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
        If lMainKey <= 0 Then oTruck.HBillID = m_lFatherID
        oTruck.LatestPersonNo = G_objService.LG_GetParaStr(101)
        oTruck.LatestDate = Now
        If oTruck.TruckBillCode = "" Then oTruck.TruckBillCode = oTruck.MakeTruckCode()
        If Not oTruck.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTruck.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oTruck.TruckBillID)
        Return True
    End Function
    ''' <summary>
    ''' Fills the controls from oTruck and is the mirror of SaveToObj: both copy the same fields in
    ''' the same order, so a field added to one belongs in the other to keep display and save in
    ''' step. Controls such as ctCargoType, txtMasterCode and txtBLCode are not set here and keep
    ''' whatever value they already hold.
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
        txtCargoAddress.Value = oTruck.CargoAddress
        mtCusWearHouseNo.Value = oTruck.CusWearHouseNo
        txtCusWHAddress.Value = oTruck.CusWHAddress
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

    End Sub
    ''' <summary>
    ''' Overwrites each listed field of oTruck with its control's value, so it needs the postback
    ''' data already loaded into the controls, and it must run before the object is stored.
    ''' </summary>
    Private Sub SaveToObj()
        oTruck.TruckBillCode = txtTruckBillCode.Value
        oTruck.StatusTruckFlag = ctStatusTruckFlag.Value
        oTruck.TransportType = ctTransportType.Value
        oTruck.MakingPersonNo = mtMakingPersonNo.Value
        oTruck.MakingDate = dtMakingDate.Value
        oTruck.LatestPersonNo = mtLatestPersonNo.Value
        oTruck.LatestDate = dtLatestDate.Value
        oTruck.TrkCustomerNo = mtTrkCustomerNo.Value
        oTruck.CargoAddress = txtCargoAddress.Value
        oTruck.CusWearHouseNo = mtCusWearHouseNo.Value
        oTruck.CusWHAddress = txtCusWHAddress.Value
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

    End Sub


    Private Sub PrvCheck()
    End Sub
End Class
