Public Class JXCOutPreInStkList : Inherits WelraVio.SysPageBase
    Private oWMSOutPreMain As New Fennoza.AWWMSMain.MMSOutPreMain
    Private oWMSOutPreItem As New Fennoza.AWWMSMain.MMSOutPreItem

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim lOutPreItemID As Integer
        ' The OutPreItemID query value goes through SB_MyVal and then CInt, so it becomes an
        ' integer ID.
        lOutPreItemID = CInt(G_objService.SB_MyVal(Request("OutPreItemID")))
        oWMSOutPreMain.SetService(G_objService)
        oWMSOutPreItem.SetService(G_objService)
        Dim strWhere As String = ""
        If oWMSOutPreItem.LoadFromDB(lOutPreItemID) Then
            oWMSOutPreMain.LoadFromDB(oWMSOutPreItem.OutPreMainID)
            ' Single quotes are doubled so that the values stay inside the SQL string literals;
            ' for example, O'Neil becomes O''Neil.
            strWhere = strWhere & " And MMSInMain.WareHouseNo ='" & Replace(oWMSOutPreMain.WareHouseNo, "'", "''") & "' And MMSInMain.InCustomerNo='" & Replace(oWMSOutPreMain.PreOutCustomerNo, "'", "''") & "' "

            strWhere = strWhere & " And (MMSInItem.InItemCargoNo='" & Replace(oWMSOutPreItem.OutPreItemCargoNo, "'", "''") & "')"

            strWhere = strWhere & " And MMSInMain.ConfirmFlag=1 "
            ' Only lines with stock left are listed: 10 received and 4 shipped out leaves 6, so
            ' the line shows, while 10 and 10 is excluded.
            strWhere = strWhere & " And (MMSInItem.InItemQty -MMSInItem.InItemOutQty)>0"
            ' These fixed filters go in front of whatever SQL the query control supplies.
            Ctllistview1.AttSQL = strWhere & CtlQuery1.GetQrySQL
        Else
            ' If the pre-order line cannot be loaded, the list does not run at all.
            Ctllistview1.Running = False
        End If
        ' The item ID is passed to the list buttons even when loading failed.
        Ctllistview1.BtnPara(0) = lOutPreItemID
        PrvCheck()
    End Sub

    Private Sub ShowFrObj()
    End Sub
    Private Sub PrvCheck()
    End Sub
End Class
