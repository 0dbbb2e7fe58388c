' Finishes house bills, checks customer codes for duplicates, books payment vouchers for invoices
' and imports job rows from Excel, all through queries run on the shared G_objService. GetInvoNote
' fills a note template with values from one house bill's query row. The two Chk functions report
' where a code is already used. MakeBRIVEVIOFinVoucher saves a voucher, writes off each of the
' invoice's accounts against it, then generates ledger entries. DoFinishInt and DoFinishSave both
' load the base record, set the finish flags, save, refresh status and log; only DoFinishInt
' checks preconditions first. Results and messages reach callers through return values,
' strErrorMsg and ByRef arguments.
Imports Fennoza.DorneZo
Imports AWSvcMain
Imports AWFinMain
Imports OfficeOpenXml
Imports System.Drawing
Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

    '获取分单服务注意事项信息
    Public Shared Function GetInvoNote(ByVal G_objService As CalvoBex.SysServer, ByVal strRulNote As String, ByVal lHBLID As Integer) As String
        ' Builds the note by running one query for the house bill and replacing each placeholder
        ' in strRulNote with the matching column of the first row.
        Dim dttTemp As DataTable
        Dim rsTemp As DataRow
        Dim strInvoNote As String = strRulNote
        '映射规则
        Dim DicKey As New Dictionary(Of String, String)
        ' Keys are placeholder tokens and values are column names of the query below. Several
        ' tokens share CustomerCode. Tokens that start with a shorter token's text are added first
        ' (@JOB before @J, @AC before @A), so if the keys are visited in the order added, the
        ' longer token is replaced before the shorter one can consume its prefix.
        DicKey.Add("@PO", "POSONO")
        DicKey.Add("@JOB", "MasterCode")
        DicKey.Add("@VENDOR", "HBLConChar")
        DicKey.Add("@Link", "Link")
        DicKey.Add("@U", "CustomerCode")
        DicKey.Add("@C", "CustomerCode")
        DicKey.Add("@AC", "CustomerCode")
        DicKey.Add("@A", "CustomerCode")
        DicKey.Add("@J", "CustomerCode")
        DicKey.Add("@DR", "DRCode")
        DicKey.Add("@EDI", "EDI")

        ' Chinese tokens for house bill number, master bill number, customer number, vessel name
        ' and voyage, mapped the same way.
        DicKey.Add("@分单号", "BLCode")
        DicKey.Add("@主单号", "DRCode")
        DicKey.Add("@客户编号", "CustomerCode")
        DicKey.Add("@船名", "VessleNameC")
        DicKey.Add("@航次", "VessleName")


        '根据分单号取相关信息
        Dim strSelInvoNote As String = ""
        ' DRCode comes back as the trimmed carrier code, a dash and the bill number, so "CA" and
        ' "1234" give "CA-1234". Link joins contact name and phone with a colon. EDI is the
        ' literal text "EDI".
        strSelInvoNote = "select POSONO,MasterCode,HBLConChar,(MTContact.ContactNameC+':'+SvcOrderCustomer.Tel) as Link,'U#'U,'EDI' EDI,SvcOrderCustomer.CustomerCode,rtrim(SvcOrderBill.AirCarrierCode)+'-'+SvcOrderBill.DRCode DRCode,SvcHBill.BLCode"
        strSelInvoNote &= ",MTVessle.VessleNameC,SvcHBill.VessleName"
        strSelInvoNote &= " from SvcHBill "
        strSelInvoNote &= " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID "
        strSelInvoNote &= " inner join SvcOrderBill on SvcOrderBill .OrderBillID =SvcHBill .OrderBillID "
        ' The HBillID filter sits in the inner join condition, so the result holds only this house
        ' bill. The left joins keep the row when no contact or vessel matches.
        strSelInvoNote &= " and SvcHBill.HBillID =" & lHBLID
        strSelInvoNote &= " left join MTContact on   SvcOrderCustomer.Contactor=MTContact.ContactNo "
        strSelInvoNote &= " left join MTVessle on SvcOrderBill.VessleNo=MTVessle.VessleNo "
        dttTemp = G_objService.DB_ExecSelectSQLTable(strSelInvoNote, False)
        ' When no row is found, the template comes back untouched: tokens stay in place and "#@"
        ' is not turned into a line break.
        If dttTemp Is Nothing OrElse dttTemp.Rows.Count = 0 Then Return strInvoNote
        rsTemp = dttTemp.Rows(0)

        Dim strRepTemp As String = ""
        Dim iIndex As Integer = -1
        Dim dKey As String

        ' String.Replace swaps every occurrence at once, so the While loop normally runs one pass
        ' per token. The IndexOf check only decides whether a replacement is needed.
        For Each dKey In DicKey.Keys
            iIndex = strInvoNote.IndexOf(dKey)
            While iIndex >= 0
                strRepTemp = DicKey(dKey)
                strInvoNote = strInvoNote.Replace(dKey, G_objService.SB_MyTrim(rsTemp(strRepTemp)))
                iIndex = strInvoNote.IndexOf(dKey)
            End While
        Next
        ' Runs after all token replacement, so "#@PO" loses its break: @PO is replaced first and
        ' leaves "#" plus the value. "PO:@PO#@JOB:@JOB" with POSONO "P1" and MasterCode "J9"
        ' becomes "PO:P1", a line break, then "  JOB:J9".
        strInvoNote = strInvoNote.Replace("#@", vbCrLf & "  ")
        Return strInvoNote
    End Function

    '检查编号是否重复
    Public Shared Function ChkCustomerCode(ByVal G_objService As CalvoBex.SysServer, ByVal CustomerCode As String, ByVal lHBLID As Integer, Optional ByRef strMSG As String = "") As Boolean
        ' Returns True when no house bill has this customer code. The LEN>0 condition means an
        ' empty code never matches and always passes.
        Dim bolCan As Boolean = True
        Dim strSql As String = ""
        Dim dttTemp As DataTable
        Dim oRow As DataRow
        Dim strHint As String = ""
        strSql = ""
        strSql = "select SvcHBill.MasterCode from SvcHBill "
        strSql &= " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID"
        strSql &= " And SvcOrderCustomer.CustomerCode='" & Replace(CustomerCode, "'", "''") & "' And LEN(SvcOrderCustomer.CustomerCode)>0 "
        ' A positive lHBLID excludes the bill being edited. Passing 0 for a new bill checks
        ' against all bills.
        If lHBLID > 0 Then
            strSql &= " and SvcHBill.HBillID != " & lHBLID
        End If
        dttTemp = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' A query that returns Nothing leaves bolCan True, so the code is accepted.
        If Not dttTemp Is Nothing Then
            If dttTemp.Rows.Count > 0 Then
                bolCan = False
                For Each oRow In dttTemp.Rows
                    strHint &= G_objService.SB_MyTrim(oRow("MasterCode")) & "|"
                Next

            End If

        End If
        ' strHint lists every matching MasterCode with a trailing bar, e.g. "J1|J2|".
        If bolCan = False Then strMSG = "此编号已经在 " & strHint & " JOB中存在，请确定没有录入错误"
        Return bolCan
    End Function
    '检查物流预订单编号是否重复
    Public Shared Function ChkOMSLSCustomerCode(ByVal G_objService As CalvoBex.SysServer, ByVal CustomerCode As String, ByVal lSID As Integer, Optional ByRef strMSG As String = "") As Boolean
        ' Same pattern as ChkCustomerCode, applied to logistics pre-orders. lSID excludes the
        ' current order, and an empty code never matches.
        Dim bolCan As Boolean = True
        Dim strSql As String = ""
        Dim dttTemp As DataTable
        Dim oRow As DataRow
        Dim strHint As String = ""
        strSql = ""
        strSql = "select LSOrderCode from OMSLSOrder where CustomerCode='" & Replace(CustomerCode, "'", "''") & "'"
        strSql &= " And LEN(CustomerCode)>0 "
        If lSID > 0 Then
            strSql &= " And OMSLSOrder.OMSLSOrderID != " & lSID
        End If
        dttTemp = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If Not dttTemp Is Nothing Then
            If dttTemp.Rows.Count > 0 Then
                bolCan = False
                For Each oRow In dttTemp.Rows
                    strHint &= G_objService.SB_MyTrim(oRow("LSOrderCode")) & "|"
                Next

            End If

        End If
        ' The message lists the matching LSOrderCode values separated by bars.
        If bolCan = False Then strMSG = "此编号已经在物流预订单: " & strHint & " 中存在，请确定没有录入错误"
        Return bolCan
    End Function

    ''' <summary>
    ''' Any account of this invoice already in SysAccOverLog counts as written off. The method then
    ''' returns True at once and creates no second voucher.
    ''' </summary>
    Public Function MakeBRIVEVIOFinVoucher(ByVal lInvoID As Integer) As Boolean
        Dim strSql As String = ""
        Dim dttTemp As DataTable
        strSql = ""
        strSql = "select SvcAccount.AccountID from SysAccOverLog "
        strSql &= " inner join SvcAccount on SysAccOverLog.AccountID =SvcAccount.AccountID "
        strSql &= " And SvcAccount.InvoID =" & lInvoID
        dttTemp = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If Not dttTemp Is Nothing Then
            If dttTemp.Rows.Count > 0 Then
                Return True
            End If
        End If

        ' One row per account on the invoice. Header values come from the first row, and each
        ' row's AccfeeAmt is used later for its own write-off.
        strSql = "select SvcInvoice.AccountObjectNo,SvcInvoice.TotalFeeAmount,SvcHBill.Channel,SvcAccount.AccountID,SvcAccount.TotalFeeAmount As AccfeeAmt,SvcOrderCustomer.CustomerNo from SvcInvoice "
        strSql &= " inner join SvcAccount on SvcAccount.InvoID=SvcInvoice.InvoiceID And SvcInvoice.InvoiceID = " & lInvoID
        strSql &= " inner join SvcHBill on SvcAccount.HBillID=SvcHBill.HBillID "
        strSql &= "inner join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID"
        dttTemp = G_objService.DB_ExecSelectSQLTable(strSql, False)
        Dim AccountObjectNo As String = ""
        Dim TotalFeeAmount As Decimal = 0.0
        Dim Channel As Integer = 0
        Dim CustomerNo As String = ""
        ' With no rows, the defaults stay: an empty object number and a zero amount.
        If Not dttTemp Is Nothing Then
            If dttTemp.Rows.Count > 0 Then
                AccountObjectNo = G_objService.SB_MyTrim(dttTemp.Rows(0)("AccountObjectNo"))
                TotalFeeAmount = G_objService.SB_MyVal(dttTemp.Rows(0)("TotalFeeAmount"))
                Channel = G_objService.SB_MyVal(dttTemp.Rows(0)("Channel"))
                CustomerNo = G_objService.SB_MyTrim(dttTemp.Rows(0)("CustomerNo"))
            End If

        End If
        '生成预收单
        Dim oFinVoucher As New Fennoza.AWFinMain.FinVoucher()
        oFinVoucher.SetService(G_objService)
        oFinVoucher.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusActive
        oFinVoucher.VoucherDate = Now
        ' The voucher code is taken from FlowNo with the voucher date, so VoucherDate must be set
        ' before this line.
        oFinVoucher.VoucherCode = oFinVoucher.FlowNo(0, oFinVoucher.VoucherDate)
        oFinVoucher.VCdtDbtType = 1
        oFinVoucher.MakingDate = Now
        oFinVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oFinVoucher.USDExchangRate = 1
        oFinVoucher.VoucherType = 1
        oFinVoucher.VoucherObjNo = AccountObjectNo
        oFinVoucher.VInitFeeAmount = TotalFeeAmount
        oFinVoucher.VBankFeeCurrType = 0
        oFinVoucher.VInitCurrType = 0
        ' The bank number depends only on whether the house bill channel is 2.
        If Channel = 2 Then
            oFinVoucher.VoucherBankNo = "4865"
        Else
            oFinVoucher.VoucherBankNo = "4370"
        End If
        If CustomerNo = "1477" Then oFinVoucher.SourceType = 1
        If CustomerNo = "5824" Then oFinVoucher.SourceType = 2
        ' Write-offs run only after a successful save and use the VoucherID of the saved voucher.
        ' Each account is written off for its full AccfeeAmt at the current time.
        If oFinVoucher.SaveToDB() Then
            '调整销账未销账金额
            If dttTemp.Rows.Count > 0 Then
                For Each dRow As DataRow In dttTemp.Rows
                    oFinVoucher.MakeAccountOver(oFinVoucher.VoucherID, G_objService.SB_MyVal(dRow("AccountID")), G_objService.SB_MyVal(dRow("AccfeeAmt")), Now)
                Next
            End If
        Else
            G_objService.Sys_WriteDebug("DSV自动销账失败", oFinVoucher.ErrorMessage)
            Return False
        End If
        ' Ledger entries are generated from the saved voucher after the write-offs. A failure here
        ' returns False, but the voucher and write-offs saved above remain.
        Dim oFinTsVoucherMain As New Fennoza.AWFinMain.FinTsVoucherMain
        oFinTsVoucherMain.SetService(G_objService)
        If Not oFinTsVoucherMain.MakeVoucher(oFinVoucher.VoucherID) Then
            G_objService.Sys_WriteDebug("DSV生成科目失败", oFinVoucher.VoucherCode & oFinTsVoucherMain.ErrorMessage)
            Return False
        End If
        ' Returns False when the voucher save or ledger generation fails; the reason is written through Sys_WriteDebug.
        Return True
    End Function

    ''' <summary>
    ''' Return codes: 1 means finished and saved, 0 means refused or failed with the reason in
    ''' strErrorMsg, and 2 means no payable record was found and nothing was saved. Checks run in
    ''' this order: load, consignee and shipper, ATA, settlement and finish flags, payable records.
    ''' </summary>
    Public Function DoFinishInt(ByVal lKey As Integer) As Integer
        Dim strResault As Integer = 1
        If Not MyBase.LoadFromDB(lKey) Then
            strErrorMsg = MyBase.ErrorMessage
            strResault = 0
            Return strResault
        End If
        Dim strSqlMb, strSqlKb, strSqlAirF As String
        Dim rsTemp As ADODB.Recordset
        Dim rsAirF As ADODB.Recordset
        Dim lObillid As Integer
        ' Only used to find the order bill. If the row is missing, lObillid stays 0, the ATA query
        ' finds nothing and that check passes.
        strSqlAirF = "select * from svchbill where hbillid=" & lKey
        rsAirF = G_objService.DB_ExecSelectSQL(strSqlAirF, False)
        If Not rsAirF.EOF Then
            lObillid = G_objService.SB_MyVal(rsAirF.Fields("orderbillid").Value)
        End If

        Dim strTemp As String = "select ActConsigneeNo,ActNotifierNo,ActShipperNo from SvcHBill,SvcOrderShipper where SvcHBill.OrderShipperID=SvcOrderShipper.OrderShipperID and SvcHBill.HBillID=" & lKey
        Dim rsAct As ADODB.Recordset
        rsAct = G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rsAct.EOF Then
            ' Only the actual consignee and shipper must be filled. The notifier is read but not
            ' checked.
            If rsAct.Fields("ActConsigneeNo").Value = "" Or rsAct.Fields("ActShipperNo").Value = "" Then
                strErrorMsg = "实际收发货人为空！禁止保存！"
                strResault = 0
                Return strResault
            End If
        End If

        strSqlMb = "select ATADate from SvcOrderBill where orderbillid=" & lObillid
        rsTemp = G_objService.DB_ExecSelectSQL(strSqlMb, False)
        If Not rsTemp.EOF Then
            ' An ATA equal to 1900-01-01 is treated as not filled.
            If rsTemp.Fields("ATADate").Value = CDate("1900-01-01 00:00:00.000") Then
                strErrorMsg = "ATA未填！"
                strResault = 0
                Return strResault
            End If
        End If
        ' The bill must be settled (OverFlag 1) and not yet finished (FinFlag 0). For example,
        ' OverFlag 1 with FinFlag 1 returns 0 with the "already finished" message. The flags set
        ' here stay in memory until SaveToDB.
        If MyBase.OverFlag = 1 Then
            If MyBase.FinFlag = 0 Then
                MyBase.FinFlag = 1
                MyBase.FinDate = Now()
                MyBase.FinPerNo = G_objService.LG_GetParaStr(101)
            Else
                strErrorMsg = "已完成！"
                strResault = 0
                Return strResault
            End If
        Else
            strErrorMsg = "未结算！"
            strResault = 0
            Return strResault
        End If

        ' Looks for at least one account with CreditDebitType 0. Without one, the method returns 2
        ' before saving, so the finish flags set above are discarded. The message asks whether to
        ' continue locking the bill.
        strSqlKb = "select HBillID as lount from SvcAccount where HBillID=" & lKey & " and CreditDebitType=0"
        rsTemp = G_objService.DB_ExecSelectSQL(strSqlKb, False)
        If Not rsTemp.EOF Then

        Else
            strErrorMsg = "不存在应付费用记录，是否继续锁单操作？"
            strResault = 2
            Return strResault
        End If
        If MyBase.SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            strResault = 0
            Return strResault
        Else
            ' Status refresh and the business log follow only a successful save.
            ReFashHBLStatus(G_objService, lKey)
            '增加业务日志
            strErrorMsg = "业务完成!"
            HBillLog(G_objService, lKey, "业务完成！")
            ' For AirSeaType 1 with ImExType 1, fees spread over more than one cost center return
            ' 0. This check runs after SaveToDB, so the bill is already stored as finished when 0
            ' comes back here.
            If MyBase.AirSeaType = 1 And MyBase.ImExType = 1 Then
                Dim strCheckCost As String = "select  distinct Costcenter from SvcAccount where hbillID=" & lKey
                Dim dsResult As DataTable = G_objService.DB_ExecSelectSQLTable(strCheckCost, False)
                If dsResult.Rows.Count > 1 Then
                    strErrorMsg = "JObNo为：" & MyBase.MasterCode & "的分单费用利润中心大于一个"
                    strResault = 0
                    Return strResault
                End If
            End If

            Return strResault
        End If

    End Function
    ''' <summary>
    ''' Reloads the bill and marks it finished with none of DoFinishInt's checks, so any in-memory
    ''' state from an earlier DoFinishInt call is replaced by the reload.
    ''' </summary>
    Public Function DoFinishSave(ByVal lKey As Integer) As Boolean

        If Not MyBase.LoadFromDB(lKey) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        MyBase.FinFlag = 1
        MyBase.FinDate = Now()
        MyBase.FinPerNo = G_objService.LG_GetParaStr(101)
        If MyBase.SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        Else
            ReFashHBLStatus(G_objService, lKey)
            '增加业务日志
            strErrorMsg = "业务完成!"
            HBillLog(G_objService, lKey, "业务完成！")
            ' Same cost-center check as DoFinishInt, also after the save, so False here still
            ' leaves the bill finished.
            If MyBase.AirSeaType = 1 And MyBase.ImExType = 1 Then
                Dim strCheckCost As String = "select  distinct Costcenter from SvcAccount where hbillID=" & lKey
                Dim dsResult As DataTable = G_objService.DB_ExecSelectSQLTable(strCheckCost, False)
                If dsResult.Rows.Count > 1 Then
                    strErrorMsg = "JObNo为：" & MyBase.MasterCode & "的分单费用利润中心大于一个"
                    Return False
                End If
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' 导入JOB委托方式
    ''' </summary>
    ''' <param name="importExcel">导入EXCEL路径</param>
    ''' <param name="exportExcel">导出excel路径</param>
    ''' <param name="lMyNewCount">新增数量</param>
    ''' <param name="lMyUpdateCount">更新数量</param>
    ''' <param name="lMyErrCount">错误数量</param>
    ''' <param name="strObjNo">导入客户编号CustomerNo</param>
    ''' <returns>true成功 false失败</returns>
    ''' <remarks></remarks>
    Public Function ExcelImportHDJOB(importExcel As ExcelPackage, ByRef exportExcel As ExcelPackage, ByRef lMyNewCount As Integer, ByRef lMyUpdateCount As Integer, ByRef lMyErrCount As Integer, strObjNo As String) As Boolean
        ' Only the first worksheet is read. An empty sheet skips everything, and the method still
        ' returns True.
        Dim importWorksheet = importExcel.Workbook.Worksheets(1)

        '判断当前sheet是不是空的，空的话就退出循环
        If Not importWorksheet Is Nothing AndAlso Not importWorksheet.Dimension Is Nothing Then

            '把原始数据装到DataTable中
            Dim dataTable As New DataTable
            ' Data rows start at row 2, below the header row copied next.
            dataTable = SubWorksheetToTable(importWorksheet, 2, importWorksheet.Dimension.End.Row, True)
            '给导出的excel创建名称工作表
            Dim exportWorksheet = exportExcel.Workbook.Worksheets.Add(importWorksheet.Name)

            '把每一列的标题写到导出excel的第一行
            For i = 1 To importWorksheet.Dimension.End.Column
                exportWorksheet.Cells(1, i).Value = importWorksheet.Cells(1, i).Value
                exportWorksheet.Cells(1, i).Style.HorizontalAlignment = importWorksheet.Cells(1, i).Style.HorizontalAlignment
                exportWorksheet.Cells(1, i).Style.VerticalAlignment = importWorksheet.Cells(1, i).Style.VerticalAlignment

                exportWorksheet.Cells(1, i).Style.Fill.PatternType = importWorksheet.Cells(1, i).Style.Fill.PatternType
                If (exportWorksheet.Cells(1, i).Style.Fill.PatternType <> Style.ExcelFillStyle.None) Then
                    exportWorksheet.Cells(1, i).Style.Fill.BackgroundColor.SetColor(Color.FromArgb(31, 73, 125))
                End If

                exportWorksheet.Cells(1, i).Style.Font.Bold = True
                exportWorksheet.Cells(1, i).Style.Font.Color.SetColor(Color.Black)
                exportWorksheet.Cells(1, i).Style.Font.Name = importWorksheet.Cells(1, i).Style.Font.Name
                exportWorksheet.Cells(1, i).Style.Font.Size = importWorksheet.Cells(1, i).Style.Font.Size

                exportWorksheet.Cells(1, i).Style.WrapText = True
            Next
            '是否需要添加错误备注列 0为加过，1为需要加
            Dim errColStatus As Integer = 1
            ' When the data has no ErrInfo column, one is added after the last header and
            ' errColStatus becomes 0. When ErrInfo already exists, errColStatus stays 1.
            If Not dataTable.Columns.Contains("ErrInfo") Then
                Dim newColNum = exportWorksheet.Dimension.End.Column + 1
                exportWorksheet.Cells(1, newColNum).Value = "ErrInfo"
                exportWorksheet.Cells(1, newColNum).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Center
                exportWorksheet.Cells(1, newColNum).Style.VerticalAlignment = Style.ExcelVerticalAlignment.Top

                exportWorksheet.Cells(1, newColNum).Style.Fill.PatternType = Style.ExcelFillStyle.Solid
                exportWorksheet.Cells(1, newColNum).Style.Fill.BackgroundColor.SetColor(Color.FromArgb(31, 73, 125))
                exportWorksheet.Cells(1, newColNum).Style.Font.Bold = True
                exportWorksheet.Cells(1, newColNum).Style.Font.Color.SetColor(Color.White)
                exportWorksheet.Cells(1, newColNum).Style.Font.Name = "微软雅黑"
                exportWorksheet.Cells(1, newColNum).Style.Font.Size = 10
                exportWorksheet.Cells(1, newColNum).Style.WrapText = True
                errColStatus = 0
            End If
            '从数据库中拿到saletype的所有的Tdatacode
            Dim dataTableSaletype As New DataTable
            ' Loaded once and passed to SubDoHDImport for every row.
            dataTableSaletype = SubGetColData("HLD")
            For Each dataTableRow As DataRow In dataTable.Rows
                Dim myErrString As String = ""
                Dim bolNew As Boolean = False
                ' A row whose first two cells are both empty is skipped and not counted.
                If dataTableRow.Item(0).ToString.Length = 0 And dataTableRow.Item(1).ToString.Length = 0 Then
                    Continue For
                End If
                ' SubDoHDImport sets bolNew to choose between the new and updated counters. The
                ' counters are ByRef and only incremented, so the caller supplies their starting
                ' values.
                If SubDoHDImport(dataTableRow, dataTable.Columns, dataTableSaletype, importWorksheet.Name, strObjNo, bolNew, myErrString) Then
                    If bolNew = True Then
                        lMyNewCount = lMyNewCount + 1
                    Else
                        lMyUpdateCount = lMyUpdateCount + 1
                    End If
                Else
                    lMyErrCount = lMyErrCount + 1
                    ' Each failed row is appended below the last used row of the export sheet, so
                    ' the sheet ends up holding only headers and failed rows.
                    Dim intl = exportWorksheet.Dimension.End.Row + 1
                    ' errColStatus trims the copied range and shifts the error column by one when
                    ' the table already carries ErrInfo. The error text is rewritten on every pass
                    ' of this loop.
                    For i = 0 To dataTable.Columns.Count - 1 - errColStatus
                        ' Numeric cells are written as numbers through SB_MyVal so Excel keeps
                        ' them numeric. Other cells are copied as they are.
                        If IsNumeric(dataTableRow.Item(i)) Then
                            exportWorksheet.Cells(intl, i + 1).Value = G_objService.SB_MyVal(dataTableRow.Item(i))
                        Else
                            exportWorksheet.Cells(intl, i + 1).Value = dataTableRow.Item(i)
                        End If
                        exportWorksheet.Cells(intl, dataTable.Columns.Count + 1 - errColStatus - 1).Value = myErrString
                    Next
                End If
            Next
            ' Runs after all rows are written, so column widths fit the failed rows as well as the
            ' headers.
            exportWorksheet.Cells(exportWorksheet.Dimension.Address).AutoFitColumns()
        End If
        ' Returns True on every path. Per-row results are reported only through the counters and
        ' the export sheet.
        Return True
    End Function


End Class
