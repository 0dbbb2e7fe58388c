' Builds an Excel 97-2003 workbook of customs-document tax rows and streams it to the browser as a
' download. Page_Load reads two SQL fragments from the request, joins them and passes them to
' ImPortExcel, which runs a fixed three-table query with that text appended and fills one sheet.
' ImPortExcel hands the finished workbook back through its ByRef parameter, and only then does
' Page_Load write the response headers and the workbook bytes. On a query error the workbook is
' never assigned and the exception leaves the page.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class SvcImportCustomDocEXl
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds the raw MatchSQL request value, which is still Base64-encoded here.
    ''' </summary>
    Public lSql As String
    ''' <summary>
    ''' Holds the StrSQL request value as sent, appended after the decoded MatchSQL text.
    ''' </summary>
    Public lTSQL As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim oWork As HSSFWorkbook = New HSSFWorkbook
        ' The workbook made above is dropped, so oWork stays Nothing unless ImPortExcel assigns it
        ' through its ByRef parameter.
        oWork = Nothing

        lSql = Request("MatchSQL")
        lTSQL = Request("StrSQL")
        Dim ldstSql As String
        ' The combined text is appended directly after the fixed WHERE clause in ImPortExcel, so
        ' it has to continue that clause, for example by starting with AND or ORDER BY.
        ldstSql = G_objService.SB_Base64Decode(lSql) + lTSQL

        ImPortExcel(ldstSql, oWork)

        Dim vFileName As String
        vFileName = "JOBNewShow.xls"

        ' Nothing is written if no workbook came back, so the response gets no Excel headers.
        If oWork Is Nothing Then
            Exit Sub
        End If
        Try
            Response.Clear()
            Response.ContentType = "application/x-excel"
            ' Sets GB2312 as the declared response encoding, while the file name below is
            ' URL-encoded as UTF-8 so its characters survive in the header.
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            Response.AddHeader("Content-Disposition", "attachment;filename=" + System.Web.HttpUtility.UrlEncode(vFileName, System.Text.Encoding.UTF8))
            ' NPOI serialises the whole workbook straight into the response stream. A failure here
            ' is only logged, and the request still ends below.
            oWork.Write(Response.OutputStream)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try
        oWork = Nothing
        ' Ends the request right after the binary output, so no page markup is appended to the
        ' file.
        Response.End()
    End Sub


    ''' <summary>
    ''' Returns the workbook through oWork only after every query row has been written, and it
    ''' rethrows any failure.
    ''' </summary>
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)

        Dim oSheet As ISheet
        Dim oRow As IRow
        Dim oCell As ICell
        Dim oWorkNew As HSSFWorkbook
        Dim nExtColumnCnt As Integer

        Dim j As Integer

        oWorkNew = New HSSFWorkbook
        oSheet = oWorkNew.CreateSheet("JOBNew Inv.")
        oRow = oSheet.CreateRow(0)
        ' Row height is in twentieths of a point, so 480 * 2 = 960 gives 48 points.
        oRow.Height = 480 * 2
        Dim TitleStyle As ICellStyle = oWorkNew.CreateCellStyle
        TitleStyle.Alignment = HorizontalAlignment.Center
        TitleStyle.VerticalAlignment = VerticalAlignment.Center
        TitleStyle.WrapText = True

        Dim TitleFont As IFont = oWorkNew.CreateFont
        TitleFont.Boldweight = 32767
        ' FontHeight is also in twentieths of a point, so 26 * 20 = 520 is a 26-point font.
        TitleFont.FontHeight = 26 * 20
        TitleFont.FontName = "Arial Black"
        TitleStyle.SetFont(TitleFont)
        oCell = oRow.CreateCell(0)
        ' Column widths are in 1/256 of a character, so 4500 is about 17.6 characters. All 13
        ' columns (0 to 12) get the same width.
        oSheet.SetColumnWidth(0, 4500)
        oSheet.SetColumnWidth(1, 4500)
        oSheet.SetColumnWidth(2, 4500)
        oSheet.SetColumnWidth(3, 4500)

        oSheet.SetColumnWidth(4, 4500)
        oSheet.SetColumnWidth(5, 4500)
        oSheet.SetColumnWidth(6, 4500)
        oSheet.SetColumnWidth(7, 4500)

        oSheet.SetColumnWidth(8, 4500)
        oSheet.SetColumnWidth(9, 4500)
        oSheet.SetColumnWidth(10, 4500)
        oSheet.SetColumnWidth(11, 4500)
        oSheet.SetColumnWidth(12, 4500)

        ' Header style with medium borders on all four sides. Data cells use oStyle1, which has no
        ' borders.
        Dim oStyle As ICellStyle = oWorkNew.CreateCellStyle
        Dim oFont As IFont = oWorkNew.CreateFont
        oStyle.Alignment = HorizontalAlignment.Center
        oStyle.VerticalAlignment = VerticalAlignment.Center
        oStyle.WrapText = True
        oStyle.BorderBottom = BorderStyle.Medium
        oStyle.BorderLeft = BorderStyle.Medium
        oStyle.BorderTop = BorderStyle.Medium
        oStyle.BorderRight = BorderStyle.Medium

        oFont.Boldweight = 32767
        oFont.FontHeight = 10 * 20
        oFont.FontName = "Arial"
        oStyle.SetFont(oFont)

        oRow = Nothing
        ' The header row is index 0, and data rows start at index 1 (j + 1) in the loop below.
        oRow = oSheet.CreateRow(0)
        oRow.Height = 600 * 2
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("付款日期")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("No")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("Vendor Name")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("关税")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("增值税")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(5)
        oCell.SetCellValue("消费税")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(6)
        oCell.SetCellValue("特别关税")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(7)
        oCell.SetCellValue("Total  Amount")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(8)
        oCell.SetCellValue("Description")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(9)
        oCell.SetCellValue("Requester Name")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(10)
        oCell.SetCellValue("PO No.")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(11)
        oCell.SetCellValue("海关编号")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(12)
        oCell.SetCellValue("税单回来日期")
        oCell.CellStyle = oStyle

        ' Columns a to m map in order to cells 0 to 12. Column h adds the four taxes and treats a
        ' NULL consumption or special tariff as 0. For example, 10 + 5 + NULL + NULL gives 15, but
        ' a NULL TARIFF or TAXDUTY makes h NULL, which shows as an empty cell. Column m turns the
        ' sentinel OverDate into '' and formats any other date with style 120 (yyyy-mm-dd
        ' hh:mi:ss).
        Dim lSql As String = "SELECT SVCORDERCUSTOMDOC.MakingDate a,'' b,'EDI' c,SVCORDERCUSTOMDOC.TARIFF d,SVCORDERCUSTOMDOC.TAXDUTY e,isnull(SVCORDERCUSTOMDOC.CONSUMPTION,0) f,isnull(sVCORDERCUSTOMDOC.SPECIALTARIFF,0) g,(SVCORDERCUSTOMDOC.TARIFF+SVCORDERCUSTOMDOC.TAXDUTY+isnull(SVCORDERCUSTOMDOC.CONSUMPTION,0)+isnull(sVCORDERCUSTOMDOC.SPECIALTARIFF,0)) h, '增值税/关税' i,'Jordan' j,OMSLSOrder.CustomerCode k,SvcOrderCustomDoc.CusDocNumber l,(case when SvcOrderCustomDoc.OverDate ='1900-01-01 00:00:00.000' then ''else CONVERT(varchar(100),SvcOrderCustomDoc.OverDate,120) end) m FROM SVCORDERCUSTOMDOC,SvcHBill,OMSLSOrder"
        lSql += " where SvcOrderCustomDoc.HBillID = SvcHBill.HBillID And SvcHBill.OMSLSOrderID = OMSLSOrder.OMSLSOrderID "
        lSql &= strAttSQL

        Dim oStyle1 As ICellStyle = oWorkNew.CreateCellStyle
        Dim oFont1 As IFont = oWorkNew.CreateFont

        oStyle1.Alignment = HorizontalAlignment.Center
        oStyle1.VerticalAlignment = VerticalAlignment.Center
        oStyle1.WrapText = True
        oFont1.Boldweight = 32767
        oFont1.FontHeight = 10 * 20
        oFont1.FontName = "Arial"
        oStyle1.SetFont(oFont1)
        Try
            Dim dtt As DataTable
            dtt = G_objService.DB_ExecSelectSQLTable(lSql, False)
            nExtColumnCnt = 0

            ' An empty result leaves only the header row in the sheet.
            For j = 0 To dtt.Rows.Count - 1

                oRow = oSheet.CreateRow(j + 1)
                oRow.Height = 600 * 2
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                ' Every value is written as text through ToString, so numeric columns become
                ' string cells. The date in a follows the server culture's DataRow formatting.
                oCell.SetCellValue(dtt.Rows(j)("a").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(dtt.Rows(j)("b").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(dtt.Rows(j)("c").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(dtt.Rows(j)("d").ToString)
                oCell.CellStyle = oStyle1
                oCell = Nothing
                oCell = oRow.CreateCell(4)
                oCell.SetCellValue(dtt.Rows(j)("e").ToString)
                oCell.CellStyle = oStyle1
                oCell = Nothing
                oCell = oRow.CreateCell(5)
                oCell.SetCellValue(dtt.Rows(j)("f").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(6)
                oCell.SetCellValue(dtt.Rows(j)("g").ToString)
                oCell.CellStyle = oStyle1
                oCell = Nothing
                oCell = oRow.CreateCell(7)
                oCell.SetCellValue(dtt.Rows(j)("h").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(8)
                oCell.SetCellValue(dtt.Rows(j)("i").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(9)
                oCell.SetCellValue(dtt.Rows(j)("j").ToString)
                oCell.CellStyle = oStyle1
                oCell = Nothing
                oCell = oRow.CreateCell(10)
                oCell.SetCellValue(dtt.Rows(j)("k").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(11)
                oCell.SetCellValue(dtt.Rows(j)("l").ToString)
                oCell.CellStyle = oStyle1

                oCell = Nothing
                oCell = oRow.CreateCell(12)
                ' Maps the exact sentinel text to an empty string as a second check, in case the
                ' SQL CASE passed it through unchanged.
                Dim lstre As String = CStr(IIf(dtt.Rows(j)("m").ToString = "1900-01-01 00:00:00.000", "", dtt.Rows(j)("m").ToString))
                oCell.SetCellValue(lstre)
                oCell.CellStyle = oStyle1

            Next
        Catch ex As Exception
            ' Logs the error and rethrows it, so oWork is left unassigned and Page_Load never
            ' reaches its download code.
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        ' The workbook is handed back only here, after the loop has finished without error.
        oWork = oWorkNew

        oSheet = Nothing
        oWorkNew = Nothing
    End Sub
End Class
