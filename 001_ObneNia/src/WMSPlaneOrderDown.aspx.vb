Imports Fennoza.AWWMSMain

Partial Public Class WMSPlaneOrderDown
    Inherits WelraVio.SysPageBase
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim EDIType As Integer
        ' Read from the query string and passed with m_lKeyID to the report builder to pick the
        ' report.
        EDIType = G_objService.SB_MyVal(Request("EDIType"))


        Dim Report As New Fennoza.AWWMSMain.WMSFunReport
        Report.SetService(G_objService)

        Dim ErrorM As String = ""

        Dim book As NPOI.HSSF.UserModel.HSSFWorkbook = Nothing
        ' MakeCheckReport fills both the workbook and ErrorM; ErrorM is then used as the download
        ' file name.
        Report.MakeCheckReport(book, m_lKeyID, EDIType, ErrorM)

        ' TEST DEBUG
        G_objService.Sys_WriteDebug("888", ErrorM)
        Response.Clear()
        Response.ContentType = "application/x-excel"
        Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
        ' The name is URL-encoded so non-ASCII text survives in the header; the workbook bytes go
        ' straight to the output stream.
        Response.AddHeader("Content-Disposition", String.Format("attachment; filename={0}", System.Web.HttpUtility.UrlEncode(ErrorM)))
        book.Write(Response.OutputStream)
        book = Nothing
        Response.End()
    End Sub
End Class
