' Builds warehouse Excel reports with NPOI. Each report loads an .xls template from the SysCSVFile
' folder under the application base, fills it from SQL results and hands the in-memory
' HSSFWorkbook back through a ByRef Object. The outbound-sale reports are chosen by a numeric
' type: a stocking list, a packing plan, or a warehouse and accompanying-goods list. Three
' daily-stock reports lay out one in/out/stock column triple per day from a table computed by a
' Finance object. Every generator follows the same steps: run a query, copy the recordset into a
' DataTable with MakeRsToTable, open styled rows below a format row with SubInserRow, write cells
' with SubSetCellValue, then hide the format row. SetService must succeed first, because every
' query and every trim or number conversion goes through G_objService.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.SS.Formula

Public Class WMSFunReport
    Inherits CalvoBex.SysBaseCargo

    Public Sub New()
        strErrorMsg = ""
    End Sub

    ''' <summary>
    ''' Backing text for ErrorMessage; the constructor initialises it to an empty string.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Within this class it is assigned only by MakeExcelDayStockOrder, which stores the analysis
    ''' table in it right after fetching it, before any sheet work starts.
    ''' </summary>
    Public oMyData As DataTable
    ''' <summary>
    ''' MakeExcelDayStockOrder assigns it the same DataTable reference as oMyData, but only after
    ''' every data row has been written to the sheet.
    ''' </summary>
    Public oMyData2 As DataTable

    ''' <summary>
    ''' Stores the service only while its database reports a connection. On a disconnected service,
    ''' G_objService keeps its previous value and False is returned, so callers should check the
    ''' result before building any report.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Read-only view of strErrorMsg.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Dispatches on lType. 10 builds the stocking list, 11 the packing plan and 12 the warehouse
    ''' and accompanying-goods lists; each sets strFileName to a title with the sale code in
    ''' parentheses and an .XLS extension. Any other value, including 9, leaves oExcel and
    ''' strFileName untouched. The function still returns True in that case, so True alone does not
    ''' show that a workbook was produced.
    ''' </summary>
    Public Function MakeCheckReport(ByRef oExcel As Object, ByVal lOutSaleID As Integer, ByVal lType As Integer, ByRef strFileName As String) As Boolean
        Dim strSQL As String = ""
        Dim rsTemp As ADODB.Recordset
        Dim strOutSaleCode As String = ""
        '--查询到委托单号
        strSQL = "Select OutSaleCode From WMSOPOutSale where OutSaleID=" & lOutSaleID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no sale matches, strOutSaleCode keeps its initial value and the file name is built
        ' around it.
        If rsTemp.EOF = False Then
            strOutSaleCode = G_objService.SB_MyTrim(rsTemp("OutSaleCode").Value)
        End If

        Select Case lType
            Case 10
                Call SubMakeToExcelHS(lOutSaleID, oExcel)
                strFileName = "备货清单(" & strOutSaleCode & ").XLS"
            Case 11
                Call SubMakeToExcelPS(lOutSaleID, oExcel)
                strFileName = "包装作业计划表(" & strOutSaleCode & ").XLS"
            Case 12
                Call SubMakeToExcelSH(lOutSaleID, oExcel)
                strFileName = "仓库清单&随货清单(" & strOutSaleCode & ").XLS"
            Case 9
        End Select
        MakeCheckReport = True
    End Function

    ''' <summary>
    ''' Builds the stocking list. Sheet 0 gets one row per allocated pallet line of the sale; sheet
    ''' 1 gets one row per distinct barcode that still has an unallocated quantity.
    ''' </summary>
    Private Sub SubMakeToExcelHS(ByVal lOutSaleID As Integer, ByRef oExcel As Object)
        Dim i As Integer
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim oNetFile As FileStream
        Dim oData As DataTable
        Dim oSheet As HSSFSheet
        Dim lRowIdx As Integer
        Dim lColIdx As Integer
        Dim oFormatRow As IRow

        '----生成备货清单
        strSQL = "Select WMSInItem.InItemID,InItemQty,InItemOutQty,CONVERT(varchar(10),OutPreMainDate,120) AS MyOutPreMainDate,CustomerCode,"
        strSQL = strSQL & "OutPreItemStyleNo,OutPreItemMatch1No,PreItemDtlQty,OutPreItemCode,WMSPallet.LocationNo,"
        strSQL = strSQL & "(PalletInCount-wmspalletdtl.AllocateQty) AS 剩余数量,"
        strSQL = strSQL & "WMSInItem.InItemQty -InItemOutQty,"
        strSQL = strSQL & "OutPreItemCodeNo,DtlBarCodeQty,0 AS UseCount"
        strSQL = strSQL & " from "
        strSQL = strSQL & " WMSOutPreItemDtl,WMSOutPreItemDtlBC,WMSOutPreItem,WMSInItem,WMSOutPreMain,"
        strSQL = strSQL & " WMSPalletDtl,WMSPallet,WMSOPOutSale"
        strSQL = strSQL & " where "
        strSQL = strSQL & "  WMSOutPreItem.OutPreItemID=WMSOutPreItemDtl.OutPreItemID "
        strSQL = strSQL & " And WMSOutPreMain.OutPreMainID=WMSOutPreItem.OutPreMainID"
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID "
        strSQL = strSQL & " And WMSOPOutSale.OutPreMainID =WMSOutPreMain.OutPreMainID "
        strSQL = strSQL & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID "
        strSQL = strSQL & " And WMSPalletDtl.PalletID=WMSPallet.PalletID"
        strSQL = strSQL & " And WMSOutPreItemDtlBC.OutPreItemDtlID=*WMSOutPreItemDtl.OutPreItemDtlID"
        strSQL = strSQL & " And WMSOPOutSale.OutSaleID=" & lOutSaleID
        ' This ordering by item code, then Match1No, then style number becomes the row order on
        ' sheet 0.
        strSQL = strSQL & " Order By OutPreItemCode,OutPreItemMatch1No,OutPreItemStyleNo "
        rsTemp = New ADODB.Recordset
        ' A static, read-only cursor is used, which gives the RecordCount that sizes the row
        ' insert below.
        G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        oData = New DataTable
        ' MakeRsToTable copies every record, so oData.Rows.Count equals rsTemp.RecordCount.
        Call MakeRsToTable(oData, rsTemp)
        ' UseCount becomes the number of rows that share this row's trimmed OutPreItemMatch1No;
        ' for example, three rows with the same value each get 3. Each lookup scans the whole
        ' table, so the work grows with the square of the row count.
        For i = 0 To oData.Rows.Count - 1
            oData.Rows(i).Item("UseCount") = SubGetItemMatch1NoCount(oData, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemMatch1No")))
        Next

        ' HSSFWorkbook reads the whole template into memory, so the stream is closed at once and
        ' the edits below never touch the file on disk.
        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\Prc_BHQD.xls", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            oSheet = .GetSheetAt(0)
            ' Row 2 of the template is the format row: data rows are inserted below it, and it is
            ' hidden at the end. lColIdx minus one is the number of cells created per row, here 9
            ' for columns 0 to 8, which matches the columns written.
            lRowIdx = 2
            lColIdx = 10
            '--设置格式行
            oFormatRow = .GetSheetAt(0).GetRow(lRowIdx)
            ' With 4 records, every row from 3 down moves down by 4 and rows 3 to 6 are created in
            ' the format row's style, so record i lands on row 3 + i.
            Call SubInserRow(oSheet, lRowIdx, rsTemp.RecordCount, 0, lColIdx - 1, oFormatRow)
            '--相关内容
            For i = 0 To oData.Rows.Count - 1
                ' Data type 1 makes columns 3, 6 and 8 numeric cells; the other columns are stored
                ' as text.
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("MyOutPreMainDate")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemMatch1No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("PreItemDtlQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("LocationNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("剩余数量")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCodeNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("UseCount")), 1)
            Next
            ' Hides the format row instead of removing it, so the row indices already written stay
            ' valid.
            oSheet.GetRow(lRowIdx).ZeroHeight = True
            '----生成备货清单明细内容
            strSQL = "Select WMSInItemDtl.DtlBarCode,WMSInItemDtl.DtlQty,WMSOutPreItemDtlBC.DtlBarCodeQty,"
            strSQL = strSQL & " WMSOutPreItem.OutPreItemCargoName,WMSOutPreItem.OutPreItemStyleNo,"
            strSQL = strSQL & "(DtlQty-DtlAllocateQty) as 剩余数量,CONVERT(varchar(10),InMainDate,120) AS MyInMainDate"
            strSQL = strSQL & " From"
            strSQL = strSQL & " WMSOutPreItem, WMSOutPreItemDtlBC, WMSInItemDtl, WMSOutPreItemDtl, WMSPalletDtl,"
            strSQL = strSQL & " WMSInItem, WMSInMain, WMSOutPreMain,WMSOPOutSale"
            strSQL = strSQL & " Where"
            strSQL = strSQL & " WMSInItemDtl.ItemDtlID = WMSOutPreItemDtlBC.InItemDtlID "
            strSQL = strSQL & " And WMSOutPreItemDtlBC.OutPreItemDtlID = WMSOutPreItemDtl.OutPreItemDtlID"
            strSQL = strSQL & " and WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID "
            strSQL = strSQL & " and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID  "
            strSQL = strSQL & " and WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID and WMSPalletDtl.InItemID=WMSInItem.InItemID"
            strSQL = strSQL & " and WMSInItem.InMainID =WMSInMain.InMainID and WMSOPOutSale.OutPreMainID =WMSOutPreMain.OutPreMainID "
            strSQL = strSQL & " and DtlQty-DtlAllocateQty>0 and WMSOPOutSale.OutSaleID=" & lOutSaleID
            ' Sorting by barcode and then by remaining quantity puts equal barcodes next to each
            ' other with the smallest remaining quantity first, which the de-duplication loop
            ' depends on.
            strSQL = strSQL & " Order By DtlBarCode,剩余数量"
            rsTemp = New ADODB.Recordset
            G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' MakeRsToTable clears oData's rows and columns first, so nothing from the first query
            ' carries over into this shape.
            Call MakeRsToTable(oData, rsTemp)
            ' Walks backwards and deletes any row whose barcode equals the one above it, so each
            ' barcode keeps only its first row. Going backwards keeps the indexes of rows not yet
            ' visited stable. Rows added and never accepted leave the collection on Delete, so
            ' Rows.Count shrinks. Example: barcodes A, A, B keep B at i=2 and drop the second A at
            ' i=1, leaving A, B.
            For i = oData.Rows.Count - 1 To 1 Step -1
                If G_objService.SB_MyTrim(oData.Rows(i).Item("DtlBarCode")) = G_objService.SB_MyTrim(oData.Rows(i - 1).Item("DtlBarCode")) Then
                    oData.Rows(i).Delete()
                End If
            Next
            oSheet = .GetSheetAt(1)
            lRowIdx = 2
            lColIdx = 8
            '--设置格式行
            oFormatRow = .GetSheetAt(1).GetRow(lRowIdx)
            ' Sized by oData.Rows.Count rather than RecordCount, because duplicate barcodes were
            ' removed; 7 cells per row cover columns 0 to 6.
            Call SubInserRow(oSheet, lRowIdx, oData.Rows.Count, 0, lColIdx - 1, oFormatRow)
            '--相关内容
            For i = 0 To oData.Rows.Count - 1
                ' Column 1 is skipped and keeps only the styling copied from the format row.
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("DtlBarCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCargoName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("剩余数量")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("MyInMainDate")))
            Next
            oSheet.GetRow(lRowIdx).ZeroHeight = True
        End With
    End Sub

    '出库部分
    '包装作业计划表
    '1：Sheet页按照每个品名一页创建
    '2：每一页中按照托盘号一个一个往下写
    '3：汇总，出现多个托盘号一个品名时，纵向合并多个单元格，输出一次
    '4：不出现这个品名，第二行的作业数在Sheet页中隐藏
    Private Sub SubMakeToExcelPS(ByVal lOutSaleID As Integer, ByRef oExcel As Object)
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim oData As DataTable
        Dim oNetFile As FileStream
        Dim i As Integer
        Dim iCurRow As Integer, iCurIdx As Integer
        Dim lTstRowIdx As Integer
        Dim lColIdx As Integer
        Dim strTempOutPreItemCode As String
        Dim cSumQtyByCode As Decimal
        Dim lSumCount As Integer
        Dim oFormatRow As IRow
        Dim oSheet As HSSFSheet

        '----生成包装作业计划表内容
        strSQL = "Select CONVERT(varchar(10),OutPreMainDate,120) AS MyOutPreMainDate,"
        strSQL = strSQL & "OutPreItemStyleNo,OutPreItemCodeNo,DtlBarCodeQty,PreItemDtlQty,WMSPallet.LocationNo,OutSaleCustomerCode,InPreItemCargoModel,InPreItemDesc,InPreItemStyleNo,InPreItemCodeNo,InPreItemQty,"
        strSQL = strSQL & "OutSaleRef1No.ObjectNameC,WMSOutPreItem.OutPreItemQty,OutSaleNote,OutPreItemCode,InMainDate,SubCargoQty AS UseCount,"
        strSQL = strSQL & "(PalletInCount-WMSPalletDtl.AllocateQty) as DtlkPQty"
        strSQL = strSQL & " from"
        strSQL = strSQL & " WMSOutPreItemDtl,WMSOutPreItemDtlBC,WMSOutPreItem,WMSInItem,WMSOutPreMain,"
        strSQL = strSQL & " WMSPalletDtl,WMSPallet,WMSOPOutSale,WMSInPreItem,MTObject as OutSaleRef1No,WMSInMain,WMSMTProcess,WMSMTPrcDetail"
        strSQL = strSQL & " Where"
        strSQL = strSQL & " WMSOPOutSale.OutSaleRef1No*=OutSaleRef1No.ObjectNo"
        strSQL = strSQL & " And WMSOutPreItem.OutPreItemID=WMSOutPreItemDtl.OutPreItemID "
        strSQL = strSQL & " And WMSOutPreItem.BomID=WMSInPreItem.InPreItemID"
        strSQL = strSQL & " And wmsinpreitem.BomID =WMSMTProcess.WMSProcessID "
        strSQL = strSQL & " And WMSMTPrcDetail.WMSProcessID =WMSMTProcess.WMSProcessID "
        strSQL = strSQL & " And wmsoutpreitem.OutPreItemCargoNo*=WMSMTPrcDetail.SubCargoNo"
        strSQL = strSQL & " And WMSOutPreMain.OutPreMainID=WMSOutPreItem.OutPreMainID"
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID "
        strSQL = strSQL & " And WMSInItem.InMainID=WMSInMain.InMainID"
        strSQL = strSQL & " And WMSOPOutSale.OutPreMainID =WMSOutPreMain.OutPreMainID"
        strSQL = strSQL & " And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID "
        strSQL = strSQL & " And WMSPalletDtl.PalletID=WMSPallet.PalletID"
        strSQL = strSQL & " And WMSOutPreItemDtlBC.OutPreItemDtlID=*WMSOutPreItemDtl.OutPreItemDtlID"
        strSQL = strSQL & " And WMSOPOutSale.OutSaleID=" & lOutSaleID
        ' Sorting by OutPreItemCode keeps each code in one contiguous run, which the grouping loop
        ' needs; a code appearing again after another code would start a second sheet for it.
        strSQL = strSQL & " Order By OutPreItemCode,OutPreItemCodeNo,OutPreItemStyleNo "
        rsTemp = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        oData = New DataTable
        Call MakeRsToTable(oData, rsTemp)

        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\PrintPlanList.xls", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            ' Placeholder group key, so the first row starts a new group unless its code equals
            ' this text.
            strTempOutPreItemCode = "google"
            ' lTstRowIdx is the format row on every cloned sheet; 14 cells per row cover columns 0
            ' to 13.
            lTstRowIdx = 2
            lColIdx = 15
            oSheet = .GetSheetAt(0)
            cSumQtyByCode = 0
            ' A change of code starts a new sheet and resets the row counter; an unchanged code
            ' puts the row one line lower on the same sheet.
            For i = 0 To oData.Rows.Count - 1
                If strTempOutPreItemCode <> G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCode")) Then
                    ' The total is reset before the count call because SubGetOutPreItemCodeCount
                    ' adds onto its ByRef total rather than assigning it.
                    cSumQtyByCode = 0
                    strTempOutPreItemCode = G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCode"))
                    ' CloneSheet appends the copy after the existing sheets, so with the template
                    ' at index 0 the k-th group's sheet sits at index k. iCurIdx counts the groups
                    ' already started, so iCurIdx + 1 is the new sheet.
                    oSheet = (.CloneSheet(0))
                    .SetSheetName(iCurIdx + 1, strTempOutPreItemCode)
                    ' lSumCount is the number of rows for this code, and cSumQtyByCode now holds
                    ' the sum of their PreItemDtlQty.
                    lSumCount = SubGetOutPreItemCodeCount(oData, strTempOutPreItemCode, cSumQtyByCode)
                    ' The new clone is the same sheet as oSheet, so its own format row styles the
                    ' inserted rows.
                    oFormatRow = .GetSheetAt(iCurIdx + 1).GetRow(lTstRowIdx)
                    Call SubInserRow(oSheet, lTstRowIdx, lSumCount, 0, lColIdx - 1, oFormatRow)
                    iCurRow = 0
                Else
                    ' This decrement cancels the increment below, so iCurIdx advances only when a
                    ' new group starts. Example: codes A, A, B leave iCurIdx at 1, 1, 2 after each
                    ' row and name sheets 1 and 2.
                    iCurIdx = iCurIdx - 1
                    iCurRow = iCurRow + 1
                End If
                iCurIdx = iCurIdx + 1
                ' Row iCurRow of the group lands just below the format row, at lTstRowIdx + 1 +
                ' iCurRow.
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCode")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("MyOutPreMainDate")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCargoModel")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCodeNo")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemQty")), 1)
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("ObjectNameC")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCodeNo")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("UseCount")), 1)
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemQty")), 1)
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemDesc")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 10, G_objService.SB_MyTrim(oData.Rows(i).Item("LocationNo")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 11, G_objService.SB_MyTrim(oData.Rows(i).Item("PreItemDtlQty")), 1)
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 12, G_objService.SB_MyTrim(oData.Rows(i).Item("InMainDate")))
                Call SubSetCellValue(oSheet, lTstRowIdx + iCurRow + 1, 13, G_objService.SB_MyTrim(oData.Rows(i).Item("OutSaleNote")))

                '固定内容，可删除,在第23行位置输入
                If iCurRow = 0 Then
                    Call SubSetCellValue(oSheet, lSumCount + iCurRow + 23, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("OutSaleCustomerCode")))
                    Call SubSetCellValue(oSheet, lSumCount + iCurRow + 23, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCargoModel")))
                    Call SubSetCellValue(oSheet, lSumCount + iCurRow + 23, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCodeNo")))
                    Call SubSetCellValue(oSheet, lSumCount + iCurRow + 23, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemQty")), 1)
                End If
                '处理品名汇总及求和行
                '11列求和
                If iCurRow = lSumCount - 1 Then
                    ' The Decimal total becomes text for the String parameter, and data type 1
                    ' parses it back with SB_MyVal into a numeric cell.
                    Call SubSetCellValue(oSheet, lTstRowIdx + lSumCount + 3, 11, cSumQtyByCode, 1)
                End If

                ' Hides the format row of the sheet being filled; running it on every row covers
                ' each clone.
                oSheet.GetRow(lTstRowIdx).ZeroHeight = True
            Next
            ' Removes the unfilled template, so the workbook keeps only the per-code sheets.
            .RemoveSheetAt(0)
        End With
    End Sub

    '生成随货&仓库清单
    Private Sub SubMakeToExcelSH(ByVal lOutSaleID As Integer, ByRef oExcel As Object)
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        Dim oData As DataTable
        Dim oSheet As HSSFSheet
        Dim oNetFile As FileStream
        Dim i As Integer, lRowIdx As Integer, lColIdx As Integer
        Dim oFormatRow As IRow

        '生成仓库清单
        strSQL = "select InPreItemCargoModel,InPreItemStyleNo,dbo.Fun_GetMaterialNameC(InPreItemID,0) as '品名',"
        strSQL = strSQL & "InPreItemDesc,InPreItemCode,InPreQtyPerPackage,InPrePackageQty,InPreItemNetWt,InPreItemTolNt,"
        strSQL = strSQL & "InPreItemTolWt,InPreItemColor as '托盘号',InPreItemQty,"
        strSQL = strSQL & "dbo.Fun_GetMaterialNameC(InPreItemID,1) *InPreItemQty as '片数',InPreItemPri,InPreItemAmount "
        strSQL = strSQL & " from WMSInPreItem,WMSOPOutSale where wmsinpreitem.InPreMainID=WMSOPOutSale.InPremainID "
        strSQL = strSQL & "and WMSOPOutSale.OutSaleID=" & lOutSaleID
        strSQL = strSQL & " order by InPreItemCode"
        rsTemp = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        oData = New DataTable
        Call MakeRsToTable(oData, rsTemp)
        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\PrintPlanListDetailSH.xls", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            oSheet = .GetSheetAt(0)
            ' Format row 2 again, with 15 cells per row for columns 0 to 14.
            lRowIdx = 2
            lColIdx = 16
            '--设置格式行
            oFormatRow = .GetSheetAt(0).GetRow(lRowIdx)
            ' RecordCount matches oData's row count because every record was copied into it.
            Call SubInserRow(oSheet, lRowIdx, rsTemp.RecordCount, 0, lColIdx - 1, oFormatRow)
            '--相关内容
            For i = 0 To oData.Rows.Count - 1
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCargoModel")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("品名")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemDesc")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreQtyPerPackage")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("InPrePackageQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemNetWt")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemTolNt")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemTolWt")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 10, G_objService.SB_MyTrim(oData.Rows(i).Item("托盘号")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 11, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 12, G_objService.SB_MyTrim(oData.Rows(i).Item("片数")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 13, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemPri")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 14, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemAmount")), 1)
            Next
            oSheet.GetRow(lRowIdx).ZeroHeight = True
            '生成随货清单
            strSQL = "select InPreItemCargoModel,InPreItemStyleNo,InPreQtyPerPackage,InPrePackageQty,InPreItemQty,"
            strSQL = strSQL & "InPreItemColor as '托盘号',InPreItemDesc,InPreItemPri,InPreItemAmount,InPreItemCode"
            strSQL = strSQL & " from WMSInPreItem, WMSOPOutSale"
            strSQL = strSQL & " where WMSInPreItem.InPreMainID = WMSOPOutSale.InPreMainID"
            strSQL = strSQL & " and WMSOPOutSale.OutSaleID=" & lOutSaleID
            rsTemp = New ADODB.Recordset
            G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            Call MakeRsToTable(oData, rsTemp)
            oSheet = .GetSheetAt(1)
            ' On sheet 1 the format row is row 13, below the header block; 10 cells per row cover
            ' columns 0 to 9.
            lRowIdx = 13
            lColIdx = 11
            '--设置格式行
            oFormatRow = .GetSheetAt(1).GetRow(lRowIdx)
            Call SubInserRow(oSheet, lRowIdx, rsTemp.RecordCount, 0, lColIdx - 1, oFormatRow)
            ' The header lookup inner-joins the sale to its MTObject record and its outbound main
            ' record, so if either is missing no row comes back and the header cells keep their
            ' template contents.
            strSQL = "select OutSaleCustomerCode,CONVERT(varchar(10),OutPreMainDate,120),ObjectNameC,LinkMan1,Tel1,Fax1,Address "
            strSQL = strSQL & " from WMSOPOutSale,MTObject,WMSOutPreMain  "
            strSQL = strSQL & " where WMSOPOutSale.OutSaleRef1No=mtobject.ObjectNo "
            strSQL = strSQL & " and WMSOPOutSale.OutPreMainID=WMSOutPreMain.OutPreMainID and OutSaleID=" & lOutSaleID
            rsTemp = New ADODB.Recordset
            G_objService.DB_GetRecordSet(rsTemp, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' Rows 4 to 9 of column 12 sit above the inserted rows, so their indices are not moved
            ' by the insert. In order they take the customer code, date, object name, address
            ' (field 6), contact (field 3) and phone (field 4). The template must already hold
            ' cells there, because SubSetCellValue does not create them.
            If rsTemp.EOF = False Then
                Call SubSetCellValue(oSheet, 4, 12, G_objService.SB_MyTrim(rsTemp(0).Value))
                Call SubSetCellValue(oSheet, 5, 12, G_objService.SB_MyTrim(rsTemp(1).Value))
                Call SubSetCellValue(oSheet, 6, 12, G_objService.SB_MyTrim(rsTemp(2).Value))
                Call SubSetCellValue(oSheet, 7, 12, G_objService.SB_MyTrim(rsTemp(6).Value))
                Call SubSetCellValue(oSheet, 8, 12, G_objService.SB_MyTrim(rsTemp(3).Value))
                Call SubSetCellValue(oSheet, 9, 12, G_objService.SB_MyTrim(rsTemp(4).Value))
            End If
            For i = 0 To oData.Rows.Count - 1
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCargoModel")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreQtyPerPackage")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("InPrePackageQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("托盘号")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemDesc")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemPri")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemAmount")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InPreItemCode")))
            Next
            oSheet.GetRow(lRowIdx).ZeroHeight = True
        End With
    End Sub

    ''' <summary>
    ''' Writes only into a cell that already exists, because GetCell does not create one; callers
    ''' rely on SubInserRow or the template to have made it. Type 1 stores the number SB_MyVal
    ''' derives from the text. Type 2 stores the result of DB_MyDate. Any other type stores the text
    ''' unchanged.
    ''' </summary>
    Private Sub SubSetCellValue(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer, ByVal strValue As String, Optional ByVal lDataType As Integer = 0)
        Dim oCell As ICell
        oCell = oSheet.GetRow(lRow).GetCell(lCol)

        Select Case lDataType
            Case 1  '数值
                oCell.SetCellValue(G_objService.SB_MyVal(strValue))
            Case 2  '日期
                oCell.SetCellValue(G_objService.DB_MyDate(strValue))
            Case Else  '文本
                oCell.SetCellValue(strValue)
        End Select
    End Sub

    ''' <summary>
    ''' Returns the cell at that position, creating it in the existing row when absent; the row
    ''' itself must already exist.
    ''' </summary>
    Private Function SubGetCell(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer) As ICell
        Dim oCell As ICell

        oCell = oSheet.GetRow(lRow).GetCell(lCol)
        If oCell IsNot Nothing Then
            SubGetCell = oCell
        Else
            oCell = oSheet.GetRow(lRow).CreateCell(lCol)
            SubGetCell = oCell
        End If
    End Function

    ''' <summary>
    ''' Returns the style of the cell at that position, or oStdStyle when the row has no cell in
    ''' that column.
    ''' </summary>
    Private Function SubGetCellStyle(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer, ByVal oStdStyle As HSSFCellStyle) As HSSFCellStyle
        Dim oCell As ICell

        oCell = oSheet.GetRow(lRow).GetCell(lCol)
        If oCell IsNot Nothing Then
            SubGetCellStyle = oCell.CellStyle
        Else
            SubGetCellStyle = oStdStyle
        End If
    End Function

    ''' <summary>
    ''' Opens lInsertCount rows just below lInsertIdx. Each new row takes the format row's height
    ''' and gets lColCount cells starting at lStartCol. Each cell takes the style and cell type of
    ''' the format row's cell in the same column. Cells at or beyond the format row's LastCellNum
    ''' are created bare.
    ''' </summary>
    Private Sub SubInserRow(ByRef oSheet As HSSFSheet, ByVal lInsertIdx As Integer, ByVal lInsertCount As Integer, ByVal lStartCol As Integer, ByVal lColCount As Integer, ByVal oFormatRow As IRow)
        Dim oCell As ICell
        Dim oRow As IRow
        Dim i As Integer
        Dim j As Integer

        ' Shifting first moves everything below the format row, such as totals and footers, down
        ' by lInsertCount with its layout intact. The two True flags ask NPOI to carry row heights
        ' along and to reset the heights of the rows left behind.
        oSheet.ShiftRows(lInsertIdx + 1, oSheet.LastRowNum, lInsertCount, True, True)
        For i = 0 To lInsertCount - 1
            oRow = oSheet.CreateRow(i + lInsertIdx + 1)
            oRow.Height = oFormatRow.Height
            For j = lStartCol To lStartCol + lColCount - 1
                oCell = oRow.CreateCell(j)
                ' LastCellNum is one past the last cell index, so this test keeps j inside the
                ' format row's cell range.
                If j < oFormatRow.LastCellNum Then
                    oCell.CellStyle = oFormatRow.GetCell(j).CellStyle
                    oCell.SetCellType(oFormatRow.GetCell(j).CellType)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds oData from the recordset's current position up to EOF and maps ADO types to .NET
    ''' column types. Integer and small integer become Int32. Currency, numeric and double become
    ''' Decimal. Char and varchar become String, and timestamp becomes DateTime. Every other type
    ''' becomes String. The recordset is left at EOF, so reading it again needs a move back first.
    ''' </summary>
    Private Sub MakeRsToTable(ByRef oData As DataTable, ByRef rs As ADODB.Recordset)
        Dim i As Integer
        Dim oRow As DataRow
        Dim lType As Integer

        '--清空数据
        oData.Rows.Clear()
        oData.Columns.Clear()

        For i = 0 To rs.Fields.Count - 1
            Select Case rs.Fields(i).Type
                Case ADODB.DataTypeEnum.adInteger
                    lType = 1
                Case ADODB.DataTypeEnum.adSmallInt
                    lType = 1
                Case Else
                    lType = 0
            End Select
            ' lType acts as a flag: any non-zero Integer converts to True.
            If lType Then
                oData.Columns.Add(rs.Fields(i).Name, Type.GetType("System.Int32"))
            Else
                Select Case rs.Fields(i).Type
                    Case ADODB.DataTypeEnum.adCurrency
                        lType = 1
                    Case ADODB.DataTypeEnum.adNumeric
                        lType = 1
                    Case ADODB.DataTypeEnum.adDouble
                        lType = 1
                    Case Else
                        lType = 0
                End Select
                If lType Then
                    oData.Columns.Add(rs.Fields(i).Name, Type.GetType("System.Decimal"))
                Else
                    Select Case rs.Fields(i).Type
                        Case ADODB.DataTypeEnum.adChar
                            lType = 1
                        Case ADODB.DataTypeEnum.adVarChar
                            lType = 1
                        Case Else
                            lType = 0
                    End Select
                    If lType Then
                        oData.Columns.Add(rs.Fields(i).Name, Type.GetType("System.String"))
                    Else
                        If rs.Fields(i).Type = ADODB.DataTypeEnum.adDBTimeStamp Then
                            oData.Columns.Add(rs.Fields(i).Name, Type.GetType("System.DateTime"))
                        Else
                            oData.Columns.Add(rs.Fields(i).Name, Type.GetType("System.String"))
                        End If
                    End If
                End If
            End If
        Next

        Do Until rs.EOF
            oRow = oData.NewRow
            For i = 0 To rs.Fields.Count - 1
                ' Values go in by field position, matching the column order created above.
                oRow.Item(i) = rs.Fields(i).Value
            Next
            oData.Rows.Add(oRow)
            rs.MoveNext()
        Loop
    End Sub

    '返回条码的数量
    Private Function SubGetBarCodeCount(ByVal oData As DataTable, ByVal strBarCode As String) As Integer
        Dim i As Integer

        SubGetBarCodeCount = 0
        For i = 0 To oData.Rows.Count - 1
            If G_objService.SB_MyTrim(oData.Rows(i).Item("DtlBarCode")) = strBarCode Then
                SubGetBarCodeCount = SubGetBarCodeCount + 1
            End If
        Next
    End Function

    '返回条码的数量
    Private Function SubGetItemMatch1NoCount(ByVal oData As DataTable, ByVal strBarCode As String) As Integer
        Dim i As Integer

        SubGetItemMatch1NoCount = 0
        For i = 0 To oData.Rows.Count - 1
            If G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemMatch1No")) = strBarCode Then
                SubGetItemMatch1NoCount = SubGetItemMatch1NoCount + 1
            End If
        Next
    End Function

    '根据品名，返回品名数量及数量合计
    Private Function SubGetOutPreItemCodeCount(ByVal oData As DataTable, ByVal strOutPreItemCode As String, ByRef cSumQtyByCode As Decimal) As Integer
        Dim i As Integer

        SubGetOutPreItemCodeCount = 0
        For i = 0 To oData.Rows.Count - 1
            If G_objService.SB_MyTrim(oData.Rows(i).Item("OutPreItemCode")) = strOutPreItemCode Then
                SubGetOutPreItemCodeCount = SubGetOutPreItemCodeCount + 1
                cSumQtyByCode = cSumQtyByCode + G_objService.SB_MyVal(oData.Rows(i).Item("PreItemDtlQty"))
            End If
        Next
    End Function

    '日结存-----品名、存货地、客户、年月日列示
    Public Function MakeExcelDayStock(ByRef oExcel As Object, ByVal lFinanceIdx As Integer, ByVal dtDateFrom As DateTime, ByVal dtDateTo As DateTime, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String, ByRef bWithTotalRow As Boolean) As Boolean
        Dim oFinance As RenveTor.Finance
        Dim oData As DataTable
        Dim oPreDate As DateTime
        Dim oInput As IRow
        Dim lDateIdx As Integer
        Dim lDayIdx As Integer
        Dim lColIdx As Integer
        Dim lColStartIdx As Integer
        Dim lTmpDateIdx As Integer
        Dim oDateStyle As ICell
        Dim oTmpStyleDate As ICell
        Dim oTmpStyleQty As ICell
        Dim oTmpStyleTtl As ICell
        Dim oNewCell As ICell
        Dim oSubCell As ICell
        Dim oTtlCell As ICell
        Dim oSubTotalRow As IRow
        Dim oTotalRow As IRow
        Dim oNetFile As FileStream
        Dim oSheet As HSSFSheet
        Dim lRowIdx As Integer
        Dim strFirstDateNo As String
        Dim i As Integer
        Dim oRange As CellRangeAddress
        Dim bTotalRow As Boolean

        '--按照日期计算存货数据
        oFinance = New RenveTor.Finance
        Call oFinance.SetService(G_objService)
        oData = oFinance.GetWMSAnalysis(lFinanceIdx, False, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut, bWithTotalRow)

        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\WMSHisDayStock.XLS", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            oSheet = .GetSheetAt(0)
            lRowIdx = 2
            ' The template holds the first day's block starting at column 17; later days start at
            ' lColStartIdx + 2 = 20, with three columns each.
            lColStartIdx = 18
            ' An inclusive day count. Equal from and to dates give 1 and no added blocks. A
            ' three-day range gives 3 and adds blocks at columns 20 to 22 and 23 to 25.
            lDayIdx = DateDiff("d", dtDateFrom, dtDateTo) + 1
            ' Rows 0, 1 and 2 are the date header, the in/out/stock sub-header and the format row;
            ' their column-17 cells are the style sources.
            oInput = oSheet.GetRow(0)
            lColIdx = 17
            oDateStyle = oInput.GetCell(lColIdx)
            oTmpStyleQty = oInput.GetCell(lColIdx)
            oSubTotalRow = oSheet.GetRow(1)
            oTmpStyleDate = oSubTotalRow.GetCell(lColIdx)
            oTotalRow = oSheet.GetRow(2)
            oTmpStyleTtl = oTotalRow.GetCell(lColIdx)

            ' The first day's date goes into the template's own date cell.
            oDateStyle.SetCellValue(dtDateFrom)
            For lDateIdx = 0 To lDayIdx - 2
                oPreDate = DateAdd(DateInterval.Day, lDateIdx + 1, dtDateFrom)
                For lTmpDateIdx = 0 To 2
                    ' Slot lTmpDateIdx of day lDateIdx + 1 sits at column 20 + 3 × lDateIdx +
                    ' lTmpDateIdx. Only the first slot in the date row gets the date; the other
                    ' two just take the style and sit under the merge.
                    oNewCell = oInput.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    If lTmpDateIdx = 0 Then
                        oNewCell.CellStyle = oDateStyle.CellStyle
                        oNewCell.SetCellType(oDateStyle.CellType)
                        oNewCell.SetCellValue(oPreDate)
                    Else
                        oNewCell.CellStyle = oTmpStyleQty.CellStyle
                        oNewCell.SetCellType(oTmpStyleQty.CellType)
                    End If
                    oSubCell = oSubTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oSubCell.CellStyle = oTmpStyleDate.CellStyle
                    oSubCell.SetCellType(oTmpStyleDate.CellType)
                    ' The sub-header labels the three slots in, out and stock.
                    If lTmpDateIdx = 0 Then
                        oSubCell.SetCellValue("进")
                    End If
                    If lTmpDateIdx = 1 Then
                        oSubCell.SetCellValue("出")
                    End If
                    If lTmpDateIdx = 2 Then
                        oSubCell.SetCellValue("存")
                    End If

                    ' Styling these format-row cells matters, because SubInserRow copies this row
                    ' and so gives the inserted data rows the same look in the added columns.
                    oTtlCell = oTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oTtlCell.CellStyle = oTmpStyleTtl.CellStyle
                    oTtlCell.SetCellType(oTmpStyleTtl.CellType)
                Next
                ' Merges the date cell across its three slots in row 0; 20 equals lColStartIdx +
                ' 2, so the merge lines up with the cells just created.
                oRange = New CellRangeAddress(0, 0, 20 + (lDateIdx * 3), 20 + (lDateIdx * 3) + 2)
                oSheet.AddMergedRegion(oRange)
            Next

            ' This must come after the header loop, so that row 2 already reaches the added day
            ' columns when its styles are copied. One cell is created per analysis column, which
            ' covers the highest sheet column written below.
            oInput = .GetSheetAt(0).GetRow(lRowIdx)
            Call SubInserRow(oSheet, lRowIdx, oData.Rows.Count, 0, oData.Columns.Count, oInput)

            '-----日结存内容部分
            oPreDate = DateAdd("d", -1, dtDateFrom)
            strFirstDateNo = Year(oPreDate) & "-" & Month(oPreDate) & "-" & Day(oPreDate) & "存"
            For i = 0 To oData.Rows.Count - 1
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("WareHouseName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("MaterialName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemCodeNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch1No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch3No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("MatLocationNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemWeight")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemVolumn")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 10, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemPCSPerPallet")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 11, G_objService.SB_MyTrim(oData.Rows(i).Item("TotalInQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 12, G_objService.SB_MyTrim(oData.Rows(i).Item("TotalOutQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 13, G_objService.SB_MyTrim(oData.Rows(i).Item("AvgInQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 14, G_objService.SB_MyTrim(oData.Rows(i).Item("AvgOutQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 15, G_objService.SB_MyTrim(oData.Rows(i).Item("AvgStkQty")), 1)
                ' Column 16 takes the opening stock.
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 16, G_objService.SB_MyTrim(oData.Rows(i).Item(strFirstDateNo)), 1)

                ' Analysis columns from 20 onward move three columns left, so column 20 lands in
                ' sheet column 17, the first day's block, and every later column follows in order.
                For lColIdx = 20 To oData.Columns.Count - 1
                    Call SubSetCellValue(oSheet, lRowIdx + i + 1, lColIdx - 3, G_objService.SB_MyTrim(oData.Rows(i).Item(lColIdx)), 1)
                Next
            Next

            ' Hides the format row; the row indices already written stay valid.
            oSheet.GetRow(2).ZeroHeight = True
        End With
        ' Returns True whenever it reaches the end; there is no error handling, so any failure
        ' propagates as an exception.
        MakeExcelDayStock = True
    End Function

    '日结存-----品名、存货地、客户、年月日列示
    Public Function MakeExcelDayStockItem(ByRef oExcel As Object, ByVal lFinanceIdx As Integer, ByVal dtDateFrom As DateTime, ByVal dtDateTo As DateTime, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String, ByRef bWithTotalRow As Boolean) As Boolean
        Dim oFinance As RenveTor.Finance
        Dim oData As DataTable
        Dim oPreDate As DateTime
        Dim oInput As IRow
        Dim lDateIdx As Integer
        Dim lDayIdx As Integer
        Dim lColIdx As Integer
        Dim lColStartIdx As Integer
        Dim lTmpDateIdx As Integer
        Dim oDateStyle As ICell
        Dim oTmpStyleDate As ICell
        Dim oTmpStyleQty As ICell
        Dim oTmpStyleTtl As ICell
        Dim oNewCell As ICell
        Dim oSubCell As ICell
        Dim oTtlCell As ICell

        Dim oSubTotalRow As IRow
        Dim oTotalRow As IRow
        Dim oNetFile As FileStream
        Dim oSheet As HSSFSheet
        Dim lRowIdx As Integer
        Dim strFirstDateNo As String
        Dim i As Integer
        Dim oRange As CellRangeAddress
        Dim bTotalRow As Boolean

        '--按照日期计算存货数据
        oFinance = New RenveTor.Finance
        Call oFinance.SetService(G_objService)
        oData = oFinance.GetWMSAnalysis(lFinanceIdx, False, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut, bTotalRow)

        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\WMSHisDayStockItem.XLS", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            oSheet = .GetSheetAt(0)
            lRowIdx = 2
            ' The first day's block starts at column 14, so added days begin at column 17.
            lColStartIdx = 15
            lDayIdx = DateDiff("d", dtDateFrom, dtDateTo) + 1
            oInput = oSheet.GetRow(0)
            lColIdx = 14
            oDateStyle = oInput.GetCell(lColIdx)
            oTmpStyleQty = oInput.GetCell(lColIdx)
            oSubTotalRow = oSheet.GetRow(1)
            oTmpStyleDate = oSubTotalRow.GetCell(lColIdx)
            oTotalRow = oSheet.GetRow(2)
            oTmpStyleTtl = oTotalRow.GetCell(lColIdx)

            oDateStyle.SetCellValue(dtDateFrom)
            For lDateIdx = 0 To lDayIdx - 2
                oPreDate = DateAdd(DateInterval.Day, lDateIdx + 1, dtDateFrom)
                For lTmpDateIdx = 0 To 2
                    oNewCell = oInput.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    If lTmpDateIdx = 0 Then
                        oNewCell.CellStyle = oDateStyle.CellStyle
                        oNewCell.SetCellType(oDateStyle.CellType)
                        oNewCell.SetCellValue(oPreDate)
                    Else
                        oNewCell.CellStyle = oTmpStyleQty.CellStyle
                        oNewCell.SetCellType(oTmpStyleQty.CellType)
                    End If
                    oSubCell = oSubTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oSubCell.CellStyle = oTmpStyleDate.CellStyle
                    oSubCell.SetCellType(oTmpStyleDate.CellType)
                    If lTmpDateIdx = 0 Then
                        oSubCell.SetCellValue("进")
                    End If
                    If lTmpDateIdx = 1 Then
                        oSubCell.SetCellValue("出")
                    End If
                    If lTmpDateIdx = 2 Then
                        oSubCell.SetCellValue("存")
                    End If

                    oTtlCell = oTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oTtlCell.CellStyle = oTmpStyleTtl.CellStyle
                    oTtlCell.SetCellType(oTmpStyleTtl.CellType)
                Next
                ' 17 equals lColStartIdx + 2 here, so the merge covers the cells just created.
                oRange = New CellRangeAddress(0, 0, 17 + (lDateIdx * 3), 17 + (lDateIdx * 3) + 2)
                oSheet.AddMergedRegion(oRange)
            Next

            oInput = .GetSheetAt(0).GetRow(lRowIdx)
            Call SubInserRow(oSheet, lRowIdx, oData.Rows.Count, 0, oData.Columns.Count, oInput)

            '-----日结存内容部分
            oPreDate = DateAdd("d", -1, dtDateFrom)
            ' Same opening-stock column naming as in MakeExcelDayStock.
            strFirstDateNo = Year(oPreDate) & "-" & Month(oPreDate) & "-" & Day(oPreDate) & "存"
            For i = 0 To oData.Rows.Count - 1
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("InMainFlowNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("WareHouseName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("MaterialName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemCodeNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch1No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch5No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InMainDate")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 10, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemQty")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 11, G_objService.SB_MyTrim(oData.Rows(i).Item("MatWeight")), 1)
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 12, G_objService.SB_MyTrim(oData.Rows(i).Item("MatVolumn")), 1)
                ' Column 13 takes the opening stock.
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 13, G_objService.SB_MyTrim(oData.Rows(i).Item(strFirstDateNo)), 1)

                ' Analysis columns from 32 onward move 18 columns left, so column 32 lands in
                ' sheet column 14, the first day's block.
                For lColIdx = 32 To oData.Columns.Count - 1
                    Call SubSetCellValue(oSheet, lRowIdx + i + 1, lColIdx - 18, G_objService.SB_MyTrim(oData.Rows(i).Item(lColIdx)), 1)
                Next
            Next

            oSheet.GetRow(2).ZeroHeight = True
        End With
        MakeExcelDayStockItem = True
    End Function

    '日结存-----品名、存货地、客户、年月日列示
    Public Function MakeExcelDayStockOrder(ByRef oExcel As Object, ByVal lFinanceIdx As Integer, ByVal dtDateFrom As DateTime, ByVal dtDateTo As DateTime, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String, ByRef bWithTotalRow As Boolean) As Boolean
        Dim oFinance As RenveTor.Finance
        Dim oData As DataTable
        Dim oPreDate As DateTime
        Dim oInput As IRow
        Dim lDateIdx As Integer
        Dim lDayIdx As Integer
        Dim lColIdx As Integer
        Dim lColStartIdx As Integer
        Dim lTmpDateIdx As Integer
        Dim oDateStyle As ICell
        Dim oTmpStyleDate As ICell
        Dim oTmpStyleQty As ICell
        Dim oTmpStyleTtl As ICell
        Dim oNewCell As ICell
        Dim oSubCell As ICell
        Dim oTtlCell As ICell

        Dim oSubTotalRow As IRow
        Dim oTotalRow As IRow
        Dim oNetFile As FileStream
        Dim oSheet As HSSFSheet
        Dim lRowIdx As Integer
        Dim strFirstDateNo As String
        Dim i As Integer
        Dim oRange As CellRangeAddress
        Dim bTotalRow As Boolean

        '--按照日期计算存货数据
        oFinance = New RenveTor.Finance
        Call oFinance.SetService(G_objService)
        oData = oFinance.GetWMSAnalysis(lFinanceIdx, False, dtDateFrom, dtDateTo, strAttSQLIn, strAttSQLOut, bTotalRow)
        ' Assigned before the workbook is touched, so oMyData holds the table even if a later step
        ' throws.
        oMyData = oData
        oNetFile = New FileStream(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\WMSHisDayStockOrder.XLS", FileMode.Open, FileAccess.Read)
        oExcel = New HSSFWorkbook(oNetFile)
        oNetFile.Close()
        With CType(oExcel, HSSFWorkbook)
            oSheet = .GetSheetAt(0)
            lRowIdx = 2
            ' The first day's block starts at column 11, so added days begin at column 14.
            lColStartIdx = 12
            lDayIdx = DateDiff("d", dtDateFrom, dtDateTo) + 1
            oInput = oSheet.GetRow(0)
            lColIdx = 11
            oDateStyle = oInput.GetCell(lColIdx)
            oTmpStyleQty = oInput.GetCell(lColIdx)
            oSubTotalRow = oSheet.GetRow(1)
            oTmpStyleDate = oSubTotalRow.GetCell(lColIdx)
            oTotalRow = oSheet.GetRow(2)
            oTmpStyleTtl = oTotalRow.GetCell(lColIdx)

            oDateStyle.SetCellValue(dtDateFrom)
            For lDateIdx = 0 To lDayIdx - 2
                oPreDate = DateAdd(DateInterval.Day, lDateIdx + 1, dtDateFrom)
                For lTmpDateIdx = 0 To 2
                    oNewCell = oInput.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    If lTmpDateIdx = 0 Then
                        oNewCell.CellStyle = oDateStyle.CellStyle
                        oNewCell.SetCellType(oDateStyle.CellType)
                        oNewCell.SetCellValue(oPreDate)
                    Else
                        oNewCell.CellStyle = oTmpStyleQty.CellStyle
                        oNewCell.SetCellType(oTmpStyleQty.CellType)
                    End If
                    oSubCell = oSubTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oSubCell.CellStyle = oTmpStyleDate.CellStyle
                    oSubCell.SetCellType(oTmpStyleDate.CellType)
                    If lTmpDateIdx = 0 Then
                        oSubCell.SetCellValue("进")
                    End If
                    If lTmpDateIdx = 1 Then
                        oSubCell.SetCellValue("出")
                    End If
                    If lTmpDateIdx = 2 Then
                        oSubCell.SetCellValue("存")
                    End If

                    oTtlCell = oTotalRow.CreateCell(lColStartIdx + 2 + (lDateIdx * 3) + lTmpDateIdx)
                    oTtlCell.CellStyle = oTmpStyleTtl.CellStyle
                    oTtlCell.SetCellType(oTmpStyleTtl.CellType)
                Next
                ' 14 equals lColStartIdx + 2 here, so the merge covers the cells just created.
                oRange = New CellRangeAddress(0, 0, 14 + (lDateIdx * 3), 14 + (lDateIdx * 3) + 2)
                oSheet.AddMergedRegion(oRange)
            Next

            oInput = .GetSheetAt(0).GetRow(lRowIdx)
            Call SubInserRow(oSheet, lRowIdx, oData.Rows.Count, 0, oData.Columns.Count, oInput)

            '-----日结存内容部分
            oPreDate = DateAdd("d", -1, dtDateFrom)
            strFirstDateNo = Year(oPreDate) & "-" & Month(oPreDate) & "-" & Day(oPreDate) & "存"
            For i = 0 To oData.Rows.Count - 1
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 0, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerCode")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 1, G_objService.SB_MyTrim(oData.Rows(i).Item("WareHouseName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 2, G_objService.SB_MyTrim(oData.Rows(i).Item("InMainType")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 3, G_objService.SB_MyTrim(oData.Rows(i).Item("CustomerName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 4, G_objService.SB_MyTrim(oData.Rows(i).Item("MaterialName")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 5, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemStyleNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 6, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemCodeNo")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 7, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch1No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 8, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch3No")))
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 9, G_objService.SB_MyTrim(oData.Rows(i).Item("InItemMatch5No")))
                ' Column 10 takes the opening stock.
                Call SubSetCellValue(oSheet, lRowIdx + i + 1, 10, G_objService.SB_MyTrim(oData.Rows(i).Item(strFirstDateNo)), 1)

                ' lColIdx still holds 11 from the header setup. Analysis columns from 11 onward
                ' are written to the same sheet column index, starting at the first day's block.
                For lTmpDateIdx = lColIdx To oData.Columns.Count - 1
                    Call SubSetCellValue(oSheet, lRowIdx + i + 1, lTmpDateIdx, G_objService.SB_MyTrim(oData.Rows(i).Item(lTmpDateIdx)), 1)
                Next
            Next
            ' Only the reference is assigned, so oMyData and oMyData2 point to the same DataTable.
            oMyData2 = oData
            oSheet.GetRow(2).ZeroHeight = True
        End With
        MakeExcelDayStockOrder = True
    End Function

End Class
