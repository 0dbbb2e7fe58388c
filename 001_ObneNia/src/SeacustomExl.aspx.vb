' Builds a customs-declaration fee report as an Excel 97–2003 workbook with NPOI and streams it to
' the browser as a download. Page_Load reads the request, builds the extra WHERE text and picks a
' builder by Type: ImPortACCExl for the export sheet or ImPortcusExl for the import sheet. Each
' builder adds one sheet with a title row, a header row and one data row per grouped query result.
' Page_Load then writes the shared HSSFWorkbook to the response and ends the response. The
' builders must run before the workbook is written, because the write sends whatever sheets exist
' at that moment.
Imports Microsoft.VisualBasic
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
Imports NPOI.SS.UserModel
Public Class SeacustomExl
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the Base64-decoded MatchSQL parameter, which Page_Load URL-decodes afterwards;
    ''' together with lTSQL it becomes the filter text that is appended to the query.
    ''' </summary>
    Public lSql As String
    Public lTSQL As String
    ''' <summary>
    ''' Report selector from the Type parameter: 1 selects the export sheet and 2 selects the import
    ''' sheet.
    ''' </summary>
    Public ltype As Integer = 0
    ''' <summary>
    ''' Entry point for the whole export. It writes one workbook per request, and for any other Type
    ''' neither builder runs, so an empty workbook is sent with an empty file name.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Queues a script that closes the window. When the export goes ahead, Response.Clear below
        ' drops buffered output, so the file stream is not mixed with this markup.
        Response.Write("<script>window.close();</script>")

        Dim work As HSSFWorkbook = New HSSFWorkbook
        Dim lWhere As String
        ' MatchSQL arrives Base64-encoded and is URL-decoded two lines later, so it passes through
        ' two decoding layers; StrSQL is used only after trimming.
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        ltype = CInt(G_objService.SB_MyVal(Request("Type")))
        ' The combined text is concatenated straight after the fixed WHERE clause and before GROUP
        ' BY. It must therefore start with its own leading " and ..." or be empty; an empty value
        ' leaves only the fixed filters.
        lWhere = System.Web.HttpUtility.UrlDecode(lSql) & lTSQL
        Dim lFileName As String = ""
        ' Each case fills the same workbook and sets the matching download name. The builder calls
        ' sit outside the Try below, so a query or row failure propagates out of Page_Load and no
        ' file is sent.
        Select Case ltype
            Case 1
                ImPortACCExl(lWhere, work)
                lFileName = "海运出口报关表.xls"
            Case 2
                ImPortcusExl(lWhere, work)
                lFileName = "海运进口报关表.xls"
        End Select

        If work Is Nothing Then
            Exit Sub
        Else
            Try
                ' Clears anything already buffered so that the binary workbook is the only body
                ' content.
                Response.Clear()
                Response.ContentType = "application/x-excel" '微软excel 97/2000/xp/2003
                Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
                ' The Chinese file name is URL-encoded as UTF-8 so that it survives inside the
                ' Content-Disposition header.
                Response.AddHeader("Content-Disposition", "attachment;filename=" + System.Web.HttpUtility.UrlEncode(lFileName, System.Text.Encoding.UTF8))
                ' Serialises every sheet the builder added into the response stream in the binary
                ' .xls format.
                work.Write(Response.OutputStream)
            Catch ex As Exception
                ' Write failures are only logged under the tag "ex" and are not rethrown, so
                ' Response.End below still runs.
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try

            work = Nothing
            ' Stops page processing here so that no page markup is appended after the workbook
            ' bytes.
            Response.End()
        End If
    End Sub
    ''' <summary>
    ''' Adds the export sheet: title in row 0, ten headers in row 1, and data from row 2 on. Columns
    ''' 0–2 are text, and columns 3–9 are the seven SQL sums in query order, so a change to the
    ''' SELECT list must be mirrored in both the headers and the cell loop.
    ''' </summary>
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim sheet As ISheet = oWork.CreateSheet("出口报关表")
        Dim Row As IRow = sheet.CreateRow(0)
        Dim headstyle As ICellStyle = oWork.CreateCellStyle()
        Dim headfont As IFont = oWork.CreateFont()

        headstyle.BorderTop = BorderStyle.DOTTED
        headstyle.BorderBottom = BorderStyle.DOTTED
        headstyle.BorderLeft = BorderStyle.DOTTED
        headstyle.BorderRight = BorderStyle.DOTTED
        headstyle.VerticalAlignment = VerticalAlignment.CENTER
        ' The title merges only columns 0–6 (A–G), while the header and data use columns 0–9.
        sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        Dim Cell As ICell = Row.CreateCell(0)
        Cell.SetCellValue("海运出口报关表")
        Cell.CellStyle = headstyle
        ' NPOI widths are in 1/256 of a character, so 4500 gives about 17.6 characters per column.
        sheet.SetColumnWidth(0, 4500)
        sheet.SetColumnWidth(1, 4500)
        sheet.SetColumnWidth(2, 4500)
        sheet.SetColumnWidth(3, 4500)
        sheet.SetColumnWidth(4, 4500)
        sheet.SetColumnWidth(5, 4500)
        sheet.SetColumnWidth(6, 4500)
        sheet.SetColumnWidth(7, 4500)
        sheet.SetColumnWidth(8, 4500)
        sheet.SetColumnWidth(9, 4500)

        Dim style As ICellStyle = oWork.CreateCellStyle()
        Dim font As IFont = oWork.CreateFont()
        style.Alignment = HorizontalAlignment.CENTER
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        style.BorderBottom = BorderStyle.MEDIUM
        style.BorderLeft = BorderStyle.MEDIUM
        style.BorderTop = BorderStyle.MEDIUM
        style.BorderRight = BorderStyle.MEDIUM
        font.Boldweight = Short.MaxValue
        ' FontHeight is in 1/20 point, so 200 gives a 10-point font; the header row height of 1200
        ' is 60 points.
        font.FontHeight = 200 * 1
        font.FontName = "Arial"
        style.SetFont(font)
        Row = Nothing
        Row = sheet.CreateRow(1)
        Row.Height = 1200 * 1
        Cell = Nothing
        Cell = Row.CreateCell(0)
        ' Header order must match the SELECT order: three key columns, then one label per SUM
        ' expression.
        Cell.SetCellValue("JOB NO")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(1)
        Cell.SetCellValue("分单号")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(2)
        Cell.SetCellValue("委托客户")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(3)
        Cell.SetCellValue("报关费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(4)
        Cell.SetCellValue("联单")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(5)
        Cell.SetCellValue("海关注销费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(6)
        Cell.SetCellValue("其他费用")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(7)
        Cell.SetCellValue("查验服务费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(8)
        Cell.SetCellValue("查验费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(9)
        Cell.SetCellValue("其他费用")
        Cell.CellStyle = style

        ' Style for the three text columns. It has the same font settings as the header but no
        ' borders, and the numeric columns use moneystyle instead.
        Dim stylecont As ICellStyle = oWork.CreateCellStyle()
        Dim fontcont As IFont = oWork.CreateFont()
        stylecont.Alignment = HorizontalAlignment.CENTER
        stylecont.VerticalAlignment = VerticalAlignment.CENTER
        stylecont.WrapText = True
        fontcont.Boldweight = Short.MaxValue
        fontcont.FontHeight = 200 * 1
        fontcont.FontName = "Arial"
        stylecont.SetFont(fontcont)

        Dim dt As DataTable
        Dim strssql As String
        Dim rowIndex As Integer
        ' One result row per MasterCode, BLCode and customer name. Every joined SvcAccount row is
        ' visited, and each SUM adds only rows whose InnerFeeType, CreditDebitType and FeeTypeNo
        ' match its CASE, while other rows add 0.
        strssql = "select SvcHBill.MasterCode,SvcHBill.BLCode,MTObject.ObjectNameC, "
        ' Amounts are converted by ExchangeRate only when it is positive; a zero, negative or NULL
        ' rate counts as 1. For example, TotalFeeAmount 100 at rate 6.5 gives 650, and at rate 0
        ' it gives 100.
        strssql = strssql + "sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='029' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=1 and SvcAccount.FeeTypeNo='065' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        ' FeeTypeNo '277' appears twice in this query. Here it uses InnerFeeType 2 with
        ' CreditDebitType 1 for column 6, and at the end it uses InnerFeeType 0 with
        ' CreditDebitType 0 for column 9; both of those columns carry the same header label.
        strssql = strssql + " ,sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='178' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=1 and SvcAccount.FeeTypeNo='277' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) "
        ' The first four sums filter on CreditDebitType 1 and the last three filter on
        ' CreditDebitType 0, so columns 3–6 and 7–9 draw from opposite sides of that flag.
        strssql = strssql + ",sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=0 and SvcAccount.FeeTypeNo='288' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=0 and SvcAccount.FeeTypeNo='260' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        strssql = strssql + ",sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=0 and SvcAccount.FeeTypeNo='277' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) from SvcHBill " & _
            " inner join SvcAccount on SvcHBill.HBillID =SvcAccount.HBillID inner join  SvcOrderCustomer on SvcHBill.OrderCustomerID=svcordercustomer.OrderCustomerID  "
        ' The inner joins drop any bill that lacks an account row, an order customer, a customer
        ' object or a svcordercustom record. The left-joined omslsorder table only makes its
        ' columns available to the caller's filter, and imextype 0 separates this sheet from the
        ' import sheet, which uses 1.
        strssql = strssql & " inner join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo  inner join svcordercustom on  svcordercustom.ordercustomID=svchbill.ordercustomID left join omslsorder on omslsorder.omslsorderID =svchbill.omslsorderID where SvcHBill.HBillID>0 and svchbill.DeleteFlag<>1 and svchbill.airseatype=0 and svchbill.imextype=0"
        strssql = strssql & strAttSQL
        ' The GROUP BY lists exactly the three non-aggregated SELECT columns; adding a plain
        ' column to the SELECT requires adding it here as well.
        strssql = strssql & " group by SvcHBill.MasterCode,SvcHBill.BLCode,MTObject.ObjectNameC"
        ' Results are read by position, not by name, so column order in the SELECT decides which
        ' cell each value lands in.
        dt = G_objService.DB_ExecSelectSQLTable(strssql, False)

        Dim moneystyle As ICellStyle = oWork.CreateCellStyle()
        ' Built-in format "0.00" shows two decimals. This style sets no borders or font, so the
        ' numeric cells look different from the text cells.
        moneystyle.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            For rowIndex = 0 To dt.Rows.Count - 1
                ' The offset of 2 skips the title row and the header row; a row height of 800
                ' twips is 40 points.
                Row = sheet.CreateRow(rowIndex + 2)
                Row.Height = 800 * 1
                Cell = Nothing
                Cell = Row.CreateCell(0)
                ' Text columns are written with ToString, so a DBNull key becomes an empty cell.
                Cell.SetCellValue(dt.Rows(rowIndex)(0).ToString())
                Cell.CellStyle = stylecont


                Cell = Nothing
                Cell = Row.CreateCell(1)
                Cell.SetCellValue(dt.Rows(rowIndex)(1).ToString())
                Cell.CellStyle = stylecont

                Cell = Nothing
                Cell = Row.CreateCell(2)
                Cell.SetCellValue(dt.Rows(rowIndex)(2).ToString())
                Cell.CellStyle = stylecont

                Cell = Nothing
                Cell = Row.CreateCell(3)
                ' The amount columns pass through SB_MyVal before they are written, unlike the
                ' text columns.
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(3).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(4)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(4).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(5)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(5).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(6)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(6).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(7)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(7).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(8)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(8).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(9)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(9).ToString()))
                Cell.CellStyle = moneystyle

            Next
        Catch ex As Exception
            ' Logs under the tag "SvcImportExcel" and rethrows, so a row failure aborts the whole
            ' download instead of sending a partial sheet.
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        sheet = Nothing
    End Sub
    ''' <summary>
    ''' Adds the import sheet the same way as the export builder, with thirteen columns: three text
    ''' keys and ten sums written to columns 3–12, again matched to the SELECT by position.
    ''' </summary>
    Public Sub ImPortcusExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim sheet As ISheet = oWork.CreateSheet("进口报关表")
        Dim Row As IRow = sheet.CreateRow(0)
        Dim headstyle As ICellStyle = oWork.CreateCellStyle()
        Dim headfont As IFont = oWork.CreateFont()

        headstyle.BorderTop = BorderStyle.DOTTED
        headstyle.BorderBottom = BorderStyle.DOTTED
        headstyle.BorderLeft = BorderStyle.DOTTED
        headstyle.BorderRight = BorderStyle.DOTTED
        headstyle.VerticalAlignment = VerticalAlignment.CENTER
        ' The title merge again covers only columns 0–6, while this sheet fills columns 0–12.
        sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        Dim Cell As ICell = Row.CreateCell(0)
        Cell.SetCellValue("海运进口报关表")
        Cell.CellStyle = headstyle
        ' Widths are set for columns 0 through 22, although cells are only created in 0 through
        ' 12.
        sheet.SetColumnWidth(0, 4500)
        sheet.SetColumnWidth(1, 4500)
        sheet.SetColumnWidth(2, 4500)
        sheet.SetColumnWidth(3, 4500)
        sheet.SetColumnWidth(4, 4500)
        sheet.SetColumnWidth(5, 4500)
        sheet.SetColumnWidth(6, 4500)
        sheet.SetColumnWidth(7, 4500)
        sheet.SetColumnWidth(8, 4500)
        sheet.SetColumnWidth(9, 4500)
        sheet.SetColumnWidth(10, 4500)
        sheet.SetColumnWidth(11, 4500)
        sheet.SetColumnWidth(12, 4500)
        sheet.SetColumnWidth(13, 4500)
        sheet.SetColumnWidth(14, 4500)
        sheet.SetColumnWidth(15, 4500)
        sheet.SetColumnWidth(16, 4500)
        sheet.SetColumnWidth(17, 4500)
        sheet.SetColumnWidth(18, 4500)
        sheet.SetColumnWidth(19, 4500)
        sheet.SetColumnWidth(20, 4500)
        sheet.SetColumnWidth(21, 4500)
        sheet.SetColumnWidth(22, 4500)

        Dim style As ICellStyle = oWork.CreateCellStyle()
        Dim font As IFont = oWork.CreateFont()
        style.Alignment = HorizontalAlignment.CENTER
        style.VerticalAlignment = VerticalAlignment.CENTER
        style.WrapText = True
        style.BorderBottom = BorderStyle.MEDIUM
        style.BorderLeft = BorderStyle.MEDIUM
        style.BorderTop = BorderStyle.MEDIUM
        style.BorderRight = BorderStyle.MEDIUM
        font.Boldweight = Short.MaxValue
        font.FontHeight = 200 * 1
        font.FontName = "Arial"
        style.SetFont(font)
        Row = Nothing
        Row = sheet.CreateRow(1)
        Row.Height = 1200 * 1
        Cell = Nothing
        Cell = Row.CreateCell(0)
        Cell.SetCellValue("JOB NO")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(1)
        Cell.SetCellValue("分单号")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(2)
        Cell.SetCellValue("委托客户")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(3)
        Cell.SetCellValue("报关费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(4)
        Cell.SetCellValue("拼单")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(5)
        Cell.SetCellValue("联单")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(6)
        Cell.SetCellValue("商检查验服务费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(7)
        Cell.SetCellValue("其他费用")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(8)
        Cell.SetCellValue("换单费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(9)
        Cell.SetCellValue("查验服务费")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(10)
        Cell.SetCellValue("查验费")
        Cell.CellStyle = style

        Cell = Nothing
        Cell = Row.CreateCell(11)
        Cell.SetCellValue("检测费")
        Cell.CellStyle = style


        Cell = Nothing
        Cell = Row.CreateCell(12)
        Cell.SetCellValue("其他费用")
        Cell.CellStyle = style

        Dim stylecont As ICellStyle = oWork.CreateCellStyle()
        Dim fontcont As IFont = oWork.CreateFont()
        stylecont.Alignment = HorizontalAlignment.CENTER
        stylecont.VerticalAlignment = VerticalAlignment.CENTER
        stylecont.WrapText = True
        fontcont.Boldweight = Short.MaxValue
        fontcont.FontHeight = 200 * 1
        fontcont.FontName = "Arial"
        stylecont.SetFont(fontcont)

        Dim dt As DataTable
        Dim strssql As String
        Dim rowIndex As Integer

        strssql = "select SvcHBill.MasterCode,SvcHBill.BLCode,MTObject.ObjectNameC, "
        ' The first five sums (columns 3–7) use InnerFeeType 2 with CreditDebitType 0, which is
        ' the reverse of the export sheet's first group on that flag.
        strssql = strssql + "sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=0 and SvcAccount.FeeTypeNo='029' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=0 and SvcAccount.FeeTypeNo='050' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        strssql = strssql + " ,sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=0 and SvcAccount.FeeTypeNo='065' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) ,sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=0 and SvcAccount.FeeTypeNo='333' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        ' From the sixth sum on (columns 8–12), the filter switches to InnerFeeType 0 with
        ' CreditDebitType 1.
        strssql = strssql + ",sum(case when SvcAccount.InnerFeeType=2 and CreditDebitType=0 and SvcAccount.FeeTypeNo='277' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) ,sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='037' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) "
        strssql = strssql + ",sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='288' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='260' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        ' Fee type '277' also appears in both groups here, as the fifth sum (column 7) and the
        ' last sum (column 12), and those two columns share a header label.
        strssql = strssql + ",sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='328' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) ,sum(case when SvcAccount.InnerFeeType=0 and CreditDebitType=1 and SvcAccount.FeeTypeNo='277' then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)"
        strssql = strssql + "from SvcHBill  inner join SvcAccount on SvcHBill.HBillID =SvcAccount.HBillID inner join  SvcOrderCustomer on SvcHBill.OrderCustomerID=svcordercustomer.OrderCustomerID "
        ' Same joins and fixed filters as the export query, except imextype 1. The caller's filter
        ' follows immediately, so it must begin with its own separator.
        strssql = strssql & " inner join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo  inner join svcordercustom on  svcordercustom.ordercustomID=svchbill.ordercustomID left join omslsorder on omslsorder.omslsorderID =svchbill.omslsorderID  where SvcHBill.HBillID>0 and svchbill.DeleteFlag<>1 and svchbill.airseatype=0 and svchbill.imextype=1"
        strssql = strssql & strAttSQL
        strssql = strssql & " group by SvcHBill.MasterCode,SvcHBill.BLCode,MTObject.ObjectNameC"

        dt = G_objService.DB_ExecSelectSQLTable(strssql, False)

        Dim moneystyle As ICellStyle = oWork.CreateCellStyle()
        moneystyle.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            ' Writes one row per grouped result starting at sheet row 2; an empty result leaves
            ' only the title and header rows.
            For rowIndex = 0 To dt.Rows.Count - 1
                Row = sheet.CreateRow(rowIndex + 2)
                Row.Height = 800 * 1
                Cell = Nothing
                Cell = Row.CreateCell(0)
                Cell.SetCellValue(dt.Rows(rowIndex)(0).ToString())
                Cell.CellStyle = stylecont


                Cell = Nothing
                Cell = Row.CreateCell(1)
                Cell.SetCellValue(dt.Rows(rowIndex)(1).ToString())
                Cell.CellStyle = stylecont

                Cell = Nothing
                Cell = Row.CreateCell(2)
                Cell.SetCellValue(dt.Rows(rowIndex)(2).ToString())
                Cell.CellStyle = stylecont

                Cell = Nothing
                Cell = Row.CreateCell(3)
                ' Columns 3 to 12 take result columns 3 to 12 in order and use the two-decimal
                ' money style.
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(3).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(4)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(4).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(5)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(5).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(6)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(6).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(7)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(7).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(8)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(8).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(9)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(9).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(10)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(10).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(11)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(11).ToString()))
                Cell.CellStyle = moneystyle

                Cell = Nothing
                Cell = Row.CreateCell(12)
                Cell.SetCellValue(G_objService.SB_MyVal(dt.Rows(rowIndex)(12).ToString()))
                Cell.CellStyle = moneystyle

            Next
        Catch ex As Exception
            ' Uses the same log tag and rethrow as the export builder, so the failure reaches
            ' Page_Load outside its Try and no workbook is written.
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        sheet = Nothing
    End Sub
End Class
