Imports System.Web.UI

''' <summary>
''' Creates or edits one tracking record for a dispatch bill, then writes a copy of that record for
''' each order under the bill. A non-empty MainKey means edit mode; otherwise a new record is made
''' for the bill given by CarBillID.
''' </summary>
Public Class TrkTraceCarBillRec
    Inherits WelraVio.SysPageBase
    Public oTrkTrace As New Fennoza.AWTruckBase.TrkTrace
    Public oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    Public strKey As String
    Public lCarID As String
    Public lType As String


    ''' <summary>
    ''' Query-string values and service bindings are set on every request, because the save handler
    ''' relies on them during postback. Controls are filled only on the first request, so the values
    ''' a user edits survive the postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strKey = G_objService.SB_MyTrim(Request.Item("MainKey"))
        lCarID = G_objService.SB_MyTrim(Request.Item("CarBillID"))
        lType = G_objService.SB_MyTrim(Request.Item("Type"))

        oTrkTrace.SetService(G_objService)
        oTrkCarBill.SetService(G_objService)

        If Page.IsPostBack = False Then
            If strKey.Length > 0 Then
                ' In edit mode the tracking record is loaded first, because its TrkCarBillID is
                ' what finds the bill whose flow number is shown.
                If oTrkTrace.LoadFromDB(CInt(strKey)) Then
                    If oTrkCarBill.LoadFromDB(oTrkTrace.TrkCarBillID) Then
                        txtCarBillFlowNo.Value = oTrkCarBill.CarBillFlowNo
                    End If
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTrkTrace.ErrorMessage
                    Response.Write(oTrkTrace.ErrorMessage)
                End If
            Else
                If lCarID.Length > 0 Then
                    If oTrkCarBill.LoadFromDB(CInt(lCarID)) Then
                        txtCarBillFlowNo.Value = oTrkCarBill.CarBillFlowNo
                        ' A new entry starts from the bill's current status, so saving it
                        ' unchanged records that status again.
                        ctCurrCBLStatus.Value = oTrkCarBill.CarBillStatus   '货态 对应 单据状态
                        oTrkTrace.TrkCarBillID = oTrkCarBill.TrkCarBillID
                    End If
                End If
                ' On a new, unloaded oTrkTrace this shows the object's initial values; the dates
                ' and maker are then overwritten with the current time and a login parameter.
                ShowFrObj()
                '默认当前时间
                dtMakingDate.Value = Now()
                dtShowDate.Value = Now()
                mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
            End If
        End If

        m_lInputChkIdx = 40012
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        CtlTabExt1.FormPageIndex = 3002
        ' The tab control receives the tracking key, which is empty for a new record.
        CtlTabExt1.TabPara(0) = strKey
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        oTrkTrace.SetService(G_objService)
        ' Both checks stop the handler before any save or order sync, and m_strErrorMsg carries
        ' the message. A status of 0 counts as not chosen.
        If txtTraceAddress.Value.Length <= 0 Then
            m_strErrorMsg = "地址不可为空！"
            Exit Sub
        End If
        If CInt(ctCurrCBLStatus.Value) = 0 Then
            m_strErrorMsg = "跟踪状态不可为空！"
            Exit Sub
        End If
        If strKey.Length > 0 Then
            ' The stored record is reloaded before the form values are copied over it, so fields
            ' the form does not hold keep their saved values.
            If oTrkTrace.LoadFromDB(CInt(strKey)) Then
                oTrkCarBill.LoadFromDB(oTrkTrace.TrkCarBillID)
                SaveToObj()
                If oTrkTrace.SaveToDB() Then
                    m_strErrorMsg = "修改成功"
                    ViewState("VS_ObjStatus") = CType(2, CalvoBex.SysConst.SysObjStatusConstants)
                Else
                    m_strErrorMsg = "objStatus=" & CStr(CInt(oTrkTrace.ObjStatus)) & "Save Data Error!" & oTrkTrace.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTrkTrace.ErrorMessage & "Key=" & strKey
            End If
        Else
            SaveToObj()
            ' The bill is loaded again on postback because oTrkCarBill is filled only on the first
            ' request.
            If lCarID.Length > 0 AndAlso oTrkCarBill.LoadFromDB(CInt(lCarID)) Then
                oTrkTrace.TrkCarBillID = oTrkCarBill.TrkCarBillID
            End If
            If oTrkTrace.SaveToDB() Then
                m_strErrorMsg = "新增成功"
            Else
                m_strErrorMsg = "Save Data Error!" & oTrkTrace.ErrorMessage
            End If
        End If
        '同步跟踪状态
        Dim strSQL As String = ""
        Dim dtSelTrans As DataTable = Nothing
        Dim dtSelTrace As DataTable = Nothing
        ' The sync query uses oTrkCarBill.TrkCarBillID as set earlier in this request, and it runs
        ' after either save path; a record without a bill syncs no orders.
        strSQL = "Select TrkTransBill.OrderBillID " & _
                " From TrkTransBill" & _
                " Where TrkTransBill.TrkCarBillID =" & CStr(oTrkCarBill.TrkCarBillID)
        dtSelTrans = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If oTrkCarBill.TrkCarBillID > 0 AndAlso dtSelTrans.Rows.Count > 0 Then
            For i As Integer = 0 To dtSelTrans.Rows.Count - 1
                ' Each pass resets oTrkTrace, refills it from the form and moves the status into
                ' CurrOBLStatus, leaving CurrCBLStatus at 0. For a bill with three orders,
                ' SaveToDB is called three times, once per OrderBillID.
                oTrkTrace.ClearData(False)
                SaveToObj()
                oTrkTrace.OrderBillID = CInt(dtSelTrans.Rows(i).Item("OrderBillID"))
                oTrkTrace.CurrOBLStatus = oTrkTrace.CurrCBLStatus '当前货态
                oTrkTrace.CurrCBLStatus = 0
                oTrkTrace.SaveToDB()
            Next
        End If
    End Sub

    Private Sub ShowFrObj()
        ctCurrCBLStatus.Value = oTrkTrace.CurrCBLStatus
        ctTraceVisType.Value = oTrkTrace.TraceVisType
        nmTrcLongitude.Value = Convert.ToDouble(oTrkTrace.TrcLongitude)
        nmTrcLatitude.Value = Convert.ToDouble(oTrkTrace.TrcLatitude)
        mtMakingPersonNo.Value = oTrkTrace.MakingPersonNo
        txtTraceAddress.Value = oTrkTrace.TraceAddress
        dtMakingDate.Value = oTrkTrace.MakingDate
        dtShowDate.Value = oTrkTrace.ShowDate
        txtTraceNote.Value = oTrkTrace.TraceNote
    End Sub
    Private Sub SaveToObj()
        oTrkTrace.CurrCBLStatus = ctCurrCBLStatus.Value
        oTrkTrace.TraceVisType = ctTraceVisType.Value
        ' The coordinates cross between the control's Double and the object's Decimal, so 121.5 on
        ' the form is stored as Decimal 121.5.
        oTrkTrace.TrcLongitude = New Decimal(nmTrcLongitude.Value)
        oTrkTrace.TrcLatitude = New Decimal(nmTrcLatitude.Value)
        oTrkTrace.MakingPersonNo = mtMakingPersonNo.Value
        oTrkTrace.TraceAddress = txtTraceAddress.Value
        oTrkTrace.MakingDate = dtMakingDate.Value
        oTrkTrace.ShowDate = dtShowDate.Value
        oTrkTrace.TraceNote = txtTraceNote.Value
    End Sub

End Class
