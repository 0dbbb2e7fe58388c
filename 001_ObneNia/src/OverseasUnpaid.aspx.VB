Imports System.Web.UI
Imports NPOI.HSSF.UserModel
Public Class OverseasUnpaid
    Inherits WelraVio.SysPageBase
    Public lSql, lTSQL As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Response.Write("<script>window.close();</script>")
        Dim oWork As New HSSFWorkbook()

        lSql = G_objService.SB_Base64Decode(Request("MatchSQL"))
        lTSQL = G_objService.SB_MyTrim(Request("StrSQL"))
        Dim strAttSQL As String = System.Web.HttpUtility.UrlDecode(lSql) & lTSQL

        ImPortExcel(strAttSQL, oWork)


        ImPortACCExl(strAttSQL, oWork)
        Dim lnm As String = "海外代理未付款.xls"


        If oWork Is Nothing Then Exit Sub
        Try
            Response.Clear()
            Response.ContentType = "application/x-excel"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            Response.AddHeader("Content-Disposition", "attachment;filename=" & System.Web.HttpUtility.UrlEncode(lnm, System.Text.Encoding.UTF8))
            oWork.Write(Response.OutputStream)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try


        oWork = Nothing
        Response.End()
    End Sub
    Private Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)

        Dim oRT As DataTable
        Dim lSQLW, lSQLF, lcox As String
        Dim oSheet As NPOI.SS.UserModel.ISheet
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell
        Dim oStyleL As NPOI.SS.UserModel.ICellStyle
        Dim oBoldFontC As NPOI.SS.UserModel.IFont
        Dim oStyle As NPOI.SS.UserModel.ICellStyle
        Dim oBoldFont As NPOI.SS.UserModel.IFont
        Dim oBoFont As NPOI.SS.UserModel.IFont

        oSheet = oWork.CreateSheet("海外代理未收款")
        oRow = oSheet.CreateRow(0)
        oRow.Height = 960
        Dim oStyLT As NPOI.SS.UserModel.ICellStyle

        oStyLT = oWork.CreateCellStyle()

        oStyLT.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oStyLT.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oStyLT.WrapText = True
        oBoldFont = oWork.CreateFont()
        oBoldFont.Boldweight = Short.MaxValue
        oBoldFont.FontHeight = CType(270, Short)
        oBoldFont.FontName = "Arial Black"
        oStyLT.SetFont(oBoldFont)
        Dim oRTF As DataTable
        lcox = "select distinct YEAR(SvcHBill.MakingDate),Month(SvcHBill.MakingDate)"
        lcox = lcox & " from SvcHBill " & _
        "right join (select SvcHBill.HBillID, " & _
        "isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0) fee,SvcAccount.CurrencyType " & _
        "from  SvcHBill " & _
        "left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID  "
        lcox = lcox & " where (svcaccount.TotalFeeAmount -svcaccount.OverFeeAmount)>0 and  SvcAccount.ConfirmFlag=1  " & _
        "group by SvcHBill.HBillID,SvcAccount.CurrencyType  " & _
        "having  isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0)>0)a on a.HBillID=SvcHBill.HBillID  " & _
        "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where RemberCode is not null and (MTObject.ObjTypeIdx  & Power(2,13))!=0  and SvcHBill.MakingDate>'1900-01-01'" & strAttSQL
        oRTF = G_objService.DB_ExecSelectSQLTable(lcox, False)
        If oRTF.Rows.Count > 0 Then
            For xj As Integer = 0 To oRTF.Rows.Count + 2
                oSheet.SetColumnWidth(xj, 4500)
            Next
        End If

        oRT = G_objService.DB_ExecSelectSQLTable("select distinct MIN(SvcHBill.MakingDate),MAX(SvcHBill.MakingDate) from SvcHBill " & _
        "right join (select SvcHBill.HBillID, " & _
        "isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0) fee,SvcAccount.CurrencyType " & _
        "from  SvcHBill " & _
        "left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID  " & _
        "where (svcaccount.TotalFeeAmount -svcaccount.OverFeeAmount)>0 and  SvcAccount.ConfirmFlag=1  " & _
        "group by SvcHBill.HBillID,SvcAccount.CurrencyType " & _
        "having  isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0)>0)a on a.HBillID=SvcHBill.HBillID  " & _
        "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where RemberCode is not null and (MTObject.ObjTypeIdx  & Power(2,13))!=0  and  SvcHBill.MakingDate>'1900-01-01' " & strAttSQL, False)
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, oRTF.Rows.Count + 2))
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("海外代理未收款")
        oCell.CellStyle = oStyLT
        oSheet.CreateFreezePane(2, 2, 2, 2)

        oStyleL = oWork.CreateCellStyle()
        oBoldFontC = oWork.CreateFont()
        oStyleL.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oStyleL.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oStyleL.WrapText = True
        oStyleL.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium
        oBoldFontC.Boldweight = Short.MaxValue
        oBoldFontC.FontHeight = CType(200, Short)
        oBoldFontC.FontName = "Arial"
        oStyleL.SetFont(oBoldFontC)

        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        oRow.Height = 1200
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("代理简称")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oStyleL


        lSQLF = ""
        If oRTF.Rows.Count > 0 Then
            For xii As Integer = 0 To oRTF.Rows.Count - 1
                Dim oStr As String = ""
                If G_objService.SB_MyVal(oRTF.Rows(xii)(1)) < 10 Then
                    oStr = G_objService.SB_MyVal(oRTF.Rows(xii)(0).ToString) & "0" & G_objService.SB_MyVal(oRTF.Rows(xii)(1).ToString)
                Else
                    oStr = G_objService.SB_MyVal(oRTF.Rows(xii)(0).ToString) & "" & G_objService.SB_MyVal(oRTF.Rows(xii)(1).ToString)
                End If
                lSQLF = lSQLF & "sum(case when YEAR(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(oRTF.Rows(xii)(0).ToString) & " and Month(SvcHBill.MakingDate)=" & G_objService.SB_MyVal(oRTF.Rows(xii)(1).ToString) & " then a.fee else 0 end),"
                oCell = Nothing
                oCell = oRow.CreateCell(xii + 2)
                oCell.SetCellValue(oStr)
                oCell.CellStyle = oStyleL
            Next
        End If
        oCell = Nothing
        oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
        oCell.SetCellValue("合计")
        oCell.CellStyle = oStyleL
        lSQLW = "select MTObject.RemberCode,a.CurrencyType," & lSQLF
        lSQLW = lSQLW & "sum(a.fee) from SvcHBill " & _
        "right join (select SvcHBill.HBillID, " & _
        "isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0) fee,SvcAccount.CurrencyType " & _
        "from  SvcHBill " & _
        "left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID  "
        lSQLW = lSQLW & " where (svcaccount.TotalFeeAmount -svcaccount.OverFeeAmount)>0 and  SvcAccount.ConfirmFlag=1  " & _
        "group by SvcHBill.HBillID,SvcAccount.CurrencyType  " & _
        "having  isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0)>0)a on a.HBillID=SvcHBill.HBillID  " & _
        "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where RemberCode is not null  and (MTObject.ObjTypeIdx  & Power(2,13))!=0"
        lSQLW = lSQLW & strAttSQL
        lSQLW = lSQLW & " group by MTObject.RemberCode,a.CurrencyType  order by a.CurrencyType"

        oStyle = oWork.CreateCellStyle()
        oBoFont = oWork.CreateFont()
        oStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oStyle.WrapText = True
        oBoFont.Boldweight = Short.MaxValue
        oBoFont.FontHeight = CType(200, Short)
        oBoFont.FontName = "Arial"
        oStyle.SetFont(oBoFont)
        Dim oStylex As NPOI.SS.UserModel.ICellStyle
        oStylex = oWork.CreateCellStyle()
        oStylex.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try
            Dim oTBf2 As DataTable
            oTBf2 = G_objService.DB_ExecSelectSQLTable(lSQLW, False)
            Dim xii As Integer = 0
            Dim lf3str As String


            lf3str = "select '',a.CurrencyType," & lSQLF
            lf3str = lf3str & "SUM(a.fee) from SvcHBill " & _
            "right join (select SvcHBill.HBillID, " & _
            "isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0) fee,SvcAccount.CurrencyType " & _
            "from  SvcHBill " & _
            "left join SvcAccount on SvcAccount.HBillID=SvcHBill.HBillID  "
            lf3str = lf3str & " where (svcaccount.TotalFeeAmount -svcaccount.OverFeeAmount)>0 and  SvcAccount.ConfirmFlag=1  " & _
            "group by SvcHBill.HBillID,SvcAccount.CurrencyType  " & _
            "having  isnull((isnull(sum(case when svcaccount.CreditDebitType =1 then svcaccount.TotalFeeAmount end),0)-isnull(sum(case when svcaccount.CreditDebitType =0 then svcaccount.TotalFeeAmount end),0)),0)>0)a on a.HBillID=SvcHBill.HBillID  " & _
            "left join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo where RemberCode is not null  and (MTObject.ObjTypeIdx  & Power(2,13))!=0"
            lf3str = lf3str & strAttSQL
            lf3str = lf3str & " group by a.CurrencyType  order by a.CurrencyType"
            oRT = G_objService.DB_ExecSelectSQLTable(lf3str, False)

            Dim lsc = 0
            For xii = 0 To oTBf2.Rows.Count - 1
                If xii > 0 Then
                    If xii = oTBf2.Rows.Count - 1 Then

                        If oTBf2.Rows(xii)("CurrencyType").ToString <> oTBf2.Rows(xii - 1)("CurrencyType").ToString Then
                            oRow = oSheet.CreateRow(xii + 2 + lsc)
                            oRow.Height = 800
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oStyle
                            If oRTF.Rows.Count > 0 Then
                                For xj As Integer = 0 To oRTF.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(xj + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(xj + 2).ToString))
                                    oCell.CellStyle = oStylex
                                Next
                            End If
                            oCell = Nothing
                            oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(oRTF.Rows.Count + 2).ToString))
                            oCell.CellStyle = oStylex

                            lsc = lsc + 1

                            oRow = oSheet.CreateRow(xii + 3 + lsc)
                            oRow.Height = 800
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oStyle
                            If oRTF.Rows.Count > 0 Then
                                For xj As Integer = 0 To oRTF.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(xj + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(xj + 2).ToString))
                                    oCell.CellStyle = oStylex
                                Next
                            End If
                            oCell = Nothing
                            oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(oRTF.Rows.Count + 2).ToString))
                            oCell.CellStyle = oStylex

                        Else
                            oRow = oSheet.CreateRow(xii + 3 + lsc)
                            oRow.Height = 800
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oStyle
                            If oRTF.Rows.Count > 0 Then
                                For xj As Integer = 0 To oRTF.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(xj + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(xj + 2).ToString))
                                    oCell.CellStyle = oStylex
                                Next
                            End If
                            oCell = Nothing
                            oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(oRTF.Rows.Count + 2).ToString))
                            oCell.CellStyle = oStylex
                        End If
                    Else
                        If oTBf2.Rows(xii)("CurrencyType").ToString <> oTBf2.Rows(xii - 1)("CurrencyType").ToString Then
                            oRow = oSheet.CreateRow(xii + 2 + lsc)
                            oRow.Height = 800
                            oCell = Nothing
                            oCell = oRow.CreateCell(0)
                            oCell.SetCellValue("合计：")
                            oCell.CellStyle = oStyle
                            If oRTF.Rows.Count > 0 Then
                                For xj As Integer = 0 To oRTF.Rows.Count - 1
                                    oCell = Nothing
                                    oCell = oRow.CreateCell(xj + 2)
                                    oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(xj + 2).ToString))
                                    oCell.CellStyle = oStylex
                                Next
                            End If
                            oCell = Nothing
                            oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
                            oCell.SetCellValue(G_objService.SB_MyVal(oRT.Rows(lsc)(oRTF.Rows.Count + 2).ToString))
                            oCell.CellStyle = oStylex
                            lsc = lsc + 1
                        End If
                    End If
                End If

                oRow = oSheet.CreateRow(xii + 2 + lsc)
                oRow.Height = 800

                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(oTBf2.Rows(xii)("RemberCode").ToString)
                oCell.CellStyle = oStyle
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(GetCurr(CInt(G_objService.SB_MyVal(oTBf2.Rows(xii)("CurrencyType").ToString))))
                oCell.CellStyle = oStyle

                If oRTF.Rows.Count > 0 Then
                    For xj As Integer = 0 To oRTF.Rows.Count - 1
                        oCell = Nothing
                        oCell = oRow.CreateCell(xj + 2)
                        oCell.SetCellValue(G_objService.SB_MyVal(oTBf2.Rows(xii)(xj + 2).ToString))
                        oCell.CellStyle = oStylex
                    Next
                End If
                oCell = Nothing
                oCell = oRow.CreateCell(oRTF.Rows.Count + 2)
                oCell.SetCellValue(G_objService.SB_MyVal(oTBf2.Rows(xii)(oRTF.Rows.Count + 2).ToString))
                oCell.CellStyle = oStylex

            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing

    End Sub
    Public Sub ImPortACCExl(ByVal strAttSQL As String, ByRef oWork As HSSFWorkbook)
        Dim lSQLW As String
        Dim oSheet As NPOI.SS.UserModel.ISheet
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell
        Dim oStyle As NPOI.SS.UserModel.ICellStyle
        Dim oBoldFont As NPOI.SS.UserModel.IFont
        Dim oBoFont As NPOI.SS.UserModel.IFont
        oSheet = oWork.CreateSheet("费用详情表")
        oRow = oSheet.CreateRow(0)
        Dim oStyleT As NPOI.SS.UserModel.ICellStyle

        oStyleT = oWork.CreateCellStyle()
        oBoFont = oWork.CreateFont()

        oStyleT.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        oStyleT.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        oStyleT.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        oStyleT.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        oStyleT.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, 6))
        oCell = oRow.CreateCell(0)

        oCell.SetCellValue("费用数据明细表")
        oCell.CellStyle = oStyleT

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

        Dim oStyleL As NPOI.SS.UserModel.ICellStyle
        oStyleL = oWork.CreateCellStyle()
        oBoldFont = oWork.CreateFont()
        oStyleL.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oStyleL.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oStyleL.WrapText = True
        oStyleL.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        oStyleL.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium
        oBoldFont.Boldweight = Short.MaxValue
        oBoldFont.FontHeight = CType(200, Short)
        oBoldFont.FontName = "Arial"

        oStyleL.SetFont(oBoldFont)

        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        oRow.Height = 1200
        oCell = Nothing
        oCell = oRow.CreateCell(0)
        oCell.SetCellValue("工作号")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(1)
        oCell.SetCellValue("业务时间")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(2)
        oCell.SetCellValue("月份")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(3)
        oCell.SetCellValue("结算单位")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(4)
        oCell.SetCellValue("币种")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(5)
        oCell.SetCellValue("已核销金额")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(6)
        oCell.SetCellValue("未核销金额")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(7)
        oCell.SetCellValue("接单分公司")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(8)
        oCell.SetCellValue("操作分公司")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(9)
        oCell.SetCellValue("利润中心")
        oCell.CellStyle = oStyleL

        oCell = Nothing
        oCell = oRow.CreateCell(10)
        oCell.SetCellValue("业务部门")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(11)
        oCell.SetCellValue("操作部门")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(12)
        oCell.SetCellValue("税务发票号")
        oCell.CellStyle = oStyleL

        oCell = Nothing
        oCell = oRow.CreateCell(13)
        oCell.SetCellValue("对账日期")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(14)
        oCell.SetCellValue("开票日期")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(15)
        oCell.SetCellValue("核销日期")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(16)
        oCell.SetCellValue("核销单编号")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(17)
        oCell.SetCellValue("费用名称")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(18)
        oCell.SetCellValue("应收")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(19)
        oCell.SetCellValue("应付")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(20)
        oCell.SetCellValue("本位币应收")
        oCell.CellStyle = oStyleL

        oCell = Nothing
        oCell = oRow.CreateCell(21)
        oCell.SetCellValue("本位币应付")
        oCell.CellStyle = oStyleL

        oCell = Nothing
        oCell = oRow.CreateCell(22)
        oCell.SetCellValue("锁定日期")
        oCell.CellStyle = oStyleL
        oCell = Nothing
        oCell = oRow.CreateCell(23)
        oCell.SetCellValue("备注")
        oCell.CellStyle = oStyleL

        oStyle = oWork.CreateCellStyle()
        oBoFont = oWork.CreateFont()
        oStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        oStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        oStyle.WrapText = True

        oBoFont.Boldweight = Short.MaxValue
        oBoFont.FontHeight = CType(200, Short)
        oBoFont.FontName = "Arial"
        oStyle.SetFont(oBoFont)
        Dim oRT As DataTable
        lSQLW = "select MasterCode,Convert(varchar(100),(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),23),left(convert(varchar,(case when svchbill.ImExType =0 then svchbill.ETDDate when svchbill.airseatype=3 then svchbill.MakingDate else svchbill. ETADate end),21),7),obj.ObjectNameC, SvcAccount.CurrencyType, " & _
" (SvcAccount.OverFeeAmount), (SvcAccount.TotalFeeAmount - SvcAccount.OverFeeAmount), depno.DepartmentNameC, opdepno.DepartmentNameC,cosse.SectionNameC, MTSection.SectionNameC,ses.SectionNameC, SvcAccount.InvoiceCode, SvcAccount.FinOverDate, SvcAccount.PrintDate, SvcAccount.OverDate,dbo.Fun_FMSFinvoercode(SvcAccount.AccountID) , MTFeeType.FeeTypeNameC, "
        lSQLW = lSQLW & "(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount else 0 end),(case when SvcAccount.CreditDebitType=1 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),(case when SvcAccount.CreditDebitType=0 then SvcAccount.TotalFeeAmount*(case when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 0 end) else 0 end),"
        lSQLW = lSQLW & " SvcHBill.MBLClosedate,SvcOrderFee.OrderFeeNote from  SvcHBill " & _
"inner join SvcOrderCustomer on SvcOrderCustomer.OrderCustomerID =SvcHBill.OrderCustomerID " & _
"inner join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID left join SvcOrderFee on SvcOrderFee.AccountID =SvcAccount.AccountID left join MTObject obj on obj.ObjectNo=svcaccount.FeeObjectNo "
        lSQLW = lSQLW & "left join MTDepartment depno  on depno.DepartmentNo=SvcHBill.DepartmentNo left join MTDepartment opdepno on opdepno.DepartmentNo =SvcHBill.OPDepNo left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo left join MTFeeType on MTFeeType.FeeTypeNo =SvcAccount.FeeTypeNo  left join MTSection ses on ses.SectionNo =SvcHBill.SectionNo left join MTSection cosse on cosse.SectionNo=svcaccount.Costcenter"
        lSQLW = lSQLW & " where  SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 and  (svcaccount.TotalFeeAmount -svcaccount.OverFeeAmount)>0 and  SvcAccount.ConfirmFlag=1 "
        lSQLW = lSQLW & strAttSQL
        oRT = G_objService.DB_ExecSelectSQLTable(lSQLW, False)
        Dim oStylex As NPOI.SS.UserModel.ICellStyle
        oStylex = oWork.CreateCellStyle()
        oStylex.DataFormat = NPOI.HSSF.UserModel.HSSFDataFormat.GetBuiltinFormat("0.00")
        Try

            For i As Integer = 0 To oRT.Rows.Count - 1
                oRow = oSheet.CreateRow(i + 2)
                oRow.Height = 800
                oCell = Nothing
                oCell = oRow.CreateCell(0)
                oCell.SetCellValue(oRT.Rows(i)(0).ToString)
                oCell.CellStyle = oStyle
                oCell = Nothing
                oCell = oRow.CreateCell(1)
                oCell.SetCellValue(oRT.Rows(i)(1).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(2)
                oCell.SetCellValue(oRT.Rows(i)(2).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(3)
                oCell.SetCellValue(oRT.Rows(i)(3).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(4)
                oCell.SetCellValue(GetCurr(CInt(oRT.Rows(i)(4).ToString)))
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(5)
                oCell.SetCellValue(oRT.Rows(i)(5).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(6)
                oCell.SetCellValue(oRT.Rows(i)(6).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(7)
                oCell.SetCellValue(oRT.Rows(i)(7).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(8)
                oCell.SetCellValue(oRT.Rows(i)(8).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(9)
                oCell.SetCellValue(oRT.Rows(i)(9).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(10)
                oCell.SetCellValue(oRT.Rows(i)(10).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(11)
                oCell.SetCellValue(oRT.Rows(i)(11).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(12)
                oCell.SetCellValue(oRT.Rows(i)(12).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(13)
                oCell.SetCellValue(oRT.Rows(i)(13).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(14)
                oCell.SetCellValue(oRT.Rows(i)(14).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(15)
                oCell.SetCellValue(oRT.Rows(i)(15).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(16)
                oCell.SetCellValue(oRT.Rows(i)(16).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(17)
                oCell.SetCellValue(oRT.Rows(i)(17).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(18)
                oCell.SetCellValue(oRT.Rows(i)(18).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(19)
                oCell.SetCellValue(oRT.Rows(i)(19).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(20)
                oCell.SetCellValue(oRT.Rows(i)(20).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(21)
                oCell.SetCellValue(oRT.Rows(i)(21).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(22)
                oCell.SetCellValue(oRT.Rows(i)(22).ToString)
                oCell.CellStyle = oStyle

                oCell = Nothing
                oCell = oRow.CreateCell(23)
                oCell.SetCellValue(oRT.Rows(i)(23).ToString)
                oCell.CellStyle = oStyle


            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing

    End Sub
    Function GetCurr(ByVal lnum As Integer) As String
        Dim ostr As String = ""
        Select Case lnum
            Case 0
                ostr = "RMB"
            Case 1
                ostr = "USD"
            Case 2
                ostr = "HKD"
            Case 3
                ostr = "EUR"
            Case 4
                ostr = "JPY"
            Case 5
                ostr = "GBP"
            Case 6
                ostr = "AUD"
            Case 7
                ostr = "SGD"
            Case 8
                ostr = "TWD"
            Case 9
                ostr = "CHF"
            Case 10
                ostr = "SEK"
            Case 11
                ostr = "DKK"
            Case 12
                ostr = "CAD"
            Case 13
                ostr = "ZAR"
            Case 14
                ostr = "NZD"
            Case 15
                ostr = "NOK"
        End Select
        Return ostr
    End Function
End Class
