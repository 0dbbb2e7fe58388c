' Builds a three-sheet .xls workbook with NPOI from SQL Server data and streams it to the browser
' as a download. Page_Load rebuilds an extra SQL filter fragment from two request values and
' passes it to every builder, which appends it to each query it runs. ImPortExcel and
' ImPortExcelAP each build a matrix of agent and currency rows against month columns, with a
' subtotal row after each currency block. The first covers accounts with CreditDebitType=1 and the
' second CreditDebitType=0. ImPortACCExl then adds a per-account detail sheet, and GetCurr turns
' currency codes into text for both kinds of sheet.
Imports System.Web
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.XSSF.UserModel
Imports System.Text
Imports NPOI.SS.Util
Imports NPOI.SS

''' <summary>
''' Web page that only produces the spreadsheet download; it renders no page content of its own.
''' </summary>
Public Class ReceivablesExl
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' Base64-decoded MatchSQL request value, kept before URL decoding; Page_Load puts it at the
    ''' front of the combined filter.
    ''' </summary>
    Public lSql As String
    ''' <summary>
    ''' Trimmed StrSQL request value, appended after lSql to form the shared filter.
    ''' </summary>
    Public lTSQL As String

    ''' <summary>
    ''' Builds all three sheets into one workbook in a fixed order, then replaces the response with
    ''' the binary file.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>")
        Dim wb As New HSSFWorkbook
        Dim strSQL As String

        ' MatchSQL arrives Base64-encoded and, once decoded, still URL-encoded, so the two decodes
        ' must run in this order.
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))

        ' The result is appended directly after WHERE conditions in every query. It must therefore
        ' be empty or a fragment that continues a condition list, for example one starting with "
        ' and ".
        strSQL = HttpUtility.UrlDecode(lSql) & lTSQL

        ' Sheet tabs appear in call order: the CreditDebitType=1 summary, then the
        ' CreditDebitType=0 summary, then the detail sheet. A builder's rethrown exception stops
        ' the method before anything is written.
        Call ImPortExcel(strSQL, wb)
        Call ImPortExcelAP(strSQL, wb)
        Call ImPortACCExl(strSQL, wb)
        Dim fileName As String = "海外代理应收应付未销.xls"
        If wb Is Nothing Then
            Exit Sub
        End If
        Try
            ' Clearing the buffer first keeps earlier output from being mixed into the binary
            ' stream.
            Me.Response.Clear()
            Me.Response.ContentType = "application/x-excel"
            Me.Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            ' The file name is URL-encoded as UTF-8 so the Chinese characters survive in the
            ' header.
            Me.Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(fileName, Encoding.UTF8))
            ' HSSFWorkbook writes the legacy binary .xls format straight into the response stream.
            wb.Write(Me.Response.OutputStream)
        Catch ex As Exception
            ' Write failures are only logged, not rethrown, so the request still ends normally.
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try
        wb = Nothing
        ' Ends the response so nothing after the workbook bytes is sent.
        Response.End()
    End Sub

    ''' <summary>
    ''' Summary sheet for confirmed accounts with CreditDebitType=1. It finds the year/month pairs
    ''' that have open amounts, turns each into a column, queries per-agent and per-currency sums
    ''' for those months, and interleaves per-currency subtotal rows.
    ''' </summary>
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)

        Dim lTable As DataTable
        Dim tTable As DataTable


        ' Row 0 holds the sheet title, merged later across every data column.
        Dim oSheet1 As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("海外代理应收未销")
        Dim oRow As NPOI.SS.UserModel.IRow = oSheet1.CreateRow(0)
        ' Row heights are in twips (1/20 point): 960 is 48 pt.
        oRow.Height = 960
        Dim oCellStyle0 As ICellStyle = oWork.CreateCellStyle()
        oCellStyle0.Alignment = HorizontalAlignment.CENTER
        oCellStyle0.VerticalAlignment = VerticalAlignment.CENTER
        oCellStyle0.WrapText = True
        Dim font0 As NPOI.SS.UserModel.IFont = oWork.CreateFont
        font0.Boldweight = Short.MaxValue
        ' Font height is also in 1/20 point, so 270 gives a 13.5 pt title.
        font0.FontHeight = CShort(270)
        font0.FontName = "Arial Black"
        oCellStyle0.SetFont(font0)


        Dim _strSQL As String
        ' Lists the distinct year/month pairs of MakingDate that become the month columns; the
        ' query has no ORDER BY.
        _strSQL = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
        ' Derived table b holds each account's TotalFeeAmount minus all its SysAccOverLog.overFee,
        ' floored at 0, as "cut".
        _strSQL += "  from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID" & _
                   " left join (select SvcAccount.accountid,(case when (SvcAccount.TotalFeeAmount-SUM(isNull(SysAccOverLog.overFee,0)))>0 then  (SvcAccount.TotalFeeAmount-SUM(isNull(SysAccOverLog.overFee,0))) else 0 end) cut from svchbill" & _
                   " left join SvcAccount on  SvcHBill.HBillID =SvcAccount.HBillID" & _
                   " left join SysAccOverLog on SysAccOverLog.AccountID =SvcAccount.AccountID "

        ' Only bills whose customer maps to an MTObject with a RemberCode, with bit 13 of
        ' ObjTypeIdx set, and with cut > 0 supply months. With n pairs found, the sheet has n
        ' month columns.
        _strSQL += " where SvcAccount.ConfirmFlag=1 and SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 " & _
                    " group by SvcAccount.accountid,SvcAccount.TotalFeeAmount,SvcAccount.ExchangeRate)b" & _
                    " on b.AccountID=SvcAccount.AccountID" & _
                    " left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo" & _
                    " where SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and b.cut >0 and MTObject.RemberCode is not null and (MTObject.ObjTypeIdx  & Power(2,13))!=0" & _
                    "  and SvcHBill.MakingDate>'1900-01-01'" & strAttSQL
        tTable = G_objService.DB_ExecSelectSQLTable(_strSQL, False)
        If tTable.Rows.Count > 0 Then
            ' Column widths are in 1/256 of a character, so 4500 is about 17.5 characters. The
            ' loop covers columns 0 through n+2.
            For j As Integer = 0 To tTable.Rows.Count + 2
                oSheet1.SetColumnWidth(j, 4500)
            Next
        End If

        lTable = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from SvcHBill " & _
                                                    " where  SvcHBill.MakingDate>'1900-01-01' " & strAttSQL, False)

        ' Title spans columns 0 to n+2: the agent column, the currency column, n months and the
        ' total. With n = 0 it spans columns 0–2.
        oSheet1.AddMergedRegion(New CellRangeAddress(0, 0, 0, tTable.Rows.Count + 2))
        Dim oCell As NPOI.SS.UserModel.ICell = oRow.CreateCell(0)
        oCell.SetCellValue("海外代理应收未销")
        oCell.CellStyle = oCellStyle0


        ' Freezes the first two columns (agent, currency) and the first two rows (title, header)
        ' so they stay visible while scrolling.
        oSheet1.CreateFreezePane(2, 2, 2, 2)


        Dim oCellStyle As ICellStyle = oWork.CreateCellStyle()
        Dim font As NPOI.SS.UserModel.IFont = oWork.CreateFont


        oCellStyle.Alignment = HorizontalAlignment.CENTER
        oCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oCellStyle.WrapText = True
        oCellStyle.BorderBottom = BorderStyle.MEDIUM
        oCellStyle.BorderLeft = BorderStyle.MEDIUM
        oCellStyle.BorderTop = BorderStyle.MEDIUM
        oCellStyle.BorderRight = BorderStyle.MEDIUM

        font.Boldweight = Short.MaxValue
        font.FontHeight = CShort(200)
        font.FontName = "Arial"

        oCellStyle.SetFont(font)


        ' Row 1 is the header: agent, currency, one column per month, then the total.
        oRow = oSheet1.CreateRow(1)
        oRow.Height = 1200
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("代理简称")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oCellStyle


        ' num3 gathers one SUM(CASE …) expression per month, in the same loop order as the header
        ' cells. Header column i+2 and query column i+2 therefore always refer to the same month.
        Dim num3 As String = ""
        If tTable.Rows.Count > 0 Then
            For i As Integer = 0 To tTable.Rows.Count - 1
                Dim num5 As String = ""

                ' Month numbers below 10 get a "0" inserted, so year Y with month 5 is labeled Y
                ' followed by "05", and month 11 is labeled Y followed by "11".
                If G_objService.SB_MyVal(tTable.Rows(i).Item(1)) < 10 Then
                    num5 = G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & "0" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString)
                Else
                    num5 = G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & "" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString)

                End If

                ' Each expression ends with a comma, which the SUM(TotalFeeAmount) in the next
                ' select fills in. An empty month list still gives valid SQL.
                num3 = num3 & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString) & " then SvcAccount.TotalFeeAmount else 0 end),"
                oCell = oRow.CreateCell(i + 2)

                oCell.SetCellValue(num5)
                oCell.CellStyle = oCellStyle
            Next
        End If

        ' Total column sits at n+2, right after the last month column.
        oCell = oRow.CreateCell(tTable.Rows.Count + 2)
        oCell.SetCellValue("合计")
        oCell.CellStyle = oCellStyle

        Dim lstrSql As String = ""
        ' SumTable row layout: RemberCode, CurrencyType, n month sums, then the overall sum at
        ' index n+2. The cell writes below rely on this.
        lstrSql = "select MTObject.RemberCode,SvcAccount.CurrencyType," & num3

        lstrSql += "SUM(SvcAccount.TotalFeeAmount) from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID "
        ' This filter uses TotalFeeAmount − OverFeeAmount > 0 instead of the SysAccOverLog-based
        ' cut used for finding months.
        lstrSql += "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) >0  and MTObject.RemberCode is not null   and (MTObject.ObjTypeIdx  & Power(2,13))!=0 " & strAttSQL
        ' Sorting by currency groups each currency's agents together, which the subtotal logic
        ' needs. The order of agents within a currency is not fixed.
        lstrSql += " group by MTObject.RemberCode,svcAccount.CurrencyType  order by SvcAccount.CurrencyType"


        Dim oXSSheet_cellstyle1 As ICellStyle = oWork.CreateCellStyle()
        Dim font1 As NPOI.SS.UserModel.IFont = oWork.CreateFont
        oXSSheet_cellstyle1.Alignment = HorizontalAlignment.CENTER
        oXSSheet_cellstyle1.VerticalAlignment = VerticalAlignment.CENTER
        oXSSheet_cellstyle1.WrapText = True
        font1.Boldweight = Short.MaxValue
        font1.FontHeight = CShort(200)
        font1.FontName = "Arial"
        oXSSheet_cellstyle1.SetFont(font1)

        Dim oXSSheet_cellstyle2 As ICellStyle = oWork.CreateCellStyle() '设置金额格式是两位小数点
        ' The built-in "0.00" format shows numeric cells with two decimals.
        oXSSheet_cellstyle2.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            Dim SumTable As DataTable = G_objService.DB_ExecSelectSQLTable(lstrSql, False)
            Dim num4 As Integer = 0
            Dim SumSql As String = ""
            ' The empty-string first column gives SumTable2 the same column positions as SumTable,
            ' so the same indexes (i+2, n+2) read the per-currency subtotals.
            SumSql = "select '',SvcAccount.CurrencyType," & num3
            SumSql += "SUM(SvcAccount.TotalFeeAmount) from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID "
            SumSql += "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where SvcAccount.CreditDebitType=1 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) >0  and MTObject.RemberCode is not null and (MTObject.ObjTypeIdx  & Power(2,13))!=0  " & strAttSQL
            ' One row per currency in ascending currency order. Row k therefore holds the totals
            ' for the k-th currency block in SumTable, as long as both queries share the same
            ' filter.
            SumSql += " group by svcAccount.CurrencyType  order by SvcAccount.CurrencyType"
            Dim SumTable2 As DataTable = G_objService.DB_ExecSelectSQLTable(SumSql, False)


            ' Counts subtotal rows written so far. It both shifts later sheet rows down and
            ' selects the next SumTable2 row.
            Dim suojignhji As Integer = 0

            ' Data row num goes to sheet row num+2+subtotals-so-far. A subtotal is inserted before
            ' a row whose currency differs from the previous one, and after the last row.
            For num = 0 To SumTable.Rows.Count - 1
                ' The first row of a multi-row result has no predecessor to compare. A single-row
                ' result still needs its closing subtotal.
                If num > 0 OrElse SumTable.Rows.Count = 1 Then
                    ' Last row: close any previous currency block if the currency changes here,
                    ' then write the final subtotal.
                    If num = SumTable.Rows.Count - 1 Then
                        If num > 0 AndAlso SumTable.Rows(num)("CurrencyType").ToString <> SumTable.Rows(num - 1)("CurrencyType").ToString Then

                            ' Example: rows A(cur1), B(cur1), C(cur2). At num=2 the cur1 subtotal
                            ' lands on sheet row 4 and the counter becomes 1.
                            oRow = oSheet1.CreateRow(num + 2 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                            oRow.Height = 800
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oXSSheet_cellstyle1
                            If tTable.Rows.Count > 0 Then
                                For i As Integer = 0 To tTable.Rows.Count - 1

                                    oCell = oRow.CreateCell(i + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                    oCell.CellStyle = oXSSheet_cellstyle2
                                Next

                            End If
                            oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                            oCell.CellStyle = oXSSheet_cellstyle2
                            suojignhji += 1

                        End If

                        ' The final subtotal goes one row below where this last data row will be
                        ' written (num+2+counter). In the example C is on row 5 and the cur2
                        ' subtotal on row 6. With a single row, data is on row 2 and the subtotal
                        ' on row 3.
                        oRow = oSheet1.CreateRow(num + 3 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                        oRow.Height = 800
                        oCell = oRow.CreateCell(0)
                        oCell.SetCellValue("合计：")
                        oCell.CellStyle = oXSSheet_cellstyle1
                        If tTable.Rows.Count > 0 Then
                            For i As Integer = 0 To tTable.Rows.Count - 1

                                oCell = oRow.CreateCell(i + 2)
                                oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                oCell.CellStyle = oXSSheet_cellstyle2
                            Next

                        End If
                        oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                        oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                        oCell.CellStyle = oXSSheet_cellstyle2


                    Else
                        ' Middle row whose currency differs from the previous one: write the
                        ' previous currency's subtotal first, then shift this data row down by
                        ' one.
                        If SumTable.Rows(num)("CurrencyType").ToString <> SumTable.Rows(num - 1)("CurrencyType").ToString Then
                            oRow = oSheet1.CreateRow(num + 2 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                            oRow.Height = 800
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oXSSheet_cellstyle1
                            If tTable.Rows.Count > 0 Then
                                For i As Integer = 0 To tTable.Rows.Count - 1

                                    oCell = oRow.CreateCell(i + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                    oCell.CellStyle = oXSSheet_cellstyle2
                                Next

                            End If
                            oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                            oCell.CellStyle = oXSSheet_cellstyle2
                            suojignhji += 1

                        End If
                    End If
                End If

                ' The data row is written after any subtotal so the shifted counter places it
                ' correctly.
                oRow = oSheet1.CreateRow(num + 2 + suojignhji)
                oRow.Height = 800
                oCell = oRow.CreateCell(0)
                ' The agent code column comes straight from the grouped RemberCode.
                oCell.SetCellValue(SumTable.Rows(num)("RemberCode").ToString)
                oCell.CellStyle = oXSSheet_cellstyle1

                oCell = oRow.CreateCell(1)
                ' The currency column shows GetCurr's text for the numeric CurrencyType.
                oCell.SetCellValue(GetCurr(CInt(G_objService.SB_MyVal(SumTable.Rows(num)("CurrencyType").ToString))))
                oCell.CellStyle = oXSSheet_cellstyle1


                If tTable.Rows.Count > 0 Then
                    For i2 As Integer = 0 To tTable.Rows.Count - 1
                        oCell = oRow.CreateCell(i2 + 2)
                        ' Month amounts read SumTable columns 2 to n+1, which line up with header
                        ' cells 2 to n+1.
                        oCell.SetCellValue(G_objService.SB_MyVal(SumTable.Rows(num).Item(i2 + 2).ToString))
                        oCell.CellStyle = oXSSheet_cellstyle2
                    Next

                End If
                oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                ' Column n+2 is the agent's sum across all months.
                oCell.SetCellValue(G_objService.SB_MyVal(SumTable.Rows(num).Item(tTable.Rows.Count + 2).ToString))
                oCell.CellStyle = oXSSheet_cellstyle2
            Next

        Catch er As Exception
            ' Logs and rethrows, which aborts Page_Load before the workbook is sent.
            G_objService.Sys_WriteDebug("SvcImportExcel", er.Message)
            Throw er

        End Try
        oSheet1 = Nothing
    End Sub
    ''' <summary>
    ''' Same layout and subtotal placement as ImPortExcel, but for accounts with CreditDebitType=0
    ''' and with its own sheet title.
    ''' </summary>
    Private Sub ImPortExcelAP(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)

        Dim lTable As DataTable
        Dim tTable As DataTable


        Dim oSheet1 As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("海外代理应付未销")
        Dim oRow As NPOI.SS.UserModel.IRow = oSheet1.CreateRow(0)
        oRow.Height = 960
        Dim oCellStyle0 As ICellStyle = oWork.CreateCellStyle()
        oCellStyle0.Alignment = HorizontalAlignment.CENTER
        oCellStyle0.VerticalAlignment = VerticalAlignment.CENTER
        oCellStyle0.WrapText = True
        Dim font0 As NPOI.SS.UserModel.IFont = oWork.CreateFont
        font0.Boldweight = Short.MaxValue
        ' A 221/20 ≈ 11 pt title font, smaller than the first summary sheet's 13.5 pt.
        font0.FontHeight = CShort(221)
        font0.FontName = "Arial Black"
        oCellStyle0.SetFont(font0)


        Dim _strSQL As String
        _strSQL = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
        _strSQL += "  from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID" & _
                   " left join (select SvcAccount.accountid,(case when (SvcAccount.TotalFeeAmount-SUM(isNull(SysAccOverLog.overFee,0)))>0 then  (SvcAccount.TotalFeeAmount-SUM(isNull(SysAccOverLog.overFee,0))) else 0 end) cut from svchbill" & _
                   " left join SvcAccount on  SvcHBill.HBillID =SvcAccount.HBillID" & _
                   " left join SysAccOverLog on SysAccOverLog.AccountID =SvcAccount.AccountID "

        ' Month discovery filters on CreditDebitType=0 both inside derived table b and in the
        ' outer WHERE.
        _strSQL += " where SvcAccount.ConfirmFlag=1 and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 " & _
                    " group by SvcAccount.accountid,SvcAccount.TotalFeeAmount,SvcAccount.ExchangeRate)b" & _
                    " on b.AccountID=SvcAccount.AccountID" & _
                    " left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo" & _
                    " where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and b.cut >0 and MTObject.RemberCode is not null  and (MTObject.ObjTypeIdx  & Power(2,13))!=0 " & _
                    " and SvcHBill.MakingDate>'1900-01-01'" & strAttSQL
        tTable = G_objService.DB_ExecSelectSQLTable(_strSQL, False)
        If tTable.Rows.Count > 0 Then
            ' Same width rule: columns 0 through n+2 at about 17.5 characters each.
            For j As Integer = 0 To tTable.Rows.Count + 2
                oSheet1.SetColumnWidth(j, 4500)
            Next
        End If

        lTable = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from SvcHBill " & _
                                                    " where  SvcHBill.MakingDate>'1900-01-01' " & strAttSQL, False)
        ' Title merged over agent, currency, n month columns and total.
        oSheet1.AddMergedRegion(New CellRangeAddress(0, 0, 0, tTable.Rows.Count + 2))
        Dim oCell As NPOI.SS.UserModel.ICell = oRow.CreateCell(0)
        oCell.SetCellValue("海外代理应付未销")
        oCell.CellStyle = oCellStyle0


        ' Same frozen area: two columns and two rows.
        oSheet1.CreateFreezePane(2, 2, 2, 2)


        Dim oCellStyle As ICellStyle = oWork.CreateCellStyle()
        Dim font As NPOI.SS.UserModel.IFont = oWork.CreateFont


        oCellStyle.Alignment = HorizontalAlignment.CENTER
        oCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oCellStyle.WrapText = True
        oCellStyle.BorderBottom = BorderStyle.MEDIUM
        oCellStyle.BorderLeft = BorderStyle.MEDIUM
        oCellStyle.BorderTop = BorderStyle.MEDIUM
        oCellStyle.BorderRight = BorderStyle.MEDIUM

        font.Boldweight = Short.MaxValue
        font.FontHeight = CShort(200)
        font.FontName = "Arial"

        oCellStyle.SetFont(font)


        oRow = oSheet1.CreateRow(1)
        oRow.Height = 1200
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("代理简称")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oCellStyle


        ' Month expressions are built in the same loop as the header labels, keeping column i+2
        ' aligned between header and query.
        Dim num3 As String = ""
        If tTable.Rows.Count > 0 Then
            For i As Integer = 0 To tTable.Rows.Count - 1
                Dim num5 As String = ""

                ' Zero-pads months below 10 in the label, as in the first summary sheet.
                If G_objService.SB_MyVal(tTable.Rows(i).Item(1)) < 10 Then
                    num5 = G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & "0" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString)
                Else
                    num5 = G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & "" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString)

                End If

                num3 = num3 & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tTable.Rows(i).Item(0).ToString) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(tTable.Rows(i).Item(1).ToString) & " then SvcAccount.TotalFeeAmount else 0 end),"
                oCell = oRow.CreateCell(i + 2)

                oCell.SetCellValue(num5)
                oCell.CellStyle = oCellStyle
            Next
        End If

        oCell = oRow.CreateCell(tTable.Rows.Count + 2)
        oCell.SetCellValue("合计")
        oCell.CellStyle = oCellStyle

        Dim lstrSql As String = ""
        ' Same column layout as the first summary sheet: code, currency, n months, total at n+2.
        lstrSql = "select MTObject.RemberCode,SvcAccount.CurrencyType," & num3

        lstrSql += "SUM(SvcAccount.TotalFeeAmount) from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID "
        ' Open amount is again TotalFeeAmount − OverFeeAmount > 0, limited to CreditDebitType=0.
        lstrSql += "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) >0  and MTObject.RemberCode is not null   and (MTObject.ObjTypeIdx  & Power(2,13))!=0" & strAttSQL
        ' Sorting by currency keeps each currency's agents contiguous for the subtotal logic.
        lstrSql += " group by MTObject.RemberCode,svcAccount.CurrencyType  order by SvcAccount.CurrencyType"


        Dim oXSSheet_cellstyle1 As ICellStyle = oWork.CreateCellStyle()
        Dim font1 As NPOI.SS.UserModel.IFont = oWork.CreateFont
        oXSSheet_cellstyle1.Alignment = HorizontalAlignment.CENTER
        oXSSheet_cellstyle1.VerticalAlignment = VerticalAlignment.CENTER
        oXSSheet_cellstyle1.WrapText = True
        font1.Boldweight = Short.MaxValue
        font1.FontHeight = CShort(200)
        font1.FontName = "Arial"
        oXSSheet_cellstyle1.SetFont(font1)

        Dim oXSSheet_cellstyle2 As ICellStyle = oWork.CreateCellStyle() '设置金额格式是两位小数点
        oXSSheet_cellstyle2.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            Dim SumTable As DataTable = G_objService.DB_ExecSelectSQLTable(lstrSql, False)
            Dim num4 As Integer = 0
            Dim SumSql As String = ""
            ' The '' placeholder keeps SumTable2's columns aligned with SumTable's.
            SumSql = "select '',SvcAccount.CurrencyType," & num3
            SumSql += "SUM(SvcAccount.TotalFeeAmount) from SvcHBill left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID "
            SumSql += "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) >0  and MTObject.RemberCode is not null  and (MTObject.ObjTypeIdx  & Power(2,13))!=0 " & strAttSQL
            ' One subtotal row per currency, in the same ascending order as SumTable's currency
            ' blocks.
            SumSql += " group by svcAccount.CurrencyType  order by SvcAccount.CurrencyType"
            Dim SumTable2 As DataTable = G_objService.DB_ExecSelectSQLTable(SumSql, False)


            ' Count of subtotal rows written so far: a row offset and the index into SumTable2.
            Dim suojignhji As Integer = 0

            ' Same placement rule: data at num+2+count, a subtotal before each currency change and
            ' after the last row.
            For num = 0 To SumTable.Rows.Count - 1
                If num > 0 OrElse SumTable.Rows.Count = 1 Then
                    ' Last row: the previous block's subtotal if the currency changes here, then
                    ' the final subtotal.
                    If num = SumTable.Rows.Count - 1 Then
                        If num > 0 AndAlso SumTable.Rows(num)("CurrencyType").ToString <> SumTable.Rows(num - 1)("CurrencyType").ToString Then

                            oRow = oSheet1.CreateRow(num + 2 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                            oRow.Height = 800
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oXSSheet_cellstyle1
                            If tTable.Rows.Count > 0 Then
                                For i As Integer = 0 To tTable.Rows.Count - 1

                                    oCell = oRow.CreateCell(i + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                    oCell.CellStyle = oXSSheet_cellstyle2
                                Next

                            End If
                            oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                            oCell.CellStyle = oXSSheet_cellstyle2
                            suojignhji += 1

                        End If

                        ' Final subtotal placed one row below the last data row, which is written
                        ' after it at num+2+count.
                        oRow = oSheet1.CreateRow(num + 3 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                        oRow.Height = 800
                        oCell = oRow.CreateCell(0)
                        oCell.SetCellValue("合计：")
                        oCell.CellStyle = oXSSheet_cellstyle1
                        If tTable.Rows.Count > 0 Then
                            For i As Integer = 0 To tTable.Rows.Count - 1

                                oCell = oRow.CreateCell(i + 2)
                                oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                oCell.CellStyle = oXSSheet_cellstyle2
                            Next

                        End If
                        oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                        oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                        oCell.CellStyle = oXSSheet_cellstyle2


                    Else
                        ' A currency change on a middle row writes the previous block's subtotal
                        ' and shifts this row down.
                        If SumTable.Rows(num)("CurrencyType").ToString <> SumTable.Rows(num - 1)("CurrencyType").ToString Then
                            oRow = oSheet1.CreateRow(num + 2 + suojignhji)  '汇总行，行号要在循环内，否则生成不了
                            oRow.Height = 800
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oXSSheet_cellstyle1
                            If tTable.Rows.Count > 0 Then
                                For i As Integer = 0 To tTable.Rows.Count - 1

                                    oCell = oRow.CreateCell(i + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(i + 2).ToString))
                                    oCell.CellStyle = oXSSheet_cellstyle2
                                Next

                            End If
                            oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(SumTable2.Rows(suojignhji).Item(tTable.Rows.Count + 2).ToString))
                            oCell.CellStyle = oXSSheet_cellstyle2
                            suojignhji += 1

                        End If
                    End If
                End If

                ' Agent data row, shifted by the subtotals already inserted.
                oRow = oSheet1.CreateRow(num + 2 + suojignhji)
                oRow.Height = 800
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(SumTable.Rows(num)("RemberCode").ToString)
                oCell.CellStyle = oXSSheet_cellstyle1

                oCell = oRow.CreateCell(1)
                ' Currency text from GetCurr.
                oCell.SetCellValue(GetCurr(CInt(G_objService.SB_MyVal(SumTable.Rows(num)("CurrencyType").ToString))))
                oCell.CellStyle = oXSSheet_cellstyle1


                If tTable.Rows.Count > 0 Then
                    For i2 As Integer = 0 To tTable.Rows.Count - 1
                        oCell = oRow.CreateCell(i2 + 2)
                        ' Month amounts from SumTable columns 2 to n+1.
                        oCell.SetCellValue(G_objService.SB_MyVal(SumTable.Rows(num).Item(i2 + 2).ToString))
                        oCell.CellStyle = oXSSheet_cellstyle2
                    Next

                End If
                oCell = oRow.CreateCell(tTable.Rows.Count + 2)
                ' Row total from column n+2.
                oCell.SetCellValue(G_objService.SB_MyVal(SumTable.Rows(num).Item(tTable.Rows.Count + 2).ToString))
                oCell.CellStyle = oXSSheet_cellstyle2
            Next

        Catch er As Exception
            ' Logged and rethrown so no partial file is sent.
            G_objService.Sys_WriteDebug("SvcImportExcel", er.Message)
            Throw er

        End Try
        oSheet1 = Nothing
    End Sub

    ''' <summary>
    ''' Detail sheet with one row per confirmed, non-deleted account that still has an open amount.
    ''' It covers both credit/debit types and 24 fixed columns, with every value written as text.
    ''' </summary>
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)


        Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("费用详情表")
        Dim oRow As NPOI.SS.UserModel.IRow = oSheet.CreateRow(0)

        Dim oCell As NPOI.SS.UserModel.ICell

        Dim oCellC As ICellStyle = oWork.CreateCellStyle()
        Dim fontT As NPOI.SS.UserModel.IFont = oWork.CreateFont '设置标题的样式
        ' The title style uses dotted borders and vertical centering only.
        oCellC.BorderTop = BorderStyle.DOTTED
        oCellC.BorderBottom = BorderStyle.DOTTED
        oCellC.BorderLeft = BorderStyle.DOTTED
        oCellC.BorderRight = BorderStyle.DOTTED
        oCellC.VerticalAlignment = VerticalAlignment.CENTER

        ' Title merged over columns 0–6, although the sheet has 24 columns.
        oSheet.AddMergedRegion(New CellRangeAddress(0, 0, 0, 6))

        oCell = oRow.CreateCell(0)

        oCell.SetCellValue("费用数据明细表")
        oCell.CellStyle = oCellC

        ' All 24 columns (0–23) get the same 4500 width, about 17.5 characters.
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

        Dim oCellStyle As ICellStyle = oWork.CreateCellStyle()
        Dim font As NPOI.SS.UserModel.IFont = oWork.CreateFont

        oCellStyle.Alignment = HorizontalAlignment.CENTER
        oCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oCellStyle.WrapText = True
        oCellStyle.BorderBottom = BorderStyle.MEDIUM
        oCellStyle.BorderLeft = BorderStyle.MEDIUM
        oCellStyle.BorderTop = BorderStyle.MEDIUM
        oCellStyle.BorderRight = BorderStyle.MEDIUM

        font.Boldweight = Short.MaxValue
        font.FontHeight = CShort(200)
        font.FontName = "Arial"

        oCellStyle.SetFont(font)


        ' Header row 1 lists the 24 columns in the same order as the select list below. Column k
        ' of the query fills sheet column k.
        oRow = oSheet.CreateRow(1)
        oRow.Height = 1200
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("工作号")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("业务时间")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("月份")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("结算单位")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(5)
        oCell.SetCellValue("已核销金额")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(6)
        oCell.SetCellValue("未核销金额")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(7)
        oCell.SetCellValue("接单分公司")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(8)
        oCell.SetCellValue("操作分公司")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(9)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(10)
        oCell.SetCellValue("业务部门")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(11)
        oCell.SetCellValue("操作部门")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(12)
        oCell.SetCellValue("税务发票号")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(13)
        oCell.SetCellValue("对账日期")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(14)
        oCell.SetCellValue("开票日期")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(15)
        oCell.SetCellValue("核销日期")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(16)
        oCell.SetCellValue("核销单编号")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(17)
        oCell.SetCellValue("费用名称")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(18)
        oCell.SetCellValue("应收")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(19)
        oCell.SetCellValue("应付")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(20)
        oCell.SetCellValue("本位币应收")
        oCell.CellStyle = oCellStyle
        oCell = oRow.CreateCell(21)
        oCell.SetCellValue("本位币应付")
        oCell.CellStyle = oCellStyle


        oCell = oRow.CreateCell(22)
        oCell.SetCellValue("锁定日期")
        oCell.CellStyle = oCellStyle

        oCell = oRow.CreateCell(23)
        oCell.SetCellValue("备注")
        oCell.CellStyle = oCellStyle

        ' Plain centered bold style shared by every data cell on this sheet.
        Dim oXSSheet_cellstyle As ICellStyle = oWork.CreateCellStyle()
        Dim font1 As NPOI.SS.UserModel.IFont = oWork.CreateFont
        oXSSheet_cellstyle.Alignment = HorizontalAlignment.CENTER
        oXSSheet_cellstyle.VerticalAlignment = VerticalAlignment.CENTER
        oXSSheet_cellstyle.WrapText = True
        font1.Boldweight = Short.MaxValue
        font1.FontHeight = CShort(200)
        font1.FontName = "Arial"
        oXSSheet_cellstyle.SetFont(font1)

        Dim DTable As DataTable
        ' Column 1 is the business date: ETDDate when ImExType=0, otherwise MakingDate when
        ' airseatype=3, otherwise ETADate. It uses style 23 (yyyy-mm-dd); column 2 keeps the first
        ' 7 characters of style 21 (yyyy-mm).
        Dim strSQL As String = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23)," & _
                                "left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7)," & _
                                "obj.ObjectNameC, SvcAccount.CurrencyType, " & _
                                " (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC," & _
                                "cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate," & _
                                "dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, " & _
                                "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end)," & _
                                "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),"
        ' Inner joins drop accounts without a bill or an order customer. The remaining joins are
        ' left joins, so missing lookups give empty cells.
        strSQL += " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from " & _
        " SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        strSQL += "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' The shared request filter is appended after these base conditions.
        strSQL += " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0  and SvcAccount.ConfirmFlag=1 and (SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount) >0  " & strAttSQL

        ' Query result: column order here must match the 24 header cells.
        DTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Dim oCell_cellstyle_JE As ICellStyle = oWork.CreateCellStyle()
        oCell_cellstyle_JE.DataFormat = HSSFDataFormat.GetBuiltinFormat("0.00")

        Try
            ' Data rows start at sheet row 2, right under the header. An empty result leaves only
            ' the title and header.
            For i As Integer = 0 To DTable.Rows.Count - 1
                oRow = oSheet.CreateRow(i + 2)
                oRow.Height = 800
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(DTable.Rows(i)(0).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(DTable.Rows(i)(1).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(DTable.Rows(i)(2).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(DTable.Rows(i)(3).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(4)
                ' CInt needs a numeric CurrencyType. An empty value raises, which the Catch below
                ' logs and rethrows.
                oCell.SetCellValue(GetCurr(CInt(DTable.Rows(i)(4).ToString)))
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(5)
                ' Amounts are written with ToString, so they land as text cells, not numbers.
                oCell.SetCellValue(DTable.Rows(i)(5).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(6)
                oCell.SetCellValue(DTable.Rows(i)(6).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(7)
                oCell.SetCellValue(DTable.Rows(i)(7).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(8)
                oCell.SetCellValue(DTable.Rows(i)(8).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(9)
                oCell.SetCellValue(DTable.Rows(i)(9).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(10)
                oCell.SetCellValue(DTable.Rows(i)(10).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(11)
                oCell.SetCellValue(DTable.Rows(i)(11).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(12)
                oCell.SetCellValue(DTable.Rows(i)(12).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(13)
                oCell.SetCellValue(DTable.Rows(i)(13).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(14)
                oCell.SetCellValue(DTable.Rows(i)(14).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(15)
                oCell.SetCellValue(DTable.Rows(i)(15).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(16)
                oCell.SetCellValue(DTable.Rows(i)(16).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(17)
                oCell.SetCellValue(DTable.Rows(i)(17).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(18)
                ' The credit/debit split amounts are also written as text.
                oCell.SetCellValue(DTable.Rows(i)(18).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(19)
                oCell.SetCellValue(DTable.Rows(i)(19).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(20)
                oCell.SetCellValue(DTable.Rows(i)(20).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(21)
                oCell.SetCellValue(DTable.Rows(i)(21).ToString)
                oCell.CellStyle = oXSSheet_cellstyle

                oCell = oRow.CreateCell(22)
                ' Column 22 is MBLClosedate and column 23 is the fee note from SvcOrderFee.
                oCell.SetCellValue(DTable.Rows(i)(22).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
                oCell = oRow.CreateCell(23)
                oCell.SetCellValue(DTable.Rows(i)(23).ToString)
                oCell.CellStyle = oXSSheet_cellstyle
            Next
        Catch er As Exception
            ' Logged and rethrown, which stops the download.
            G_objService.Sys_WriteDebug("SvcImportExcel", er.Message)
            Throw er

        End Try
        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' Maps CurrencyType codes 0–15 to ISO 4217 currency codes. Any other value, including a
    ''' negative one, returns the initial empty text.
    ''' </summary>
    Function GetCurr(ByVal lnum As Integer) As String

        Dim strview As String = ""
        Select Case (lnum)
            Case 0
                strview = "RMB"
            Case 1
                strview = "USD"
            Case 2
                strview = "HKD"
            Case 3
                strview = "EUR"
            Case 4
                strview = "JPY"
            Case 5
                strview = "GBP"
            Case 6
                strview = "AUD"
            Case 7
                strview = "SGD"
            Case 8
                strview = "TWD"
            Case 9
                strview = "CHF"
            Case 10
                strview = "SEK"
            Case 11
                strview = "DKK"
            Case 12
                strview = "CAD"
            Case 13
                strview = "ZAR"
            Case 14
                strview = "NZD"
            Case 15
                strview = "NOK"


        End Select

        ' Callers show this text as-is in the currency column.
        Return strview
    End Function
End Class
