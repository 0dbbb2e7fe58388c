' Builds Excel (.xls) reconciliation reports with NPOI from a fee DataTable whose last
' lColAddCount columns hold one amount per fee type. Each builder opens a template workbook from
' the application's SysCSVFile folder and fills header cells from the check note and the object.
' It then inserts styled rows with SubInserRow, writes values through SubSetCellValue, and hands
' the workbook back through the ByRef oExcel parameter. SetService must succeed first, because
' every builder relies on G_objService for trimming, number and date conversion, date display and
' SQL lookups. The common builder also merges rows into a summary sheet and clones a template
' sheet for each PO code, linking the two with hyperlinks.
Imports ADODB
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.Util
Imports NPOI.SS.UserModel
Imports Fennoza.AWFinMain
Imports Fennoza.AWSvcMain
Imports Fennoza.CalvoBex

''' <summary>财务对账报表</summary>
Public Class FunCheckReport
	Inherits CalvoBex.SysBaseCargo

	Public oMyData As DataTable
	''' <summary>
	''' Exposed read-only through ErrorMessage; starts empty.
	''' </summary>
	Private strErrorMsg As String = ""

	''' <summary>设置本对象的服务对象</summary>
	''' <remarks></remarks>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		' The service is attached only when its database is connected; otherwise the method
		' returns False and leaves G_objService as it was.
		If objSvc.DB_IsConnect Then
			Me.G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property
#Region "生成Excel"
	''' <summary>集生结算费用类型列序</summary>
	''' <param name="oData">要检索的表</param>
	''' <param name="strFeeTypeName">费用名称</param>
	''' <returns> 返回列序。未找到返回-1</returns>
	''' <remarks></remarks>
	Private Function SubGetFeeTypeCol(ByVal oData As DataTable, ByVal strFeeTypeName As String) As Integer
		' Linear scan that returns the index of the first column whose name matches exactly, or -1
		' when none does.
		Dim lIdx As Integer
		For lIdx = 0 To oData.Columns.Count - 1
			If oData.Columns(lIdx).ColumnName = strFeeTypeName Then
				Return lIdx
			End If
		Next
		Return -1
	End Function

	''' <summary>生成Excel源文件</summary>
	''' <remarks></remarks>
	Private Sub SubMakeToExcelJSYK(ByVal oCheckNote As Fennoza.AWFinMain.SvcCheckNote, ByVal oObject As MTObject, _
								   ByRef oExcel As Object, ByVal oData As DataTable, ByVal lColAddCount As Integer)
		Dim lIdx As Integer
		' The template is opened read-only, and the stream is closed once HSSFWorkbook has loaded
		' it, so the template file itself is never written.
		Dim oFileStream As FileStream = New FileStream(AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\Exp_HSCheckNote.xls", FileMode.Open, FileAccess.Read)
		oExcel = New HSSFWorkbook(oFileStream)
		oFileStream.Close()
		Dim oCell As ICell
		Dim oRowSumRange As CellRangeAddress

		Dim oHssfworkbook As HSSFWorkbook
		Dim oSheet As HSSFSheet
		Dim lCol As Integer
		Dim lRow As Integer
		oHssfworkbook = oExcel
		oSheet = oHssfworkbook.GetSheetAt(0)
		oHssfworkbook.SetSheetName(0, oObject.ObjectNameC)
		' Both values are zero-based: row 5 is the template's format row, whose styles every
		' inserted row copies, and column 14 ("O") is the first fee-type column. The header cells
		' sit one row above the format row.
		lRow = 5	'第6行
		lCol = 14		'第15列

		' 将输出类型依次写入表头，每注销1个类型，则对应扣除一列，边框也要扣除
		For lIdx = 0 To lColAddCount - 1
			' The fee types are the last lColAddCount columns of oData. For example, with 20
			' columns and lColAddCount 3, columns 17 to 19 supply the names for header cells 14 to
			' 16. The template must already contain those header cells.
			oCell = oSheet.GetRow(lRow - 1).GetCell(lCol + lIdx)
			oCell.SetCellValue(oData.Columns(oData.Columns.Count - lColAddCount + lIdx).ColumnName)
		Next

		Dim oFmtRow As IRow
		oFmtRow = oHssfworkbook.GetSheetAt(0).GetRow(lRow)
		' Data row i lands on sheet row lRow+i+1, so the rows inserted here cover lRow+1 to
		' lRow+Rows.Count and push the template's totals rows down below them.
		SubInserRow(oSheet, lRow, oData.Rows.Count, 0, lCol + lColAddCount - 1, oFmtRow)

		oSheet.GetRow(2).Cells(0).SetCellValue("结算客户：" & oObject.ObjectNameC)
		oSheet.GetRow(2).Cells(10).SetCellValue(oCheckNote.CheckNoteCode)
		oSheet.GetRow(3).Cells(0).SetCellValue("结算日期：" & Me.G_objService.GetShowDate(oCheckNote.CheckFromDate) & _
			   " 至 " & Me.G_objService.GetShowDate(oCheckNote.CheckToDate))

		For lIdx = 0 To oData.Rows.Count - 1
			' Column 11 is never written for these rows. Type 0 writes trimmed text and type 1
			' writes a number.
			SubSetCellValue(oSheet, lRow + lIdx + 1, 0, oData.Rows(lIdx)("POCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 1, oData.Rows(lIdx)("WareHouseName").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 2, oData.Rows(lIdx)("TransportCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 3, oData.Rows(lIdx)("CustomerCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 4, oData.Rows(lIdx)("InStkDate").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 5, oData.Rows(lIdx)("InStkQty").ToString, 1)
			' Mid is 1-based, so the first character of the cargo name is dropped.
			SubSetCellValue(oSheet, lRow + lIdx + 1, 6, Mid(oData.Rows(lIdx)("InItemCargoName").ToString, 2), 0)

			SubSetCellValue(oSheet, lRow + lIdx + 1, 7, oData.Rows(lIdx)("SOCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 8, oData.Rows(lIdx)("OutCustomerCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 9, oData.Rows(lIdx)("OutStkDate").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 10, oData.Rows(lIdx)("Unit").ToString, 1)

			SubSetCellValue(oSheet, lRow + lIdx + 1, 12, oData.Rows(lIdx)("FeeNote").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 13, oData.Rows(lIdx)("UnitPrice").ToString, 1)

			For lRowIdx = 0 To lColAddCount - 1
				' Fee cells are recreated with the style and cell type of column lCol-1 in the
				' format row, then filled as numbers.
				oCell = oSheet.GetRow(lRow + lIdx + 1).CreateCell(lCol + lRowIdx)
				oCell.CellStyle = oFmtRow.GetCell(lCol - 1).CellStyle
				oCell.SetCellType(oFmtRow.GetCell(lCol - 1).CellType)

				SubSetCellValue(oSheet, lRow + lIdx + 1, lCol + lRowIdx, oData.Rows(lIdx).Item(oData.Columns.Count - lColAddCount + lRowIdx).ToString, 1)
			Next
		Next

		For lRowIdx = 0 To lColAddCount - 1
			' The totals row sits directly below the data. Example with 3 data rows: that row is
			' zero-based row 9, and the first fee column gets SUM(O6:O9), covering Excel row 6
			' (the format row) and the three data rows. Because + binds tighter than &, the end
			' row number is computed before it is appended.
			oCell = oSheet.GetRow(lRow + oData.Rows.Count + 1).CreateCell(lCol + lRowIdx)
			oCell.CellStyle = oFmtRow.GetCell(lCol - 1).CellStyle
			oCell.SetCellType(oFmtRow.GetCell(lCol - 1).CellType)
			Dim oHssCell As ICell = oSheet.GetRow(lRow + oData.Rows.Count + 1).Cells(lCol + lRowIdx)
			oHssCell.SetCellFormula("SUM(" & getColumnLetter(lCol + lRowIdx + 1) & "6:" & getColumnLetter(lCol + lRowIdx + 1) & lRow + oData.Rows.Count + 1 & ")")
		Next

		' 格式化合计列小计的边框
		For lIdx = 0 To lColAddCount - 1
			' The grand-total row below the totals row is styled across all fee columns and then
			' merged into one cell.
			oCell = oSheet.GetRow(lRow + oData.Rows.Count + 2).CreateCell(lCol + lIdx)
			oCell.CellStyle = oFmtRow.GetCell(lCol - 1).CellStyle
			oCell.SetCellType(oFmtRow.GetCell(lCol - 1).CellType)
		Next

		oRowSumRange = New CellRangeAddress(lRow + oData.Rows.Count + 2, lRow + oData.Rows.Count + 2, lCol, lCol + lColAddCount - 1)
		oSheet.AddMergedRegion(oRowSumRange)
		Dim oSumCell As ICell = oSheet.GetRow(lRow + oData.Rows.Count + 2).Cells(lCol)
		' Adds up the totals row. With 3 data rows and 3 fee columns the formula is SUM(O10:Q10),
		' where Excel row 10 is the totals row.
		oSumCell.SetCellFormula("SUM(" & getColumnLetter(lCol + 1) & lRow + oData.Rows.Count + 2 & ":" & getColumnLetter(lCol + lColAddCount) & lRow + oData.Rows.Count + 2 & ")")

		' The format row is hidden rather than deleted, so its styles stay available and its cells
		' remain inside the SUM ranges.
		oSheet.GetRow(5).ZeroHeight = True

	End Sub

	''' <summary>
	''' Fills summary sheet 0 with rows merged by PO and cargo name, then builds one cloned sheet
	''' per PO code from sheet 1, showing every unmerged row of that PO.
	''' </summary>
	Private Sub SubMakeToExcelCommonNew(ByVal oCheckNote As Fennoza.AWFinMain.SvcCheckNote, ByVal oObject As MTObject, ByRef oExcel As Object, ByVal oData As DataTable, ByVal lColAddCount As Integer)
		' Zero-based positions of the summary format row and the first fee column ("L").
		Dim lRow As Integer = 6 '第7行
		Dim lCol As Integer = 11   '第12列

		Dim dblInFeePrice As New Decimal
		Dim dblOutFeePrice As New Decimal
		Dim dblStkInNoGBQty As New Decimal
		Dim oFileStream As FileStream = New FileStream(AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysCSVFile\XLS_StkReport_YDNew.xls", FileMode.Open, FileAccess.Read)
		oExcel = New HSSFWorkbook(oFileStream)
		oFileStream.Close()
		Dim oCell As ICell
		Dim oFmtRow As IRow

		Dim strNextInDate As String = ""
		Dim strNextROCode As String = ""
		Dim strStkFormat As String = ""
		Dim strDayCount As String = ""

		Dim oHssfworkbook As HSSFWorkbook
		Dim oSheet As HSSFSheet
		oHssfworkbook = oExcel
		oSheet = oHssfworkbook.GetSheetAt(0)
		' 将输出类型依次写入表头，每注销1个类型，则对应扣除一列，边框也要扣除
		For lIdx = 0 To lColAddCount - 1
			oCell = oSheet.GetRow(lRow - 1).GetCell(lCol + lIdx)
			oCell.SetCellValue(oData.Columns(oData.Columns.Count - lColAddCount + lIdx).ColumnName)
		Next
		oSheet.GetRow(3).Cells(0).SetCellValue("对账编号：" & oCheckNote.CheckNoteCode)
		oSheet.GetRow(4).Cells(2).SetCellValue(oObject.ObjectNameC)
		oSheet.GetRow(4).Cells(9).SetCellValue(Me.G_objService.GetShowDate(oCheckNote.CheckFromDate) & " - " & Me.G_objService.GetShowDate(oCheckNote.CheckToDate))
		' Merging and row removal work on a copy, so oData stays intact for the per-PO sheets
		' built later.
		Dim oTmpData As DataTable = oData.Copy()

		Dim strCurPOCode As String = "google"
		Dim strPreStyleNo As String = "google"
		Dim strFirstCargoName As String = "google"
		Dim lCurInItmID As New Integer	'初始化
		Dim lPreOutID As New Integer	'初始化
		Dim lCurRowIdx As Integer = -100
		' Each row with a non-empty POCode becomes a head row. The directly following rows with
		' the same cargo name and POCode are folded into it, and the inner loop stops at the first
		' row that differs, so only contiguous runs merge.
		For lIdx = 0 To oTmpData.Rows.Count - 1
			If Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("POCode")).Length > 0 Then
				strCurPOCode = Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("POCode"))
				strPreStyleNo = Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("ROCode"))
				lCurInItmID = Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("InItemID"))
				lPreOutID = Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("OutPreMainID"))
				strFirstCargoName = Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("InItemCargoName"))
				lCurRowIdx = lIdx

				For lIdx2 = lCurRowIdx + 1 To oTmpData.Rows.Count - 1
					If strFirstCargoName = Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx2)("InItemCargoName")) And _
						strCurPOCode = Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx2)("POCode")) Then
						For lRowIdx = 0 To lColAddCount - 1
							' Adds the merged row's fee columns into the head row, walking from
							' the last column backwards over the same lColAddCount columns. The
							' merged row is then marked with OBLInnerType -100 for removal.
							oTmpData.Rows.Item(lCurRowIdx).Item(oData.Columns.Count - 1 - lRowIdx) = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx).Item(oData.Columns.Count - 1 - lRowIdx)) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2).Item((oData.Columns.Count - 1 - lRowIdx)))
							oTmpData.Rows.Item(lIdx2)("OBLInnerType") = -100
						Next
						' Quantities are added only when InItemID changes, so several fee rows of
						' one in-item don't count its stock twice. Example: head row (item 1,
						' InStkQty 500), a row for item 1, then a row for item 2 with InStkQty 300
						' gives a head InStkQty of 800.
						If (lCurInItmID <> Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("InItemID"))) Then
							lCurInItmID = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("InItemID"))
							Dim dblSumStkInQty As Decimal = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx)("InStkQty")) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("InStkQty"))
							oTmpData.Rows.Item(lCurRowIdx)("InStkQty") = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx)("InStkQty")) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("InStkQty"))
							oTmpData.Rows.Item(lCurRowIdx)("MonthBeginQty") = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx)("MonthBeginQty")) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("MonthBeginQty"))
							oTmpData.Rows.Item(lCurRowIdx)("MonthChgQty") = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx)("MonthChgQty")) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("MonthChgQty"))
							oTmpData.Rows.Item(lCurRowIdx)("MonthEndQty") = Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lCurRowIdx)("MonthEndQty")) + Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx2)("MonthEndQty"))
						End If
						' Changing the For variable skips the outer loop past each merged row, so
						' merged rows never become head rows themselves.
						lIdx = lIdx + 1
					Else
						Exit For
					End If
				Next

			End If
		Next

		' Rows are removed from the end backwards so the remaining indices stay valid; the -100
		' marker falls below the -10 threshold.
		For lIdx = oTmpData.Rows.Count - 1 To 0 Step -1
			If Me.G_objService.SB_MyVal(oTmpData.Rows.Item(lIdx)("OBLInnerType")) < -10 Then
				oTmpData.Rows.RemoveAt(lIdx)
			End If
		Next
		oFmtRow = oHssfworkbook.GetSheetAt(0).GetRow(lRow)
		SubInserRow(oSheet, lRow, oTmpData.Rows.Count, 0, lCol + lColAddCount - 1, oFmtRow)
		For lIdx = 0 To oTmpData.Rows.Count - 1
			SubSetCellValue(oSheet, lRow + lIdx + 1, 0, oTmpData.Rows(lIdx)("InItemID").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 1, oTmpData.Rows(lIdx)("POCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 2, oTmpData.Rows(lIdx)("InItemStyleNo").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 3, oTmpData.Rows(lIdx)("WareHouseName").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 4, oTmpData.Rows(lIdx)("CustomerCode").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 5, oTmpData.Rows(lIdx)("InItemCargoName").ToString, 0)
			' Stored quantities are divided by 1000 for display, so 2500 shows as 2.5.
			SubSetCellValue(oSheet, lRow + lIdx + 1, 6, (Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("InStkQty")) / 1000).ToString, 1)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 7, oTmpData.Rows(lIdx)("InStkDate").ToString, 0)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 8, (Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("MonthBeginQty")) / 1000).ToString, 1)
			SubSetCellValue(oSheet, lRow + lIdx + 1, 10, (Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("MonthEndQty")) / 1000).ToString, 1)

			' When there is no month-begin quantity, the change column shows InStkQty minus
			' MonthEndQty instead, e.g. 800 and 300 give 0.5.
			If Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("MonthBeginQty")) = 0 Then
				SubSetCellValue(oSheet, lRow + lIdx + 1, 9, (Me.G_objService.SB_MyVal(Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("InStkQty")) - Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("MonthEndQty"))) / 1000).ToString, 1)
			Else
				SubSetCellValue(oSheet, lRow + lIdx + 1, 9, (Me.G_objService.SB_MyVal(oTmpData.Rows(lIdx)("MonthChgQty")) / 1000).ToString, 1)
			End If
			Dim hssPO As New NPOI.HSSF.UserModel.HSSFHyperlink(HyperlinkType.Document)
			' Links to cell A1 of the PO's own sheet, using "NoPO" for an empty code exactly as
			' the sheet naming below does. The quotes keep sheet names that contain spaces valid.
			hssPO.Address = "'" & If(Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("POCode")).Length > 0, Me.G_objService.SB_MyTrim(oTmpData.Rows(lIdx)("POCode")), "NoPO") & "'!A1"
			oSheet.GetRow(lRow + lIdx + 1).Cells(1).Hyperlink = hssPO
			For lRowIdx = 0 To lColAddCount - 1
				oCell = oSheet.GetRow(lRow + lIdx + 1).CreateCell(lCol + lRowIdx)
				' LastCellNum is one past the last cell index, so style is copied only where the
				' format row has a cell in that column.
				If lCol + lRowIdx < oFmtRow.LastCellNum Then
					oCell.CellStyle = oFmtRow.GetCell(lCol + lRowIdx).CellStyle
					oCell.SetCellType(oFmtRow.GetCell(lCol + lRowIdx).CellType)
				End If
				oCell.SetCellValue(oTmpData.Rows(lIdx).Item(oTmpData.Columns.Count - lColAddCount + lRowIdx).ToString)
				' Overwrites the text value set just above with the numeric form.
				SubSetCellValue(oSheet, lRow + lIdx + 1, lCol + lRowIdx, oTmpData.Rows(lIdx).Item(oTmpData.Columns.Count - lColAddCount + lRowIdx).ToString, 1)
			Next

		Next
		oSheet.GetRow(6).ZeroHeight = True

		' Settings for the per-PO sheets: format row 6 of template sheet 1, with fee columns
		' starting at 13 ("N").
		lRow = 6 '第7行
		lCol = 13   '第14列
		oFmtRow = oHssfworkbook.GetSheetAt(1).GetRow(lRow)
		Dim oCurSheet As HSSFSheet
		Dim lSheetCount As Integer = 0
		strCurPOCode = "google"
		lCurInItmID = 0
		Dim dblDealSumQty As New Decimal
		Dim dblMonEndQtyNotice As New Decimal
		Dim dblMonSumQtyNotice As New Decimal
		Dim strSQL As String
		Dim rsTmp As ADODB.Recordset
		Dim lPreRowIdx As New Integer
		Dim dblMonBeginQty As New Decimal
		Dim dblMonBeginQtyNotice As New Decimal
		Dim dblMonEndQty As New Decimal

		lPreRowIdx = 0
		' Walks the original, unmerged rows. A new sheet begins each time POCode differs from the
		' previous row's, and the header accumulators restart at zero.
		For lIdx = 0 To oData.Rows.Count - 1
			If strCurPOCode <> Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("POCode")) Then
				strCurPOCode = Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("POCode"))

				dblMonBeginQty = 0
				dblMonBeginQtyNotice = 0
				dblMonEndQty = 0
				dblDealSumQty = 0
				dblMonEndQtyNotice = 0
				dblMonSumQtyNotice = 0
				' Hides the finished sheet's format row before the next clone is made. The last
				' sheet's format row is hidden after the loop.
				If oCurSheet IsNot Nothing Then
					oCurSheet.GetRow(lRow).ZeroHeight = True
				End If
				' CloneSheet appends at the end of the workbook, after sheets 0 and 1, so the nth
				' clone sits at index 2+n, which is the index SetSheetName uses.
				oCurSheet = oHssfworkbook.CloneSheet(1)

				oCurSheet.GetRow(1).Cells(2).SetCellValue(oObject.ObjectNameC)
				oCurSheet.GetRow(2).Cells(8).SetCellValue("" & Me.G_objService.GetShowDate(oCheckNote.CheckFromDate) & " - " & Me.G_objService.GetShowDate(oCheckNote.CheckToDate))
				oCurSheet.GetRow(2).Cells(2).SetCellValue(strCurPOCode)
				oCurSheet.GetRow(2).Cells(5).SetCellValue(Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("WareHouseName")))
				oCurSheet.GetRow(3).Cells(2).SetCellValue(Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("CustomerCode")))


				strCurPOCode = Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("POCode"))
				If strCurPOCode.Length > 0 Then
					oHssfworkbook.SetSheetName(2 + lSheetCount, strCurPOCode)
				Else
					strCurPOCode = "NoPO"
					oHssfworkbook.SetSheetName(2 + lSheetCount, strCurPOCode)
				End If

				'将表头的列名称写入
				For lRowIdx = 0 To lColAddCount - 1
					oCell = oCurSheet.GetRow(lRow - 1).GetCell(lCol + lRowIdx)
					oCell.SetCellValue(oData.Columns(oData.Columns.Count - lColAddCount + lRowIdx).ColumnName)
				Next
				lSheetCount = lSheetCount + 1
				lPreRowIdx = 0
			End If
			' The header totals grow once per distinct InItemID compared with the previous row,
			' with each quantity divided by 1000 before it is added.
			If lCurInItmID <> Me.G_objService.SB_MyVal(oData.Rows(lIdx)("InItemID")) Then
				lCurInItmID = Me.G_objService.SB_MyVal(oData.Rows(lIdx)("InItemID"))

				dblMonBeginQty = dblMonBeginQty + Me.G_objService.SB_MyVal(oData.Rows(lIdx)("InStkQty")) / 1000
				oCurSheet.GetRow(3).Cells(5).SetCellValue(dblMonBeginQty)
				dblMonBeginQtyNotice = dblMonBeginQtyNotice + Me.G_objService.SB_MyVal(oData.Rows(lIdx)("MonthBeginQty")) / 1000
				oCurSheet.GetRow(3).Cells(8).SetCellValue(dblMonBeginQtyNotice)
				dblMonEndQty = dblMonEndQty + Me.G_objService.SB_MyVal(oData.Rows(lIdx)("MonthEndQty")) / 1000
				oCurSheet.GetRow(3).Cells(10).SetCellValue(dblMonEndQty)

			End If

			' The outflow header is begin minus end, taking the notice begin quantity when it is
			' non-zero. Example: notice begin 0, begin 2.5, end 1 gives 1.5.
			If dblMonBeginQtyNotice = 0 Then
				oCurSheet.GetRow(2).Cells(10).SetCellValue(dblMonBeginQty - dblMonEndQty)
			Else
				oCurSheet.GetRow(2).Cells(10).SetCellValue(dblMonBeginQtyNotice - dblMonEndQty)
			End If

			' Inserts one styled row for each data row below the rows already written; lPreRowIdx
			' counts the rows written on this sheet.
			SubInserRow(oCurSheet, lPreRowIdx + lRow, 1, 0, lCol + lColAddCount, oFmtRow)
			' For a non-zero storage fee, the day band is looked up in TsInputFee by unit price
			' and fee group, with quotes doubled in the group number. The band is written as
			' "from-to天" in column 12, and InStkDate plus (from-1) days goes in column 8. For
			' example, a band starting at day 31 adds 30 days.
			If oData.Columns.Contains("仓储费") Then

				dblStkInNoGBQty = Me.G_objService.SB_MyVal(oData.Rows(lIdx)("仓储费"))
				If dblStkInNoGBQty <> 0 Then
					strSQL = "Select StkFromDayCount, StkToDayCount from TsInputFee where InputFeeType=202 and FeeTypeNo='066' and UnitPrice = " & Me.G_objService.SB_MyVal(oData.Rows(lIdx)("UnitPrice")) & " and FeeGroupNo='" & Replace(Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("InFeeGrpNo")), "'", "''") & "'"

					rsTmp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
					If Not rsTmp.EOF Then
						strStkFormat = Me.G_objService.SB_MyVal(rsTmp.Fields("StkFromDayCount").Value) & "-" & Me.G_objService.SB_MyVal(rsTmp.Fields("StkToDayCount").Value) & "天"
						'calculate the date of the pricedate
						strDayCount = Format(DateAdd(DateInterval.Day, Me.G_objService.SB_MyVal(rsTmp.Fields("StkFromDayCount").Value) - 1, Me.G_objService.DB_MyDate(oData.Rows(lIdx)("InStkDate"))), "yyyy/MM/dd")
						SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 8, strDayCount, 0)
						SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 12, strStkFormat, 0)

					End If

				End If

			End If
			' For a non-zero in-operation fee, the unit price goes into header cell (2,12) and the
			' car type is shown: 50 and 51 map to the two labels, and any other value shows the
			' mismatch label. Column 12 keeps whichever lookup among storage, in and out writes
			' last.
			If oData.Columns.Contains("进仓操作费") Then

				dblInFeePrice = Me.G_objService.SB_MyVal(oData.Rows(lIdx)("进仓操作费"))

				If dblInFeePrice <> 0 Then
					oCurSheet.GetRow(2).Cells(12).SetCellValue(oData.Rows(lIdx)("UnitPrice").ToString)
					strSQL = "Select CarType from TsInputFee where InputFeeType=200 and FeeTypeNo='414' and UnitPrice = " & Me.G_objService.SB_MyVal(oData.Rows(lIdx)("UnitPrice")) & " and FeeGroupNo='" & Replace(Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("InFeeGrpNo")), "'", "''") & "'"

					rsTmp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
					If Not rsTmp.EOF Then
						If Me.G_objService.SB_MyVal(rsTmp.Fields("CarType").Value) = 50 Then
							strStkFormat = "非厢式车"
						ElseIf Me.G_objService.SB_MyVal(rsTmp.Fields("CarType").Value) = 51 Then
							strStkFormat = "厢式车"
						Else
							strStkFormat = "不匹配车型"
						End If

						SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 12, strStkFormat, 0)
					End If
				End If
			End If
			' Works like the in-operation lookup with fee type 201 and code 415, but puts the unit
			' price in header cell (3,12).
			If oData.Columns.Contains("出仓操作费") Then

				dblOutFeePrice = Me.G_objService.SB_MyVal(oData.Rows(lIdx)("出仓操作费"))
				If dblOutFeePrice <> 0 Then
					oCurSheet.GetRow(3).Cells(12).SetCellValue(oData.Rows(lIdx)("UnitPrice").ToString)
					strSQL = "Select CarType from TsInputFee where InputFeeType=201 and FeeTypeNo='415' and UnitPrice = " & Me.G_objService.SB_MyVal(oData.Rows(lIdx)("UnitPrice")) & " and FeeGroupNo='" & Replace(Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("InFeeGrpNo")), "'", "''") & "'"

					rsTmp = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
					If Not rsTmp.EOF Then
						If Me.G_objService.SB_MyVal(rsTmp.Fields("CarType").Value) = 50 Then
							strStkFormat = "非厢式车"
						ElseIf Me.G_objService.SB_MyVal(rsTmp.Fields("CarType").Value) = 51 Then
							strStkFormat = "厢式车"
						Else
							strStkFormat = "不匹配车型"
						End If
						SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 12, strStkFormat, 0)
					End If
				End If
			End If
			' The serial number starts at 1 on each PO sheet.
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 0, CStr(lPreRowIdx + 1), 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 1, oData.Rows(lIdx)("ROCode").ToString, 0)
			strNextInDate = Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("InStkDate"))
			If strNextInDate.Length > 0 Then
				SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 2, Format(Me.G_objService.DB_MyDate(strNextInDate), "yyyy/MM/dd"), 0)
			End If
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 3, oData.Rows(lIdx)("InItemCargoName").ToString, 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 4, oData.Rows(lIdx)("OutCustomerCode").ToString, 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 5, oData.Rows(lIdx)("OutStkDate").ToString, 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 6, oData.Rows(lIdx)("OutStkFeeDate").ToString, 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 7, oData.Rows(lIdx)("Unit").ToString, 1)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 9, oData.Rows(lIdx)("FeeInStkQty").ToString, 1)
			' Takes the text between the first and second "共" and drops its last character, e.g.
			' "…共12件" gives "12". A row without "共" keeps the value from an earlier row.
			If InStr(oData.Rows(lIdx)("FeeNote").ToString, "共") > 0 Then
				strNextROCode = Split(oData.Rows(lIdx)("FeeNote").ToString, "共")(1)
				strNextROCode = Left(strNextROCode, Len(strNextROCode) - 1)
			End If
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 10, strNextROCode, 0)
			SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, 11, oData.Rows(lIdx)("UnitPrice").ToString, 1)
			For lRowIdx = 0 To lColAddCount - 1
				oCell = oCurSheet.GetRow(lRow + lPreRowIdx + 1).CreateCell(lCol + lRowIdx)
				If lCol + lRowIdx < oFmtRow.LastCellNum Then
					oCell.CellStyle = oFmtRow.GetCell(lCol + lRowIdx).CellStyle
					oCell.SetCellType(oFmtRow.GetCell(lCol + lRowIdx).CellType)
				End If
				'将策略列的内容写入各行
				oCell.SetCellValue(oData.Rows(lIdx).Item(oData.Columns.Count - lColAddCount + lRowIdx).ToString)
				' Replaces the text written just above with the numeric value.
				SubSetCellValue(oCurSheet, lRow + lPreRowIdx + 1, lCol + lRowIdx, oData.Rows(lIdx).Item(oData.Columns.Count - lColAddCount + lRowIdx).ToString, 1)
			Next
			lPreRowIdx = lPreRowIdx + 1
		Next

		If oCurSheet IsNot Nothing Then
			oCurSheet.GetRow(lRow).ZeroHeight = True
		End If

		' Drops the sheet named "Templet" from the finished workbook.
		oHssfworkbook.RemoveSheetAt(oHssfworkbook.GetSheetIndex("Templet"))

	End Sub

	''' <summary>设置单元格数值</summary>
	''' <remarks></remarks>
	Private Sub SubSetCellValue(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer, ByVal strValue As String, _
								Optional ByVal lDataType As Integer = 0)
		Dim oCell As ICell
		' The cell must already exist, which callers ensure through SubInserRow or CreateCell.
		' Type 1 writes a number through SB_MyVal, type 2 a date through DB_MyDate, and anything
		' else trimmed text.
		oCell = oSheet.GetRow(lRow).GetCell(lCol)
		Select Case lDataType
			Case 1
				' Cell_Numeric
				oCell.SetCellValue(Me.G_objService.SB_MyVal(strValue))
			Case 2
				' Cell_Date
				oCell.SetCellValue(Me.G_objService.DB_MyDate(strValue))
			Case Else
				' Cell_String
				oCell.SetCellValue(Me.G_objService.SB_MyTrim(strValue))
		End Select
	End Sub

	''' <summary>取单元格：如果不存在则创建</summary>
	''' <remarks></remarks>
	Private Function SubGetCell(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer) As ICell
		Dim oCell As ICell
		' The row must exist; only a missing cell is created.
		oCell = oSheet.GetRow(lRow).GetCell(lCol)
		If oCell IsNot Nothing Then
			Return oCell
		Else
			oCell = oSheet.GetRow(lRow).CreateCell(lCol)
			Return oCell
		End If
	End Function

	''' <summary>取单元格样式，如果不存在，则返回标准样式</summary>
	''' <remarks></remarks>
	Private Function SubGetCellStyle(ByVal oSheet As HSSFSheet, ByVal lRow As Integer, ByVal lCol As Integer, _
									 ByVal oStdStyle As HSSFCellStyle) As HSSFCellStyle
		Dim oCell As ICell
		' Returns the existing cell's style, or oStdStyle when the cell is absent.
		oCell = oSheet.GetRow(lRow).GetCell(lCol)
		If oCell IsNot Nothing Then
			Return oCell.CellStyle
		Else
			Return oStdStyle
		End If
	End Function

	''' <summary>输出格式的插入行</summary>
	''' <remarks></remarks>
	Private Sub SubInserRow(ByRef oSheet As HSSFSheet, ByVal lInsertIdx As Integer, ByVal lInsertCount As Integer, _
							ByVal lStartCol As Integer, ByVal lColCount As Integer, ByVal oFormatRow As IRow)
		Dim lRowIdx As Integer
		Dim lColIdx As Integer
		Dim oCell As ICell
		' Moves every row below lInsertIdx down by lInsertCount, carrying row heights. Example:
		' lInsertIdx 5 and count 3 create new rows 6 to 8, and the old row 6 moves to 9.
		oSheet.ShiftRows(lInsertIdx + 1, oSheet.LastRowNum, lInsertCount, True, True)
		Dim oNewRow As IRow
		For lRowIdx = 0 To lInsertCount - 1
			oNewRow = oSheet.CreateRow(lRowIdx + lInsertIdx + 1)
			oNewRow.Height = oFormatRow.Height
			' lColCount is a count, so columns lStartCol to lStartCol+lColCount-1 are created.
			' Style and cell type are copied only where the format row reaches that column.
			For lColIdx = lStartCol To lStartCol + lColCount - 1
				oCell = oNewRow.CreateCell(lColIdx)
				If lColIdx < oFormatRow.LastCellNum Then
					oCell.CellStyle = oFormatRow.GetCell(lColIdx).CellStyle
					oCell.SetCellType(oFormatRow.GetCell(lColIdx).CellType)
				End If
			Next
		Next

	End Sub

	''' <summary>按进仓单号和出仓单号查找行序，未找到返回-1</summary>
	Private Function SubCvtRowIdx(ByVal strInFlowNo As String, ByVal strOutFlowNo As String, ByVal oData As DataTable) As Integer
		Dim lIdx As Integer
		' Returns the first row whose trimmed ROCode and SOCode both match, or -1.
		For lIdx = 0 To oData.Rows.Count - 1
			If Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("ROCode")) = strInFlowNo And Me.G_objService.SB_MyTrim(oData.Rows(lIdx)("SOCode")) = strOutFlowNo Then
				Return lIdx
			End If
		Next
		Return -1
	End Function

	Public Function getColumnLetter(ByVal myCol As Integer) As String
		Dim myIdx As Integer
		Dim returnStr As String
		returnStr = ""
		' Converts a 1-based column number to letters and works for 1 to 702 (A to ZZ). For 15,
		' 14\26 is 0, so there is no prefix, and 14 Mod 26 + 1 gives "O". For 28, the result is
		' "A" then "B", making "AB".
		myIdx = (myCol - 1) \ 26
		Select Case myIdx
			Case 0
			Case Else
				returnStr = returnStr & Chr(64 + myIdx)
		End Select
		returnStr = returnStr & Chr(64 + ((myCol - 1) Mod 26) + 1)
		getColumnLetter = returnStr
	End Function

	''' <summary>得到指定客户序列所在序号</summary>
	Private Function SubGetPOCount(ByVal oData As DataTable, ByVal strPOCode As String) As Decimal
		' Counts the runs of CustomerCode, starting from the passed value, with a count of 1 plus
		' one for every change between rows. Example: a start of "A" and rows A, A, B, B, A
		' returns 3.
		Dim lCount As Integer
		Dim lIdx As Integer
		lCount = 1
		For lIdx = 0 To oData.Rows.Count - 1
			If oData.Rows(lIdx)("CustomerCode") <> strPOCode Then
				lCount += 1
				strPOCode = oData.Rows(lIdx)("CustomerCode")
			End If
		Next
		Return (lCount)
	End Function

#End Region
End Class
