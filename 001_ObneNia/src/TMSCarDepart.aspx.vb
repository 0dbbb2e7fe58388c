Imports System.Data
''' <summary>
''' The page acts on one trip identified by m_lKeyID, showing it on first view and reloading it from
''' the database before any change is saved.
''' </summary>
Public Class TMSCarDepart
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' These objects are created anew on each request and are usable only after Page_Load binds
    ''' them to G_objService, which Web Forms runs before the button's ServerClick handler.
    ''' </summary>
    Public oOBLNode As New Fennoza.AWTruckMain.SvcOrderNode()
    Public oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    Public oTrkCarBill_Status As New Fennoza.AWTruckMain.TrkCarBill_Status()
    Public lok As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding runs on postbacks too, because BtnSave_ServerClick depends on these objects.
        oOBLNode.SetService(G_objService)
        oTrkCarBill.SetService(G_objService)

        oTrkCarBill_Status.SetService(G_objService)


        If Not IsPostBack Then
            ' The departure time defaults to the server's current time on first view only, so a
            ' time the user edits is kept on postback.
            dtOrderNode3Date.Value = Now()


            If m_lKeyID > 0 Then


                If oTrkCarBill.LoadFromDB(m_lKeyID) Then
                    ' Only the first returned row is used, and if none comes back oOBLNode stays
                    ' unloaded.
                    Dim strSQL As String = "select OrderNodeID from SvcOrderNode where TrkCarBillID=" & m_lKeyID
                    Dim TableCR As DataTable

                    TableCR = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If TableCR.Rows.Count > 0 Then
                        oOBLNode.LoadFromDB(CInt(TableCR.Rows(0).Item("OrderNodeID")))
                    End If
                    ShowFrObj()

                Else
                    m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
                    Response.Write(oTrkCarBill.ErrorMessage)
                End If
            Else

                m_strErrorMsg = "找不到订单信息Key=" & m_lKeyID
            End If



        End If

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        '保存到DB
        Dim oTrace As New Fennoza.AWTruckMain.TrkTrace
        oTrace.SetService(G_objService)
        Dim strSQL = ""
        Dim TableSt As DataTable = Nothing
        If m_lKeyID > 0 Then
            If oTrkCarBill.LoadFromDB(m_lKeyID) Then
                ' Only a trip whose CarBillStatus is exactly 30 (loaded, per the message) can
                ' depart, so saving again after a successful departure stops here and repeats no
                ' writes.
                If oTrkCarBill.CarBillStatus <> 30 Then
                    m_strErrorMsg = "状态不为装车，无法保存"
                    Exit Sub
                End If

                ' The status update and the two trip-level node saves come before the direct
                ' update; for the trip the order argument is -1 and the trip key is given, while
                ' the order loop below swaps these.
                oTrkCarBill_Status.UpDateOrderStatus(m_lKeyID, 50)
                oOBLNode.MakeEachSave(-1, m_lKeyID, 4, dtOrderNode3Date.Value, "")
                oOBLNode.MakeEachSave(-1, m_lKeyID, 5, dtOrderNode3Date.Value, "")
                ' The person number has its single quotes doubled for the SQL literal; the chosen
                ' time becomes StowageDate, while CarActDepartDate takes the database server's
                ' clock, and the order milestones run only if this update reports success.
                If G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillStatus=50,StowageFlag=1,StowageDate='" & CStr(dtOrderNode3Date.Value) & "',StowagePersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',CarActDepartDate=GETDATE() Where TrkCarBillID =" & oTrkCarBill.TrkCarBillID, False) Then
                    strSQL = ""
                    strSQL = strSQL & vbCrLf & "Select"
                    strSQL = strSQL & vbCrLf & vbTab & "TrkTransBill.OrderBillID"
                    strSQL = strSQL & vbCrLf & "From"
                    strSQL = strSQL & vbCrLf & vbTab & "TrkTransBill"
                    strSQL = strSQL & vbCrLf & "Where"
                    strSQL = strSQL & vbCrLf & vbTab & "TrkTransBill.TrkCarBillID=" & oTrkCarBill.TrkCarBillID
                    TableSt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If TableSt.Rows.Count > 0 Then
                        For i = 0 To TableSt.Rows.Count - 1
                            ' Every shipment on the trip gets the same two node saves as the trip,
                            ' and SB_MyVal converts the field before CInt.
                            oOBLNode.MakeEachSave(CInt(G_objService.SB_MyVal(TableSt.Rows(i)("OrderBillID"))), -1, 4, dtOrderNode3Date.Value, "")
                            oOBLNode.MakeEachSave(CInt(G_objService.SB_MyVal(TableSt.Rows(i)("OrderBillID"))), -1, 5, dtOrderNode3Date.Value, "")
                        Next
                    End If
                End If

                ' All three branches build the same text: the departure label, the chosen time as
                ' yyyy-MM-dd HH:mm:ss, two spaces, then the site name for LocLoadNo.
                If oTrkCarBill.CarBillType = 1 Then '整车运输
                    If oTrkCarBill.CarBillOpType = 1 Then '发运
                        oTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                    Else
                        oTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                    End If
                Else '零担
                    oTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                End If

                ' The trace is written even when the TrkCarBill update returned False, because
                ' only the order loop depends on that result.
                oTrace.TrkCarBillID = m_lKeyID
                oTrace.MakingDate = Now()
                oTrace.ShowDate = Now()
                oTrace.CurrOBLStatus = 1
                oTrace.CurrCBLStatus = 1
                oTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oTrace.SaveToDB()
                m_strErrorMsg = "发车成功！"
                ' lok becomes 1 only on this path.
                lok = 1

            Else

                ' Reached only when reloading the trip at save time fails.
                m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            m_strErrorMsg = "找不到订单信息Key=" & m_lKeyID
        End If


    End Sub
    ''' <summary>
    ''' Called once after a successful load, and with an empty body it changes nothing on the page.
    ''' </summary>
    Private Sub ShowFrObj()
    End Sub
    Private Sub SaveToObj()

    End Sub

End Class
