' Builds an Excel workbook from account data and sends it to the browser as a file download.
' Page_Load loads the DEMO.xls template, builds one SQL filter fragment from the request, and
' passes it with the workbook to ImPortExcel. ImPortExcel adds one pivot sheet per currency,
' showing amounts per profit center and month with totals. If ImPortExcel finds no currency, it
' sets the workbook to Nothing through its ByRef parameter, and that skips both the detail sheet
' and the download. Otherwise ImPortACCExl appends a flat sheet with one row per account record,
' and the workbook is written to the response. GetCurr turns numeric currency codes into
' three-letter labels.
Imports CalvoBex.GDBUtils
Imports CalvoBex.TSYSUtils
Public Class BusinessAnalysis
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the Base64-decoded MatchSQL request value. It is still URL-encoded here; Page_Load
    ''' URL-decodes it only when it builds overSql.
    ''' </summary>
    Public lSql As String
    ''' <summary>
    ''' Holds the trimmed StrSQL request value, which is appended after the decoded MatchSQL text.
    ''' The local lTSQL in ImPortExcel hides this field inside that method.
    ''' </summary>
    Public lTSQL As String
    ''' <summary>
    ''' Fills the template workbook and streams it as an .xls attachment. The report's sheets are
    ''' added after any sheets the template already holds.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>") '阻止客户端自动打开窗口
        Dim overSql As String
        ' Opens the template from the SysExclTemple folder under the application base directory,
        ' read-only. A missing file raises here, before any report work is done.
        Dim path As New System.IO.FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() & "SysExclTemple\DEMO.xls", IO.FileMode.Open, IO.FileAccess.Read)
        Dim workbook As NPOI.HSSF.UserModel.HSSFWorkbook
        ' HSSFWorkbook reads the whole stream while it is being built, so the Finally block can
        ' close the file straight away, even when parsing fails.
        Try
            workbook = New NPOI.HSSF.UserModel.HSSFWorkbook(path)
        Finally
            path.Close()
        End Try
        Dim fileName As String
        ' overSql ends up as MatchSQL (Base64-decoded, then URL-decoded) followed by the trimmed
        ' StrSQL. Every query in this page appends it right after its own WHERE conditions, so it
        ' has to be empty or start with a connective such as " and ".
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        overSql = System.Web.HttpUtility.UrlDecode(lSql) & lTSQL
        ' Runs first because it can set workbook to Nothing when no currency matches the filter.
        ' The Nothing check on the next line depends on that.
        ImPortExcel(overSql, workbook)
        ' Exceptions from either builder are logged and rethrown inside the builder. This call
        ' sits outside the Try below, so such an exception leaves Page_Load without writing the
        ' file.
        If Not workbook Is Nothing Then ImPortACCExl(overSql, workbook)
        fileName = "业务分析表.xls"
        If Not workbook Is Nothing Then
            Try
                Response.Clear()
                Response.ContentType = "application/x-excel"
                ' The filename is URL-encoded as UTF-8 on its own, so the Chinese name in the
                ' header does not depend on the GB2312 body encoding.
                Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
                Response.AddHeader("Content-Disposition", "attachment;filename=" + System.Web.HttpUtility.UrlEncode(fileName, System.Text.Encoding.UTF8))
                ' Writes the binary .xls after Clear, so output buffered earlier does not end up
                ' inside the file stream.
                workbook.Write(Response.OutputStream)
                Response.Flush()
                Response.SuppressContent = True
                Response.Write("<script>parent.G_DialogClose();</script>")
            Catch ex As Exception
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try
        End If
        ' Releases the local reference only. It does not close or dispose anything, because the
        ' workbook holds no open file after construction.
        workbook = Nothing
    End Sub
    ''' <summary>
    ''' Adds one sheet per currency that passes the filter. Each sheet has a title row, a header row
    ''' of year-month columns, one row per profit center, and a final totals row. oWork is ByRef so
    ''' that, when no currency is found, the caller's workbook is cleared. It holds the shared
    ''' aggregation subquery that the next four queries repeat almost word for word; change them
    ''' together or the sheet columns stop lining up.
    ''' </summary>
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)
        Dim lTSQL As String
        lTSQL = " select distinct a.CurrencyType "
        ' The derived table a groups confirmed type-4 accounts by bill, currency, fee type and
        ' cost center. cut sums the positive remainders (TotalFeeAmount minus OverFee) of
        ' CreditDebitType 1 rows, and cut1 does the same for CreditDebitType 0. For example,
        ' TotalFeeAmount 100 with OverFee 30 adds 70, while OverFee 120 gives −20 and adds 0.
        lTSQL &= "  from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
        lTSQL &= " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1 from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4  "
        ' The HAVING clause keeps only groups whose cut1 total is zero or below and whose cut
        ' total is above zero. So a group with any positive type-0 remainder drops out entirely.
        lTSQL &= "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
        ' strAttSQL is appended after "where 1=1" on the outer query, so its conditions can refer
        ' to SvcHBill, a and MTProfitCenter columns.
        lTSQL &= strAttSQL
        Dim list_Aotal As DataTable
        list_Aotal = G_objService.DB_ExecSelectSQLTable(lTSQL, False)
        ' An empty result means no currency sheet at all. The Else branch then clears oWork, and
        ' Page_Load sends nothing.
        If list_Aotal.Rows.Count > 0 Then
            For i As Integer = 0 To list_Aotal.Rows.Count - 1
                ' The sheet name is the GetCurr label for the currency code. Codes outside 0–15
                ' give an empty label.
                Dim sheet = oWork.CreateSheet(GetCurr(CInt(G_objService.SB_MyVal(list_Aotal.Rows(i).Item(0).ToString))))
                Dim row = sheet.CreateRow(0)
                ' NPOI row heights are in twentieths of a point, so 960 is 48 points, 1200 below
                ' is 60, and 800 is 40.
                row.Height = 960
                Dim cells As NPOI.SS.UserModel.ICell
                ' 创建自定义样式
                Dim HeadterStyle = oWork.CreateCellStyle()
                HeadterStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center '文本水平对齐方式
                HeadterStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center '文本垂直对齐方式
                HeadterStyle.WrapText = True
                Dim font = oWork.CreateFont
                font.Boldweight = 32767
                ' FontHeight is also in twentieths of a point: 270 is 13.5 pt, and the 200 used
                ' for the other fonts is 10 pt.
                font.FontHeight = 270
                font.FontName = "Arial Black"
                HeadterStyle.SetFont(font)
                Dim sqlText As String
                ' Lists the distinct year/month pairs of bill MakingDate for this currency. Each
                ' pair becomes one column in the header, in the pivot query and in the data rows,
                ' in the order the rows come back.
                sqlText = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
                sqlText &= "  from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
                ' Same subquery as above, but limited to the current currency by string comparison
                ' with the value from the currency list.
                sqlText &= " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1 from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & list_Aotal.Rows(i).Item(0).ToString & "'"
                sqlText &= "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                sqlText &= strAttSQL
                Dim list_Detail As DataTable
                list_Detail = G_objService.DB_ExecSelectSQLTable(sqlText, False)
                ' Column widths use units of 1/256 of a character, so 4500 is about 17.6
                ' characters. The loop covers the month columns plus the profit center, currency
                ' and total columns.
                If list_Detail.Rows.Count > 0 Then
                    For j As Integer = 0 To list_Detail.Rows.Count + 2
                        sheet.SetColumnWidth(j, 4500)
                    Next
                End If

                Dim list_DateTime As DataTable
                list_DateTime = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and SvcHBill.MakingDate>'1900-01-01' and svcaccount.CurrencyType='" & list_Aotal.Rows(i).Item(0).ToString & "'" & strAttSQL, False)

                ' The title spans column 0 through the total column. With 3 months, for example,
                ' that is columns 0 to 5 (profit center, currency, three months, total).
                sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, list_Detail.Rows.Count + 2))
                cells = row.CreateCell(0)
                cells.SetCellValue("垫付税金")
                cells.CellStyle = HeadterStyle
                ' Freezes the first two rows (title and header) and the first two columns (profit
                ' center and currency), so they stay in view while scrolling.
                sheet.CreateFreezePane(2, 2, 2, 2)

                ' Bordered style, used only for the header row. Data rows use the border-less
                ' contentStyle created later.
                Dim HeadterStyle_ = oWork.CreateCellStyle()
                Dim HeadterFont As NPOI.SS.UserModel.IFont = oWork.CreateFont()
                HeadterStyle_.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
                HeadterStyle_.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
                HeadterStyle_.WrapText = True
                HeadterStyle_.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
                HeadterStyle_.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
                HeadterStyle_.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
                HeadterStyle_.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium
                HeadterFont.Boldweight = 32767
                HeadterFont.FontHeight = 200
                HeadterFont.FontName = "Arial"
                HeadterStyle_.SetFont(HeadterFont)
                row = Nothing
                ' Row 1 is the header row: profit center in column 0, currency in column 1, months
                ' from column 2, and the total after the last month.
                row = sheet.CreateRow(1)
                row.Height = 1200
                cells = Nothing
                cells = row.CreateCell(0)
                cells.SetCellValue("利润中心")
                cells.CellStyle = HeadterStyle_
                cells = Nothing
                cells = row.CreateCell(1)
                cells.SetCellValue("币种")
                cells.CellStyle = HeadterStyle_
                ' sqlname collects one SUM(CASE…) expression per month, each ending in a comma.
                ' Its order matches the header columns, so the pivot query returns month j in
                ' column j + 2.
                Dim sqlname As String = ""
                If list_Detail.Rows.Count > 0 Then
                    For j As Integer = 0 To list_Detail.Rows.Count - 1
                        Dim sqlnumber As String = ""
                        ' Pads single-digit months with a zero so each header reads as year
                        ' followed by two month digits. A month value of 7 gives the year followed
                        ' by "07", and 11 gives the year followed by "11".
                        If G_objService.SB_MyVal(list_Detail.Rows(j).Item(1)) < 10 Then
                            sqlnumber = G_objService.SB_MyVal(list_Detail.Rows(j).Item(0).ToString) & "0" & G_objService.SB_MyVal(list_Detail.Rows(j).Item(1).ToString)
                        Else
                            sqlnumber = G_objService.SB_MyVal(list_Detail.Rows(j).Item(0).ToString) & "" & G_objService.SB_MyVal(list_Detail.Rows(j).Item(1).ToString)
                        End If
                        ' Each expression adds cut only for bills whose MakingDate falls in that
                        ' year and month. Bills outside the listed months add nothing to these
                        ' columns but still count toward SUM(cut).
                        sqlname &= "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(list_Detail.Rows(j).Item(0).ToString) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(list_Detail.Rows(j).Item(1).ToString) & " then cut else 0 end),"
                        cells = Nothing
                        cells = row.CreateCell(j + 2)
                        cells.SetCellValue(sqlnumber)
                        cells.CellStyle = HeadterStyle_
                    Next
                End If
                cells = Nothing
                ' The total column sits right after the last month. With no months at all it falls
                ' at column 2.
                cells = row.CreateCell(list_Detail.Rows.Count + 2)
                cells.SetCellValue("合计")
                cells.CellStyle = HeadterStyle_

                Dim lTSQL_ As String
                ' Pivot query with one row per profit center and currency. The trailing comma from
                ' sqlname is completed by SUM(cut), which becomes the total in column months + 2.
                lTSQL_ = "select MTProfitCenter.ProfitCenterNameC,a.CurrencyType, " & sqlname
                lTSQL_ &= "SUM(cut) from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
                lTSQL_ &= " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1 from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & list_Aotal.Rows(i).Item(0).ToString & "'"
                lTSQL_ &= "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                lTSQL_ &= strAttSQL
                ' Groups by profit center name. Bills with no matching profit center share one row
                ' whose name is empty.
                lTSQL_ &= "  group by ProfitCenterNameC,a.CurrencyType"

                Dim contentStyle = oWork.CreateCellStyle()
                Dim contentFont As NPOI.SS.UserModel.IFont = oWork.CreateFont()
                contentStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
                contentStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
                contentStyle.WrapText = True
                contentFont.Boldweight = 32767
                contentFont.FontHeight = 200
                contentFont.FontName = "Arial"
                contentStyle.SetFont(contentFont)

                Dim iRow As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle()
                iRow.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")

                Try
                    Dim list_json As DataTable
                    ' The Try covers both queries and all cell writes. Any failure is logged under
                    ' "SvcImportExcel" and rethrown, which aborts the whole export.
                    list_json = G_objService.DB_ExecSelectSQLTable(lTSQL_, False)
                    Dim k As Integer = 0
                    Dim qqq As String
                    ' Same pivot as above, but with an empty first column and grouping by currency
                    ' only. It returns one row with per-month and overall totals for the totals
                    ' row, with column positions matching list_json.
                    qqq = "select '',a.CurrencyType, " & sqlname
                    qqq &= "SUM(cut) from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
                    qqq &= " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1 from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & list_Aotal.Rows(i).Item(0).ToString & "'"
                    qqq &= "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                    qqq &= strAttSQL
                    qqq &= "  group by a.CurrencyType"
                    Dim list_aaa As DataTable
                    list_aaa = G_objService.DB_ExecSelectSQLTable(qqq, False)
                    Dim j As Integer = 0
                    ' Data rows start at row 2, below the title and header. Row k of list_json
                    ' goes to sheet row k + 2.
                    For k = 0 To list_json.Rows.Count - 1
                        row = sheet.CreateRow(k + 2)
                        row.Height = 800
                        cells = Nothing
                        cells = row.CreateCell(0)
                        cells.SetCellValue(list_json.Rows(k).Item(0).ToString)
                        cells.CellStyle = contentStyle
                        cells = Nothing
                        cells = row.CreateCell(1)
                        cells.SetCellValue(GetCurr(CInt(G_objService.SB_MyVal(list_json.Rows(k).Item(1).ToString))))
                        cells.CellStyle = contentStyle
                        ' Month amounts come from pivot columns j + 2. Only columns 0 and 1 get
                        ' contentStyle, so the amount cells keep the default style.
                        If list_Detail.Rows.Count > 0 Then
                            For j = 0 To list_Detail.Rows.Count - 1
                                cells = Nothing
                                cells = row.CreateCell(j + 2)
                                cells.SetCellValue(G_objService.SB_MyVal(list_json.Rows(k).Item(j + 2).ToString))
                            Next
                        End If
                        cells = Nothing
                        ' The row total is the SUM(cut) column, found at the same index as the
                        ' header's total column.
                        cells = row.CreateCell(list_Detail.Rows.Count + 2)
                        cells.SetCellValue(G_objService.SB_MyVal(list_json.Rows(k).Item(list_Detail.Rows.Count + 2).ToString))
                        ' After the last profit center row, the totals row goes at k + 3 and takes
                        ' its values from the first row of list_aaa. If list_json is empty, no
                        ' totals row is written.
                        If k = list_json.Rows.Count - 1 Then
                            row = sheet.CreateRow(k + 3)
                            row.Height = 800
                            cells = Nothing
                            cells = row.CreateCell(0)
                            cells.SetCellValue("合计：")
                            cells.CellStyle = contentStyle
                            If list_Detail.Rows.Count > 0 Then
                                For h As Integer = 0 To list_Detail.Rows.Count - 1
                                    cells = Nothing
                                    cells = row.CreateCell(h + 2)
                                    ' Reads list_aaa.Rows(0), so this step needs the currency-only
                                    ' query to return a row whenever the pivot did. Both queries
                                    ' use the same filters.
                                    cells.SetCellValue(G_objService.SB_MyVal(list_aaa.Rows(0).Item(h + 2).ToString))
                                Next
                            End If
                            cells = Nothing
                            cells = row.CreateCell(list_Detail.Rows.Count + 2)
                            cells.SetCellValue(G_objService.SB_MyVal(list_aaa.Rows(0).Item(list_Detail.Rows.Count + 2).ToString))
                        End If
                    Next
                Catch ex As Exception
                    ' Logs the message, then rethrows it to the caller. Page_Load does not catch
                    ' it, because ImPortExcel is called outside its Try.
                    G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message) : Throw ex
                End Try
                sheet = Nothing
            Next
        Else
            ' Clears the caller's workbook reference through ByRef. Page_Load then skips
            ' ImPortACCExl and the download.
            oWork = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Adds a flat sheet with one row per confirmed type-4 account line that passes the same filter
    ''' fragment. It has 24 columns, each written from the query column with the same index. It
    ''' expects oWork to be non-null; Page_Load checks that before calling it.
    ''' </summary>
    Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)

        ' A fixed sheet name; calling this twice on one workbook would repeat the name.
        Dim sheet2 = oWork.CreateSheet("费用详情表")
        Dim row = sheet2.CreateRow(0)
        Dim cells As NPOI.SS.UserModel.ICell
        ' 创建自定义样式
        Dim HeadterStyle_ = oWork.CreateCellStyle()
        Dim HeadterFont As NPOI.SS.UserModel.IFont = oWork.CreateFont()
        HeadterStyle_.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        HeadterStyle_.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        HeadterStyle_.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        HeadterStyle_.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        HeadterStyle_.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center '文本垂直对齐方式

        ' The title is merged only across columns 0–6, even though the sheet has 24 columns.
        sheet2.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        cells = row.CreateCell(0)
        cells.SetCellValue("费用数据明细表")
        cells.CellStyle = HeadterStyle_
        ' Same width unit as in ImPortExcel: 4500/256 is about 17.6 characters, for each of
        ' columns 0–23.
        sheet2.SetColumnWidth(0, 4500)
        sheet2.SetColumnWidth(1, 4500)
        sheet2.SetColumnWidth(2, 4500)
        sheet2.SetColumnWidth(3, 4500)
        sheet2.SetColumnWidth(4, 4500)
        sheet2.SetColumnWidth(5, 4500)
        sheet2.SetColumnWidth(6, 4500)
        sheet2.SetColumnWidth(7, 4500)
        sheet2.SetColumnWidth(8, 4500)
        sheet2.SetColumnWidth(9, 4500)
        sheet2.SetColumnWidth(10, 4500)
        sheet2.SetColumnWidth(11, 4500)
        sheet2.SetColumnWidth(12, 4500)
        sheet2.SetColumnWidth(13, 4500)
        sheet2.SetColumnWidth(14, 4500)
        sheet2.SetColumnWidth(15, 4500)
        sheet2.SetColumnWidth(16, 4500)
        sheet2.SetColumnWidth(17, 4500)
        sheet2.SetColumnWidth(18, 4500)
        sheet2.SetColumnWidth(19, 4500)
        sheet2.SetColumnWidth(20, 4500)
        sheet2.SetColumnWidth(21, 4500)
        sheet2.SetColumnWidth(22, 4500)
        sheet2.SetColumnWidth(23, 4500)
        Dim contentStyle = oWork.CreateCellStyle()
        Dim contentFont As NPOI.SS.UserModel.IFont = oWork.CreateFont()
        contentStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        contentStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        contentStyle.WrapText = True
        contentStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        contentStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        contentStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        contentStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium
        contentFont.Boldweight = 32767
        contentFont.FontHeight = 200
        contentFont.FontName = "Arial"
        contentStyle.SetFont(contentFont)

        row = Nothing
        ' Header row 1. The 24 captions, columns 0 to 23, follow the order of the SELECT list in
        ' lHSQL below; a new column has to be added in both places.
        row = sheet2.CreateRow(1)
        row.Height = 1200
        cells = Nothing
        cells = row.CreateCell(0)
        cells.SetCellValue("工作号")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(1)
        cells.SetCellValue("业务时间")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(2)
        cells.SetCellValue("月份")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(3)
        cells.SetCellValue("结算单位")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(4)
        cells.SetCellValue("币种")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(5)
        cells.SetCellValue("已核销金额")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(6)
        cells.SetCellValue("未核销金额")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(7)
        cells.SetCellValue("接单分公司")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(8)
        cells.SetCellValue("操作分公司")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(9)
        cells.SetCellValue("利润中心")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(10)
        cells.SetCellValue("业务部门")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(11)
        cells.SetCellValue("操作部门")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(12)
        cells.SetCellValue("税务发票号")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(13)
        cells.SetCellValue("对账日期")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(14)
        cells.SetCellValue("开票日期")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(15)
        cells.SetCellValue("核销日期")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(16)
        cells.SetCellValue("核销单编号")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(17)
        cells.SetCellValue("费用名称")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(18)
        cells.SetCellValue("应收")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(19)
        cells.SetCellValue("应付")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(20)
        cells.SetCellValue("本位币应收")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(21)
        cells.SetCellValue("本位币应付")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(22)
        cells.SetCellValue("锁定日期")
        cells.CellStyle = contentStyle
        cells = Nothing
        cells = row.CreateCell(23)
        cells.SetCellValue("备注")
        cells.CellStyle = contentStyle

        ' Border-less style for data rows, so the bordered look applies only to the header row.
        Dim contentStyle_ = oWork.CreateCellStyle()
        Dim contentFont_ As NPOI.SS.UserModel.IFont = oWork.CreateFont()
        contentStyle_.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        contentStyle_.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        contentStyle_.WrapText = True
        contentFont_.Boldweight = 32767
        contentFont_.FontHeight = 200
        contentFont_.FontName = "Arial"
        contentStyle_.SetFont(contentFont_)

        Dim lHSQL As String
        Dim list_Accounts As DataTable
        ' The business date is ETDDate when ImExType is 0, otherwise MakingDate when airseatype is
        ' 3, otherwise ETADate. CONVERT style 23 gives yyyy-mm-dd, and the first seven characters
        ' of style 21 give yyyy-mm for the month column. Column 5 is OverFeeAmount and column 6 is
        ' TotalFeeAmount minus OverFeeAmount.
        lHSQL = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23),left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType,  (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC,cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, "
        ' Splits TotalFeeAmount into receivable (CreditDebitType 1) and payable (CreditDebitType
        ' 0) columns, plus the same values times ExchangeRate. A rate of zero or less counts as 0.
        ' For example, 50 at rate 7 with type 1 gives 50, 0, 350, 0.
        lHSQL &= "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),"
        lHSQL &= " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        lHSQL &= "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' Unlike the pivot sheets, this query drops deleted bills and bills with HBillID 0 or
        ' below. It also uses inner joins to SvcOrderCustomer and SvcAccount, so bills without a
        ' matching customer or account are left out.
        lHSQL &= " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and  SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4  "
        ' Same filter fragment as the pivot sheets. Here it follows a WHERE clause over this
        ' query's own aliases (obj, depno, opdepno, cosse, ses), so it may only refer to columns
        ' visible in both query shapes.
        lHSQL &= strAttSQL
        list_Accounts = G_objService.DB_ExecSelectSQLTable(lHSQL, False)
        Dim iRowqq As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle()
        iRowqq.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try

            ' Rows start at sheet row 2. Every value, amounts included, is written as its ToString
            ' text, so the sheet holds text cells and not numeric ones.
            For i As Integer = 0 To list_Accounts.Rows.Count - 1
                row = sheet2.CreateRow(i + 2)
                row.Height = 800
                cells = Nothing
                cells = row.CreateCell(0)
                cells.SetCellValue(list_Accounts.Rows(i).Item(0).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(1)
                cells.SetCellValue(list_Accounts.Rows(i).Item(1).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(2)
                cells.SetCellValue(list_Accounts.Rows(i).Item(2).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(3)
                cells.SetCellValue(list_Accounts.Rows(i).Item(3).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(4)
                ' The currency column goes straight through CInt. A null currency gives an empty
                ' string there, which raises, and the Catch below logs it and rethrows.
                cells.SetCellValue(GetCurr(CInt(list_Accounts.Rows(i).Item(4).ToString)))
                cells.CellStyle = contentStyle_

                cells = Nothing
                cells = row.CreateCell(5)
                cells.SetCellValue(list_Accounts.Rows(i).Item(5).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(6)
                cells.SetCellValue(list_Accounts.Rows(i).Item(6).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(7)
                cells.SetCellValue(list_Accounts.Rows(i).Item(7).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(8)
                cells.SetCellValue(list_Accounts.Rows(i).Item(8).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(9)
                cells.SetCellValue(list_Accounts.Rows(i).Item(9).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(10)
                cells.SetCellValue(list_Accounts.Rows(i).Item(10).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(11)
                cells.SetCellValue(list_Accounts.Rows(i).Item(11).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(12)
                cells.SetCellValue(list_Accounts.Rows(i).Item(12).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(13)
                cells.SetCellValue(list_Accounts.Rows(i).Item(13).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(14)
                cells.SetCellValue(list_Accounts.Rows(i).Item(14).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(15)
                cells.SetCellValue(list_Accounts.Rows(i).Item(15).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(16)
                cells.SetCellValue(list_Accounts.Rows(i).Item(16).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(17)
                cells.SetCellValue(list_Accounts.Rows(i).Item(17).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(18)
                cells.SetCellValue(list_Accounts.Rows(i).Item(18).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(19)
                cells.SetCellValue(list_Accounts.Rows(i).Item(19).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(20)
                cells.SetCellValue(list_Accounts.Rows(i).Item(20).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(21)
                cells.SetCellValue(list_Accounts.Rows(i).Item(21).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(22)
                cells.SetCellValue(list_Accounts.Rows(i).Item(22).ToString)
                cells.CellStyle = contentStyle_
                cells = Nothing
                cells = row.CreateCell(23)
                cells.SetCellValue(list_Accounts.Rows(i).Item(23).ToString)
                cells.CellStyle = contentStyle_
            Next
        Catch ex As Exception
            ' Logged under the same tag as the pivot sheets, then rethrown to Page_Load. Page_Load
            ' does not catch it at this point, so no file is sent.
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message) : Throw ex
        End Try
        sheet2 = Nothing
    End Sub
    ''' <summary>
    ''' Maps currency codes 0 to 15 to three-letter labels for sheet names and cells. Any other code
    ''' returns an empty string, because lresult keeps its initial value when no Case matches.
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim lresult As String = ""
        Select Case lnum
            Case 0
                lresult = "RMB"
            Case 1
                lresult = "USD"
            Case 2
                lresult = "HKD"
            Case 3
                lresult = "EUR"
            Case 4
                lresult = "JPY"
            Case 5
                lresult = "GBP"
            Case 6
                lresult = "AUD"
            Case 7
                lresult = "SGD"
            Case 8
                lresult = "TWD"
            Case 9
                lresult = "CHF"
            Case 10
                lresult = "SEK"
            Case 11
                lresult = "DKK"
            Case 12
                lresult = "CAD"
            Case 13
                lresult = "ZAR"
            Case 14
                lresult = "NZD"
            Case 15
                lresult = "NOK"
        End Select
        Return lresult
    End Function

End Class
