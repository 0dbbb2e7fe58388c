Imports Xunit
Imports WelraVio.CustomControls

' 002's controls rendered into HTML through the project's base page (WelraVio.SysPageBase) with its service on the stand-in.
Public Class WebControlTests
    Private Shared Function RenderOnPage(ByVal ParamArray oCtls() As System.Web.UI.Control) As String
        Dim oPage As New WelraVio.SysPageBase
        oPage.G_objService = TestDB.Service()
        oPage.EnableEventValidation = False      ' 事件验证只在请求的 Render 阶段可用
        For Each oCtl In oCtls
            oPage.Controls.Add(oCtl)
            Fire(oCtl, "OnInit")
        Next
        For Each oCtl In oCtls
            Fire(oCtl, "OnPreRender")
        Next
        Dim sw As New IO.StringWriter
        oPage.RenderControl(New System.Web.UI.HtmlTextWriter(sw))
        Return sw.ToString
    End Function

    ' The page's Init/PreRender steps, which need a running request otherwise.
    Private Shared Sub Fire(ByVal oCtl As System.Web.UI.Control, ByVal strStep As String)
        GetType(System.Web.UI.Control).GetMethod(strStep, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCtl, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub MTDateAndListViewRenderTheirValues()
        Dim oMT As New CtlMT With {.ID = "mtEmployee", .Width = 300, .MTType = 4, .Value = "admin"}
        Dim oDate As New CtlDate With {.ID = "dtMaking", .Width = 300, .Value = New DateTime(2026, 3, 14)}
        Dim oList As New CtlListView With {.ID = "lvEmployee", .FormIndex = 1001}
        Dim strHtml As String = RenderOnPage(oMT, oDate, oList)
        Assert.Contains("ADMIN/系统管理员", strHtml)          ' CtlMT: code/name looked up through SysMT (MTEmployee)
        Assert.Contains("2026-03-14", strHtml)                 ' CtlDate
        Assert.Contains("<Row id=""admin""><CL>admin</CL><CL>系统管理员</CL>", strHtml)   ' CtlListView: the rows of form list 1001
    End Sub

    ' CtlListViewGrid: a caption without its [width/align] part still gets a column model, so jqGrid has as many models as names.
    <Fact>
    Public Sub ListViewGridModelsEveryCaptionColumn()
        Dim strHtml As String = RenderOnPage(New CtlListViewGrid With {.ID = "lvGrid", .CaptionString = "Cargo,Qty[1500/1]"})
        Assert.Contains("colNames:['Cargo',""Qty""]", strHtml)
        Assert.Contains("colModel:[{name:'GCOL1',index:'GCOL1'}", strHtml)
    End Sub
End Class
