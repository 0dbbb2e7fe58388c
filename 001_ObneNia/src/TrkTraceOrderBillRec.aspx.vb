Imports Fennoza
Imports CalvoBex.SysConversionBase
Imports CalvoBex.SysConst
Imports CalvoBex.AWFunc
Imports ADODB
Imports Fennoza.AWTruckBase
Imports Fennoza.AWTruckMain
Partial Class TrkTraceOrderBillRec
    Inherits WelraVio.SysPageBase

    Public oTrkTrace As New TrkTrace
    Public oOBL As New TrkOrderBill
    Public strKey, lOBLID, lType As String

    ''' <summary>
    ''' Page_Load is attached to the Load event here through AddHandler rather than through a
    ''' Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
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
