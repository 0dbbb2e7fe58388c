' Loads rows from a DataTable into warehouse records: each import routine binds a converter and
' one or more record objects to the service set by SetService, then for every row clears the
' record, maps the row into it under the given rule index, adds fixed values and saves it. The
' B2C, BOM and out-box routines sort rows by a grouping column and write a new header record each
' time that column's value changes, then attach each row's detail record to the current header's
' ID. SetService must succeed before any import runs. Each import replaces the parameter array
' with the caller's ArrPara, whose first entries carry parent IDs.
Option Explicit On

Imports ADODB

Imports CalvoBex

Imports Fennoza.AWWMSMain
Imports Fennoza.AWB2C
Imports Fennoza.SysDataImport

Public Class WMSExcelImp
	Inherits SysBaseCargo

	Dim strErrorMsg As String = ""
	''' <summary>
	''' Ten slots, indices 0 to 9, until an import call replaces the array with the caller's, after
	''' which its length follows that array.
	''' </summary>
	Dim m_ArrPara(9) As String

#Region "PUBLIC METHOD"
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Adopts the service only when its database is connected; otherwise it returns False and
	''' leaves the current service in place.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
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

	''' <summary>
	''' Reads and writes the current parameter array directly, so an index outside its bounds raises
	''' an exception.
	''' </summary>
	Default Public Property EDIPara(ByVal lIndex As Integer) As String
		Get
			Return m_ArrPara(lIndex)
		End Get
		Set(ByVal Value As String)
			m_ArrPara(lIndex) = Value
		End Set
	End Property

	''' <summary>
	''' Writes one package per row; a row whose mapping leaves PackageNo empty gets the next number
	''' the service generates for the PackageNo column of MTPackage.
	''' </summary>
	Public Function ExcelImpMTPackage(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i As Integer
		Dim objCvt As New ExcelImp

		objCvt.SetService(G_objService)

		Dim objMTPackage As New WMSMTPackage
		objMTPackage.SetService(G_objService)

		For i = 0 To oData.Rows.Count - 1
			' One record object is reused for every row, so it is cleared before each row is
			' mapped.
			objMTPackage.ClearData(False)
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objMTPackage, i)
			If objMTPackage.PackageNo.Length = 0 Then
				objMTPackage.PackageNo = G_objService.SB_GetNextIndex("MTPackage", "PackageNo", "", "0001")
			End If
			objMTPackage.SaveToDB()
		Next
		Return True
	End Function

	''' <summary>
	''' Sorting on the B2CTraceCode column, when the rule maps it, groups each order's rows
	''' together; the sentinel start value differs from the first row's code, so the first row
	''' always opens a header. For sorted codes A, A, B this writes two headers and three items.
	''' </summary>
	Public Function ExcelImpOrderB2C(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i, lColIdx As Integer
		Dim objCvt As New ExcelImp
		Dim objB2C As New B2CExpress
		objCvt.SetService(G_objService)
		objB2C.SetService(G_objService)

		Dim objOutPreItem As New WMSOutPreItem
		objOutPreItem.SetService(G_objService)
		lColIdx = objCvt.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "B2CTraceCode")
		If lColIdx >= 0 Then objCvt.MakeDataSort(oData, lColIdx, True)
		Dim strB2CTraceCode As String = "Google_Baidu_Yahoo"
		For i = 0 To oData.Rows.Count - 1
			' Before a new header is opened, the previous one gets CheckTotal; the last header
			' gets it after the loop. The next comparison uses the code as stored on the saved
			' header.
			If oData.Rows(i).Item("B2CTraceCode") <> strB2CTraceCode Then
				If objB2C.ExpressID > 0 Then objB2C.CheckTotal(objB2C.ExpressID)
				objB2C.ClearData(False)
				objB2C.WareHouseNo = G_objService.LG_GetParaStr(110)
				objB2C.MakeingDate = Now
				objB2C.MakeingPerson = G_objService.LG_GetParaStr(101)
				objCvt.MakeDataToObject(lEDIRuleIdx, oData, objB2C, i)
				objB2C.SaveToDB()
				strB2CTraceCode = objB2C.B2CTraceCode
			End If

			objOutPreItem.ClearData(False)
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objOutPreItem, i)
			' Amount is price times quantity rounded to a whole number with Math.Round's default
			' round-half-to-even, so 2.5 × 1 gives 2 and 2.5 × 3 gives 8.
			objOutPreItem.OutPreItemAmount = Math.Round(objOutPreItem.OutPreItemPri * objOutPreItem.OutPreItemQty, 0)
			' Set after mapping, so every item is tied to the current header even if the row
			' carries its own ExpressID.
			objOutPreItem.ExpressID = objB2C.ExpressID
			objOutPreItem.SaveToDB()
		Next
		If objB2C.ExpressID > 0 Then objB2C.CheckTotal(objB2C.ExpressID)
		Return True
	End Function

	Public Function ExcelImpOrderInPreItem(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i As Integer
		Dim objCvt As New ExcelImp
		Dim objInPreItem As New WMSInPreItem
		objCvt.SetService(G_objService)
		objInPreItem.SetService(G_objService)

		For i = 0 To oData.Rows.Count - 1
			objInPreItem.ClearData(False)
			' The parent bill ID is set before mapping, so a rule that maps an OrderBillID column
			' overrides it.
			objInPreItem.OrderBillID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objInPreItem, i)
			objInPreItem.MakeDefFromMaterial()
			objInPreItem.SaveToDB()
		Next
		Return True
	End Function

	Public Function ExcelImpStk(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i As Integer
		Dim objCvt As New ExcelImp
		Dim objImpStk As New WMSTsImpStkDtl
		objCvt.SetService(G_objService)
		objImpStk.SetService(G_objService)

		For i = 0 To oData.Rows.Count - 1
			objImpStk.ClearData(False)
			objImpStk.ImpStkMainID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objImpStk, i)
			objImpStk.SaveToDB()
		Next
		Return True
	End Function

	''' <summary>
	''' For each row, finds an existing line in WMSInItem by code, style and parent InMainID from
	''' the first parameter. Its ID, or 0 when none matches, is passed to the detail record. Single
	''' quotes are doubled to keep the values inside the SQL literals.
	''' </summary>
	Public Function ExcelImpInItemDtl(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i, lInItemID As Integer
		Dim objCvt As New ExcelImp
		Dim objInItemDtl As New WMSInItemDtl
		Dim oRs As Recordset
		objCvt.SetService(G_objService)
		objInItemDtl.SetService(G_objService)
		For i = 0 To oData.Rows.Count - 1
			objInItemDtl.ClearData(False)
			lInItemID = 0
			oRs = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem Where InItemCodeNo='" & _
			  oData.Rows(i).Item("InItemCodeNo").ToString().Replace("'", "''") & "' and InItemStyleNo='" & oData.Rows(i).Item("InItemStyleNo").ToString().Replace("'", "''") & _
			  "' and InMainID=" & CInt(G_objService.SB_MyVal(m_ArrPara(0))), False)
			If Not oRs.EOF Then lInItemID = CInt(G_objService.SB_MyVal(oRs.Fields(0).Value)) ' Record exist
			oRs.Close()
			objInItemDtl.InMainID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
			objInItemDtl.InItemID = lInItemID
			' Mapping runs after both IDs are set, so mapped columns can replace them.
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objInItemDtl, i)
			objInItemDtl.SaveToDB()
		Next
		Return True
	End Function

	Public Function ExcelImpOrderOutPreItem(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i As Integer
		Dim objCvt As New ExcelImp
		Dim objOutPreItem As New WMSOutPreItem
		objCvt.SetService(G_objService)
		objOutPreItem.SetService(G_objService)

		For i = 0 To oData.Rows.Count - 1
			objOutPreItem.ClearData(False)
			objOutPreItem.OrderBillID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objOutPreItem, i)
			objOutPreItem.MakeDefFromMaterial()
			objOutPreItem.SaveToDB()
		Next
		Return True
	End Function

	''' <summary>
	''' Writes WMSInPreItem records under the main ID in the second parameter. After all rows are
	''' written, it builds the process BOM for the main ID in the first parameter, if positive.
	''' </summary>
	Public Function ExcelImpBomOutPreItem(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i, lOutPreMainID As Integer
		Dim objCvt As New ExcelImp
		Dim objOutPreItem As New WMSInPreItem
		Dim objProcHead As New WMSOPOutSale
		objCvt.SetService(G_objService)
		objOutPreItem.SetService(G_objService)
		objProcHead.SetService(G_objService)


		Dim strOutPreItemCodeNo As String = ""
		Dim oRs As Recordset
		For i = 0 To oData.Rows.Count - 1
			'MTMaterial
			objOutPreItem.ClearData(False)
			objOutPreItem.InPreMainID = CInt(G_objService.SB_MyVal(m_ArrPara(1)))
			strOutPreItemCodeNo = ""
			' The cargo code comes from the MTMaterial row whose MaterialNo matches the row's
			' InPreItemCargoNo. It stays empty when no material matches.
			oRs = G_objService.DB_ExecSelectSQL("Select CargoCodeNo From MTMaterial Where MaterialNo='" & _
			  oData.Rows(i).Item("InPreItemCargoNo").ToString().Replace("'", "''") & "'", False)
			If Not oRs.EOF Then strOutPreItemCodeNo = G_objService.SB_MyTrim(oRs.Fields(0).Value)
			oRs.Close()
			objOutPreItem.InPreItemCodeNo = strOutPreItemCodeNo
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objOutPreItem, i)
			objOutPreItem.SaveToDB()
		Next

		lOutPreMainID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
		If lOutPreMainID > 0 Then
			' A failed BOM build is only written to the debug log; the function still returns
			' True.
			If Not objProcHead.MakeProcessBom(lOutPreMainID) Then
				G_objService.Sys_WriteDebug("MakeProcessBom Error", objProcHead.ErrorMessage)
			End If
		End If
		Return True
	End Function

	''' <summary>
	''' Creates one process header per distinct BomCode and one detail line per row linked to that
	''' header's WMSProcessID.
	''' </summary>
	Public Function ExcelImpBom(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i, lColIdx As Integer
		Dim objCvt As New ExcelImp
		Dim objBomProcess As New WMSMTProcess
		Dim objBomProcessDtl As New WMSMTPrcDetail
		objCvt.SetService(G_objService)
		objBomProcess.SetService(G_objService)
		objBomProcessDtl.SetService(G_objService)

		lColIdx = objCvt.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "BomCode")
		If lColIdx >= 0 Then objCvt.MakeDataSort(oData, lColIdx, True)
		Dim strBomCode As String = "Google_Baidu_Yahoo"
		For i = 0 To oData.Rows.Count - 1
			' The key is trimmed before comparing, so codes differing only in surrounding spaces
			' share one header.
			If G_objService.SB_MyTrim(oData.Rows(i).Item("BomCode")) <> strBomCode Then
				objBomProcess.ClearData(False)
				objBomProcess.MakingDate = Now
				objBomProcess.MakingPersonNo = G_objService.LG_GetParaStr(101)
				' Quantity defaults to 1 before mapping, so it holds only when the rule maps no
				' quantity column.
				objBomProcess.CargoQty = 1
				objCvt.MakeDataToObject(lEDIRuleIdx, oData, objBomProcess, i)
				objBomProcess.SaveToDB()
				strBomCode = objBomProcess.BomCode
			End If
			objBomProcessDtl.ClearData(False)
			objBomProcessDtl.WMSProcessID = objBomProcess.WMSProcessID
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objBomProcessDtl, i)
			objBomProcessDtl.SaveToDB()
		Next
		Return True
	End Function

	''' <summary>
	''' Creates one out-box per distinct OutBoxBarCode under the main ID in the first parameter, and
	''' one detail line per row.
	''' </summary>
	Public Function ExcelImpOutBoxDtl(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal ArrPara() As String) As Boolean
		m_ArrPara = ArrPara
		Dim i, lColIdx As Integer
		Dim objCvt As New ExcelImp
		objCvt.SetService(G_objService)

		Dim objOutBox As New WMSOutBox
		objOutBox.SetService(G_objService)
		Dim objOutBoxDtl As New WMSOutBoxDtl
		objOutBoxDtl.SetService(G_objService)

		lColIdx = objCvt.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "OutBoxBarCode")
		If lColIdx >= 0 Then objCvt.MakeDataSort(oData, lColIdx, True)
		Dim OutBoxBarCode As String = "Google_Baidu_Yahoo"
		For i = 0 To oData.Rows.Count - 1
			If oData.Rows(i).Item("OutBoxBarCode") <> OutBoxBarCode Then
				objOutBox.ClearData(False)
				objOutBox.OutPreMainID = CInt(G_objService.SB_MyVal(m_ArrPara(0)))
				objOutBox.MakingDate = Now
				objOutBox.MakingPersonNo = G_objService.LG_GetParaStr(101)
				objCvt.MakeDataToObject(lEDIRuleIdx, oData, objOutBox, i)
				objOutBox.SaveToDB()
				OutBoxBarCode = objOutBox.OutBoxBarCode
			End If
			objOutBoxDtl.ClearData(False)
			objCvt.MakeDataToObject(lEDIRuleIdx, oData, objOutBoxDtl, i)
			' Set after mapping, so each detail line always points at the current box regardless
			' of mapped columns.
			objOutBoxDtl.OutBoxID = objOutBox.OutBoxID
			objOutBoxDtl.SaveToDB()
		Next
		Return True
	End Function
#End Region

End Class
