Imports Fennoza
Imports CalvoBex.SysConversionBase
Imports CalvoBex.SysConst
Imports CalvoBex.AWFunc
Imports ADODB
Imports Fennoza.AWTruckBase
Imports Fennoza.AWTruckMain
Partial Class TrkTraceOrderBillRec
    Inherits WelraVio.SysPageBase

    Public oTrkTrace As New AWTruckMain.TrkTrace
    Public oOBL As New TrkOrderBill
    Public strKey, lOBLID, lType As String

    ''' <summary>
    ''' Page_Load is attached to the Load event here through AddHandler rather than through a
    ''' Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    '订单轨迹:MainKey为轨迹ID,新增时挂在FatherKey订单下
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTrkTrace.SetService(G_objService)
        oOBL.SetService(G_objService)
        strKey = m_lKeyID
        lOBLID = m_lFatherID
        lType = G_objService.SB_MyTrim(Request("Type"))
        If m_lKeyID > 0 Then
            If oTrkTrace.LoadFromDB(m_lKeyID) Then lOBLID = oTrkTrace.OrderBillID Else m_strErrorMsg = "Load Data Error!" & oTrkTrace.ErrorMessage
        Else
            oTrkTrace.MakingDate = Now
            oTrkTrace.ShowDate = Now
            oTrkTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
        End If
        If Not IsPostBack Then
            If oOBL.LoadFromDB(CInt(lOBLID)) Then txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
            ShowFrObj()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveToObj()
        oTrkTrace.OrderBillID = CInt(lOBLID)
        If Not oTrkTrace.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oTrkTrace.ErrorMessage
        ElseIf m_lKeyID <= 0 Then
            PageAfterSaveInit(oTrkTrace.TrkTraceID)
        End If
    End Sub

    ''' <summary>
    ''' Copies every field of oTrkTrace into its matching control, so oTrkTrace must already hold
    ''' the record before this runs.
    ''' </summary>
    Private Sub ShowFrObj()

        ctCurrOBLStatus.Value = oTrkTrace.CurrOBLStatus
        ctTraceVisType.Value = oTrkTrace.TraceVisType
        nmTrcLongitude.Value = oTrkTrace.TrcLongitude
        nmTrcLatitude.Value = oTrkTrace.TrcLatitude
        mtMakingPersonNo.Value = oTrkTrace.MakingPersonNo
        txtTraceAddress.Value = oTrkTrace.TraceAddress
        dtMakingDate.Value = oTrkTrace.MakingDate
        dtShowDate.Value = oTrkTrace.ShowDate
        txtTraceNote.Value = oTrkTrace.TraceNote


    End Sub

    ''' <summary>
    ''' Writes each control value back onto oTrkTrace in the same field order that ShowFrObj reads
    ''' them. It only changes the object; nothing is written to the database here, so a save call on
    ''' oTrkTrace has to follow.
    ''' </summary>
    Private Sub SaveToObj()
        oTrkTrace.CurrOBLStatus = ctCurrOBLStatus.Value
        oTrkTrace.TraceVisType = ctTraceVisType.Value
        oTrkTrace.TrcLongitude = nmTrcLongitude.Value
        oTrkTrace.TrcLatitude = nmTrcLatitude.Value
        oTrkTrace.MakingPersonNo = mtMakingPersonNo.Value
        oTrkTrace.TraceAddress = txtTraceAddress.Value
        oTrkTrace.MakingDate = dtMakingDate.Value
        oTrkTrace.ShowDate = dtShowDate.Value
        oTrkTrace.TraceNote = txtTraceNote.Value

    End Sub

  
End Class
