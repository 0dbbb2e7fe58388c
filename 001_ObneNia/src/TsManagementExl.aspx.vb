' Builds a two-sheet Excel 97-2003 workbook from accounting records and sends it to the browser as
' a download. Page_Load builds one extra SQL condition fragment from the request and passes it to
' ImPortExcel and then to ImPortACCExl. ImPortExcel adds a sheet of per-profit-center sums with a
' grand total, and ImPortACCExl adds a 24-column detail sheet. Both append the fragment to their
' own WHERE clauses, so every query is narrowed by the same filters. GetCurr turns the numeric
' currency column of the detail query into a currency code.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Text
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.HSSF.Model
Imports NPOI.HSSF.Extractor

Public Class TsManagementExl
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Set by Page_Load to the Base64-decoded MatchSQL request value, which is still URL-encoded at
    ''' this point.
    ''' </summary>
    Public lSql As String
    ''' <summary>
    ''' Set by Page_Load to the trimmed StrSQL request value, which is appended after the decoded
    ''' MatchSQL part.
    ''' </summary>
    Public lTSQL As String
    ''' <summary>
    ''' Runs the whole export on each load: build the filter, fill both sheets into one workbook,
    ''' then replace the response with the workbook bytes and end the request. An exception from
    ''' either sheet builder is raised before the Try below, so it leaves the page without any file
    ''' being written.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write("<script>window.close();</script>")
        Dim strSQL As String
        Dim oWork As New HSSFWorkbook
        ' MatchSQL arrives Base64-encoded and its decoded text is still URL-encoded, hence the
        ' UrlDecode when strSQL is built; StrSQL is only trimmed.
        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        ' The combined fragment is pasted directly after each query's fixed WHERE conditions (and
        ' before GROUP BY in the summary query), so it must be empty or begin with a connective
        ' such as "and".
        strSQL = HttpUtility.UrlDecode(lSql) + lTSQL
        ' Call order sets tab order: the summary sheet is created first and becomes the first tab,
        ' the detail sheet second; both fill the same workbook instance.
        Call ImPortExcel(strSQL, oWork)
        Call ImPortACCExl(strSQL, oWork)
        ' Download file name; it is URL-encoded as UTF-8 in the header below so its non-ASCII
        ' characters survive.
        Dim strAddFile As String = "已关job应付出库管理费.xls"
        If (Not oWork Is Nothing) Then
            Try
                ' Clear drops anything already buffered so the body holds only the workbook bytes.
                Response.Clear()
                Response.ContentType = "application/x-excel"
                ' This encoding affects text output only; the workbook is written as raw bytes to
                ' OutputStream.
                Response.ContentEncoding = Encoding.GetEncoding("GB2312")
                Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(strAddFile, System.Text.Encoding.UTF8))
                oWork.Write(Response.OutputStream)
            Catch ex As Exception
                ' A failure while writing is only logged through Sys_WriteDebug; the client
                ' receives whatever had already been sent.
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try
        End If
        oWork = Nothing
        ' Response.End stops further page processing so no page markup is appended after the
        ' workbook bytes.
        Response.End()
    End Sub

    ''' <summary>
    ''' Adds the summary sheet: a merged title in A1:B1, a header row, one row per profit-center
    ''' name with its summed amount, then a total row. Group rows come from a grouped query and the
    ''' total from the same query without grouping, so the total equals the sum of the group rows as
    ''' long as both queries see the same data. oWork is only added to and is never replaced.
    ''' </summary>
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("已关job应付出库管理费")

        '设置表格第一行
        Dim oRow As NPOI.SS.UserModel.IRow = oSheet.CreateRow(0)
        ' Row heights are in twips (1/20 point), so 1920 is 96 points, which leaves room for the
        ' wrapped 13.5-point title.
        oRow.Height = CShort(1920)

        '设置"表头"样式
        Dim oStyle1 As NPOI.SS.UserModel.ICellStyle
        oStyle1 = oWork.CreateCellStyle()
        oStyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        oStyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oStyle1.WrapText = True

        Dim oFontHead As NPOI.SS.UserModel.IFont
        oFontHead = oWork.CreateFont()
        oFontHead.Boldweight = Short.MaxValue
        ' Font height is also in twips: 270 is 13.5 points, and the body fonts below use 200,
        ' which is 10 points.
        oFontHead.FontHeight = CType(270, Short)
        oFontHead.FontName = "Arial Black"
        oStyle1.SetFont(oFontHead)


        '设置"表头"列宽
        oSheet.SetColumnWidth(0, 9000)
        oSheet.SetColumnWidth(1, 9000)

        Dim strTitleTime As DataTable '时间段。

        strTitleTime = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from SvcHBill left join SvcAccount on SvcHBill.HBillID=SvcAccount.HBillID left join MTProfitCenter on MTProfitCenter.ProfitCenterNo=SvcAccount.Costcenter where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1  and (svcaccount.TotalFeeAmount-svcaccount.OverFeeAmount)>0    and SvcAccount.AccountType<>3 and InnerFeeType<>2 and SvcHBill.MBLCloseFlag=1 " + strAttSQL, False) '取最小和最大日期

        '第一行设置
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 1))
        Dim oCell As NPOI.SS.UserModel.ICell = oRow.CreateCell(0)
        oCell.SetCellValue("海外代理应收应付未销")
        oCell.CellStyle = oStyle1
        ' Freezes the first two columns and the first two rows (title and header), with the
        ' scrollable area starting at C3.
        oSheet.CreateFreezePane(2, 2, 2, 2)

        '第二行
        Dim oStyleHead As NPOI.SS.UserModel.ICellStyle
        oStyleHead = oWork.CreateCellStyle()
        Dim oFontBody As NPOI.SS.UserModel.IFont
        oFontBody = oWork.CreateFont()
        oStyleHead.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        oStyleHead.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oStyleHead.WrapText = True
        oStyleHead.BorderBottom = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oStyleHead.BorderLeft = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oStyleHead.BorderTop = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oStyleHead.BorderRight = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oFontBody.Boldweight = Short.MaxValue
        oFontBody.FontHeight = CType(200, Short)
        oFontBody.FontName = "Arial"
        oStyleHead.SetFont(oFontBody)

        oRow = Nothing
        oRow = oSheet.CreateRow(CInt(1))
        oRow.Height = CShort(1200)

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(0))
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oStyleHead
        oCell = Nothing
        oCell = oRow.CreateCell(CInt(1))
        oCell.SetCellValue("汇总")
        oCell.CellStyle = oStyleHead

        Dim strSQlGroup As String
        ' For each profit-center name, sums TotalFeeAmount for fee type 281 only. The amount is
        ' multiplied by ExchangeRate when the rate is positive and by 1 otherwise, so 100 at rate
        ' 6.5 adds 650 and 100 at rate 0 adds 100. Accounts of other fee types add 0, but their
        ' profit center still appears as a row showing 0.
        strSQlGroup = "select MTProfitCenter.ProfitCenterNameC, sum(case when SvcAccount.FeeTypeNo=281 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) moneys from SvcHBill "
        ' Accounts whose Costcenter has no MTProfitCenter match are grouped under a null name,
        ' which ToString renders as an empty label in column A.
        strSQlGroup += " left join SvcAccount on SvcHBill.HBillID=SvcAccount.HBillID left join MTProfitCenter on MTProfitCenter.ProfitCenterNo=SvcAccount.Costcenter  "
        strSQlGroup += " where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (svcaccount.TotalFeeAmount-svcaccount.OverFeeAmount)>0    and SvcAccount.AccountType<>3 and InnerFeeType<>2 and SvcHBill.MBLCloseFlag=1  "
        strSQlGroup += strAttSQL
        ' The filter fragment is inserted before GROUP BY, so it can only contain WHERE
        ' conditions.
        strSQlGroup += " group by ProfitCenterNameC"

        Dim oStyleLeft As NPOI.SS.UserModel.ICellStyle
        oStyleLeft = oWork.CreateCellStyle()
        Dim oFontLeft As NPOI.SS.UserModel.IFont
        oFontLeft = oWork.CreateFont()
        oStyleLeft.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        oStyleLeft.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oStyleLeft.WrapText = True
        oFontLeft.Boldweight = Short.MaxValue
        oFontLeft.FontHeight = CType(200, Short)
        oFontLeft.FontName = "Arial"
        oStyleLeft.SetFont(oFontLeft)

        Dim oDataStyle2 As NPOI.SS.UserModel.ICellStyle
        oDataStyle2 = oWork.CreateCellStyle()
        ' The built-in "0.00" format shows the amount cells with two decimals.
        oDataStyle2.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")

        Try
            Dim ds1 As DataTable = G_objService.DB_ExecSelectSQLTable(strSQlGroup, False)

            Dim iRow As Integer = 0
            ' Uses the same filters and sum as the grouped query but over all rows; the constant
            ' '' column keeps the sum at index 1, matching how the group rows are read.
            Dim strSQlList As String = "select '', sum(case when SvcAccount.FeeTypeNo=281 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end) moneys from SvcHBill "
            strSQlList += " left join SvcAccount on SvcHBill.HBillID=SvcAccount.HBillID left join MTProfitCenter on MTProfitCenter.ProfitCenterNo=SvcAccount.Costcenter  "
            strSQlList += " where SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1  and (svcaccount.TotalFeeAmount-svcaccount.OverFeeAmount)>0     and SvcAccount.AccountType<>3 and InnerFeeType<>2 and SvcHBill.MBLCloseFlag=1  "
            strSQlList += strAttSQL
            Dim dfList As DataTable = G_objService.DB_ExecSelectSQLTable(strSQlList, False)
            Dim iheji As Integer = 0
            ' Group rows start at sheet row 2, below the title and header. With 3 groups they fill
            ' rows 2 to 4 and the total lands in row 5. If the grouped query returns no rows, the
            ' loop body never runs, so no total row is written either.
            For iRow = 0 To ds1.Rows.Count - 1
                oRow = oSheet.CreateRow(iRow + 2)
                oRow.Height = CShort(800)
                oCell = Nothing
                oCell = oRow.CreateCell(CInt(0))
                oCell.SetCellValue(ds1.Rows(iRow)(0).ToString())
                oCell.CellStyle = oStyleLeft
                oCell = Nothing
                oCell = oRow.CreateCell(CInt(1))
                oCell.SetCellValue(G_objService.SB_MyVal(ds1.Rows(iRow)(1).ToString()))
                oCell.CellStyle = oDataStyle2

                ' The total row is written while the last group row is handled, one row below it.
                If iRow = ds1.Rows.Count - 1 Then
                    oRow = oSheet.CreateRow(iRow + 3)
                    oRow.Height = CShort(800)
                    oCell = Nothing
                    oCell = oRow.CreateCell(CInt(0))
                    oCell.SetCellValue("合计")
                    oCell.CellStyle = oStyleLeft
                    oCell = Nothing
                    oCell = oRow.CreateCell(CInt(1))
                    ' Read from the ungrouped query's single row; a SUM without GROUP BY returns
                    ' exactly one row even when nothing matches, so Rows(0) exists here.
                    oCell.SetCellValue(G_objService.SB_MyVal(dfList.Rows(0)(1).ToString()))
                    oCell.CellStyle = oDataStyle2
                End If
            Next
        Catch tex As Exception
            ' Errors from the queries or cell writes are logged under the name SvcImportExcel and
            ' raised again, which aborts the whole export in Page_Load.
            G_objService.Sys_WriteDebug("SvcImportExcel", tex.Message)
            Throw tex
        End Try
        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' Adds the detail sheet: a merged title across A1:G1, a 24-column header row, then one row per
    ''' matching account line, written as text cells. Column i of the query result goes to column i
    ''' of the sheet, so the SELECT list and the header labels must stay in the same order and
    ''' count.
    ''' </summary>
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim oSheet As NPOI.SS.UserModel.ISheet = oWork.CreateSheet("费用详情表")
        Dim oCell As NPOI.SS.UserModel.ICell
        Dim oRow As NPOI.SS.UserModel.IRow = oSheet.CreateRow(0)

        Dim oStyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle()
        Dim oFont As NPOI.SS.UserModel.IFont = oWork.CreateFont()
        ' The dotted borders apply to the title cell only; the other cells in the merged region
        ' get no style of their own.
        oStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.DOTTED
        oStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.DOTTED
        oStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.DOTTED
        oStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.DOTTED
        oStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("费用数据明细表")
        oCell.CellStyle = oStyle

        '设置"表头"列宽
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

        Dim oTheadStyle As NPOI.SS.UserModel.ICellStyle
        oTheadStyle = oWork.CreateCellStyle()
        Dim oFontHead As NPOI.SS.UserModel.IFont
        oFontHead = oWork.CreateFont()
        oTheadStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        oTheadStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oTheadStyle.WrapText = True
        oTheadStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oTheadStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oTheadStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oTheadStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.MEDIUM
        oFontHead.Boldweight = Short.MaxValue
        oFontHead.FontHeight = CType(200, Short)
        oFontHead.FontName = "Arial"
        oTheadStyle.SetFont(oFontHead)


        oRow = Nothing
        ' Header row; each CreateCell index below must match the position of the same field in the
        ' detail query.
        oRow = oSheet.CreateRow(CInt(1))
        oRow.Height = CShort(1200)

        '创建"表头"列名
        oCell = Nothing
        oCell = oRow.CreateCell(CInt(0))
        oCell.SetCellValue("工作号")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(1))
        oCell.SetCellValue("业务时间")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(2))
        oCell.SetCellValue("月份")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(3))
        oCell.SetCellValue("结算单位")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(4))
        oCell.SetCellValue("币种")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(5))
        oCell.SetCellValue("已核销金额")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(6))
        oCell.SetCellValue("未核销金额")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(7))
        oCell.SetCellValue("接单分公司")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(8))
        oCell.SetCellValue("操作分公司")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(9))
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(10))
        oCell.SetCellValue("业务部门")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(11))
        oCell.SetCellValue("操作部门")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(12))
        oCell.SetCellValue("税务发票号")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(13))
        oCell.SetCellValue("对账日期")
        oCell.CellStyle = oTheadStyle


        oCell = Nothing
        oCell = oRow.CreateCell(CInt(14))
        oCell.SetCellValue("开票日期")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(15))
        oCell.SetCellValue("核销日期")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(16))
        oCell.SetCellValue("核销单编号")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(17))
        oCell.SetCellValue("费用名称")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(18))
        oCell.SetCellValue("应收")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(19))
        oCell.SetCellValue("应付")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(20))
        oCell.SetCellValue("本位币应收")
        oCell.CellStyle = oTheadStyle


        oCell = Nothing
        oCell = oRow.CreateCell(CInt(21))
        oCell.SetCellValue("本位币应付")
        oCell.CellStyle = oTheadStyle


        oCell = Nothing
        oCell = oRow.CreateCell(CInt(22))
        oCell.SetCellValue("锁定日期")
        oCell.CellStyle = oTheadStyle

        oCell = Nothing
        oCell = oRow.CreateCell(CInt(23))
        oCell.SetCellValue("备注")
        oCell.CellStyle = oTheadStyle

        Dim oStyleBody As NPOI.SS.UserModel.ICellStyle
        oStyleBody = oWork.CreateCellStyle()
        Dim oFontBody As NPOI.SS.UserModel.IFont
        oFontBody = oWork.CreateFont()
        oStyleBody.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        oStyleBody.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        oStyleBody.WrapText = True
        oFontBody.Boldweight = Short.MaxValue
        oFontBody.FontHeight = CType(200, Short)
        oFontBody.FontName = "Arial"
        oStyleBody.SetFont(oFontBody)

        Dim ds1 As DataTable

        Dim strSQl As String
        ' Column 1 is the business date: ETDDate when ImExType is 0, otherwise MakingDate when
        ' airseatype is 3, otherwise ETADate, formatted by style 23 as yyyy-mm-dd. Column 2
        ' repeats the same choice with style 21 and keeps the first 7 characters, the year and
        ' month. Column 16 comes from dbo.Fun_FMSFinvoercode for each AccountID.
        strSQl = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23),left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType,  (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC,cosse.SectionNameC, ses.SectionNameC,MTSection.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, "
        ' Columns 18 to 21 split TotalFeeAmount by CreditDebitType into raw and rate-converted
        ' amounts, using rate 1 when ExchangeRate is not positive. The WHERE clause keeps only
        ' CreditDebitType 0, so columns 18 and 20 are 0 in every row.
        strSQl += "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end),"
        ' The inner joins drop bills that have no matching order customer or account; the left
        ' joins only add optional names and notes.
        strSQl += " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        strSQl += "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        ' Uses the same filters as the summary sheet plus the DeleteFlag and HBillID checks,
        ' followed by the shared fragment. Only accounts whose TotalFeeAmount exceeds
        ' OverFeeAmount are included.
        strSQl += " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and SvcAccount.CreditDebitType=0 and SvcAccount.ConfirmFlag=1 and (svcaccount.TotalFeeAmount-svcaccount.OverFeeAmount)>0    and SvcAccount.AccountType<>3 and InnerFeeType<>2 and SvcHBill.MBLCloseFlag=1 "
        strSQl += strAttSQL
        ' The query runs outside the Try below, so a failure here reaches Page_Load without the
        ' SvcImportExcel log entry.
        ds1 = G_objService.DB_ExecSelectSQLTable(strSQl, False)

        Dim oDataStyle2 As NPOI.SS.UserModel.ICellStyle
        oDataStyle2 = oWork.CreateCellStyle()
        oDataStyle2.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")

        Try
            Dim iRow As Integer = 0
            ' Detail rows start at sheet row 2, directly under the header; this sheet has no total
            ' row.
            For iRow = 0 To ds1.Rows.Count - 1
                oRow = oSheet.CreateRow(iRow + 2)
                oRow.Height = CShort(800)

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(0))
                ' Every value is written through ToString, so dates and amounts become text cells
                ' and null fields become empty strings.
                oCell.SetCellValue(ds1.Rows(iRow)(0).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(1))
                oCell.SetCellValue(ds1.Rows(iRow)(1).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(2))
                oCell.SetCellValue(ds1.Rows(iRow)(2).ToString())
                oCell.CellStyle = oStyleBody

                '结算单位
                oCell = Nothing
                oCell = oRow.CreateCell(CInt(3))
                oCell.SetCellValue(ds1.Rows(iRow)(3).ToString())
                oCell.CellStyle = oStyleBody


                oCell = Nothing
                oCell = oRow.CreateCell(CInt(4))
                ' The numeric currency value is mapped to a code by GetCurr. A null value gives an
                ' empty string, which CInt cannot convert, so that row throws and the export is
                ' aborted.
                oCell.SetCellValue(GetCurr(CInt(ds1.Rows(iRow)(4).ToString())))
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(5))
                ' Column 5 (OverFeeAmount) and column 6 (the remainder) are also written as text,
                ' in the form ToString gives the decimal.
                oCell.SetCellValue(ds1.Rows(iRow)(5).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(6))
                oCell.SetCellValue(ds1.Rows(iRow)(6).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(7))
                oCell.SetCellValue(ds1.Rows(iRow)(7).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(8))
                oCell.SetCellValue(ds1.Rows(iRow)(8).ToString())
                oCell.CellStyle = oStyleBody


                oCell = Nothing
                oCell = oRow.CreateCell(CInt(9))
                oCell.SetCellValue(ds1.Rows(iRow)(9).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(10))
                oCell.SetCellValue(ds1.Rows(iRow)(10).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(11))
                oCell.SetCellValue(ds1.Rows(iRow)(11).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(12))
                oCell.SetCellValue(ds1.Rows(iRow)(12).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(13))
                oCell.SetCellValue(ds1.Rows(iRow)(13).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(14))
                oCell.SetCellValue(ds1.Rows(iRow)(14).ToString())
                oCell.CellStyle = oStyleBody

                '核销日期
                oCell = Nothing
                oCell = oRow.CreateCell(CInt(15))
                oCell.SetCellValue(ds1.Rows(iRow)(15).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(16))
                oCell.SetCellValue(ds1.Rows(iRow)(16).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(17))
                oCell.SetCellValue(ds1.Rows(iRow)(17).ToString())
                oCell.CellStyle = oStyleBody


                oCell = Nothing
                oCell = oRow.CreateCell(CInt(18))
                oCell.SetCellValue(ds1.Rows(iRow)(18).ToString())
                oCell.CellStyle = oStyleBody



                oCell = Nothing
                oCell = oRow.CreateCell(CInt(19))
                oCell.SetCellValue(ds1.Rows(iRow)(19).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(20))
                oCell.SetCellValue(ds1.Rows(iRow)(20).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(21))
                oCell.SetCellValue(ds1.Rows(iRow)(21).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(22))
                oCell.SetCellValue(ds1.Rows(iRow)(22).ToString())
                oCell.CellStyle = oStyleBody

                oCell = Nothing
                oCell = oRow.CreateCell(CInt(23))
                oCell.SetCellValue(ds1.Rows(iRow)(23).ToString())
                oCell.CellStyle = oStyleBody

            Next
        Catch tex As Exception
            ' Logged and raised again as on the summary sheet, so one bad row ends the whole
            ' export rather than being skipped.
            G_objService.Sys_WriteDebug("SvcImportExcel", tex.Message)
            Throw tex
        End Try
        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' Maps currency numbers 0 to 15 to three-letter codes; for example, 1 gives "USD". Any other
    ''' number, such as 16 or a negative value, matches no case and returns the empty string.
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim result As String = ""
        Select Case lnum
            Case 0 : result = "RMB" '人民币
            Case 1 : result = "USD" '美金   
            Case 2 : result = "HKD" '港币
            Case 3 : result = "EUR" '欧元
            Case 4 : result = "JPY" '日元
            Case 5 : result = "GBP" '英镑
            Case 6 : result = "AUD" '澳大利亚元
            Case 7 : result = "SGD" '新加坡元
            Case 8 : result = "TWD" '新台币
            Case 9 : result = "CHF" '瑞士法郎
            Case 10 : result = "SEK" '瑞典克朗
            Case 11 : result = "DKK" '丹麦克朗
            Case 12 : result = "CAD" '加拿大元
            Case 13 : result = "ZAR" '南非兰特
            Case 14 : result = "NZD" '新西兰元
            Case 15 : result = "NOK" '挪威克朗
        End Select
        Return result
    End Function


End Class
