' Builds an Excel 97-2003 workbook of advanced tax amounts and streams it to the browser as a
' download. Page_Load assembles a filter clause from the request and passes it to ImPortExcel.
' ImPortExcel creates one sheet per currency found under that filter. Each sheet has a title, a
' header row with one column per year-month, a row per profit center with per-month sums, and a
' closing totals row. The workbook is passed ByRef so that ImPortExcel can set it to Nothing when
' no currency matches; Page_Load treats that as the empty case and shows an alert. GetCurr turns
' numeric currency codes into three-letter labels for sheet names and cells.
Imports System.Text
Imports System.Data
Imports System.Web
Imports System.Web.HttpContext
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
''' <summary>
''' Page that renders no form content of its own. Its response is either a generated .xls attachment
''' or a short script that closes the dialog.
''' </summary>
Public Class FMSPayTaxesExl
    Inherits WelraVio.SysPageBase
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Hold the two request-derived parts of the filter: the Base64-decoded MatchSQL value and the
    ''' trimmed StrSQL value. They are kept only for the duration of Page_Load.
    ''' </summary>
    Public lSql, lTSQL As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Written first so the window closes in the empty case. In the download case the later
        ' Response.Clear discards this buffered script, so it is not sent in front of the file
        ' bytes.
        MyBase.Response.Write("<script>window.close();</script>")
        Dim strSQL As String
        Dim oWork As New HSSFWorkbook
        ' MatchSQL arrives Base64-encoded and is URL-decoded afterwards. StrSQL is appended as-is
        ' after trimming. The concatenation becomes the extra WHERE text that every query in
        ' ImPortExcel appends after its "where 1=1".
        lSql = G_objService.SB_Base64Decode(MyBase.Request.Item("MatchSQL"))

        lTSQL = G_objService.SB_MyTrim(MyBase.Request.Item("StrSQL"))
        strSQL = System.Web.HttpUtility.UrlDecode(lSql) & lTSQL

        ' The workbook is passed ByRef. If no currency rows match, ImPortExcel replaces it with
        ' Nothing, and that is the only signal checked below.
        ImPortExcel(strSQL, oWork)
        Dim strFileName As String = "垫付税金.xls"
        If oWork Is Nothing Then
            ' Empty-result path: alerts that no advanced-tax data matched the conditions and
            ' closes the parent dialog. No file is sent.
            MyBase.Response.Write("<script>alert('条件内没有相关的垫付税金数据，请检查!');parent.G_DialogClose();</script>")
        Else
            Try
                ' Clearing before the binary write removes the earlier script text, so the stream
                ' contains only workbook bytes.
                MyBase.Response.Clear()
                MyBase.Response.ContentType = "application/x-excel"
                MyBase.Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")

                ' The Chinese file name is URL-encoded as UTF-8 so it survives the HTTP header.
                ' With the attachment disposition, the browser saves the file instead of
                ' displaying it.
                MyBase.Response.AddHeader("Content-Disposition", String.Concat("attachment;filename=", HttpUtility.UrlEncode(strFileName, System.Text.Encoding.UTF8)))
                oWork.Write(MyBase.Response.OutputStream)
                MyBase.Response.Flush()
                ' SuppressContent stops any further output for this request from reaching the
                ' client. Without it, page markup rendered afterwards would be appended to the
                ' downloaded file.
                MyBase.Response.SuppressContent = True
            Catch ex As Exception
                ' Failures while streaming are only logged under the key "ex" and are not
                ' rethrown. The user then receives whatever part of the response was already
                ' flushed.
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try
            oWork = Nothing
            MyBase.Response.Write("<script>parent.G_DialogClose();</script>")
        End If
    End Sub

    ''' <summary>
    ''' Fills oWork with one sheet per currency code. For each code it runs a month query (dt1), a
    ''' per-profit-center query (dt3) and a totals query (dt4). All three share the same inner
    ''' aggregate and the caller's filter, so their rows line up. Column layout per sheet is: 0 =
    ''' profit center, 1 = currency, 2..n+1 = one column per year-month (n = dt1 row count), n+2 =
    ''' total. If the currency query returns no rows, oWork is set to Nothing.
    ''' </summary>
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim strsql As String
        '取币种
        strsql = " select distinct a.CurrencyType "
        ' Inner query "a" groups accounts by bill, currency, fee type and cost center. It computes
        ' cut as the sum of positive remaining amounts (TotalFeeAmount minus overFee) for
        ' CreditDebitType 1, and cut1 the same for CreditDebitType 0.
        strsql = strsql & "  from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,"
        strsql = strsql & "SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)cut "
        strsql = strsql & " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)cut1"
        strsql = strsql & " from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID"
        strsql = strsql & " where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4  "
        ' The HAVING keeps a group only when its type-0 remainder is not positive and its type-1
        ' remainder is positive. For example, a group with 100 left on type 1 and 0 on type 0 is
        ' kept, but one with 100 on each side is dropped.
        strsql = strsql & "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)>0)a "
        ' "where 1=1" lets strAttSQL be appended directly when it begins with "and". The same
        ' suffix is appended to every query in this method, so each sheet's months, rows and
        ' totals come from one filter.
        strsql = strsql & "on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
        strsql = strsql & strAttSQL

        Dim ii As Integer
        Dim dtBZ As DataTable = G_objService.DB_ExecSelectSQLTable(strsql, False)
        ' The row count decides the empty case. Zero rows falls through to the Else branch, which
        ' hands Nothing back to Page_Load.
        If dtBZ.Rows.Count > 0 Then
            For ii = 0 To dtBZ.Rows.Count - 1
                '创建一个予表，页名为第i张币种名
                Dim oSheet As ISheet = oWork.CreateSheet(GetCurr(G_objService.SB_MyVal(dtBZ.Rows(ii).Item(0).ToString())))
                '创建一行头
                Dim oRow As IRow = oSheet.CreateRow(0)
                ' Row heights are in twentieths of a point, so 960 gives a 48-point title row.
                oRow.Height = 960
                '第一行
                Dim style9 As ICellStyle = oWork.CreateCellStyle()
                style9.Alignment = HorizontalAlignment.Center
                style9.VerticalAlignment = VerticalAlignment.Center
                style9.WrapText = True
                Dim font22 As IFont = oWork.CreateFont()
                font22.Boldweight = 32767
                ' NPOI font heights are also in twentieths of a point, so 270 is a 13.5-point
                ' title font.
                font22.FontHeight = 270
                font22.FontName = "Arial Black"
                style9.SetFont(font22)
                Dim strsql1 As String
                strsql1 = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
                strsql1 = strsql1 & "  from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,"
                strsql1 = strsql1 & "SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)cut "
                strsql1 = strsql1 & " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.overFee) else 0 end)cut1"
                strsql1 = strsql1 & " from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID"
                ' Same aggregate as the currency query, but limited to the current currency code.
                ' It returns the distinct year/month pairs of the bill making dates. Each returned
                ' pair becomes one month column, so n equals dt1.Rows.Count.
                strsql1 = strsql1 & " where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & dtBZ.Rows(ii).Item(0).ToString() & "'"
                strsql1 = strsql1 & "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a "
                strsql1 = strsql1 & "on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                strsql1 = strsql1 & strAttSQL

                Dim dt1 As DataTable = G_objService.DB_ExecSelectSQLTable(strsql1, False)
                If dt1.Rows.Count > 0 Then
                    Dim iii As Integer
                    ' Sets widths for columns 0 through n+2 inclusive, which covers the profit
                    ' center, currency, every month and the total column. Widths are in 1/256 of a
                    ' character, so 4500 is roughly 17.6 characters. When dt1 is empty no widths
                    ' are set.
                    For iii = 0 To dt1.Rows.Count + 2
                        oSheet.SetColumnWidth(iii, 4500)
                    Next
                End If
                Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and SvcHBill.MakingDate>'1900-01-01' and svcaccount.CurrencyType='" & dtBZ.Rows(ii).Item(0).ToString() & "'" & strAttSQL, False)

                ' The title spans columns 0 to n+2, matching the last data column. For example,
                ' with three months the merge covers columns 0–5 and the total sits in column 5.
                oSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, dt1.Rows.Count + 2))
                Dim oCell As ICell = oRow.CreateCell(0)
                oCell.SetCellValue("垫付税金")
                oCell.CellStyle = style9
                '第二行
                oSheet.CreateFreezePane(2, 2, 2, 2)
                Dim style3 As ICellStyle = oWork.CreateCellStyle()
                Dim fontst3 As IFont = oWork.CreateFont()
                style3.Alignment = HorizontalAlignment.Center
                style3.VerticalAlignment = VerticalAlignment.Center
                style3.WrapText = True
                style3.BorderBottom = BorderStyle.Medium
                style3.BorderLeft = BorderStyle.Medium
                style3.BorderTop = BorderStyle.Medium
                style3.BorderRight = BorderStyle.Medium
                fontst3.Boldweight = 32767
                fontst3.FontHeight = 200
                fontst3.FontName = "Arial"
                style3.SetFont(fontst3)
                oRow = Nothing
                oRow = oSheet.CreateRow(1)
                ' Header row height of 1200 twentieths equals 60 points, leaving room for the
                ' wrapped header text.
                oRow.Height = 1200
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue("利润中心")
                oCell.CellStyle = style3
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue("币种")
                oCell.CellStyle = style3
                Dim strsql2 As String = ""
                If dt1.Rows.Count > 0 Then
                    For iii As Integer = 0 To dt1.Rows.Count - 1
                        Dim strsql3 As String = ""
                        ' Builds the header label as year followed by a two-digit month. Month 3
                        ' yields the year digits followed by "03", and month 11 yields the year
                        ' digits followed by "11".
                        If G_objService.SB_MyVal(dt1.Rows(iii).Item(1)) < 10 Then
                            strsql3 = G_objService.SB_MyVal(dt1.Rows(iii).Item(0).ToString()) & "0" & G_objService.SB_MyVal(dt1.Rows(iii).Item(1).ToString())
                        Else
                            strsql3 = G_objService.SB_MyVal(dt1.Rows(iii).Item(0).ToString()) & "" & G_objService.SB_MyVal(dt1.Rows(iii).Item(1).ToString())
                        End If
                        ' Adds one conditional SUM of cut per dt1 row, in the same order as the
                        ' header cells. Result column iii+2 therefore lines up with header cell
                        ' iii+2. Each piece ends with a comma, which the following "SUM(cut)"
                        ' completes.
                        strsql2 = strsql2 & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(dt1.Rows(iii).Item(0).ToString()) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(dt1.Rows(iii).Item(1).ToString()) & " then cut else 0 end),"
                        oCell = Nothing
                        oCell = oRow.CreateCell(iii + 2)
                        oCell.SetCellValue(strsql3)
                        oCell.CellStyle = style3
                    Next
                End If
                oCell = Nothing
                ' The total column is always at index n+2. When dt1 is empty it falls at column 2,
                ' directly after the currency column.
                oCell = oRow.CreateCell(dt1.Rows.Count + 2)
                oCell.SetCellValue("合计")
                oCell.CellStyle = style3

                ' Per-profit-center query. Its select list is name, currency code, the n month
                ' sums, then SUM(cut) as the row total. This puts the total at result column n+2,
                ' the same index used for the sheet cell. Rows are grouped by profit center name
                ' and currency.
                Dim strsql6 As String = "select MTProfitCenter.ProfitCenterNameC,a.CurrencyType, " & strsql2
                strsql6 = strsql6 & "SUM(cut) from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,"
                strsql6 = strsql6 & "SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
                strsql6 = strsql6 & " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1"
                strsql6 = strsql6 & " from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID"
                strsql6 = strsql6 & " where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & dtBZ.Rows(ii).Item(0).ToString() & "'"
                strsql6 = strsql6 & "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a "
                strsql6 = strsql6 & "on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                strsql6 = strsql6 & strAttSQL & "  group by ProfitCenterNameC,a.CurrencyType"

                Dim style4 As ICellStyle = oWork.CreateCellStyle()
                Dim fontst4 As IFont = oWork.CreateFont()
                '第一行
                style4.Alignment = HorizontalAlignment.Center
                style4.VerticalAlignment = VerticalAlignment.Center
                style4.WrapText = True
                fontst4.Boldweight = 32767
                fontst4.FontHeight = 200
                fontst4.FontName = "Arial"
                style4.SetFont(fontst4)
                Dim style5 As ICellStyle = oWork.CreateCellStyle()
                style5.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
                Try
                    ' Any failure from here on is logged under "SvcImportExcel" and rethrown. It
                    ' then propagates out of Page_Load, which does not wrap this call.
                    Dim dt3 As DataTable = G_objService.DB_ExecSelectSQLTable(strsql6, False)
                    Dim iPage As Integer = 0
                    Dim strsql4 As String
                    ' Totals query. It uses the same select list with an empty first column and is
                    ' grouped only by currency. Because the currency is already fixed in the inner
                    ' filter, the totals row is read from Rows(0).
                    strsql4 = "select '',a.CurrencyType, " & strsql2
                    strsql4 = strsql4 & "SUM(cut) from SvcHBill right join (select SvcHBill.HBillID ,SvcAccount.Costcenter,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,"
                    strsql4 = strsql4 & "SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut "
                    strsql4 = strsql4 & " ,SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)cut1"
                    strsql4 = strsql4 & " from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID left join SysAccOverLog on SysAccOverLog.AccountID=SvcAccount.AccountID"
                    strsql4 = strsql4 & " where   SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4   and svcaccount.CurrencyType='" & dtBZ.Rows(ii).Item(0).ToString() & "'"
                    strsql4 = strsql4 & "group by  SvcHBill.HBillID ,SvcAccount.CurrencyType, svcaccount.FeeTypeNo,SvcAccount.Costcenter having SUM(case when SvcAccount.CreditDebitType=0 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)<=0 and SUM(case when SvcAccount.CreditDebitType=1 and (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee)>0 then (SvcAccount.TotalFeeAmount-SysAccOverLog.OverFee) else 0 end)>0)a "
                    strsql4 = strsql4 & "on a.HBillID =SvcHBill.HBillID left join MTProfitCenter on a.Costcenter =MTProfitCenter.ProfitCenterNo and a.Costcenter is not null where 1=1 "
                    strsql4 = strsql4 & strAttSQL & "  group by a.CurrencyType"
                    Dim dt4 As DataTable = G_objService.DB_ExecSelectSQLTable(strsql4, False)
                    Dim josn As Integer = 0
                    For iPage = 0 To dt3.Rows.Count - 1
                        ' Data rows start at index 2, below the title and header rows. Row iPage
                        ' of dt3 therefore lands on sheet row iPage+2.
                        oRow = oSheet.CreateRow(iPage + 2)
                        oRow.Height = 800
                        '利润中心
                        oCell = Nothing
                        oCell = oRow.CreateCell(0)
                        oCell.SetCellValue(dt3.Rows(iPage).Item(0).ToString())
                        oCell.CellStyle = style4
                        '币种
                        oCell = Nothing
                        oCell = oRow.CreateCell(1)
                        ' The currency column shows the GetCurr label, not the raw code. Codes
                        ' outside 0–15 produce an empty cell.
                        oCell.SetCellValue(GetCurr(G_objService.SB_MyVal(dt3.Rows(iPage).Item(1).ToString())))
                        oCell.CellStyle = style4
                        If dt1.Rows.Count > 0 Then
                            For josn = 0 To dt1.Rows.Count - 1
                                oCell = Nothing
                                oCell = oRow.CreateCell(josn + 2)
                                ' Month amounts are written as values from SB_MyVal. They are read
                                ' from result columns 2..n+1, which match the header order built
                                ' in the strsql2 loop.
                                oCell.SetCellValue(G_objService.SB_MyVal(dt3.Rows(iPage).Item(josn + 2).ToString()))
                            Next
                        End If
                        oCell = Nothing
                        oCell = oRow.CreateCell(dt1.Rows.Count + 2)
                        oCell.SetCellValue(G_objService.SB_MyVal(dt3.Rows(iPage).Item(dt1.Rows.Count + 2).ToString()))
                        ' The totals row is written once, while processing the last dt3 row. It is
                        ' placed directly below that row at index dt3.Rows.Count+2. If dt3 has no
                        ' rows, no totals row is written.
                        If iPage = dt3.Rows.Count - 1 Then
                            oRow = oSheet.CreateRow(iPage + 3)
                            oRow.Height = 800
                            '合计
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = style4
                            If dt1.Rows.Count > 0 Then
                                For josn = 0 To dt1.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(josn + 2)
                                    ' Each month total comes from dt4 at the same column index
                                    ' used for the profit-center rows. Totals and details
                                    ' therefore stay aligned column by column.
                                    oCell.SetCellValue(G_objService.SB_MyVal(dt4.Rows(0).Item(josn + 2).ToString()))
                                Next
                            End If
                            oCell = Nothing
                            oCell = oRow.CreateCell(dt1.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(dt4.Rows(0).Item(dt1.Rows.Count + 2).ToString()))
                        End If
                    Next
                Catch ex As Exception
                    G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
                    Throw ex
                End Try
                oSheet = Nothing
            Next
        Else
            ' Because oWork is ByRef, this assignment reaches the caller's variable and triggers
            ' the "no data" alert there.
            oWork = Nothing
        End If
    End Sub
    '已退佣金明细表
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim oSheet As ISheet
        oSheet = oWork.CreateSheet("费用详情表")
        Dim oRow As IRow
        oRow = oSheet.CreateRow(0)
        Dim oCell As ICell
        Dim style As ICellStyle = oWork.CreateCellStyle()
        Dim fontst As IFont = oWork.CreateFont()
        style.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        style.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        style.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        style.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        style.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        ' The title merges only columns 0–6, while the sheet has 24 data columns (0–23). The
        ' widths set below cover all 24 columns.
        oSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("费用数据明细表")
        oCell.CellStyle = style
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
        oSheet.SetColumnWidth(13, 4500)
        oSheet.SetColumnWidth(14, 4500)
        oSheet.SetColumnWidth(15, 4500)
        oSheet.SetColumnWidth(16, 4500)
        oSheet.SetColumnWidth(17, 4500)
        oSheet.SetColumnWidth(18, 4500)
        oSheet.SetColumnWidth(19, 4500)
        oSheet.SetColumnWidth(20, 4500)
        oSheet.SetColumnWidth(21, 4500)
        oSheet.SetColumnWidth(22, 4500)
        oSheet.SetColumnWidth(23, 4500)
        Dim style3 As ICellStyle = oWork.CreateCellStyle()
        Dim fontst3 As IFont = oWork.CreateFont()
        style3.Alignment = HorizontalAlignment.Center
        style3.VerticalAlignment = VerticalAlignment.Center
        style3.WrapText = True
        style3.BorderBottom = BorderStyle.Medium
        style3.BorderLeft = BorderStyle.Medium
        style3.BorderTop = BorderStyle.Medium
        style3.BorderRight = BorderStyle.Medium
        fontst3.Boldweight = 32767
        fontst3.FontHeight = 200
        fontst3.FontName = "Arial"
        style3.SetFont(fontst3)
        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        oRow.Height = 1200
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("工作号")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("业务时间")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("月份")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("结算单位")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("币种")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(5)
        oCell.SetCellValue("已核销金额")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(6)
        oCell.SetCellValue("未核销金额")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(7)
        oCell.SetCellValue("接单分公司")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(8)
        oCell.SetCellValue("操作分公司")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(9)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(10)
        oCell.SetCellValue("业务部门")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(11)
        oCell.SetCellValue("操作部门")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(12)
        oCell.SetCellValue("税务发票号")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(13)
        oCell.SetCellValue("对账日期")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(14)
        oCell.SetCellValue("开票日期")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(15)
        oCell.SetCellValue("核销日期")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(16)
        oCell.SetCellValue("核销单编号")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(17)
        oCell.SetCellValue("费用名称")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(18)
        oCell.SetCellValue("应收")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(19)
        oCell.SetCellValue("应付")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(20)
        oCell.SetCellValue("本位币应收")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(21)
        oCell.SetCellValue("本位币应付")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(22)
        oCell.SetCellValue("锁定日期")
        oCell.CellStyle = style3
        oCell = Nothing
        oCell = oRow.CreateCell(23)
        oCell.SetCellValue("备注")
        oCell.CellStyle = style3
        Dim style4 As ICellStyle = oWork.CreateCellStyle()
        Dim fontst4 As IFont = oWork.CreateFont()
        '第一行
        style4.Alignment = HorizontalAlignment.Center
        style4.VerticalAlignment = VerticalAlignment.Center
        style4.WrapText = True
        fontst4.Boldweight = 32767
        fontst4.FontHeight = 200
        fontst4.FontName = "Arial"
        style4.SetFont(fontst4)
        ' The business date is chosen per bill. ImExType 0 uses ETDDate, otherwise airseatype 3
        ' uses MakingDate, otherwise ETADate. SQL Server style 23 formats it as yyyy-mm-dd, and
        ' the first seven characters of style 21 give yyyy-mm for the month column. Written-off
        ' and outstanding amounts are OverFeeAmount and TotalFeeAmount minus OverFeeAmount.
        Dim strSQL As String = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23),left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType,  (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC,cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, "
        ' CreditDebitType 1 fills the receivable column and 0 the payable column; the other side
        ' is 0. The base-currency columns multiply by ExchangeRate only when it is positive, so a
        ' zero or negative rate gives 0. For example, 100 at rate 6.5 yields 650.
        strSQL = strSQL & "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),"
        strSQL = strSQL & " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        strSQL = strSQL & "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' Deleted bills and HBillID values of 0 or less are excluded before the caller's filter is
        ' appended.
        strSQL = strSQL & " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and SvcAccount.ConfirmFlag=1 and SvcAccount.AccountType=4  "
        Dim strSQL2 As String
        strSQL2 = strAttSQL
        strSQL = strSQL & strSQL2
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim style5 As ICellStyle = oWork.CreateCellStyle()
        style5.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            ' Result column i maps to sheet column i for all 24 columns. Any change to the select
            ' list order must be matched here and in the header row.
            For iPage As Integer = 0 To dt.Rows.Count - 1
                oRow = oSheet.CreateRow(iPage + 2)
                oRow.Height = 800
                '工作号
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(dt.Rows(iPage).Item(0).ToString())
                oCell.CellStyle = style4
                '业务时间
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(dt.Rows(iPage).Item(1).ToString())
                oCell.CellStyle = style4
                '月份
                oCell = Nothing
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(dt.Rows(iPage).Item(2).ToString())
                oCell.CellStyle = style4
                '结算单位
                oCell = Nothing
                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(dt.Rows(iPage).Item(3).ToString())
                oCell.CellStyle = style4
                '币种
                oCell = Nothing
                oCell = oRow.CreateCell(4)
                ' The code string is implicitly converted to Integer for GetCurr. A non-numeric or
                ' empty value raises an exception, which the Catch below logs and rethrows.
                oCell.SetCellValue(GetCurr(dt.Rows(iPage).Item(4).ToString()))
                oCell.CellStyle = style4
                '"已核销金额"
                oCell = Nothing
                oCell = oRow.CreateCell(5)
                oCell.SetCellValue(dt.Rows(iPage).Item(5).ToString())
                oCell.CellStyle = style4
                '"未核销金额"
                oCell = Nothing
                oCell = oRow.CreateCell(6)
                oCell.SetCellValue(dt.Rows(iPage).Item(6).ToString())
                oCell.CellStyle = style4
                '接单分公司
                oCell = Nothing
                oCell = oRow.CreateCell(7)
                oCell.SetCellValue(dt.Rows(iPage).Item(7).ToString())
                oCell.CellStyle = style4
                '操作分公司
                oCell = Nothing
                oCell = oRow.CreateCell(8)
                oCell.SetCellValue(dt.Rows(iPage).Item(8).ToString())
                oCell.CellStyle = style4
                '利润中心
                oCell = Nothing
                oCell = oRow.CreateCell(9)
                oCell.SetCellValue(dt.Rows(iPage).Item(9).ToString())
                oCell.CellStyle = style4
                '业务部门
                oCell = Nothing
                oCell = oRow.CreateCell(10)
                oCell.SetCellValue(dt.Rows(iPage).Item(10).ToString())
                oCell.CellStyle = style4
                '操作部门
                oCell = Nothing
                oCell = oRow.CreateCell(11)
                oCell.SetCellValue(dt.Rows(iPage).Item(11).ToString())
                oCell.CellStyle = style4
                '税务发票号
                oCell = Nothing
                oCell = oRow.CreateCell(12)
                oCell.SetCellValue(dt.Rows(iPage).Item(12).ToString())
                oCell.CellStyle = style4
                '对账日期
                oCell = Nothing
                oCell = oRow.CreateCell(13)
                oCell.SetCellValue(dt.Rows(iPage).Item(13).ToString())
                oCell.CellStyle = style4
                '开票日期
                oCell = Nothing
                oCell = oRow.CreateCell(14)
                oCell.SetCellValue(dt.Rows(iPage).Item(14).ToString())
                oCell.CellStyle = style4
                '核销日期
                oCell = Nothing
                oCell = oRow.CreateCell(15)
                oCell.SetCellValue(dt.Rows(iPage).Item(15).ToString())
                oCell.CellStyle = style4
                '核销单编号
                oCell = Nothing
                oCell = oRow.CreateCell(16)
                oCell.SetCellValue(dt.Rows(iPage).Item(16).ToString())
                oCell.CellStyle = style4
                '费用名称
                oCell = Nothing
                oCell = oRow.CreateCell(17)
                oCell.SetCellValue(dt.Rows(iPage).Item(17).ToString())
                oCell.CellStyle = style4
                '应收
                oCell = Nothing
                oCell = oRow.CreateCell(18)
                oCell.SetCellValue(dt.Rows(iPage).Item(18).ToString())
                oCell.CellStyle = style4
                '应付
                oCell = Nothing
                oCell = oRow.CreateCell(19)
                oCell.SetCellValue(dt.Rows(iPage).Item(19).ToString())
                oCell.CellStyle = style4
                '本位币应收
                oCell = Nothing
                oCell = oRow.CreateCell(20)
                oCell.SetCellValue(dt.Rows(iPage).Item(20).ToString())
                oCell.CellStyle = style4
                '本位币应付
                oCell = Nothing
                oCell = oRow.CreateCell(21)
                oCell.SetCellValue(dt.Rows(iPage).Item(21).ToString())
                oCell.CellStyle = style4
                '锁定日期
                oCell = Nothing
                oCell = oRow.CreateCell(22)
                oCell.SetCellValue(dt.Rows(iPage).Item(22).ToString())
                oCell.CellStyle = style4
                '备注
                oCell = Nothing
                oCell = oRow.CreateCell(23)
                oCell.SetCellValue(dt.Rows(iPage).Item(23).ToString())
                oCell.CellStyle = style4
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing

    End Sub

    ''' <summary>
    ''' Maps the numeric currency codes 0–15 to three-letter labels, for example 1 gives "USD". Any
    ''' other code returns an empty string, since no Case matches and the initial value is kept.
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim strrr As String = ""
        Select Case lnum
            Case 0
                strrr = "RMB"
            Case 1
                strrr = "USD"
            Case 2
                strrr = "HKD"
            Case 3
                strrr = "EUR"
            Case 4
                strrr = "JPY"
            Case 5
                strrr = "GBP"
            Case 6
                strrr = "AUD"
            Case 7
                strrr = "SGD"
            Case 8
                strrr = "TWD"
            Case 9
                strrr = "CHF"
            Case 10
                strrr = "SEK"
            Case 11
                strrr = "DKK"
            Case 12
                strrr = "CAD"
            Case 13
                strrr = "ZAR"
            Case 14
                strrr = "NZD"
            Case 15
                strrr = "NOK"
        End Select
        Return strrr
    End Function

End Class
