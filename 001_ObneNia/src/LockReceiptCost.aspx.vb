' Exports profit-center income and cost totals for closed bills as an Excel 97 (.xls) download.
' Page_Load assembles an extra filter from two request parameters and passes it to ImPortExcel.
' ImPortExcel runs the aggregate query and fills a single sheet: a merged title in row 0, column
' headers in row 1, and one row per profit center from row 2 onward. Page_Load then streams the
' workbook to the response as an attachment and ends the response. GetCurr maps a numeric currency
' code to its ISO code.
Imports System.Web.HttpContext
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.Util
Imports System.Data
Imports NPOI.HSSF.Extractor


Public Class LockReceiptCost
    Inherits WelraVio.SysPageBase

    Public lSql As String
    Public lTSQL As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>")
        Dim strAttSQL As String
        Dim oWorkBook As New HSSFWorkbook

        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        strAttSQL = HttpUtility.UrlDecode(lSql) & lTSQL
        '获取需要导出的数据
        ImPortExcel(strAttSQL, oWorkBook)

        Dim sFileName As String = "已锁job收入支出.xls"

        If oWorkBook Is Nothing Then
            Return
        End If

        '输出Excel
        Try
            Response.Clear()
            Response.ContentType = "application/x-excel"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            ' The file name is URL-encoded as UTF-8 so its Chinese characters survive in the
            ' Content-Disposition header.
            Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(sFileName, System.Text.Encoding.UTF8))
            oWorkBook.Write(Response.OutputStream)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ex", ex.Message)
            ' On a write failure, the exception message is logged and the response asks the parent
            ' page to close its dialog instead of sending a file.
            Response.Write("<script>parent.G_DialogClose();</script>")
        End Try
        oWorkBook = Nothing
        ' Ending the response stops any further page output from being appended after the binary
        ' workbook.
        Response.End()

    End Sub
    ''' <summary>
    ''' The caller's workbook is filled in place. The title and header cells use bordered styles,
    ''' and the numeric cells use a two-decimal format. Exceptions raised while filling the rows are
    ''' logged and rethrown.
    ''' </summary>
    Public Sub ImPortExcel(strAttSQL As String, ByRef oWork As HSSFWorkbook)
        '创建Excel文件的Sheet
        Dim oSheet As ISheet = oWork.CreateSheet("已锁job收入支出")
        Dim oRow As IRow = oSheet.CreateRow(0)
        Dim oCellStyle As ICellStyle = oWork.CreateCellStyle()
        Dim oFontTitle As IFont = oWork.CreateFont()
        Dim oCell As ICell

        '设置标题行
        oCellStyle.BorderTop = BorderStyle.Dotted
        oCellStyle.BorderBottom = BorderStyle.Dotted
        oCellStyle.BorderLeft = BorderStyle.Dotted
        oCellStyle.BorderRight = BorderStyle.Dotted
        oCellStyle.VerticalAlignment = VerticalAlignment.CENTER
        ' The title is merged across columns 0 to 6 of row 0, which is wider than the three data
        ' columns.
        oSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("已锁job收入支出")
        oCell.CellStyle = oCellStyle
        ' Widths are in 1/256 of a character, so 4500 is about 17.6 characters.
        oSheet.SetColumnWidth(0, 4500)
        oSheet.SetColumnWidth(1, 4500)
        oSheet.SetColumnWidth(2, 4500)
        '标题第一行
        Dim oCellStyleTextTitle As ICellStyle = oWork.CreateCellStyle()
        Dim oFontTextTitle As IFont = oWork.CreateFont()

        oCellStyleTextTitle.Alignment = HorizontalAlignment.CENTER
        oCellStyleTextTitle.VerticalAlignment = VerticalAlignment.CENTER
        oCellStyleTextTitle.WrapText = True

        oCellStyleTextTitle.BorderBottom = BorderStyle.Medium
        oCellStyleTextTitle.BorderLeft = BorderStyle.Medium
        oCellStyleTextTitle.BorderTop = BorderStyle.Medium
        oCellStyleTextTitle.BorderRight = BorderStyle.Medium

        oFontTextTitle.Boldweight = 32767
        ' FontHeight is in twentieths of a point, so 200 gives a 10-point font.
        oFontTextTitle.FontHeight = 200
        oFontTextTitle.FontName = "Arial"

        oCellStyleTextTitle.SetFont(oFontTextTitle)
        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        ' Row height is in twips, so 1200 is 60 points, which leaves room for the wrapped header
        ' text.
        oRow.Height = 1200
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oCellStyleTextTitle
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("收入")
        oCell.CellStyle = oCellStyleTextTitle
        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("成本")
        oCell.CellStyle = oCellStyleTextTitle

        '数据第一行填写样式
        Dim oCellStyleText As ICellStyle = oWork.CreateCellStyle()
        Dim oFontText As IFont = oWork.CreateFont()

        oCellStyleText.Alignment = HorizontalAlignment.CENTER
        oCellStyleText.VerticalAlignment = VerticalAlignment.CENTER
        oCellStyleText.WrapText = True

        oFontText.Boldweight = 32767
        oFontText.FontHeight = 200
        oFontText.FontName = "Arial"
        oCellStyleText.SetFont(oFontText)

        Dim oDBData As DataTable
        Dim astr As String = "select MTProfitCenter.ProfitCenterNameC, "
        ' Amounts are converted by ExchangeRate, and a non-positive rate counts as 0. Income adds
        ' credit rows (type 1) and subtracts debit rows with a nonzero InnerFeeType. For example,
        ' amount 100 at rate 6.5 adds 650 as a credit and removes 650 as such a debit.
        astr &= " SUM(case when  SvcAccount.InnerFeeType<>0 and SvcAccount.CreditDebitType=0  then (0-SvcAccount.TotalFeeAmount)*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) when  SvcAccount.CreditDebitType=1 then TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end) '收入',"
        ' Cost sums only debit rows whose InnerFeeType is 0. Rows with any other CreditDebitType
        ' count in neither column.
        astr &= " SUM(case when  SvcAccount.CreditDebitType=0 and SvcAccount.InnerFeeType=0 then TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end) '成本' "

        astr &= "  from SvcAccount left join SvcHBill on SvcHBill.HBillID=SvcAccount.HBillID "
        astr &= " left join MTProfitCenter on MTProfitCenter.ProfitCenterNo = SvcAccount.Costcenter  "
        ' These conditions test SvcHBill columns, so accounts with no matching bill are dropped
        ' despite the left join. Only non-deleted bills with MBLCloseFlag 1 are counted.
        astr &= " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0  and SvcHBill.MBLCloseFlag=1  "

        astr &= strAttSQL

        ' Grouping also by Costcenter gives separate rows to cost centers that share a name or
        ' have no matching profit center.
        astr &= " group by MTProfitCenter.ProfitCenterNameC,SvcAccount.Costcenter"

        oDBData = G_objService.DB_ExecSelectSQLTable(astr, False)
        Dim oCellStyle00 As ICellStyle = oWork.CreateCellStyle()
        oCellStyle00.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
        '内容
        Try
            For i As Integer = 0 To oDBData.Rows.Count - 1
                ' Data rows start at index 2, below the title and header rows.
                oRow = oSheet.CreateRow(i + 2)
                oRow.Height = 800
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(oDBData.Rows(i).Item(0).ToString())
                oCell.CellStyle = oCellStyleText
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                ' A NULL sum leaves the cell blank but still applies the number style.
                If Not IsDBNull(oDBData.Rows(i).Item(1)) Then oCell.SetCellValue(Convert.ToDouble(oDBData.Rows(i).Item(1)))
                oCell.CellStyle = oCellStyle00

                oCell = Nothing
                oCell = oRow.CreateCell(2)
                If Not IsDBNull(oDBData.Rows(i).Item(2)) Then oCell.SetCellValue(Convert.ToDouble(oDBData.Rows(i).Item(2)))
                oCell.CellStyle = oCellStyle00
            Next

        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            ' ImPortExcel is called outside Page_Load's Try, so this rethrown exception propagates
            ' out of the page load.
            Throw ex
        End Try
        oSheet = Nothing
    End Sub
    ''' <summary>
    ''' Codes 0 to 15 map to ISO currency codes. Any other value returns an empty string.
    ''' </summary>
    Public Function GetCurr(lnum As Integer) As String
        Dim strTxt As String = ""
        Select Case lnum
            Case 0
                strTxt = "RMB"
            Case 1
                strTxt = "USD"
            Case 2
                strTxt = "HKD"
            Case 3
                strTxt = "EUR"
            Case 4
                strTxt = "JPY"
            Case 5
                strTxt = "GBP"
            Case 6
                strTxt = "AUD"
            Case 7
                strTxt = "SGD"
            Case 8
                strTxt = "TWD"
            Case 9
                strTxt = "CHF"
            Case 10
                strTxt = "SEK"
            Case 11
                strTxt = "DKK"
            Case 12
                strTxt = "CAD"
            Case 13
                strTxt = "ZAR"
            Case 14
                strTxt = "NZD"
            Case 15
                strTxt = "NOK"
        End Select
        Return strTxt
    End Function
End Class
