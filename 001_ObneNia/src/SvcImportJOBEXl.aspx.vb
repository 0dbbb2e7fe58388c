''' <summary>
''' Builds an Excel (.xls) report from a filtered SQL query and sends it to the browser as a file
''' download. Page_Load decodes the Base64 MatchSQL request value, appends the raw StrSQL value, and
''' passes the combined text to ImPortExcel. ImPortExcel places that text after "where 1=1" in both
''' its main query and a per-bill detail query. It lays out a title row and a 17-column header row,
''' then writes one sheet row per grouped result row, merging column 0 and filling bill-level
''' figures only on the first row of each MasterCode. The finished workbook comes back through the
''' ByRef parameter, and Page_Load writes it to the response and ends the request.
''' </summary>
Public Class SvcImportJOBEXl
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents BtnSelect As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Raw request values: lSql holds the Base64-encoded filter from MatchSQL and lTSQL the plain
    ''' filter text from StrSQL.
    ''' </summary>
    Public lSql As String
    Public lTSQL As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strAttSQL As String
        Dim oWork As New NPOI.HSSF.UserModel.HSSFWorkbook
        ' The workbook created above is discarded, so oWork stays Nothing unless ImPortExcel
        ' finishes and assigns it.
        oWork = Nothing
        lSql = Request("MatchSQL")
        lTSQL = Request("StrSQL")
        ' The decoded MatchSQL text comes first and StrSQL is appended directly. The result is
        ' placed right after "where 1=1 ", so it must be empty or begin with a connector such as "
        ' and ...".
        strAttSQL = G_objService.SB_Base64Decode(lSql) & lTSQL
        ImPortExcel(strAttSQL, oWork)

        Dim filename As String = "JOBNewShow.xls"
        If oWork Is Nothing Then Exit Sub

        Try
            Response.Clear()
            Response.ContentType = "application/x-excel"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            ' The filename is URL-encoded as UTF-8 so the Content-Disposition header carries only
            ' ASCII characters.
            Response.AddHeader("Content-Disposition", "attachment;filename=" & System.Web.HttpUtility.UrlEncode(filename, System.Text.Encoding.UTF8))
            ' Write serialises the whole .xls into the output stream; a failure here is only
            ' logged, and the request still ends below.
            oWork.Write(Response.OutputStream)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try
        oWork = Nothing
        ' Ending the response keeps the page markup from being appended after the workbook bytes.
        Response.End()
    End Sub


    ''' <summary>
    ''' Builds the sheet in a local Book: row 0 is the title, row 1 the headers, and data starts at
    ''' row 2. Book is handed to oWork only after every row is written, and any error is logged and
    ''' rethrown, leaving oWork untouched.
    ''' </summary>
    Private Sub ImPortExcel(strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook)
        Dim Book = New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim Sheet As NPOI.SS.UserModel.ISheet
        Dim Row As NPOI.SS.UserModel.IRow
        Dim Cell As NPOI.SS.UserModel.ICell
        Dim cellStyle As NPOI.SS.UserModel.ICellStyle
        Dim CellFont As NPOI.SS.UserModel.IFont
        Dim lStyle As NPOI.SS.UserModel.ICellStyle
        Dim lFont As NPOI.SS.UserModel.IFont

        Sheet = Book.CreateSheet("JOBNew Inv.")
        Row = Sheet.CreateRow(0)
        ' Row heights are in twentieths of a point, so 960 gives a 48-point title row. The header
        ' row uses 1200 (60 pt) and the data rows 800 (40 pt).
        Row.Height = 960
        cellStyle = Book.CreateCellStyle()
        cellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        cellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        cellStyle.WrapText = True
        CellFont = Book.CreateFont()
        CellFont.Boldweight = Short.MaxValue
        ' FontHeight is also in twentieths of a point: 520 gives a 26-point title, and the later
        ' 200 gives 10-point header and data text.
        CellFont.FontHeight = 520
        CellFont.FontName = "Arial Black"
        cellStyle.SetFont(CellFont)
        ' Merges row 0 across columns 0 to 16, the full width of the 17 header columns, so the
        ' title is centred over the table.
        Sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 16))
        Cell = Row.CreateCell(0)
        Cell.SetCellValue("分单报表")
        Cell.CellStyle = cellStyle
        ' Freezes two columns and two rows, so the title, the header row and the first two data
        ' columns stay in view while scrolling.
        Sheet.CreateFreezePane(2, 2, 2, 2)
        ' Widths are in 1/256 of a character, so 4500 is about 17.6 characters for each of the 17
        ' columns.
        Sheet.SetColumnWidth(0, 4500)
        Sheet.SetColumnWidth(1, 4500)
        Sheet.SetColumnWidth(2, 4500)
        Sheet.SetColumnWidth(3, 4500)
        Sheet.SetColumnWidth(4, 4500)
        Sheet.SetColumnWidth(5, 4500)
        Sheet.SetColumnWidth(6, 4500)
        Sheet.SetColumnWidth(7, 4500)
        Sheet.SetColumnWidth(8, 4500)
        Sheet.SetColumnWidth(9, 4500)
        Sheet.SetColumnWidth(10, 4500)
        Sheet.SetColumnWidth(11, 4500)
        Sheet.SetColumnWidth(12, 4500)
        Sheet.SetColumnWidth(13, 4500)
        Sheet.SetColumnWidth(14, 4500)
        Sheet.SetColumnWidth(15, 4500)
        Sheet.SetColumnWidth(16, 4500)

        lStyle = Book.CreateCellStyle()
        lFont = Book.CreateFont()
        lStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        lStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        lStyle.WrapText = True
        lStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        lStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        lStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        lStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium

        lFont.Boldweight = Short.MaxValue
        lFont.FontHeight = 200
        lFont.FontName = "Arial"
        lStyle.SetFont(lFont)

        Row = Nothing
        Row = Sheet.CreateRow(1)
        Row.Height = 1200
        Cell = Nothing
        Cell = Row.CreateCell(0)
        ' Header labels for columns 0 to 16. The data loop fills the same indexes from named
        ' result columns, so a label and its value must be moved together.
        Cell.SetCellValue("JBONO")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(1)
        Cell.SetCellValue("客户PO")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(2)
        Cell.SetCellValue("英文牌号")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(3)
        Cell.SetCellValue("重量")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(4)
        Cell.SetCellValue("贸易方式")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(5)
        Cell.SetCellValue("件数")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(6)
        Cell.SetCellValue("20尺箱数")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(7)
        Cell.SetCellValue("40尺箱数")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(8)
        Cell.SetCellValue("毛重")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(9)
        Cell.SetCellValue("制单计重")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(10)
        Cell.SetCellValue("制单体积")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(11)
        Cell.SetCellValue("部门")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(12)
        Cell.SetCellValue("操作员")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(13)
        Cell.SetCellValue("费用名称")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(14)
        Cell.SetCellValue("费用金额")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(15)
        Cell.SetCellValue("客服")
        Cell.CellStyle = lStyle
        Cell = Nothing
        Cell = Row.CreateCell(16)
        Cell.SetCellValue("销售")
        Cell.CellStyle = lStyle
        Dim strSQL As String
        Dim strRowSQL As String
        ' Main query: one row per combination of bill, order item, staff names and fee type.
        ' SvcAccount is left-joined, so a bill with no fee lines still yields a row, with an empty
        ' fee name and an amount of 0.
        strSQL = "select SvcHBill.MasterCode, OMSLSOrder.POSONo, OMSLSOrderItem.CargoNameE, OMSLSOrderItem.OrderNetWT, SvcHBill.TradeModeType"
        strSQL = strSQL & ",SvcHBill.PreQty,''as'20GP','' as'40GP' ,SvcHBill.PreWT,SvcHBill.PreFeeWeightCount,SvcHBill.PreVol,HOPNo.EmployeeNameC,SectionNo.SectionNameC,HBLSalesNo.EmployeeNamec as SaleNameC ,CusPerNo.EmployeeNamec as SopNameC"
        ' Fee types '087' and '057' get fixed labels and any other type gets an empty one. Because
        ' FeeTypeNo is grouped, each other type still forms its own row, with amount 0.
        strSQL = strSQL & ",(Case SvcAccount.FeeTypeNo when '087' then '国外段' when '057' then '国内段' else '' end) as '费用名称'"
        ' The CASE sums only '087' and '057' amounts within each group. For example, '087' lines
        ' of 100 and 50 plus a '057' line of 30 give two rows, 150 and 30.
        strSQL = strSQL & ",sum(Case SvcAccount.FeeTypeNo when '087' then SvcAccount.TotalFeeAmount when '057' then SvcAccount.TotalFeeAmount  else 0 end) as '费用金额'  "
        strSQL = strSQL & " from SvcHBill "
        strSQL = strSQL & " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID " & _
        "  inner join SvcOrderPort on SvcHBill.OrderPortID=SvcOrderPort.OrderPortID " & _
        "  inner join SvcOrderSea on SvcHBill.OrderSeaID=SvcOrderSea.OrderSeaID " & _
        "  inner join  SvcOrderBill on SvcOrderBill.OrderBillID=SvcHBill.OrderBillID   " & _
        ""

        strSQL = strSQL & " inner join OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID  and SvcHBill.DeleteFlag =0 inner join SvcOrderCustom on SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID " & _
            "  inner join MTObject As CustomerNo on SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo " & _
            "  LEFT join  MTVessle As VessleNo on SvcOrderBill.VessleNo = VessleNo.VessleNo " & _
            "  left join MTObject As OdrCarrierObject on SvcOrderBill.CarrierNo = OdrCarrierObject.ObjectNo " & _
            "  left join MTPort As LoadingPortNo on SvcOrderPort.LoadingPortNo = LoadingPortNo.PortNo " & _
            "  left join MTPort As DeliveryPortNo on SvcOrderPort.DeliveryPortNo = DeliveryPortNo.PortNo " & _
            "  left join MTObject As AgentNO on OMSLSOrder.AgentNO = AgentNO.ObjectNo  " & _
            "  left join MTObject As CustomObject on SvcOrderCustom.CustomAgentNo = CustomObject.ObjectNo " & _
            "  left join MTEmployee As HOPNo on SvcHBill.HOPNo = HOPNo.EmployeeNo  " & _
            "  left join MTEmployee As CusPerNo on SvcHBill.CusPerNo = CusPerNo.EmployeeNo    " & _
            "  left join MTEmployee As HBLSalesNo on SvcHBill.HBLSalesNo = HBLSalesNo.EmployeeNo      " & _
            "  left join MTDepartment As DepartmentNo  on SvcHBill.DepartmentNo = DepartmentNo.DepartmentNo " & _
            ""

        strSQL = strSQL & " left join MTObject As BookingAgentNo on SvcOrderBill.BookingAgentNo = BookingAgentNo.ObjectNo" & _
            ""
        strSQL = strSQL & " inner join OMSLSOrderItem on OMSLSOrder.OMSLSOrderID =OMSLSOrderItem.OMSLSOrderID " & _
            " left join SvcAccount ON SvcHBill.HBillID =SvcAccount.HBillID " & _
            " left join MTSection as SectionNo on SvcHBill.OPSessionNo =SectionNo.SectionNo"
        strSQL = strSQL & " where 1=1 "
        strSQL = strSQL & strAttSQL
        strSQL = strSQL & " group by SvcHBill.MasterCode,OMSLSOrder.POSONo,OMSLSOrderItem.CargoNameE,OMSLSOrderItem.OrderNetWT,SvcHBill.TradeModeType"
        strSQL = strSQL & ",SvcHBill.PreQty,SvcHBill.PreWT,SvcHBill.PreFeeWeightCount,SvcHBill.PreVol,HOPNo.EmployeeNameC,SectionNo.SectionNameC,HBLSalesNo.EmployeeNamec,CusPerNo.EmployeeNamec"
        strSQL = strSQL & ",SvcAccount.FeeTypeNo"
        ' Sorting by MasterCode first keeps all rows of one bill adjacent, which the merge and
        ' TmpNum logic in the loop depends on.
        strSQL = strSQL & " order by SvcHBill.MasterCode,'费用名称' desc"
        ' Data style: centred, wrapped, 10-point Arial, no borders. The title cell keeps the
        ' earlier style object that this variable held.
        cellStyle = Book.CreateCellStyle()
        CellFont = Book.CreateFont()
        cellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        cellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        cellStyle.WrapText = True

        CellFont.Boldweight = Short.MaxValue
        CellFont.FontHeight = 200
        CellFont.FontName = "Arial"
        cellStyle.SetFont(CellFont)
        Try
            Dim mTable As DataTable
            Dim rowTable As DataTable
            mTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            Dim TmpNum As Integer
            TmpNum = 0
            ' Result row j goes to sheet row j+2, below the title and header rows.
            For j As Integer = 0 To mTable.Rows.Count - 1
                Row = Sheet.CreateRow(j + 2)
                Row.Height = 800
                ' Detail query, run for every result row: it matches the main query with the same
                ' filter but is limited to this row's MasterCode. Its row count is therefore the
                ' number of sheet rows the bill spans.
                strRowSQL = "select SvcHBill.MasterCode, OMSLSOrder.POSONo, OMSLSOrderItem.CargoNameE, OMSLSOrderItem.OrderNetWT, SvcHBill.TradeModeType"
                strRowSQL = strRowSQL & ",SvcHBill.PreQty,''as'20GP','' as'40GP' ,SvcHBill.PreWT,SvcHBill.PreFeeWeightCount,SvcHBill.PreVol,HOPNo.EmployeeNameC,SectionNo.SectionNameC,HBLSalesNo.EmployeeNamec as SaleNameC ,CusPerNo.EmployeeNamec as SopNameC"
                strRowSQL = strRowSQL & ",(Case SvcAccount.FeeTypeNo when '087' then '国外段' when '057' then '国内段' else '' end) as '费用名称'"
                strRowSQL = strRowSQL & ",sum(Case SvcAccount.FeeTypeNo when '087' then SvcAccount.TotalFeeAmount when '057' then SvcAccount.TotalFeeAmount  else 0 end) as '费用金额'  "
                strRowSQL = strRowSQL & " from SvcHBill "
                strRowSQL = strRowSQL & " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID " & _
                "  inner join SvcOrderPort on SvcHBill.OrderPortID=SvcOrderPort.OrderPortID " & _
                "  inner join SvcOrderSea on SvcHBill.OrderSeaID=SvcOrderSea.OrderSeaID " & _
                "  inner join  SvcOrderBill on SvcOrderBill.OrderBillID=SvcHBill.OrderBillID   " & _
                ""
                strRowSQL = strRowSQL & " inner join OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID  and SvcHBill.DeleteFlag =0 inner join SvcOrderCustom on SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID " & _
                    "  inner join MTObject As CustomerNo on SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo " & _
                    "  LEFT join  MTVessle As VessleNo on SvcOrderBill.VessleNo = VessleNo.VessleNo " & _
                    "  left join MTObject As OdrCarrierObject on SvcOrderBill.CarrierNo = OdrCarrierObject.ObjectNo " & _
                    "  left join MTPort As LoadingPortNo on SvcOrderPort.LoadingPortNo = LoadingPortNo.PortNo " & _
                    "  left join MTPort As DeliveryPortNo on SvcOrderPort.DeliveryPortNo = DeliveryPortNo.PortNo " & _
                    "  left join MTObject As AgentNO on OMSLSOrder.AgentNO = AgentNO.ObjectNo  " & _
                    "  left join MTObject As CustomObject on SvcOrderCustom.CustomAgentNo = CustomObject.ObjectNo " & _
                    "  left join MTEmployee As HOPNo on SvcHBill.HOPNo = HOPNo.EmployeeNo " & _
                    "  left join MTEmployee As CusPerNo on SvcHBill.CusPerNo = CusPerNo.EmployeeNo    " & _
                    "  left join MTEmployee As HBLSalesNo on SvcHBill.HBLSalesNo = HBLSalesNo.EmployeeNo" & _
                    "  left join MTDepartment As DepartmentNo  on SvcHBill.DepartmentNo = DepartmentNo.DepartmentNo " & _
                    ""
                strRowSQL = strRowSQL & " left join MTObject As BookingAgentNo on SvcOrderBill.BookingAgentNo = BookingAgentNo.ObjectNo" & _
                    ""
                strRowSQL = strRowSQL & " inner join OMSLSOrderItem on OMSLSOrder.OMSLSOrderID =OMSLSOrderItem.OMSLSOrderID " & _
                    " left join SvcAccount ON SvcHBill.HBillID =SvcAccount.HBillID " & _
                    " left join MTSection as SectionNo on SvcHBill.OPSessionNo =SectionNo.SectionNo"
                ' Single quotes in MasterCode are doubled so the value stays inside the SQL string
                ' literal.
                strRowSQL = strRowSQL & " where 1=1 " & " and " & " SvcHBill.MasterCode ='" & Replace(mTable.Rows(j)("MasterCode").ToString, "'", "''") & "' "
                strRowSQL = strRowSQL & strAttSQL
                strRowSQL = strRowSQL & " group by SvcHBill.MasterCode,OMSLSOrder.POSONo,OMSLSOrderItem.CargoNameE,OMSLSOrderItem.OrderNetWT,SvcHBill.TradeModeType"
                strRowSQL = strRowSQL & ",SvcHBill.PreQty,SvcHBill.PreWT,SvcHBill.PreFeeWeightCount,SvcHBill.PreVol,HOPNo.EmployeeNameC,SectionNo.SectionNameC ,HBLSalesNo.EmployeeNamec,CusPerNo.EmployeeNamec"
                strRowSQL = strRowSQL & ",SvcAccount.FeeTypeNo"
                strRowSQL = strRowSQL & " order by SvcHBill.MasterCode,'费用名称' desc"
                rowTable = G_objService.DB_ExecSelectSQLTable(strRowSQL, False)
                ' TmpNum counts whether the bill-level cells have been written for the current
                ' MasterCode. It returns to 0 whenever MasterCode differs from the previous row,
                ' marking a new bill.
                If j > 0 Then
                    If mTable.Rows(j)("MasterCode") <> mTable.Rows(j - 1)("MasterCode") Then
                        TmpNum = 0
                    End If
                End If
                ' Bill-level cells are written only on a bill's first row and only when the detail
                ' query found rows. Later rows of the same bill leave columns 0, 3 to 5 and 8 to
                ' 10 empty.
                If rowTable.Rows.Count > 0 Then
                    If TmpNum > 0 Then
                    Else
                        ' Merges column 0 down over the bill's rows. A bill starting at j = 4 with
                        ' 3 detail rows merges sheet rows 6 to 8, while a one-row bill needs no
                        ' merge.
                        If rowTable.Rows.Count > 1 Then Sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(j + 2, j + rowTable.Rows.Count + 1, 0, 0))
                        Cell = Nothing
                        Cell = Row.CreateCell(0)
                        Cell.SetCellValue(mTable.Rows(j)("MasterCode").ToString)
                        Cell.CellStyle = cellStyle

                        Cell = Nothing
                        Cell = Row.CreateCell(3)
                        Cell.SetCellValue(mTable.Rows(j)("OrderNetWT").ToString)
                        Cell.CellStyle = cellStyle
                        Cell = Nothing
                        Cell = Row.CreateCell(4)
                        Cell.SetCellValue(mTable.Rows(j)("TradeModeType").ToString)
                        Cell.CellStyle = cellStyle
                        Cell = Nothing

                        Cell = Row.CreateCell(5)
                        Cell.SetCellValue(mTable.Rows(j)("PreQty").ToString)
                        Cell.CellStyle = cellStyle
                        Cell = Nothing
                        Cell = Row.CreateCell(8)
                        Cell.SetCellValue(mTable.Rows(j)("PreWT").ToString)
                        Cell.CellStyle = cellStyle
                        Cell = Nothing
                        Cell = Row.CreateCell(9)
                        Cell.SetCellValue(mTable.Rows(j)("PreFeeWeightCount").ToString)
                        Cell.CellStyle = cellStyle
                        Cell = Nothing
                        Cell = Row.CreateCell(10)
                        Cell.SetCellValue(mTable.Rows(j)("PreVol").ToString)
                        Cell.CellStyle = cellStyle

                        ' Marks the bill as written, so the following rows with the same
                        ' MasterCode skip this block.
                        TmpNum = TmpNum + 1
                    End If

                End If

                ' Per-row cells written on every result row: PO number, cargo name, section, staff
                ' names, and the fee label and amount of this row's fee type.
                Cell = Nothing
                Cell = Row.CreateCell(1)
                Cell.SetCellValue(mTable.Rows(j)("POSONo").ToString)
                Cell.CellStyle = cellStyle


                Cell = Nothing
                Cell = Row.CreateCell(2)
                Cell.SetCellValue(mTable.Rows(j)("CargoNameE").ToString)
                Cell.CellStyle = cellStyle


                Cell = Nothing
                Cell = Row.CreateCell(11)
                Cell.SetCellValue(mTable.Rows(j)("SectionNameC").ToString)
                Cell.CellStyle = cellStyle
                Cell = Nothing
                Cell = Row.CreateCell(12)
                ' Column 12 takes the HOPNo employee name, column 15 the CusPerNo name (SopNameC)
                ' and column 16 the HBLSalesNo name (SaleNameC).
                Cell.SetCellValue(mTable.Rows(j)("EmployeeNameC").ToString)
                Cell.CellStyle = cellStyle
                Cell = Nothing
                Cell = Row.CreateCell(13)
                Cell.SetCellValue(mTable.Rows(j)("费用名称").ToString)
                Cell.CellStyle = cellStyle
                Cell = Nothing
                Cell = Row.CreateCell(14)
                Cell.SetCellValue(mTable.Rows(j)("费用金额").ToString)
                Cell.CellStyle = cellStyle
                Cell = Nothing
                Cell = Row.CreateCell(15)
                Cell.SetCellValue(mTable.Rows(j)("SopNameC").ToString)
                Cell.CellStyle = cellStyle
                Cell = Nothing
                Cell = Row.CreateCell(16)
                Cell.SetCellValue(mTable.Rows(j)("SaleNameC").ToString)
                Cell.CellStyle = cellStyle

            Next

        Catch ex As Exception
            ' Errors from either query or from building cells are logged and rethrown, so oWork is
            ' never assigned and the exception propagates to Page_Load.
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        ' Hands the finished workbook to the caller; it stays reachable through oWork after the
        ' local references are cleared.
        oWork = Book
        Sheet = Nothing
        Book = Nothing
    End Sub
End Class
