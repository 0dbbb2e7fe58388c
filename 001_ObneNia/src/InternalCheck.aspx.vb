' Builds an Excel 97-2003 workbook of charges read from SvcAccount, joined to bills, objects and
' profit centres, and sends it to the browser as a file download. Page_Load first assembles an
' extra SQL fragment from two request values. It then passes that fragment and a new workbook to
' ImPortExcel, which adds one sheet with a title row, a header row and one row per query result.
' Finally Page_Load streams the filled workbook into the response. GetCurr separately maps a
' currency index to a three-letter code.
Imports System.Web

Public Class InternalCheck
    Inherits WelraVio.SysPageBase

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Both fields are refilled from the request on every load and only feed the WHERE fragment
    ''' built below.
    ''' </summary>
    Public lSql As String
    Public lTSQL As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>")
        Dim Strwhere As String
        Dim oWorkBook As New NPOI.HSSF.UserModel.HSSFWorkbook
        ' MatchSQL is passed through SB_Base64Decode first and URL-decoded afterwards, so a caller
        ' must URL-encode before Base64-encoding.
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        ' The combined fragment is appended right after the fixed WHERE conditions in ImPortExcel,
        ' so any non-empty value must read as a continuation of that clause, for example starting
        ' with "and".
        Strwhere = HttpUtility.UrlDecode(lSql) & lTSQL
        ImPortExcel(Strwhere, oWorkBook)
        Dim fileName As String = "内部来往核对.xls"

        If Not oWorkBook Is Nothing Then
            Try
                Response.Clear()
                Response.ContentType = "application/x-excel"
                Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
                ' The file name is URL-encoded as UTF-8 so that the non-ASCII name survives inside
                ' the header.
                Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(fileName, System.Text.Encoding.UTF8))
                oWorkBook.Write(Response.OutputStream)
                Response.Flush()
                ' Set after the workbook bytes are flushed, so that later page output is not
                ' appended to the downloaded file.
                Response.SuppressContent = True
            Catch ex As Exception
                ' Write errors are only logged; the method still goes on to release the workbook.
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try
            oWorkBook = Nothing
            Response.Write("<script>parent.G_DialogClose();</script>")
        End If
    End Sub

    ''' <summary>
    ''' 内部来往核对
    ''' </summary>
    Public Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)
        ' The caller's workbook is filled in place with a single sheet; row 0 holds the title and
        ' row 1 the headers.
        Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("内部来往核对")
        Dim oRow As NPOI.SS.UserModel.IRow '当前要创的行
        oRow = oSheet.CreateRow(0)
        Dim oCell As NPOI.SS.UserModel.ICell '当前要创建的内容填写格子

        Dim oCellStyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '表头
        Dim oFont As NPOI.SS.UserModel.IFont
        oFont = oWork.CreateFont()  '创建新的字体
        oCellStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        oCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        oCellStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        oCellStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        oCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center

        ' The title is merged across columns 0 to 6, which is seven columns, while the header and
        ' data rows use columns 0 to 4.
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("内部来往核对")
        oCell.CellStyle = oCellStyle

        ' Widths are in 1/256 of a character, so 15 * 300 = 4500 gives about 17.6 characters per
        ' column.
        oSheet.SetColumnWidth(0, 15 * 300)
        oSheet.SetColumnWidth(1, 15 * 300)
        oSheet.SetColumnWidth(2, 15 * 300)
        oSheet.SetColumnWidth(3, 15 * 300)
        oSheet.SetColumnWidth(4, 15 * 300)

        Dim tmpCellStyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '表头
        Dim tmpFont As NPOI.SS.UserModel.IFont
        tmpFont = oWork.CreateFont()  '创建新的字体

        tmpCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        tmpCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        tmpCellStyle.WrapText = True '自动换行
        tmpCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        tmpCellStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        tmpCellStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        tmpCellStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium
        tmpFont.Boldweight = 32767 'short.MaxValue
        ' FontHeight is in twentieths of a point, so 200 gives a 10-point font.
        tmpFont.FontHeight = 200
        tmpFont.FontName = "Arial"
        tmpCellStyle.SetFont(tmpFont)

        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        ' Heights are in twips, so 20 * 60 = 1200 is a 60-point header row, and the data rows
        ' below get 20 * 40 = 800, or 40 points.
        oRow.Height = 20 * 60
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("收付对象")
        oCell.CellStyle = tmpCellStyle
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("费用金额")
        oCell.CellStyle = tmpCellStyle
        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("应收/应付")
        oCell.CellStyle = tmpCellStyle
        oCell = Nothing
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = tmpCellStyle
        oCell = Nothing
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("JOBNO")
        oCell.CellStyle = tmpCellStyle

        Dim oCellStyle2 As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle()
        Dim oFont2 As NPOI.SS.UserModel.IFont
        oFont2 = oWork.CreateFont()  '创建新的字体
        oCellStyle2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oCellStyle2.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oCellStyle2.WrapText = True '自动换行

        oFont2.Boldweight = 32767 'short.MaxValue
        oFont2.FontHeight = 200
        oFont2.FontName = "Arial"
        oCellStyle2.SetFont(oFont2)

        Dim strSQL As String
        strSQL = "select MTObject.ObjectNameC,"
        ' For example, a fee of 100 at rate 6.5 gives 650, while a zero, negative or NULL rate
        ' fails the > 0 test and gives 0.
        strSQL = strSQL & "TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end),SvcAccount.CreditDebitType,MTProfitCenter.ProfitCenterNameC,SvcHBill.MasterCode "
        strSQL = strSQL & " from SvcAccount left join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID  left join MTObject on MTObject.ObjectNo = SvcAccount.FeeObjectNo left join MTProfitCenter on MTProfitCenter.ProfitCenterNo = SvcAccount.Costcenter "
        ' The Power(2,12) test keeps only rows whose ObjTypeIdx has bit 12 (value 4096) set.
        strSQL = strSQL & "where SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0  And (ObjTypeIdx & Power(2,12))!=0 and SvcAccount.InnerFeeType=0 and SvcAccount.AccountType<>3 "
        ' The caller's fragment follows the trailing space of the fixed conditions with no
        ' separator added.
        strSQL = strSQL & strAttSQL
        Dim tb As DataTable = G_ObjService.DB_ExecSelectSQLTable(strSQL, False)

        Dim cellstyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle()
        ' Built-in two-decimal format, used only for the amount column.
        cellstyle.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")

        Try
            For lrow As Integer = 0 To tb.Rows.Count - 1
                ' Data rows start at sheet row 2, below the title and header rows; an empty result
                ' leaves just those two rows.
                oRow = oSheet.CreateRow(lrow + 2)
                oRow.Height = 20 * 40
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(tb.Rows(lrow)(0).ToString())
                oCell.CellStyle = oCellStyle2
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                ' The amount is written as the text from ToString, with the two-decimal style
                ' attached to the cell.
                oCell.SetCellValue(tb.Rows(lrow)(1).ToString())
                oCell.CellStyle = cellstyle
                oCell = Nothing
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(tb.Rows(lrow)(2).ToString())
                oCell.CellStyle = oCellStyle2
                oCell = Nothing
                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(tb.Rows(lrow)(3).ToString())
                oCell.CellStyle = oCellStyle2
                oCell = Nothing
                oCell = oRow.CreateCell(4)
                oCell.SetCellValue(tb.Rows(lrow)(4).ToString())
                oCell.CellStyle = oCellStyle2
            Next
        Catch ex As Exception
            G_ObjService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            ' Page_Load calls ImPortExcel outside its Try block, so this rethrown error reaches
            ' the page itself.
            Throw ex
        End Try

        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' 内部来往核对
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim lStr As String
        lStr = ""
        ' Indexes 0 to 15 map to fixed codes; any other value falls through and returns an empty
        ' string.
        Select Case lnum
            Case 0
                lStr = "RMB"
            Case 1
                lStr = "USD"
            Case 2
                lStr = "HKD"
            Case 3
                lStr = "EUR"
            Case 4
                lStr = "JPY"
            Case 5
                lStr = "GBP"
            Case 6
                lStr = "AUD"
            Case 7
                lStr = "SGD"
            Case 8
                lStr = "TWD"
            Case 9
                lStr = "CHF"
            Case 10
                lStr = "SEK"
            Case 11
                lStr = "DKK"
            Case 12
                lStr = "CAD"
            Case 13
                lStr = "ZAR"
            Case 14
                lStr = "NZD"
            Case 15
                lStr = "NOK"
        End Select

        Return lStr
    End Function

End Class
