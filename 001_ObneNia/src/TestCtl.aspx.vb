' Fills a set of custom controls with fixed values on the first request. On a save postback it
' logs the query control's SQL and two dates through the service, then writes five control values
' back into the response.
Imports WelraVio
Imports WelraVio.CustomControls

Partial Class TestCtl
    Inherits SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '在此处放置用户代码以初始化页面
        If IsPostBack = False Then
            ctStkGetType.Value = 5
            chkObjTypeIdx.Value = 5
            CtlMT4.Value = "00006"
            nmTrkQty.Value = 100
            dtTrkParkDate.Value = CDate("2008-08-08")
        End If

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        G_objService.Sys_WriteDebug("AttSQL", CtlQuery2.GetQrySQL())
        G_objService.Sys_WriteDebug("MyDate", dtTrkParkDate.Value)
        G_objService.Sys_WriteDebug("MyTime", dtTrkRetDate.Value)

        Response.Write("StkGetType=" & ctStkGetType.Value & "<BR>")
        Response.Write("ObjTypeIdx=" & chkObjTypeIdx.Value & "<BR>")
        Response.Write("CtlMT4=" & CtlMT4.Value & "<BR>")
        Response.Write("nmTrkQty=" & nmTrkQty.Value & "<BR>")
        Response.Write("dtTrkParkDate=" & dtTrkParkDate.Value & "<BR>")
    End Sub


End Class
