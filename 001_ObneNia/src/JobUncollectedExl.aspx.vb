' Builds an Excel 97-2003 workbook of unpaid receivables on closed bills and sends it to the
' browser as a download. Page_Load joins the request's MatchSQL and StrSQL values into one SQL
' fragment and appends it to the WHERE clause of every query the two builders run. ImPortExcel
' first adds one summary sheet per currency, with a row per section and a column per year-month of
' bill making date. ImPortACCExl then adds one detail sheet with a row per fee line. The builders
' share only the workbook passed to them, and GetCurr turns numeric currency codes into labels for
' sheet names and cells.
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.DDF
Imports NPOI.POIFS.FileSystem
Imports NPOI.HSSF.Extractor
Imports NPOI.XSSF
Imports System.Web
Imports System.Web.UI
Imports Newtonsoft.Json
''' <summary>
''' The page produces no markup of its own; every decode, query, number parse and log call goes
''' through the inherited G_objService member.
''' </summary>
Public Class JobUncollectedExl
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' These hold the decoded MatchSQL part and the trimmed StrSQL part of the filter. They are set
    ''' in Page_Load and are not read anywhere else in this class.
    ''' </summary>
    Public lSql, lTSQL As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>")
        Dim hssfworkbook As New HSSFWorkbook
        ' MatchSQL is Base64-decoded here and then URL-decoded on the next line, so the caller
        ' must apply both encodings in the reverse order.
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        ' The fragment is pasted straight after each query's last WHERE condition, so it must be
        ' empty or begin with a connector such as " and ...". The grouped queries insert it before
        ' their group by clause.
        Dim strSql As String = HttpUtility.UrlDecode(lSql) + lTSQL
        ' The order of these calls fixes the sheet order: currency sheets come first and the
        ' detail sheet last. An exception in either builder is logged and rethrown, and nothing
        ' here catches it, so no file is sent.
        ImPortExcel(strSql, hssfworkbook)
        ImPortACCExl(strSql, hssfworkbook)
        Dim lstrExName As String = "已锁job应收未收.xls"
        If hssfworkbook Is Nothing Then
            Return
        End If
        Try
            ' When output is buffered, Clear discards it, including the script written at the
            ' start of the method, so that only the workbook bytes follow the headers.
            Response.Clear()
            Response.ContentType = "application/x-excel"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            ' The Chinese file name is URL-encoded as UTF-8 so it survives in the header. The
            ' GB2312 content encoding set above applies to text writes, not to the binary stream
            ' written next.
            Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(lstrExName, System.Text.Encoding.UTF8))
            hssfworkbook.Write(Response.OutputStream)
            Response.Flush()
            ' SuppressContent stops later output, such as the script written at the end of the
            ' method, from reaching the client after the file.
            Response.SuppressContent = True
        Catch ex As Exception
            ' A failure while streaming is only logged. The method then goes on as if the write
            ' had succeeded.
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try
        hssfworkbook = Nothing
        Response.Write("<script>parent.G_DialogClose();</script>")
    End Sub
    ''' <summary>
    ''' Adds one sheet per currency to oWork. Each sheet has a merged title in row 0 and a header in
    ''' row 1: section, currency, one column per year-month, and a total. Then comes one row per
    ''' section and a final grand-total row. With n year-month pairs, month j sits in column j+2 and
    ''' the total in column n+2. That index rule ties together the widths, the merge, the headers,
    ''' the SQL columns and the cell writes.
    ''' </summary>
    Private Sub ImPortExcel(strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim strSql As String
        Dim ds, dtx, tdss As DataTable
        Dim Sheet1 As ISheet
        Dim row As IRow
        Dim cell As ICell
        ' The distinct currency codes drive the outer loop, and each one becomes one sheet.
        strSql = " select distinct SvcAccount.CurrencyType from svchbill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo where SvcHBill.MBLCloseFlag=1"
        ' This filter is shared by the queries in this method. It keeps closed bills, receivable
        ' lines (CreditDebitType=1), confirmed lines with an unpaid balance above zero,
        ' InnerFeeType other than 2 and AccountType other than 3. It also drops fee objects with
        ' bit 13 of ObjTypeIdx set: 8200 (8192+8) is excluded, while 200 is kept.
        strSql = strSql + " and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and (MTObject.ObjTypeIdx  & Power(2,13))=0 "
        strSql = strSql & strAttSQL
        ds = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If ds.Rows.Count > 0 Then
            For i As Integer = 0 To ds.Rows.Count - 1
                ' The code is parsed and mapped to a label to name the sheet, so code 1 gives a
                ' sheet named USD.
                Sheet1 = oWork.CreateSheet(GetCurr(G_objService.SB_MyVal(ds.Rows(i)(0).ToString())))
                row = Sheet1.CreateRow(0)
                ' Row heights are in twentieths of a point, so 960 makes a 48-point title row.
                row.Height = 960
                Dim style As NPOI.SS.UserModel.ICellStyle
                style = oWork.CreateCellStyle()
                style.Alignment = HorizontalAlignment.CENTER
                style.VerticalAlignment = VerticalAlignment.CENTER
                style.WrapText = True
                Dim font As NPOI.SS.UserModel.IFont
                font = oWork.CreateFont
                font.Boldweight = 32767
                ' FontHeight also uses twentieths of a point, so 270 gives a 13.5-point title
                ' font.
                font.FontHeight = 270
                font.FontName = "Arial Black"
                style.SetFont(font)
                ' The distinct year and month pairs of making date for this currency define the
                ' month columns. Dates on or before 1900-01-01 are left out. There is no ORDER BY,
                ' so column order follows the database's order. Headers and sum expressions are
                ' built from this same table in one loop, so they stay aligned.
                strSql = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
                strSql = strSql & "  from svchbill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTSection on MTSection.sectionNo =svchbill.OPSessionNo" _
                     & "  left join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo where SvcHBill.MBLCloseFlag=1 and SvcAccount.OverFlag<>1   and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and (MTObject.ObjTypeIdx  & Power(2,13))=0    and SvcHBill.MakingDate>'1900-01-01' and SvcAccount.CurrencyType='" & ds.Rows(i)(0).ToString() & "'" & strAttSQL
                tdss = G_objService.DB_ExecSelectSQLTable(strSql, False)
                If tdss.Rows.Count > 0 Then
                    ' Widths cover columns 0 to n+2: section, currency, n months and the total.
                    ' Width 4500 is in 1/256 of a character, about 17 characters.
                    For hl As Integer = 0 To tdss.Rows.Count + 2
                        Sheet1.SetColumnWidth(hl, 4500)
                    Next
                End If
                dtx = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from svchbill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTProfitCenter on MTProfitCenter.ProfitCenterNo =SvcAccount.Costcenter left join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo where SvcHBill.MBLCloseFlag=1 and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and (MTObject.ObjTypeIdx  & Power(2,13))=0  and SvcHBill.MakingDate>'1900-01-01' and svcaccount.CurrencyType='" & ds.Rows(i)(0).ToString() & "'" & strAttSQL, False)
                ' The title is merged across columns 0 to n+2. With no month columns it still
                ' spans columns 0 to 2.
                Sheet1.AddMergedRegion(New CellRangeAddress(0, 0, 0, tdss.Rows.Count + 2))
                cell = row.CreateCell(0)
                cell.SetCellValue("已锁job应收未收")
                cell.CellStyle = style
                ' Freezes the first two columns and the first two rows, so the title, the headers
                ' and each row's section and currency stay visible while scrolling.
                Sheet1.CreateFreezePane(2, 2, 2, 2)
                Dim style2 As NPOI.SS.UserModel.ICellStyle
                style2 = oWork.CreateCellStyle()
                Dim font2 As NPOI.SS.UserModel.IFont
                font2 = oWork.CreateFont
                style2.Alignment = HorizontalAlignment.CENTER
                style2.VerticalAlignment = VerticalAlignment.CENTER
                style2.WrapText = True
                style2.BorderBottom = BorderStyle.MEDIUM
                style2.BorderLeft = BorderStyle.MEDIUM
                style2.BorderTop = BorderStyle.MEDIUM
                style2.BorderRight = BorderStyle.MEDIUM
                font2.Boldweight = 32767
                font2.FontHeight = 200
                font2.FontName = "Arial"
                style2.SetFont(font2)
                row = Nothing
                row = Sheet1.CreateRow(1)
                row.Height = 1200
                cell = Nothing
                cell = row.CreateCell(0)
                cell.SetCellValue("业务部门")
                cell.CellStyle = style2
                cell = Nothing
                cell = row.CreateCell(1)
                cell.SetCellValue("币种")
                cell.CellStyle = style2
                ' pmTSQL collects one sum(case ...) per month. Each ends with a comma, and the
                ' overall total sum written after it in the select list closes the list.
                Dim pmTSQL As String = ""
                If tdss.Rows.Count > 0 Then
                    For ij As Integer = 0 To tdss.Rows.Count - 1
                        Dim lMonStr As String = ""
                        ' Months below 10 are zero-padded so every header has six digits. Year
                        ' 2024 month 3 gives 202403, while month 11 gives 202411.
                        If G_objService.SB_MyVal(tdss.Rows(ij)(1)) < 10 Then
                            lMonStr = G_objService.SB_MyVal(tdss.Rows(ij)(0).ToString()) & "0" & G_objService.SB_MyVal(tdss.Rows(ij)(1).ToString())
                        Else
                            lMonStr = G_objService.SB_MyVal(tdss.Rows(ij)(0).ToString()) & "" & G_objService.SB_MyVal(tdss.Rows(ij)(1).ToString())
                        End If
                        ' Each expression adds the unpaid balance only for lines whose making date
                        ' falls in that year and month. This produces result column j+2 for month
                        ' j, the same index as its header.
                        pmTSQL = pmTSQL & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tdss.Rows(ij)(0).ToString()) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tdss.Rows(ij)(1).ToString()) & " then (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) else 0 end),"
                        cell = Nothing
                        cell = row.CreateCell(ij + 2)
                        cell.SetCellValue(lMonStr)
                        cell.CellStyle = style2
                    Next
                End If
                cell = Nothing
                cell = row.CreateCell(tdss.Rows.Count + 2)
                cell.SetCellValue("合计")
                cell.CellStyle = style2
                Dim ltsql As String
                ' Section query result columns are: section name (0), currency (1), the n monthly
                ' sums (2 to n+1) and the overall unpaid sum (n+2). This query has no 1900-01-01
                ' bound, so the total column can include amounts that appear in no month column.
                ltsql = "select MTSection.SectionNameC,SvcAccount.CurrencyType," & pmTSQL
                ltsql = ltsql & "sum(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) from svchbill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTSection on MTSection.SectionNo =svchbill.OPSessionNo  "
                ltsql = ltsql & "  left join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo where SvcHBill.MBLCloseFlag=1 and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and SvcAccount.OverFlag<>1  and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and (MTObject.ObjTypeIdx  & Power(2,13))=0   and svcaccount.CurrencyType='" & ds.Rows(i)(0).ToString() & "'"
                ltsql = ltsql & strAttSQL
                ' CurrencyType is selected without aggregation, so it must be grouped. Because of
                ' the currency filter, each section still gives a single row.
                ltsql = ltsql & "  group by SectionNameC,SvcAccount.CurrencyType"
                Dim style3 As NPOI.SS.UserModel.ICellStyle
                style3 = oWork.CreateCellStyle()
                Dim font3 As NPOI.SS.UserModel.IFont
                font3 = oWork.CreateFont
                style3.Alignment = HorizontalAlignment.CENTER
                style3.VerticalAlignment = VerticalAlignment.CENTER
                style3.WrapText = True
                font3.Boldweight = 32767
                font3.FontHeight = 200
                font3.FontName = "Arial"
                style3.SetFont(font3)
                ''显示货币格式
                Dim styleS As NPOI.SS.UserModel.ICellStyle
                styleS = oWork.CreateCellStyle()
                ' The built-in format 0.00 displays two decimals, and this style is given only to
                ' the amount cells.
                styleS.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
                Try
                    Dim tds As DataTable
                    tds = G_objService.DB_ExecSelectSQLTable(ltsql, False)
                    Dim k As Integer = 0
                    Dim tatsql As String

                    ' The grand-total query has the same column layout as the section query but an
                    ' empty first column, and it is grouped by currency alone. Being filtered to
                    ' one currency, it yields at most one row, which is read as tads.Rows(0).
                    tatsql = "select '',SvcAccount.CurrencyType," & pmTSQL

                    tatsql = tatsql & "SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) from SvcHBill  left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTSection on MTSection.SectionNo =svchbill.OPSessionNo  "
                    tatsql = tatsql & " left join MTObject on SvcAccount.FeeObjectNo =MTObject.ObjectNo where SvcHBill.MBLCloseFlag=1 and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and SvcAccount.OverFlag<>1  and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and (MTObject.ObjTypeIdx  & Power(2,13))=0   and svcaccount.CurrencyType='" & ds.Rows(i)(0).ToString() & "'"
                    tatsql = tatsql & strAttSQL
                    tatsql = tatsql & " group by SvcAccount.CurrencyType"
                    Dim tads As DataTable
                    tads = G_objService.DB_ExecSelectSQLTable(tatsql, False)
                    Dim jk As Integer = 0

                    ' Section rows start at sheet row 2, right under the header, so k=0 lands in
                    ' row 2.
                    For k = 0 To tds.Rows.Count - 1
                        row = Sheet1.CreateRow(k + 2)
                        row.Height = 800
                        cell = Nothing
                        cell = row.CreateCell(0)
                        cell.SetCellValue(tds.Rows(k)(0).ToString())
                        cell.CellStyle = style3
                        cell = Nothing
                        cell = row.CreateCell(1)
                        cell.SetCellValue(GetCurr(G_objService.SB_MyVal(tds.Rows(k)(1).ToString)))
                        cell.CellStyle = style3
                        If tdss.Rows.Count > 0 Then
                            For ip As Integer = 0 To tdss.Rows.Count - 1
                                cell = Nothing
                                cell = row.CreateCell(ip + 2)
                                ' Monthly amount ip comes from result column ip+2, the same column
                                ' index it gets on the sheet.
                                cell.SetCellValue(G_objService.SB_MyVal(tds.Rows(k)(ip + 2).ToString))
                                cell.CellStyle = styleS
                            Next
                        End If
                        cell = Nothing
                        cell = row.CreateCell(tdss.Rows.Count + 2)
                        cell.SetCellValue(G_objService.SB_MyVal(tds.Rows(k)(tdss.Rows.Count + 2).ToString))
                        cell.CellStyle = styleS
                        ' The grand-total row goes directly below the last section row, at k+3. If
                        ' the section query returns nothing, the loop never runs and no total row
                        ' is written. The two queries share their filters, so tads has a row
                        ' whenever tds does.
                        If k = tds.Rows.Count - 1 Then
                            row = Sheet1.CreateRow(k + 3)
                            row.Height = 800
                            cell = Nothing
                            cell = row.CreateCell(0)
                            cell.SetCellValue("合计：")
                            cell.CellStyle = style3
                            If tdss.Rows.Count > 0 Then
                                For hj As Integer = 0 To tdss.Rows.Count - 1
                                    cell = Nothing
                                    cell = row.CreateCell(hj + 2)
                                    cell.SetCellValue(G_objService.SB_MyVal(tads.Rows(0)(hj + 2).ToString))
                                    cell.CellStyle = styleS
                                Next
                            End If
                            cell = Nothing
                            cell = row.CreateCell(tdss.Rows.Count + 2)
                            cell.SetCellValue(G_objService.SB_MyVal(tads.Rows(0)(tdss.Rows.Count + 2).ToString))
                            cell.CellStyle = styleS
                        End If
                    Next
                Catch ex As Exception
                    ' Errors are logged under this tag and rethrown, which aborts the whole
                    ' export.
                    G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
                    Throw ex
                End Try
                Sheet1 = Nothing
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds a fixed sheet with one row per receivable fee line that matches the filter. It has a
    ''' title in row 0, 24 header cells in row 1, and data from row 2 on. Query column k feeds sheet
    ''' column k, so the select list, the header order and the write loop must change together.
    ''' Unlike the summary queries, this one has no ObjTypeIdx or OverFlag condition, so its amounts
    ''' need not add up to the summary sheets.
    ''' </summary>
    Public Sub ImPortACCExl(strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim Sheet1 As ISheet
        Dim row As IRow
        Dim cell As ICell
        Sheet1 = oWork.CreateSheet("费用详情表")
        row = Sheet1.CreateRow(0)
        Dim style, style2, style3 As NPOI.SS.UserModel.ICellStyle
        style = oWork.CreateCellStyle()
        Dim font As NPOI.SS.UserModel.IFont
        font = oWork.CreateFont
        ' The title style has dotted borders and vertical centering but no font of its own.
        style.BorderTop = BorderStyle.DOTTED
        style.BorderBottom = BorderStyle.DOTTED
        style.BorderLeft = BorderStyle.DOTTED
        style.BorderRight = BorderStyle.DOTTED
        style.VerticalAlignment = VerticalAlignment.CENTER
        ' The title is merged over columns 0 to 6, although the table below is 24 columns wide.
        Sheet1.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))
        cell = row.CreateCell(0)
        cell.SetCellValue("费用数据明细表")
        cell.CellStyle = style
        ' Columns 0 to 23 all get width 4500, one for each of the 24 header cells written below.
        Sheet1.SetColumnWidth(0, 4500)
        Sheet1.SetColumnWidth(1, 4500)
        Sheet1.SetColumnWidth(2, 4500)
        Sheet1.SetColumnWidth(3, 4500)
        Sheet1.SetColumnWidth(4, 4500)
        Sheet1.SetColumnWidth(5, 4500)
        Sheet1.SetColumnWidth(6, 4500)
        Sheet1.SetColumnWidth(7, 4500)
        Sheet1.SetColumnWidth(8, 4500)
        Sheet1.SetColumnWidth(9, 4500)
        Sheet1.SetColumnWidth(10, 4500)
        Sheet1.SetColumnWidth(11, 4500)
        Sheet1.SetColumnWidth(12, 4500)
        Sheet1.SetColumnWidth(13, 4500)
        Sheet1.SetColumnWidth(14, 4500)
        Sheet1.SetColumnWidth(15, 4500)
        Sheet1.SetColumnWidth(16, 4500)
        Sheet1.SetColumnWidth(17, 4500)
        Sheet1.SetColumnWidth(18, 4500)
        Sheet1.SetColumnWidth(19, 4500)
        Sheet1.SetColumnWidth(20, 4500)
        Sheet1.SetColumnWidth(21, 4500)
        Sheet1.SetColumnWidth(22, 4500)
        Sheet1.SetColumnWidth(23, 4500)
        style2 = oWork.CreateCellStyle()
        Dim font2 As NPOI.SS.UserModel.IFont
        font2 = oWork.CreateFont
        style2.Alignment = HorizontalAlignment.CENTER
        style2.VerticalAlignment = VerticalAlignment.CENTER
        style2.WrapText = True
        style2.BorderBottom = BorderStyle.MEDIUM
        style2.BorderLeft = BorderStyle.MEDIUM
        style2.BorderTop = BorderStyle.MEDIUM
        style2.BorderRight = BorderStyle.MEDIUM
        font2.Boldweight = 32767
        font2.FontHeight = 200
        font2.FontName = "Arial"
        style2.SetFont(font2)
        row = Nothing
        row = Sheet1.CreateRow(1)
        row.Height = 1200
        cell = Nothing
        cell = row.CreateCell(0)
        ' Header cell k describes result column k of the detail query, so the two must stay in
        ' step.
        cell.SetCellValue("工作号")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(1)
        cell.SetCellValue("业务时间")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(2)
        cell.SetCellValue("月份")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(3)
        cell.SetCellValue("结算单位")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(4)
        cell.SetCellValue("币种")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(5)
        cell.SetCellValue("已核销金额")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(6)
        cell.SetCellValue("未核销金额")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(7)
        cell.SetCellValue("接单分公司")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(8)
        cell.SetCellValue("操作分公司")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(9)
        cell.SetCellValue("利润中心")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(10)
        cell.SetCellValue("业务部门")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(11)
        cell.SetCellValue("操作部门")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(12)
        cell.SetCellValue("税务发票号")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(13)
        cell.SetCellValue("对账日期")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(14)
        cell.SetCellValue("开票日期")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(15)
        cell.SetCellValue("核销日期")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(16)
        cell.SetCellValue("核销单编号")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(17)
        cell.SetCellValue("费用名称")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(18)
        cell.SetCellValue("应收")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(19)
        cell.SetCellValue("应付")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(20)
        cell.SetCellValue("本位币应收")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(21)
        cell.SetCellValue("本位币应付")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(22)
        cell.SetCellValue("锁定日期")
        cell.CellStyle = style2
        cell = Nothing
        cell = row.CreateCell(23)
        cell.SetCellValue("备注")
        cell.CellStyle = style2
        style3 = oWork.CreateCellStyle()
        Dim font3 As NPOI.SS.UserModel.IFont
        font3 = oWork.CreateFont
        style3.Alignment = HorizontalAlignment.CENTER
        style3.VerticalAlignment = VerticalAlignment.CENTER
        style3.WrapText = True
        font3.Boldweight = 32767
        font3.FontHeight = 200
        font3.FontName = "Arial"
        style3.SetFont(font3)
        Dim dt As DataTable
        Dim stsql As String
        ' Columns 1 and 2 come from one business date. Bills with ImExType 0 use ETDDate,
        ' otherwise airseatype 3 uses MakingDate, and all others use ETADate. Style 23 gives
        ' yyyy-mm-dd, and the first 7 characters of style 21 give the month, so 2024-03-15 yields
        ' "2024-03-15" and "2024-03".
        stsql = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23)," &
                "left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType,  (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC," &
                " opdepno.DepartmentNameC,cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) ," &
                " MTFeeType.FeeTypeNameC, "
        ' These four columns split TotalFeeAmount by side and also give local-currency amounts,
        ' using the exchange rate only when it is positive and 0 otherwise. The WHERE clause keeps
        ' only CreditDebitType=1, so columns 19 and 21 come out as 0 on every row.
        stsql = stsql & "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),"
        ' The inner joins keep only bills that have an order customer and accounts. The left joins
        ' fill names from lookup tables and leave them empty when no match exists.
        stsql = stsql & " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        stsql = stsql & "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' Only bills not flagged deleted, with a positive HBillID and the closed flag set, are
        ' listed. The request filter is appended after this, with no group by.
        stsql = stsql & " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and SvcHBill.MBLCloseFlag=1 and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)>0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 "
        stsql = stsql & strAttSQL
        dt = G_objService.DB_ExecSelectSQLTable(stsql, False)
        ''显示货币格式
        Dim styleS As NPOI.SS.UserModel.ICellStyle
        styleS = oWork.CreateCellStyle()
        styleS.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            ' Result row k goes to sheet row k+2. Every value, amounts and dates included, is
            ' written as text through ToString with style3.
            For k As Integer = 0 To dt.Rows.Count - 1
                row = Sheet1.CreateRow(k + 2)
                row.Height = 800
                cell = Nothing
                cell = row.CreateCell(0)
                cell.SetCellValue(dt.Rows(k)(0).ToString())
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(1)
                cell.SetCellValue(dt.Rows(k)(1).ToString())
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(2)
                cell.SetCellValue(dt.Rows(k)(2).ToString())
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(3)
                cell.SetCellValue(dt.Rows(k)(3).ToString())
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(4)
                ' The currency column string is converted implicitly to the Integer that GetCurr
                ' expects before it is mapped to a label.
                cell.SetCellValue(GetCurr(dt.Rows(k)(4).ToString))
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(5)
                cell.SetCellValue(dt.Rows(k)(5).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(6)
                cell.SetCellValue(dt.Rows(k)(6).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(7)
                cell.SetCellValue(dt.Rows(k)(7).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(8)
                cell.SetCellValue(dt.Rows(k)(8).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(9)
                cell.SetCellValue(dt.Rows(k)(9).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(10)
                cell.SetCellValue(dt.Rows(k)(10).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(11)
                cell.SetCellValue(dt.Rows(k)(11).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(12)
                cell.SetCellValue(dt.Rows(k)(12).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(13)
                cell.SetCellValue(dt.Rows(k)(13).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(14)
                cell.SetCellValue(dt.Rows(k)(14).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(15)
                cell.SetCellValue(dt.Rows(k)(15).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(16)
                cell.SetCellValue(dt.Rows(k)(16).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(17)
                cell.SetCellValue(dt.Rows(k)(17).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(18)
                cell.SetCellValue(dt.Rows(k)(18).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(19)
                cell.SetCellValue(dt.Rows(k)(19).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(20)
                cell.SetCellValue(dt.Rows(k)(20).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(21)
                cell.SetCellValue(dt.Rows(k)(21).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(22)
                cell.SetCellValue(dt.Rows(k)(22).ToString)
                cell.CellStyle = style3
                cell = Nothing
                cell = row.CreateCell(23)
                cell.SetCellValue(dt.Rows(k)(23).ToString)
                cell.CellStyle = style3
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        Sheet1 = Nothing
    End Sub
    ''' <summary>
    ''' Maps currency codes 0 to 15 to three-letter labels; for example, 2 gives HKD. Any other
    ''' code, whether negative or above 15, matches no Case and returns an empty string.
    ''' </summary>
    Public Function GetCurr(lnum As Integer) As String
        Dim lstr As String = ""
        Select Case lnum
            Case 0
                lstr = "RMB"
            Case 1
                lstr = "USD"
            Case 2
                lstr = "HKD"
            Case 3
                lstr = "EUR"
            Case 4
                lstr = "JPY"
            Case 5
                lstr = "GBP"
            Case 6
                lstr = "AUD"
            Case 7
                lstr = "SGD"
            Case 8
                lstr = "TWD"
            Case 9
                lstr = "CHF"
            Case 10
                lstr = "SEK"
            Case 11
                lstr = "DKK"
            Case 12
                lstr = "CAD"
            Case 13
                lstr = "ZAR"
            Case 14
                lstr = "NZD"
            Case 15
                lstr = "NOK"
        End Select
        Return lstr
    End Function

End Class
