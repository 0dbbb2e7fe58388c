' Builds an Excel 97-2003 (HSSF) workbook of confirmed charges whose outstanding amount
' (TotalFeeAmount minus OverFeeAmount) is zero or less, on bills with MBLCloseFlag 0, and sends it
' to the browser as a download. Page_Load assembles one SQL filter fragment from two request
' values and passes that fragment and the same workbook to ImPortExcel and then to ImPortACCExl,
' so every query in both methods carries the same filter. ImPortExcel adds one cross-tab sheet per
' cost center, totalling local-currency amounts with account month as rows and bill month as
' columns. ImPortACCExl then appends one detail sheet with a row per charge, so the detail sheet
' always comes last.
Imports System.Text
Imports Newtonsoft.Json
Imports System.Data
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports System.Web
Imports NPOI.XSSF.UserModel

Public Class UnlockedJobExl
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the MatchSQL request value as returned by SB_Base64Decode; Page_Load URL-decodes it
    ''' again before it is used.
    ''' </summary>
    Public lSql As String
    ''' <summary>
    ''' Holds the StrSQL request value after SB_MyTrim; it is appended directly after the decoded
    ''' MatchSQL text.
    ''' </summary>
    Public lTSQL As String

    ''' <summary>
    ''' Runs the whole export in one request: build the filter, fill the workbook with the summary
    ''' sheets and then the detail sheet, and write the binary file as the response.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Written first. Response.Clear further down discards whatever is still in the output
        ' buffer before the workbook bytes are written.
        Response.Write("<script>window.close();</script>")


        Dim lstrSql As String

        '创建工作簿
        Dim oWork As NPOI.HSSF.UserModel.HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        ' The combined fragment is appended verbatim to the end of each WHERE clause, so it must
        ' start with a connective such as " and " and hold only conditions. In ImPortExcel's
        ' grouped query it comes before GROUP BY, so it cannot carry GROUP BY or ORDER BY. An
        ' empty fragment means no extra filter.
        lstrSql = System.Web.HttpUtility.UrlDecode(lSql) + lTSQL
        '导入数据
        ImPortExcel(lstrSql, oWork)
        ' Order matters: the cost-center sheets are created first, and the detail sheet is added
        ' after them as the last tab.
        ImPortACCExl(lstrSql, oWork)

        '下载workbook
        Dim FileName As String
        FileName = "未锁JOB已付款.xls"

        If oWork IsNot Nothing Then
            Try
                Response.Clear()
                Response.ContentType = "application/x-excel"
                ' GB2312 is the response's text encoding. The workbook itself is written as raw
                ' bytes to OutputStream.
                Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
                ' The Chinese file name is URL-encoded as UTF-8 so it survives inside the
                ' Content-Disposition header.
                Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(FileName, System.Text.Encoding.UTF8))
                ' Serializes the complete workbook into the response. An exception here is only
                ' logged, and Response.End still runs.
                oWork.Write(Response.OutputStream)
            Catch ex As Exception
                Call G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try


            oWork = Nothing
            ' Ends the request here so no page markup is rendered after the binary file.
            Response.End()
        End If

    End Sub

    '导出数据
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)


        '创建工作簿中的工作表
        Dim strSql As String

        ' One row per distinct cost-center code and profit-center name. Column 0 is the code and
        ' column 1 is the name, which is empty when the left join finds no profit center.
        strSql = "  select distinct Costcenter,MTProfitCenter.ProfitCenterNameC  from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID left join MTProfitCenter on MTProfitCenter.ProfitCenterNo=SvcAccount.Costcenter where SvcHBill.MBLCloseFlag=0"
        strSql &= "and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3"

        strSql &= strAttSQL

        Dim dtCostcenter As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If dtCostcenter.Rows.Count > 0 Then
            For i As Integer = 0 To dtCostcenter.Rows.Count - 1
                Dim strSheetName As String = dtCostcenter.Rows(i)(1).ToString
                ' The name is tested after CreateSafeSheetName, because that safe form is what
                ' CreateSheet receives. If the name is empty or already used, the code is
                ' appended. For example, a second "A" becomes "A(code)" and an empty name becomes
                ' "(code)". The suffixed name is not checked again.
                If strSheetName = "" OrElse oWork.GetSheetIndex(NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(strSheetName)) >= 0 Then strSheetName = strSheetName & "(" & dtCostcenter.Rows(i)(0).ToString & ")"
                Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet(NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(strSheetName))
                Dim oRow As NPOI.SS.UserModel.IRow = oSheet.CreateRow(0)
                Dim oCell As NPOI.SS.UserModel.ICell
                ' Row height is in twips (1/20 point): 16*60 = 960, which is 48 points.
                oRow.Height = 16 * 60
                Dim oFontA As NPOI.SS.UserModel.IFont
                Dim oStyleF As NPOI.SS.UserModel.ICellStyle
                oStyleF = oWork.CreateCellStyle()
                oStyleF.Alignment = HorizontalAlignment.Center  '设置列的水平对齐
                oStyleF.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐
                oStyleF.WrapText = True
                oFontA = oWork.CreateFont()
                oFontA.Boldweight = Short.MaxValue
                ' FontHeight is also in 1/20 point: 18*15 = 270, which is 13.5 points.
                oFontA.FontHeight = 18 * 15
                oFontA.FontName = "Arial Black"
                oStyleF.SetFont(oFontA)
                ' dtORG lists the distinct bill years and months for this cost center. Its row
                ' count N fixes the layout: columns 1..N hold months and column N+1 holds the row
                ' total. The columns follow the order the rows come back in, because the query has
                ' no ORDER BY.
                strSql = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
                strSql &= "  from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID where SvcHBill.MBLCloseFlag=0  "
                strSql &= "  and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3    and SvcHBill.MakingDate>'1900-01-01' and svcaccount.Costcenter='" & dtCostcenter.Rows(i)(0).ToString.Replace("'", "''") & "'" & strAttSQL
                Dim dtORG As DataTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
                If dtORG.Rows.Count > 0 Then
                    ' Sets widths for columns 0 through N+2, one column past the total column.
                    ' When N is 0, no widths are set.
                    For q As Integer = 0 To dtORG.Rows.Count + 2
                        oSheet.SetColumnWidth(q, 18 * 250)
                    Next
                End If
                Dim dtDate As DataTable = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID where SvcHBill.MBLCloseFlag=0   and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 and  SvcHBill.MakingDate>'1900-01-01' and svcaccount.Costcenter='" & dtCostcenter.Rows(i)(0).ToString.Replace("'", "''") & "'" & strAttSQL, False)

                ' The title spans every used column, 0 through N+1. For example, N = 3 merges
                ' columns 0–4 of row 0.
                oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, dtORG.Rows.Count + 1))
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue("未锁JOB已付款")
                oCell.CellStyle = oStyleF
                ' Freezes the first two columns and the first two rows, so the title, the headers
                ' and the month labels stay visible while scrolling.
                oSheet.CreateFreezePane(2, 2, 2, 2)

                Dim oStyle As NPOI.SS.UserModel.ICellStyle
                Dim oFont As NPOI.SS.UserModel.IFont

                oStyle = oWork.CreateCellStyle()
                oFont = oWork.CreateFont()
                oStyle.Alignment = HorizontalAlignment.Center  '设置列的水平对齐
                oStyle.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐
                oStyle.WrapText = True
                oStyle.BorderBottom = BorderStyle.Medium   '下边框 
                oStyle.BorderLeft = BorderStyle.Medium   '左边框 
                oStyle.BorderTop = BorderStyle.Medium   '上边框 
                oStyle.BorderRight = BorderStyle.Medium  '右边框 
                oFont.Boldweight = Short.MaxValue
                oFont.FontHeight = 20 * 10
                oFont.FontName = "Arial"
                oStyle.SetFont(oFont)

                oRow = Nothing
                oRow = oSheet.CreateRow(1)
                ' 24*50 = 1200 twips, which is 60 points.
                oRow.Height = 24 * 50
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue("账单月份")
                oCell.CellStyle = oStyle

                '缴费日期
                Dim strPaymentDate As String = ""
                Dim strPayDate As String
                If dtORG.Rows.Count > 0 Then
                    For g As Integer = 0 To dtORG.Rows.Count - 1
                        strPayDate = ""
                        ' Builds the column label as year followed by a two-digit month. Month 3
                        ' gives the year plus "03", and month 11 gives the year plus "11".
                        If G_objService.SB_MyVal(dtORG.Rows(g)(1)) < 10 Then
                            strPayDate = G_objService.SB_MyVal(dtORG.Rows(g)(0).ToString) & "0" & G_objService.SB_MyVal(dtORG.Rows(g)(1).ToString)
                        Else
                            strPayDate = G_objService.SB_MyVal(dtORG.Rows(g)(0).ToString) & "" & G_objService.SB_MyVal(dtORG.Rows(g)(1).ToString)
                        End If
                        ' Each expression ends with a comma so the list can sit directly before
                        ' the final SUM in strAD and strACC. Expression g becomes result column
                        ' g+1, which matches header cell g+1. Amounts are multiplied by
                        ' ExchangeRate when it is above 0, and by 1 otherwise.
                        strPaymentDate = strPaymentDate & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(dtORG.Rows(g)(0).ToString) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(dtORG.Rows(g)(1).ToString) & " then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),"

                        oCell = Nothing
                        oCell = oRow.CreateCell(g + 1)
                        oCell.SetCellValue(strPayDate)
                        oCell.CellStyle = oStyle

                    Next
                End If

                oCell = Nothing
                oCell = oRow.CreateCell(dtORG.Rows.Count + 1)
                oCell.SetCellValue("合计")
                oCell.CellStyle = oStyle


                Dim strAD As String
                ' Rows are grouped by the account's own month. CONVERT style 120 truncated to
                ' varchar(7) gives a year-month text; RIGHT 5 keeps two year digits, a dash and
                ' the month, and REPLACE removes the dash to give a yymm label. So the rows are
                ' account months, the columns are bill months, and the last column is the row's
                ' total over all bill months.
                strAD = "select REPLACE( RIGHT( CONVERT(varchar(7),SvcAccount.MakingDate,120),5),'-','')," & strPaymentDate
                strAD &= "SUM(SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end)) from SvcHBill  "
                strAD &= "  left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID where SvcHBill.MBLCloseFlag=0 and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3  and svcaccount.Costcenter='" & dtCostcenter.Rows(i)(0).ToString.Replace("'", "''") & "'" & strAttSQL
                strAD &= "  group by svcaccount.Costcenter,CONVERT(varchar(7),SvcAccount.MakingDate,120)"

                Dim oStyleAS As NPOI.SS.UserModel.ICellStyle
                Dim oFo As NPOI.SS.UserModel.IFont

                oStyleAS = oWork.CreateCellStyle()
                oFo = oWork.CreateFont()
                oStyleAS.Alignment = HorizontalAlignment.Center  '设置列的水平对齐
                oStyleAS.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐
                oStyleAS.WrapText = True
                oFo.Boldweight = Short.MaxValue
                oFo.FontHeight = 20 * 10
                oFo.FontName = "Arial"
                oStyleAS.SetFont(oFo)

                Dim oStyleAG As NPOI.SS.UserModel.ICellStyle
                oStyleAG = oWork.CreateCellStyle()
                ' Numeric cells use the built-in "0.00" format so the sums show two decimals.
                oStyleAG.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")

                Try
                    Dim dtACCORG As DataTable = G_objService.DB_ExecSelectSQLTable(strAD, False)
                    Dim p As Integer
                    Dim R As Integer
                    p = 0

                    Dim strACC As String
                    ' Same column list without GROUP BY, so the query returns a single row of
                    ' grand totals. The '' in front keeps its column positions in step with strAD.
                    strACC = "select ''," & strPaymentDate
                    strACC &= "SUM(SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end)) from SvcHBill  "
                    strACC &= "  left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID where SvcHBill.MBLCloseFlag=0 and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3  and svcaccount.Costcenter='" & dtCostcenter.Rows(i)(0).ToString.Replace("'", "''") & "'" & strAttSQL

                    Dim dtACC As DataTable = G_objService.DB_ExecSelectSQLTable(strACC, False)
                    R = 0

                    ' Data rows start at sheet row 2, under the title and header rows. When
                    ' dtACCORG is empty, the sheet keeps only those two rows and no totals row.
                    For p = 0 To dtACCORG.Rows.Count - 1
                        oRow = oSheet.CreateRow(p + 2)
                        oRow.Height = 40 * 20
                        oCell = Nothing
                        oCell = oRow.CreateCell(0)
                        oCell.SetCellValue(dtACCORG.Rows(p)(0).ToString)
                        oCell.CellStyle = oStyleAS

                        If dtORG.Rows.Count > 0 Then
                            For f As Integer = 0 To dtORG.Rows.Count - 1
                                oCell = Nothing
                                oCell = oRow.CreateCell(f + 1)
                                ' Result column f+1 lines up with the month header in cell f+1,
                                ' because both come from the same dtORG order.
                                oCell.SetCellValue(G_objService.SB_MyVal(dtACCORG.Rows(p)(f + 1).ToString))
                                oCell.CellStyle = oStyleAG

                            Next

                        End If

                        oCell = Nothing
                        oCell = oRow.CreateCell(dtORG.Rows.Count + 1)
                        ' Column N+1 of the result is the final SUM, the account month's total
                        ' across all bill months.
                        oCell.SetCellValue(G_objService.SB_MyVal(dtACCORG.Rows(p)(dtORG.Rows.Count + 1).ToString))
                        oCell.CellStyle = oStyleAG

                        ' The totals row is added once, right after the last data row. For
                        ' example, four data rows take sheet rows 2–5 and the totals row goes to
                        ' row 6.
                        If p = dtACCORG.Rows.Count - 1 Then
                            oRow = oSheet.CreateRow(p + 3)
                            oRow.Height = 40 * 20
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oStyleAS

                            If dtORG.Rows.Count > 0 Then
                                For d As Integer = 0 To dtORG.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(d + 1)
                                    ' Reads row 0 only, because strACC's aggregate query yields
                                    ' one row.
                                    oCell.SetCellValue(G_objService.SB_MyVal(dtACC.Rows(0)(d + 1).ToString))
                                    oCell.CellStyle = oStyleAG

                                Next
                            End If

                            oCell = Nothing
                            oCell = oRow.CreateCell(dtORG.Rows.Count + 1)
                            oCell.SetCellValue(G_objService.SB_MyVal(dtACC.Rows(0)(dtORG.Rows.Count + 1).ToString))
                            oCell.CellStyle = oStyleAG

                        End If

                    Next
                Catch ex As Exception
                    ' The error is logged and then rethrown. Page_Load does not catch it, so no
                    ' file is produced.
                    Call G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
                    Throw ex
                End Try
                oSheet = Nothing

            Next
        End If
    End Sub
    '费用详情表
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)

        Dim oCell As NPOI.SS.UserModel.ICell
        Dim oFontA As NPOI.SS.UserModel.IFont
        '创建工作簿中的工作表
        Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("费用详情表")
        Dim oRow As NPOI.SS.UserModel.IRow
        oRow = oSheet.CreateRow(0)


        Dim oCellStyle7 As NPOI.SS.UserModel.ICellStyle
        oCellStyle7 = oWork.CreateCellStyle()
        oFontA = oWork.CreateFont()
        oCellStyle7.BorderTop = BorderStyle.Dotted '上边框 
        oCellStyle7.BorderBottom = BorderStyle.Dotted '下边框 
        oCellStyle7.BorderLeft = BorderStyle.Dotted '左边框 
        oCellStyle7.BorderRight = BorderStyle.Dotted '右边框 
        oCellStyle7.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐

        ' The title is merged across columns 0–6 only, although the sheet uses 24 columns.
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("费用数据明细表")
        oCell.CellStyle = oCellStyle7
        ' Column width is in 1/256 of a character: 18*250 = 4500, which is about 17.6 characters,
        ' for each of columns 0–23.
        oSheet.SetColumnWidth(0, 18 * 250)
        oSheet.SetColumnWidth(1, 18 * 250)
        oSheet.SetColumnWidth(2, 18 * 250)
        oSheet.SetColumnWidth(3, 18 * 250)
        oSheet.SetColumnWidth(4, 18 * 250)
        oSheet.SetColumnWidth(5, 18 * 250)
        oSheet.SetColumnWidth(6, 18 * 250)
        oSheet.SetColumnWidth(7, 18 * 250)
        oSheet.SetColumnWidth(8, 18 * 250)
        oSheet.SetColumnWidth(9, 18 * 250)
        oSheet.SetColumnWidth(10, 18 * 250)
        oSheet.SetColumnWidth(11, 18 * 250)
        oSheet.SetColumnWidth(12, 18 * 250)
        oSheet.SetColumnWidth(13, 18 * 250)
        oSheet.SetColumnWidth(14, 18 * 250)
        oSheet.SetColumnWidth(15, 18 * 250)
        oSheet.SetColumnWidth(16, 18 * 250)
        oSheet.SetColumnWidth(17, 18 * 250)
        oSheet.SetColumnWidth(18, 18 * 250)
        oSheet.SetColumnWidth(19, 18 * 250)
        oSheet.SetColumnWidth(20, 18 * 250)
        oSheet.SetColumnWidth(21, 18 * 250)
        oSheet.SetColumnWidth(22, 18 * 250)
        oSheet.SetColumnWidth(23, 18 * 250)

        Dim oStyle As NPOI.SS.UserModel.ICellStyle
        Dim oFont As NPOI.SS.UserModel.IFont

        oStyle = oWork.CreateCellStyle()
        oFont = oWork.CreateFont()
        oStyle.Alignment = HorizontalAlignment.Center  '设置列的水平对齐
        oStyle.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐
        oStyle.WrapText = True
        oStyle.BorderBottom = BorderStyle.Medium   '下边框 
        oStyle.BorderLeft = BorderStyle.Medium   '左边框 
        oStyle.BorderTop = BorderStyle.Medium   '上边框 
        oStyle.BorderRight = BorderStyle.Medium   '右边框 
        oFont.Boldweight = Short.MaxValue
        oFont.FontHeight = 20 * 10
        oFont.FontName = "Arial"
        oStyle.SetFont(oFont)

        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        oRow.Height = 24 * 50
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("工作号")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("业务时间")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("月份")
        oCell.CellStyle = oStyle

        oCell = Nothing
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("结算单位")
        oCell.CellStyle = oStyle


        oCell = Nothing
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(5)
        oCell.SetCellValue("已核销金额")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(6)
        oCell.SetCellValue("未核销金额")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(7)
        oCell.SetCellValue("接单分公司")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(8)
        oCell.SetCellValue("操作分公司")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(9)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(10)
        oCell.SetCellValue("业务部门")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(11)
        oCell.SetCellValue("操作部门")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(12)
        oCell.SetCellValue("税务发票号")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(13)
        oCell.SetCellValue("对账日期")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(14)
        oCell.SetCellValue("开票日期")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(15)
        oCell.SetCellValue("核销日期")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(16)
        oCell.SetCellValue("核销单编号")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(17)
        oCell.SetCellValue("费用名称")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(18)
        oCell.SetCellValue("应收")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(19)
        oCell.SetCellValue("应付")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(20)
        oCell.SetCellValue("本位币应收")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(21)
        oCell.SetCellValue("本位币应付")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(22)
        oCell.SetCellValue("锁定日期")
        oCell.CellStyle = oStyle
        oCell = Nothing
        oCell = oRow.CreateCell(23)
        oCell.SetCellValue("备注")
        oCell.CellStyle = oStyle

        Dim oStyleF1 As NPOI.SS.UserModel.ICellStyle
        Dim oFont1 As NPOI.SS.UserModel.IFont

        oStyleF1 = oWork.CreateCellStyle()
        oFont1 = oWork.CreateFont()
        oStyleF1.Alignment = HorizontalAlignment.Center  '设置列的水平对齐
        oStyleF1.VerticalAlignment = VerticalAlignment.Center  '设置列的垂直对齐
        oStyleF1.WrapText = True
        oFont1.Boldweight = Short.MaxValue
        oFont1.FontHeight = 20 * 10
        oFont1.FontName = "Arial"
        oStyleF1.SetFont(oFont1)

        Dim lstrSql As String
        ' Column 1 is the business date: the ETD date when ImExType is 0, otherwise MakingDate
        ' when airseatype is 3, otherwise the ETA date. Column 2 is the same date cut to its first
        ' seven characters, the year and month.
        lstrSql = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23),left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType, "
        lstrSql &= " (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC,cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, "
        ' The amount columns are split by CreditDebitType: 1 goes to columns 18 and 20, and 0 goes
        ' to columns 19 and 21. Columns 20 and 21 are multiplied by ExchangeRate, or by 1 when the
        ' rate is not positive. Because the WHERE clause keeps only CreditDebitType 0, columns 18
        ' and 20 come out as 0.
        lstrSql &= "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),"
        lstrSql &= " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        lstrSql &= "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' Uses the same charge filter as ImPortExcel, plus DeleteFlag and HBillID conditions. The
        ' inner joins keep only bills that have both an order customer and an account row.
        lstrSql &= " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and SvcHBill.MBLCloseFlag=0 and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)<=0 and SvcAccount.InnerFeeType<>2 and SvcAccount.AccountType<>3 "
        lstrSql &= strAttSQL

        ' The select list is ordered to match the 24 header cells, so result column k is written
        ' to sheet column k.
        Dim dtDiagram As DataTable = G_objService.DB_ExecSelectSQLTable(lstrSql, False)

        Dim oStyleAG As NPOI.SS.UserModel.ICellStyle
        oStyleAG = oWork.CreateCellStyle()
        oStyleAG.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            ' Row i of the result goes to sheet row i+2. Amounts and dates are written through
            ' ToString as text, so they do not take the "0.00" number format, and a NULL becomes
            ' an empty cell.
            For i As Integer = 0 To dtDiagram.Rows.Count - 1
                oRow = oSheet.CreateRow(i + 2)
                oRow.Height = 40 * 20
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(dtDiagram.Rows(i)(0).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(dtDiagram.Rows(i)(1).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(dtDiagram.Rows(i)(2).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(dtDiagram.Rows(i)(3).ToString)
                oCell.CellStyle = oStyleF1


                oCell = Nothing
                oCell = oRow.CreateCell(4)
                ' The currency column text is converted implicitly to Integer for GetCurr, and a
                ' code outside 0–15 gives an empty cell.
                oCell.SetCellValue(GetCurr(dtDiagram.Rows(i)(4).ToString))
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(5)
                oCell.SetCellValue(dtDiagram.Rows(i)(5).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(6)
                oCell.SetCellValue(dtDiagram.Rows(i)(6).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(7)
                oCell.SetCellValue(dtDiagram.Rows(i)(7).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(8)
                oCell.SetCellValue(dtDiagram.Rows(i)(8).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(9)
                oCell.SetCellValue(dtDiagram.Rows(i)(9).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(10)
                oCell.SetCellValue(dtDiagram.Rows(i)(10).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(11)
                oCell.SetCellValue(dtDiagram.Rows(i)(11).ToString)

                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(12)
                oCell.SetCellValue(dtDiagram.Rows(i)(12).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(13)
                oCell.SetCellValue(dtDiagram.Rows(i)(13).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(14)
                oCell.SetCellValue(dtDiagram.Rows(i)(14).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(15)
                oCell.SetCellValue(dtDiagram.Rows(i)(15).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(16)
                oCell.SetCellValue(dtDiagram.Rows(i)(16).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(17)
                oCell.SetCellValue(dtDiagram.Rows(i)(17).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(18)
                oCell.SetCellValue(dtDiagram.Rows(i)(18).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(19)
                oCell.SetCellValue(dtDiagram.Rows(i)(19).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(20)
                oCell.SetCellValue(dtDiagram.Rows(i)(20).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(21)
                oCell.SetCellValue(dtDiagram.Rows(i)(21).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(22)
                oCell.SetCellValue(dtDiagram.Rows(i)(22).ToString)
                oCell.CellStyle = oStyleF1
                oCell = Nothing
                oCell = oRow.CreateCell(23)
                oCell.SetCellValue(dtDiagram.Rows(i)(23).ToString)
                oCell.CellStyle = oStyleF1

            Next


        Catch ex As Exception
            Call G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing
    End Sub

    '=================
    ' 币种
    '=================
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim StrText As String = ""
        Select Case lnum
            Case 0 : StrText = "RMB"
            Case 1 : StrText = "USD"
            Case 2 : StrText = "HKD"
            Case 3 : StrText = "EUR"
            Case 4 : StrText = "JPY"
            Case 5 : StrText = "GBP"
            Case 6 : StrText = "AUD"
            Case 7 : StrText = "SGD"
            Case 8 : StrText = "TWD"
            Case 9 : StrText = "CHF"
            Case 10 : StrText = "SEK"
            Case 11 : StrText = "DKK"
            Case 12 : StrText = "CAD"
            Case 13 : StrText = "ZAR"
            Case 14 : StrText = "NZD"
            Case 15 : StrText = "NOK"
        End Select
        Return StrText
    End Function

End Class
