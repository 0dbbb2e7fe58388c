' Builds storage-fee reconciliation workbooks with NPOI from a template .xls read from the
' SysCSVFile folder under the application base directory. MakeExpStockFee loads one fee-make
' record and finds each distinct style/match pair among its items. For each pair it clones the
' template sheet, inserts one formatted row per reported day with SubInserRow, and fills those
' rows with daily sums from SubGetColTotal through SubSetCellValue, adding ROUND and SUM formulas.
' The template sheet is then dropped. SetService must supply a connected G_objService before any
' export. The workbook and suggested file name go back through ByRef parameters, and failure text
' goes back through ErrorMessage.
Imports CalvoBex.SysMaintainBase
Imports CalvoBex.SysCommBiz
Imports CalvoBex.SysConst
Imports CalvoBex
Imports DorneZo
Imports SysPrtTemplet.clsPrintTempletE
Imports AWTruckMain
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO
Imports AWFinMain.clsFinMainBase

''' <summary>
''' 这个类中导出excel没有用API而是用的NPOI库
''' 所有的东西都会到库中读取
''' </summary>
''' <remarks></remarks>
Public Class WMSFunExpExcel
    Inherits SysBaseCargo

    ''' <summary>
    ''' Set only when a style/match pair has no detail rows. Nothing here clears it, so check it
    ''' only after a call that returned False.
    ''' </summary>
    Private strErrorMsg As String = ""
#Region "初始"

#End Region

#Region "供外部用的函数 And 属性"
    ''' <summary>
    ''' Stores the service only when its database is connected. Every query and helper call in this
    ''' class goes through G_objService, so an export run after a False return here has no usable
    ''' connection.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 错误信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#End Region
    ''' <summary>
    ''' 导出日累计对帐单
    ''' </summary>
    ''' <param name="oExcel"></param>
    ''' <param name="lCheckNoteID"></param>
    ''' <param name="lType">0-客户联，1-本公司联</param>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeExpDayStock(ByRef oExcel As Object, Optional ByVal lCheckNoteID As Integer = 0,
                                    Optional ByVal lType As Integer = 0, Optional ByRef strFileName As String = "") As Boolean


        MakeExpDayStock = False
    End Function
#Region "导出仓储费的函数"
    ''' <summary>
    ''' 按款号汇总
    ''' </summary>
    ''' <param name="oExcel"></param>
    ''' <param name="lStkFeeMakeID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeExpStockFee(ByRef oExcel As Object, ByVal lStkFeeMakeID As Integer, ByRef strFileName As String) As Boolean
        Dim oStkFeeMake As WMSOPStkFeeMake
        Dim lSheetIndex As Integer
        Dim fs As FileStream
        Dim oCmd, objRecord As ADODB.Recordset
        Dim lRsCount As Integer
        Dim strSQL As String
        Dim strStyleNo, strMatch3No, strSheetName As String
        Dim sheet As HSSFSheet
        Dim hssfworkbook As HSSFWorkbook
        Dim dtMain As DataTable
        Dim iRecCount As Integer
        Dim lColCount As Integer
        Dim lStartNum As Integer
        Dim lStartRow As Integer
        Dim lRowCount As Integer
        Dim lTotalCount As Integer
        Dim rowIndex As IRow
        Dim objHead As ADODB.Recordset
        Dim strHeadNo As String
        Dim dBefQty As Decimal

        Dim inWT1, outWT1, stkWT1, stkNum, unitPri, dSum As Decimal
        Dim lMaxFeeNum As Integer
        Dim lMinFeeNum As Integer
        Dim strArray() As String

        Dim iColumn As Integer
        Dim iValidCount As Integer

        ' The fee-make header supplies the period (FeeFromDate/FeeToDate), the customer or
        ' warehouse number, RecvPayFlag and FeeMakeType. If it fails to load, the method returns
        ' False without touching oExcel.
        oStkFeeMake = New WMSOPStkFeeMake
        oStkFeeMake.SetService(G_objService)
        If oStkFeeMake.LoadFromDB(lStkFeeMakeID) Then
            ' Each distinct InItemStyleNo/InItemMatch3No pair among the items becomes one sheet,
            ' and this recordset drives the outer loop.
            strSQL = "SELECT distinct WMSINITEM.INITEMSTYLENO,WMSInItem.InItemMatch3No From WMSOPStkFeeMakeItem INNER JOIN WMSInItem ON WMSOPStkFeeMakeItem.InItemID=WMSInItem.InItemID" _
                & " Where WMSOPStkFeeMakeItem.StkFeeMakeID=" & lStkFeeMakeID
            objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' Opens the template read-only and closes the stream in Finally even if NPOI fails to
            ' parse it. The workbook keeps its own copy once constructed, so the file is not held
            ' open.
            fs = New FileStream(AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString + "SysCSVFile\Exp_ZTStkFee.xls", FileMode.Open, FileAccess.Read)
            Try
                oExcel = New HSSFWorkbook(fs)
            Finally
                fs.Close()
            End Try
            hssfworkbook = oExcel

            ' The loop depends on RecordCount giving the number of pairs, and it advances with
            ' MoveNext at the bottom of each pass.
            For lSheetIndex = 0 To objRecord.RecordCount - 1
                strStyleNo = G_objService.SB_MyTrim(objRecord.Fields("INITEMSTYLENO").Value)
                strMatch3No = G_objService.SB_MyTrim(objRecord.Fields("InItemMatch3No").Value)
                ' Each item row carries up to 31 day groups: InWTn, OutWTn, StkWTn, StkDayn,
                ' UnitPrin and FeeTotaln for n = 1 to 31. Day n of the fee period maps to suffix
                ' n, so the day loops below can only address suffixes within this list.
                strSQL = "SELECT WMSOPSTKFEEMAKEITEM.STKFEEMAKEITEMID,WMSINITEM.INITEMID,WMSINITEM.INMAINID,WMSINMAIN.INMAINFLOWNO,WMSINMAIN.CUSTOMERCODE,WMSINMAIN.INMAINTYPE,WMSINMAIN.INMAINDATE,INCGOITEM.MATERIALNAMEC,WMSINITEM.INITEMSTYLENO,InItemMatch3No,WMSINITEM.INITEMCODENO,WMSOPSTKFEEMAKEITEM.TOTALINWT,WMSOPSTKFEEMAKEITEM.TOTALOUTWT,WMSOPSTKFEEMAKEITEM.TOTALSTKWT,TOTALSTKWT+TOTALOUTWT,WMSOPSTKFEEMAKEITEM.TOTALFEE,WMSOPSTKFEEMAKEITEM.INWT1,WMSOPSTKFEEMAKEITEM.OUTWT1,WMSOPSTKFEEMAKEITEM.STKWT1,WMSOPSTKFEEMAKEITEM.STKDAY1,WMSOPSTKFEEMAKEITEM.UNITPRI1,WMSOPSTKFEEMAKEITEM.FEETOTAL1,WMSOPSTKFEEMAKEITEM.INWT2,WMSOPSTKFEEMAKEITEM.OUTWT2,WMSOPSTKFEEMAKEITEM.STKWT2,WMSOPSTKFEEMAKEITEM.STKDAY2,WMSOPSTKFEEMAKEITEM.UNITPRI2,WMSOPSTKFEEMAKEITEM.FEETOTAL2,WMSOPSTKFEEMAKEITEM.INWT3,WMSOPSTKFEEMAKEITEM.OUTWT3,WMSOPSTKFEEMAKEITEM.STKWT3,WMSOPSTKFEEMAKEITEM.STKDAY3,WMSOPSTKFEEMAKEITEM.UNITPRI3,WMSOPSTKFEEMAKEITEM.FEETOTAL3,WMSOPSTKFEEMAKEITEM.INWT4,WMSOPSTKFEEMAKEITEM.OUTWT4,WMSOPSTKFEEMAKEITEM.STKWT4,WMSOPSTKFEEMAKEITEM.STKDAY4,WMSOPSTKFEEMAKEITEM.UNITPRI4,WMSOPSTKFEEMAKEITEM.FEETOTAL4,WMSOPSTKFEEMAKEITEM.INWT5,WMSOPSTKFEEMAKEITEM.OUTWT5,WMSOPSTKFEEMAKEITEM.STKWT5,WMSOPSTKFEEMAKEITEM.STKDAY5,WMSOPSTKFEEMAKEITEM.UNITPRI5,WMSOPSTKFEEMAKEITEM.FEETOTAL5,WMSOPSTKFEEMAKEITEM.INWT6,WMSOPSTKFEEMAKEITEM.OUTWT6,WMSOPSTKFEEMAKEITEM.STKWT6,WMSOPSTKFEEMAKEITEM.STKDAY6,WMSOPSTKFEEMAKEITEM.UNITPRI6,WMSOPSTKFEEMAKEITEM.FEETOTAL6,WMSOPSTKFEEMAKEITEM.INWT7,WMSOPSTKFEEMAKEITEM.OUTWT7,WMSOPSTKFEEMAKEITEM.STKWT7,WMSOPSTKFEEMAKEITEM.STKDAY7,WMSOPSTKFEEMAKEITEM.UNITPRI7,WMSOPSTKFEEMAKEITEM.FEETOTAL7,WMSOPSTKFEEMAKEITEM.INWT8,WMSOPSTKFEEMAKEITEM.OUTWT8,WMSOPSTKFEEMAKEITEM.STKWT8,WMSOPSTKFEEMAKEITEM.STKDAY8,WMSOPSTKFEEMAKEITEM.UNITPRI8,WMSOPSTKFEEMAKEITEM.FEETOTAL8,WMSOPSTKFEEMAKEITEM.INWT9,WMSOPSTKFEEMAKEITEM.OUTWT9,WMSOPSTKFEEMAKEITEM.STKWT9,WMSOPSTKFEEMAKEITEM.STKDAY9,WMSOPSTKFEEMAKEITEM.UNITPRI9,WMSOPSTKFEEMAKEITEM.FEETOTAL9,WMSOPSTKFEEMAKEITEM.INWT10,WMSOPSTKFEEMAKEITEM.OUTWT10,WMSOPSTKFEEMAKEITEM.STKWT10,WMSOPSTKFEEMAKEITEM.STKDAY10,WMSOPSTKFEEMAKEITEM.UNITPRI10,WMSOPSTKFEEMAKEITEM.FEETOTAL10,WMSOPSTKFEEMAKEITEM.INWT11,WMSOPSTKFEEMAKEITEM.OUTWT11,WMSOPSTKFEEMAKEITEM.STKWT11,WMSOPSTKFEEMAKEITEM.STKDAY11,WMSOPSTKFEEMAKEITEM.UNITPRI11,WMSOPSTKFEEMAKEITEM.FEETOTAL11,WMSOPSTKFEEMAKEITEM.INWT12,WMSOPSTKFEEMAKEITEM.OUTWT12,WMSOPSTKFEEMAKEITEM.STKWT12,WMSOPSTKFEEMAKEITEM.STKDAY12,WMSOPSTKFEEMAKEITEM.UNITPRI12,WMSOPSTKFEEMAKEITEM.FEETOTAL12,WMSOPSTKFEEMAKEITEM.INWT13,WMSOPSTKFEEMAKEITEM.OUTWT13,WMSOPSTKFEEMAKEITEM.STKWT13,WMSOPSTKFEEMAKEITEM.STKDAY13,WMSOPSTKFEEMAKEITEM.UNITPRI13,WMSOPSTKFEEMAKEITEM.FEETOTAL13,WMSOPSTKFEEMAKEITEM.INWT14,WMSOPSTKFEEMAKEITEM.OUTWT14,WMSOPSTKFEEMAKEITEM.STKWT14,WMSOPSTKFEEMAKEITEM.STKDAY14,WMSOPSTKFEEMAKEITEM.UNITPRI14,WMSOPSTKFEEMAKEITEM.FEETOTAL14,WMSOPSTKFEEMAKEITEM.INWT15,WMSOPSTKFEEMAKEITEM.OUTWT15,WMSOPSTKFEEMAKEITEM.STKWT15,WMSOPSTKFEEMAKEITEM.STKDAY15,WMSOPSTKFEEMAKEITEM.UNITPRI15,WMSOPSTKFEEMAKEITEM.FEETOTAL15,WMSOPSTKFEEMAKEITEM.INWT16,WMSOPSTKFEEMAKEITEM.OUTWT16,WMSOPSTKFEEMAKEITEM.STKWT16,WMSOPSTKFEEMAKEITEM.STKDAY16,WMSOPSTKFEEMAKEITEM.UNITPRI16,WMSOPSTKFEEMAKEITEM.FEETOTAL16,WMSOPSTKFEEMAKEITEM.INWT17,WMSOPSTKFEEMAKEITEM.OUTWT17,WMSOPSTKFEEMAKEITEM.STKWT17,WMSOPSTKFEEMAKEITEM.STKDAY17,WMSOPSTKFEEMAKEITEM.UNITPRI17,WMSOPSTKFEEMAKEITEM.FEETOTAL17,WMSOPSTKFEEMAKEITEM.INWT18,WMSOPSTKFEEMAKEITEM.OUTWT18,WMSOPSTKFEEMAKEITEM.STKWT18,WMSOPSTKFEEMAKEITEM.STKDAY18,WMSOPSTKFEEMAKEITEM.UNITPRI18,WMSOPSTKFEEMAKEITEM.FEETOTAL18,WMSOPSTKFEEMAKEITEM.INWT19,WMSOPSTKFEEMAKEITEM.OUTWT19,WMSOPSTKFEEMAKEITEM.STKWT19,WMSOPSTKFEEMAKEITEM.STKDAY19,WMSOPSTKFEEMAKEITEM.UNITPRI19,WMSOPSTKFEEMAKEITEM.FEETOTAL19,WMSOPSTKFEEMAKEITEM.INWT20,WMSOPSTKFEEMAKEITEM.OUTWT20,WMSOPSTKFEEMAKEITEM.STKWT20,WMSOPSTKFEEMAKEITEM.STKDAY20,WMSOPSTKFEEMAKEITEM.UNITPRI20,WMSOPSTKFEEMAKEITEM.FEETOTAL20,WMSOPSTKFEEMAKEITEM.INWT21,WMSOPSTKFEEMAKEITEM.OUTWT21,WMSOPSTKFEEMAKEITEM.STKWT21,WMSOPSTKFEEMAKEITEM.STKDAY21,WMSOPSTKFEEMAKEITEM.UNITPRI21,WMSOPSTKFEEMAKEITEM.FEETOTAL21,WMSOPSTKFEEMAKEITEM.INWT22,WMSOPSTKFEEMAKEITEM.OUTWT22,WMSOPSTKFEEMAKEITEM.STKWT22,WMSOPSTKFEEMAKEITEM.STKDAY22,WMSOPSTKFEEMAKEITEM.UNITPRI22,WMSOPSTKFEEMAKEITEM.FEETOTAL22,WMSOPSTKFEEMAKEITEM.INWT23,WMSOPSTKFEEMAKEITEM.OUTWT23,WMSOPSTKFEEMAKEITEM.STKWT23,WMSOPSTKFEEMAKEITEM.STKDAY23,WMSOPSTKFEEMAKEITEM.UNITPRI23,WMSOPSTKFEEMAKEITEM.FEETOTAL23,WMSOPSTKFEEMAKEITEM.INWT24,WMSOPSTKFEEMAKEITEM.OUTWT24,WMSOPSTKFEEMAKEITEM.STKWT24,WMSOPSTKFEEMAKEITEM.STKDAY24,WMSOPSTKFEEMAKEITEM.UNITPRI24,WMSOPSTKFEEMAKEITEM.FEETOTAL24,WMSOPSTKFEEMAKEITEM.INWT25,WMSOPSTKFEEMAKEITEM.OUTWT25,WMSOPSTKFEEMAKEITEM.STKWT25,WMSOPSTKFEEMAKEITEM.STKDAY25,WMSOPSTKFEEMAKEITEM.UNITPRI25,WMSOPSTKFEEMAKEITEM.FEETOTAL25,WMSOPSTKFEEMAKEITEM.INWT26,WMSOPSTKFEEMAKEITEM.OUTWT26,WMSOPSTKFEEMAKEITEM.STKWT26,WMSOPSTKFEEMAKEITEM.STKDAY26,WMSOPSTKFEEMAKEITEM.UNITPRI26,WMSOPSTKFEEMAKEITEM.FEETOTAL26,WMSOPSTKFEEMAKEITEM.INWT27,WMSOPSTKFEEMAKEITEM.OUTWT27,WMSOPSTKFEEMAKEITEM.STKWT27,WMSOPSTKFEEMAKEITEM.STKDAY27,WMSOPSTKFEEMAKEITEM.UNITPRI27,WMSOPSTKFEEMAKEITEM.FEETOTAL27,WMSOPSTKFEEMAKEITEM.INWT28,WMSOPSTKFEEMAKEITEM.OUTWT28,WMSOPSTKFEEMAKEITEM.STKWT28,WMSOPSTKFEEMAKEITEM.STKDAY28,WMSOPSTKFEEMAKEITEM.UNITPRI28,WMSOPSTKFEEMAKEITEM.FEETOTAL28,WMSOPSTKFEEMAKEITEM.INWT29,WMSOPSTKFEEMAKEITEM.OUTWT29,WMSOPSTKFEEMAKEITEM.STKWT29,WMSOPSTKFEEMAKEITEM.STKDAY29,WMSOPSTKFEEMAKEITEM.UNITPRI29,WMSOPSTKFEEMAKEITEM.FEETOTAL29,WMSOPSTKFEEMAKEITEM.INWT30,WMSOPSTKFEEMAKEITEM.OUTWT30,WMSOPSTKFEEMAKEITEM.STKWT30,WMSOPSTKFEEMAKEITEM.STKDAY30,WMSOPSTKFEEMAKEITEM.UNITPRI30,WMSOPSTKFEEMAKEITEM.FEETOTAL30,WMSOPSTKFEEMAKEITEM.INWT31,WMSOPSTKFEEMAKEITEM.OUTWT31,WMSOPSTKFEEMAKEITEM.STKWT31,WMSOPSTKFEEMAKEITEM.STKDAY31,WMSOPSTKFEEMAKEITEM.UNITPRI31,WMSOPSTKFEEMAKEITEM.FEETOTAL31"

                strSQL &= " From WMSOPStkFeeMakeItem INNER JOIN WMSInItem ON WMSOPStkFeeMakeItem.InItemID=WMSInItem.InItemID"
                strSQL &= " INNER JOIN WMSInMain ON WMSInItem.InMainID=WMSInMain.InMainID"
                strSQL &= " LEFT JOIN MTMaterial AS InCgoItem ON WMSInItem.InItemCargoNo=InCgoItem.MaterialNo"
                ' Doubling single quotes keeps style and match values inside their quoted SQL
                ' literals. Rows are ordered by inbound date.
                strSQL &= " Where WMSOPStkFeeMakeItem.StkFeeMakeID=" & lStkFeeMakeID & " and InItemStyleNo='" & Replace(strStyleNo, "'", "''") & "' and InItemMatch3No='" & Replace(strMatch3No, "'", "''") & "'"

                strSQL &= " Order By InMainDate"
                dtMain = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                ' RecvPayFlag 0 names the file after the fee customer; any other value names it
                ' after the warehouse. For example, a period from 2301 05 to 2301 20 formatted
                ' yyMMdd gives "Name(230105-230120)仓储.xls". The value depends only on the header,
                ' so repeating it on each pass yields the same name.
                If oStkFeeMake.RecvPayFlag = 0 Then
                    strFileName = G_objService.MT_GetFieldContent(MaintainTypeConstants.AWCompMT, oStkFeeMake.FeeCustomerNo) & "(" & Format(oStkFeeMake.FeeFromDate, "yyMMdd") & "-" & Format(oStkFeeMake.FeeToDate, "yyMMdd") & ")仓储.xls"
                Else
                    strFileName = G_objService.MT_GetFieldContent(MaintainTypeConstants.AWCompMT, oStkFeeMake.WarehouseNo) & "(" & Format(oStkFeeMake.FeeFromDate, "yyMMdd") & "-" & Format(oStkFeeMake.FeeToDate, "yyMMdd") & ")仓储.xls"
                End If


                ' A pair with no detail rows stops the whole export with False. Sheets cloned for
                ' earlier pairs stay in the workbook already assigned to oExcel.
                If dtMain.Rows.Count > 0 Then
                    ' CloneSheet appends the copy after the existing sheets. Sheet 0 is the
                    ' template, so the pair at loop position k lands at index k + 1. Slashes are
                    ' stripped from the name because Excel sheet names cannot contain "/".
                    sheet = hssfworkbook.CloneSheet(0)
                    hssfworkbook.SetSheetName(lSheetIndex + 1, Replace(strStyleNo & "-" & strMatch3No, "/", ""))
                    ' Zero-based row 5 of the template is the formatting model for detail rows.
                    ' New rows are inserted directly below it, and it is hidden at the end.
                    lStartNum = 5
                    lStartRow = 10
                    lRowCount = 0
                    iRecCount = 0
                    ' DateDiff gives whole days between the period ends, and the loops run
                    ' 0..lTotalCount inclusive. A period from the 1st to the 3rd gives 2, so the
                    ' loops visit iColumn 0, 1, 2 and read suffixes 1, 2, 3.
                    lTotalCount = DateDiff(DateInterval.Day, oStkFeeMake.FeeFromDate, oStkFeeMake.FeeToDate)
                    For iColumn = 0 To lTotalCount
                        inWT1 = SubGetColTotal(dtMain, "InWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        outWT1 = SubGetColTotal(dtMain, "OutWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        stkWT1 = SubGetColTotal(dtMain, "StkWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        ' This pre-pass counts the days that will produce a row, using the same
                        ' test as the writing loop below. The inserted-row count must equal the
                        ' rows actually written, or the totals row and SUM ranges would be
                        ' misplaced.
                        If inWT1 >= 0 Or outWT1 >= 0 Or stkWT1 >= 0 Then
                            iRecCount = iRecCount + 1
                        End If
                    Next
                    ' The format row is taken from the clone just created, not the template, so
                    ' its styles belong to the sheet being filled.
                    rowIndex = hssfworkbook.GetSheetAt(lSheetIndex + 1).GetRow(lStartNum)


                    ' One row is inserted per counted day. Each row gets one cell per query
                    ' column, which covers the ten columns written below.
                    SubInserRow(sheet, lStartNum, iRecCount, 0, dtMain.Columns.Count, rowIndex)


                    ' Opening quantity before day 1 is the day-1 closing stock plus day-1 outbound
                    ' minus day-1 inbound. For example, closing 100, out 20, in 30 gives 100 + 20
                    ' - 30 = 90.
                    dBefQty = SubGetColTotal(dtMain, "StkWT1", strStyleNo, strMatch3No) + SubGetColTotal(dtMain, "OutWT1", strStyleNo, strMatch3No) - SubGetColTotal(dtMain, "InWT1", strStyleNo, strMatch3No)

                    strHeadNo = ""
                    ' Looks up the warehouse's CheckCode for the title. If there is no MTObject
                    ' row, the title shows empty brackets.
                    objHead = G_objService.DB_ExecSelectSQL("select CheckCode from MTObject where ObjectNo='" & Replace(oStkFeeMake.WarehouseNo, "'", "''") & "'", False)
                    If Not objHead.EOF Then
                        strHeadNo = G_objService.SB_MyTrim(objHead.Fields("CheckCode").Value)
                    End If
                    sheet.GetRow(0).Cells(0).SetCellValue("示范仓储服务企业" & "（" & strHeadNo & "）" & "费用核算表")
                    sheet.GetRow(1).Cells(0).SetCellValue("" & G_objService.GetShowDate(oStkFeeMake.FeeFromDate) & " 到 " & G_objService.GetShowDate(oStkFeeMake.FeeToDate) & "仓储费")
                    ' Only customer-side statements (RecvPayFlag 0) print the customer name;
                    ' otherwise row 2 is blanked so template text does not show.
                    If oStkFeeMake.RecvPayFlag = 0 Then
                        sheet.GetRow(2).Cells(0).SetCellValue("客户名称：" & G_objService.MT_GetFieldContent(MaintainTypeConstants.AWCompMT, oStkFeeMake.FeeCustomerNo))
                    Else
                        sheet.GetRow(2).Cells(0).SetCellValue("")
                    End If
                    ' Row 4 is the summary line above the detail rows: column 1 gets the style and
                    ' column 5 gets the opening quantity computed above.
                    sheet.GetRow(4).Cells(1).SetCellValue(strStyleNo)
                    sheet.GetRow(4).Cells(5).SetCellValue(dBefQty)

                    For iColumn = 0 To lTotalCount
                        inWT1 = SubGetColTotal(dtMain, "InWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        outWT1 = SubGetColTotal(dtMain, "OutWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        stkWT1 = SubGetColTotal(dtMain, "StkWT" & (iColumn + 1), strStyleNo, strMatch3No)
                        ' In VB, + binds tighter than &, so "OutWT" & iColumn + 1 builds the same
                        ' name as "OutWT" & (iColumn + 1). These two sums only count items whose
                        ' unit price for that day is above zero. stkNum holds outbound quantity
                        ' and unitPri holds stock quantity, despite their names.
                        stkNum = SubGetColTotal(dtMain, "OutWT" & iColumn + 1, strStyleNo, strMatch3No, "UnitPri" & iColumn + 1)
                        unitPri = SubGetColTotal(dtMain, "StkWT" & iColumn + 1, strStyleNo, strMatch3No, "UnitPri" & iColumn + 1)
                        If inWT1 >= 0 Or outWT1 >= 0 Or stkWT1 >= 0 Then
                            ' FeeMakeType 0 bills on that day's stock plus outbound quantity. Any
                            ' other type bills on stock only. Both use only priced items, for
                            ' example stock 40 + out 10 = 50 billable.
                            If oStkFeeMake.FeeMakeType = 0 Then
                                dSum = unitPri + stkNum
                            Else
                                dSum = unitPri
                            End If
                            ' Detail rows start at zero-based row lStartNum + 1 = 6, the first
                            ' inserted row, and lRowCount advances only when a row is written.
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 0, Format(DateAdd(DateInterval.Day, iColumn, oStkFeeMake.FeeFromDate), "yyyy-MM-dd"))
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 1, strStyleNo)
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 2, strMatch3No)
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 3, inWT1.ToString, 1)
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 4, outWT1.ToString, 1)
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 5, stkWT1.ToString, 1)
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 6, dSum.ToString, 1)
                            ' The unit price shown is taken from the first detail row of the pair,
                            ' not summed.
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 7, dtMain.Rows(0)("UnitPri" & iColumn + 1).ToString, 1)
                            ' NPOI rows are zero-based but formulas use one-based Excel rows,
                            ' hence the + 2. Zero-based row 6 (lRowCount 0) becomes Excel row 7,
                            ' giving ROUND(G7*H7,2): billable quantity times price, rounded to
                            ' cents.
                            sheet.GetRow(lStartNum + lRowCount + 1).Cells(8).SetCellFormula("ROUND(G" & lStartNum + lRowCount + 2 & "*H" & lStartNum + lRowCount + 2 & ",2)")
                            SubSetCellValue(sheet, lStartNum + lRowCount + 1, 9, "")
                            lRowCount = lRowCount + 1
                        End If
                    Next
                    ' The template row that was just below the format row has been shifted down by
                    ' iRecCount and now sits at lStartNum + iRecCount + 1. For example, with 3
                    ' rows it sits at zero-based row 9 (Excel row 10), and its SUM(D7:D9) covers
                    ' exactly the three detail rows in Excel rows 7 to 9.
                    sheet.GetRow(lStartNum + iRecCount + 1).Cells(3).SetCellFormula("SUM(D7:D" & lStartNum + iRecCount + 1 & ")")
                    sheet.GetRow(lStartNum + iRecCount + 1).Cells(4).SetCellFormula("SUM(E7:E" & lStartNum + iRecCount + 1 & ")")
                    sheet.GetRow(lStartNum + iRecCount + 1).Cells(6).SetCellFormula("SUM(G7:G" & lStartNum + iRecCount + 1 & ")")
                    sheet.GetRow(lStartNum + iRecCount + 1).Cells(8).SetCellFormula("ROUND(SUM(I7:I" & lStartNum + iRecCount + 1 & "),2)")
                    ' The format row stays in the sheet but is hidden, so shifting and cloning
                    ' keep working without it showing in the output.
                    sheet.GetRow(lStartNum).ZeroHeight = True
                Else
                    ' This message reaches callers through ErrorMessage.
                    strErrorMsg = "无对账单明细，不能导出！"
                    Return False
                End If
                objRecord.MoveNext()
            Next
            ' Removing the template shifts every cloned sheet down one index, leaving only one
            ' sheet per style/match pair.
            hssfworkbook.RemoveSheetAt(0)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sums strColName over rows whose style and match values equal the given ones, reading each
    ''' value through SB_MyVal. When strUnitPriCol is given, a row also needs that price column
    ''' above zero. For example, rows with StkWT3 = 40 and 60 and UnitPri3 = 0.5 and 0 give 40 with
    ''' the price filter and 100 without it.
    ''' </summary>
    Private Function SubGetColTotal(oData As DataTable, strColName As String, strStyleNo As String, strMatch3No As String, Optional strUnitPriCol As String = "") As Decimal
        Dim lRow As Integer
        Dim bCanDo As Boolean
        SubGetColTotal = 0
        If strUnitPriCol <> "" Then
            For lRow = 0 To oData.Rows.Count - 1
                ' Style and match are compared as values read from the DataRow against strings, so
                ' a row whose field does not equal the string is skipped.
                bCanDo = oData.Rows(lRow)("InItemStyleNo") = strStyleNo And oData.Rows(lRow)("InItemMatch3No") = strMatch3No And G_objService.SB_MyVal(oData.Rows(lRow)(strUnitPriCol)) > 0
                If bCanDo Then
                    SubGetColTotal = SubGetColTotal + G_objService.SB_MyVal(oData.Rows(lRow)(strColName))
                End If
            Next
        Else
            For lRow = 0 To oData.Rows.Count - 1
                bCanDo = oData.Rows(lRow)("InItemStyleNo") = strStyleNo And oData.Rows(lRow)("InItemMatch3No") = strMatch3No
                If bCanDo Then
                    SubGetColTotal = SubGetColTotal + G_objService.SB_MyVal(oData.Rows(lRow)(strColName))
                End If
            Next
        End If
    End Function
    Private Function SubGetStyleCount(oData As DataTable, strStyleNo As String) As Decimal
        Dim lRow As Integer
        Dim sStyleName As String
        SubGetStyleCount = 1
        For lRow = 0 To oData.Rows.Count - 1
            If oData.Rows(lRow)("InItemStyleNo") <> strStyleNo Then
                SubGetStyleCount = SubGetStyleCount + 1
                strStyleNo = oData.Rows(lRow)("InItemStyleNo")
            End If
        Next
    End Function
    Private Function SubGetTruckCodeCount(oData As DataTable, strTruckCode As String, dtInMainDate As Date) As Integer
        Dim lRow As Integer
        For lRow = 0 To oData.Rows.Count - 1
            If strTruckCode = oData.Rows(lRow)("TRUCKCODE") And dtInMainDate = G_objService.DB_MyDate(oData.Rows(lRow)("INMAINDATE")) Then
                SubGetTruckCodeCount = 1
                Exit Function
            End If
        Next
        Return lRow
    End Function
    ''' <summary>
    ''' 导出仓储费（费用核算表）
    ''' </summary>
    ''' <param name="oCheckNote"></param>
    ''' <param name="oExcel"></param>
    ''' <param name="oData"></param>
    ''' <remarks></remarks>
    Private Sub SubMakeToExcelZTDY(oCheckNote As WMSOPStkFeeMake, ByRef oExcel As Object, oData As DataTable, dBefQty As Decimal)
        Dim lRow, lStartNum As Integer
        Dim lStartRow As Integer
        Dim fs As FileStream

        Dim lColCount As Integer

        fs = New FileStream(AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString + "SysCSVFile\Exp_ZTStkFee.xls", FileMode.Open, FileAccess.Read)
        Try
            oExcel = New HSSFWorkbook(fs)
        Finally
            fs.Close()
        End Try
        Dim hssfworkbook As HSSFWorkbook
        hssfworkbook = oExcel
        Dim sheet As HSSFSheet
        sheet = hssfworkbook.GetSheetAt(0)
        lStartNum = 5
        lStartRow = 10
        Dim current_style_no = "google"
        Dim current_match3_no = "google"
        Dim rowIndex As IRow
        rowIndex = hssfworkbook.GetSheetAt(0).GetRow(lStartNum)
        SubInserRow(sheet, lStartNum, oData.Rows.Count, 0, oData.Columns.Count, rowIndex)
        Dim strHeadNo As String
        strHeadNo = ""
        Dim objHead As ADODB.Recordset
        objHead = G_objService.DB_ExecSelectSQL("select CheckCode from MTObject where ObjectNo='" & Replace(oCheckNote.WarehouseNo, "'", "''") & "'", False)
        If Not objHead.EOF Then
            strHeadNo = G_objService.SB_MyTrim(objHead.Fields("CheckCode").Value)
        End If
        sheet.GetRow(0).Cells(0).SetCellValue("示范仓储服务企业" & "（" & strHeadNo & "）" & "费用核算表")
        sheet.GetRow(1).Cells(0).SetCellValue("" & G_objService.GetShowDate(oCheckNote.FeeFromDate) & " 到 " & G_objService.GetShowDate(oCheckNote.FeeToDate) & "仓储费")
        sheet.GetRow(2).Cells(0).SetCellValue("客户名称：" & G_objService.MT_GetFieldContent(MaintainTypeConstants.AWCompMT, oCheckNote.FeeCustomerNo))
        sheet.GetRow(4).Cells(5).SetCellValue(dBefQty)

        For lRow = 0 To oData.Rows.Count - 1
            SubSetCellValue(sheet, lStartNum + lRow + 1, 0, oData.Rows(lRow)("BizDate").ToString)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 1, oData.Rows(lRow)("StyleNo").ToString)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 2, oData.Rows(lRow)("Factory").ToString)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 3, oData.Rows(lRow)("InQty").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 4, oData.Rows(lRow)("OutQty").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 5, oData.Rows(lRow)("StkQty").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 6, oData.Rows(lRow)("FeeUnit").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 7, oData.Rows(lRow)("UnitPri").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 8, oData.Rows(lRow)("TotalFee").ToString, 1)
            SubSetCellValue(sheet, lStartNum + lRow + 1, 9, oData.Rows(lRow)("Note").ToString)
        Next
        sheet.GetRow(lStartNum + oData.Rows.Count + 1).Cells(3).SetCellFormula("SUM(D7:D" & lStartNum + oData.Rows.Count + 1 & ")")
        sheet.GetRow(lStartNum + oData.Rows.Count + 1).Cells(4).SetCellFormula("SUM(E7:E" & lStartNum + oData.Rows.Count + 1 & ")")
        sheet.GetRow(lStartNum + oData.Rows.Count + 1).Cells(6).SetCellFormula("SUM(G7:G" & lStartNum + oData.Rows.Count + 1 & ")")
        sheet.GetRow(lStartNum + oData.Rows.Count + 1).Cells(8).SetCellFormula("ROUND(SUM(I7:I" & lStartNum + oData.Rows.Count + 1 & "),2)")
        sheet.GetRow(lStartNum).ZeroHeight = True

    End Sub

#End Region

#Region "NPOI表格设置"
    ''' <summary>
    ''' lDataType 1 writes a number parsed by SB_MyVal, 2 writes a date from DB_MyDate, and anything
    ''' else writes trimmed text. Numeric cells let the sheet's ROUND and SUM formulas compute.
    ''' </summary>
    Private Sub SubSetCellValue(oSheet As HSSFSheet, lRow As Integer, lCol As Integer, strValue As String, Optional lDataType As Integer = 0)
        'DataType:0-字符,1-数值，2-日期
        Dim cell As ICell
        ' A cell that was never created is skipped silently. Only cells made by SubInserRow or
        ' present in the template can receive values.
        cell = oSheet.GetRow(lRow).GetCell(lCol)
        If cell Is Nothing Then
            Exit Sub
        End If
        Select Case lDataType
            Case 1
                cell.SetCellValue(G_objService.SB_MyVal(strValue))
            Case 2
                cell.SetCellValue(G_objService.DB_MyDate(strValue))
            Case Else
                cell.SetCellValue(G_objService.SB_MyTrim(strValue))
        End Select

    End Sub
    ''' <summary>
    ''' Opens lInsertCount blank rows directly below lInsertIdx and gives each the height of
    ''' oFormatRow. Each cell from lStartCol to lStartCol + lColCount - 1 takes that row's style and
    ''' cell type where the format row has a cell at that column.
    ''' </summary>
    Private Sub SubInserRow(ByRef oSheet As HSSFSheet, lInsertIdx As Integer, lInsertCount As Integer,
                            lStartCol As Integer, lColCount As Integer, oFormatRow As IRow)
        Dim lIdx As Integer
        ' ShiftRows moves everything from the row after lInsertIdx to the last row down by
        ' lInsertCount, carrying row heights, so rows below such as totals keep their layout. A
        ' count of 0 shifts nothing and creates no rows.
        oSheet.ShiftRows(lInsertIdx + 1, oSheet.LastRowNum, lInsertCount, True, True)
        For lIdx = 0 To lInsertCount - 1
            Dim newRow = oSheet.CreateRow(lIdx + lInsertIdx + 1)
            newRow.Height = oFormatRow.Height
            For lCol = lStartCol To lStartCol + lColCount - 1
                Dim newCell = newRow.CreateCell(lCol)
                ' Columns at or beyond the format row's LastCellNum are still created but keep
                ' default styling.
                If lCol < oFormatRow.LastCellNum Then
                    newCell.CellStyle = oFormatRow.GetCell(lCol).CellStyle
                    newCell.SetCellType(oFormatRow.GetCell(lCol).CellType)
                End If
            Next
        Next

    End Sub
#End Region

End Class
