' Imports spreadsheet rows, given as a DataTable, into finance, warehouse, B2C, truck and address
' records by filling one business object per row and calling its SaveToDB. Each import first
' stores the caller's parameter array, whose leading entries carry parent record IDs. It then maps
' columns through ExcelImp.MakeDataToObject under the rule index, or reads named or fixed columns
' directly. Grouped imports sort rows by a key column so that each run of equal keys yields one
' header and detail rows linked to the header's new ID. SetService must succeed first, because
' every query, number and login value goes through G_objService.
Imports Fennoza.SysDataImport
Imports Fennoza.AWWMSMain
Imports Fennoza.AWFinMain
Imports Fennoza.AWB2C
Imports System.Data.SqlClient
Imports Fennoza.AWTruckBase
Imports Fennoza.AWTruckMain
Imports AWSvcMain

''' <summary>
''' Every import takes a rule index, the sheet rows and a parameter array, and walks the rows in
''' order. Each row is saved on its own as the loop reaches it. Only the truck cargo and address-add
''' imports can return False.
''' </summary>
Public Class WMSExcelImp
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Set only by the truck cargo and address-add imports when they reject rows, and read through
    ''' ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Stores the server in G_objService only when its database connection is open. On False the
    ''' earlier service is kept, so callers must check the result before running any import.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Holds the caller's extra import parameters. Each import replaces this ten-slot array with
    ''' the one it is given, so which indexes exist later depends on the caller's array.
    ''' </summary>
    Private m_ArrPara(9) As String
    ''' <summary>
    ''' Default indexer over the current parameter array, so instance(0) reads or writes entry 0 of
    ''' whatever array the last import stored.
    ''' </summary>
    Default Public Property EDIPara(lIndex As Integer) As String
        Get
            Return m_ArrPara(lIndex)
        End Get
        Set
            m_ArrPara(lIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts a value to text and doubles its single quotes so it can sit inside a quoted SQL
    ''' literal, e.g. ab'c becomes ab''c. Every lookup below that is built by concatenation passes
    ''' cell text through it.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return ("" & value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' 导入银行
    ''' </summary>
    ''' <returns></returns>
    Public Function ExcelImpFinBankSite(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        ' Reads fixed column positions instead of rule mappings: column 0 is the date, 20 the
        ' account number and 24 the amount, so the sheet layout must match exactly.
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        oExcelImp.SetService(G_objService)
        Dim oSite As New FinBankCash()
        oSite.SetService(G_objService)

        For objIndex = 0 To oData.Rows.Count - 1
            ' One FinBankCash instance is reused for all rows and cleared before each row is
            ' filled.
            oSite.ClearData(False)
            oSite.BankDate = oData.Rows(objIndex).Item(0)
            oSite.BankNo = oData.Rows(objIndex).Item(20)
            ' The bank name is looked up from the account number just read, so BankNo must be set
            ' first.
            oSite.BankName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MAINTAIN_BANKACCOUNTID, oSite.BankNo)
            oSite.BankAmount = oData.Rows(objIndex).Item(24)
            ' Settlement type 3 and the fixed counterparty code and name (driver settlement) are
            ' the same for every row of this layout. The other bank import uses type 1.
            oSite.SettledType = 3
            oSite.CdtDbtObjectNo = "1256"
            oSite.CdtDbtObjectName = "司机结算"
            ' Each row draws its own document code from flow sequence 1500.
            oSite.BankCashCode = G_objService.FL_GenerateFlowNo(1500, "")
            oSite.MakingDate = Now()
            ' Maker and last editor are both the login value from parameter 101, with department
            ' and section taken from parameters 100 and 111.
            oSite.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oSite.LatestDate = Now()
            oSite.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oSite.DepartmentNo = G_objService.LG_GetParaStr(100)
            oSite.SectionNo = G_objService.LG_GetParaStr(111)
            oSite.BankCurrency = 0


            oSite.SaveToDB()

        Next
        Return True
    End Function

    ''' <summary>
    ''' 导入银行
    ''' </summary>
    ''' <returns></returns>
    Public Function ExcelImpFinBankSiteZFB(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        oExcelImp.SetService(G_objService)
        Dim oSite As New FinBankCash()
        oSite.SetService(G_objService)

        For objIndex = 0 To oData.Rows.Count - 1
            oSite.ClearData(False)
            ' Same flow as ExcelImpFinBankSite, but for a sheet whose date, amount and account sit
            ' in columns 0, 5 and 11, and with settlement type 1.
            oSite.BankDate = oData.Rows(objIndex).Item(0)
            oSite.BankAmount = oData.Rows(objIndex).Item(5)
            oSite.BankNo = oData.Rows(objIndex).Item(11)
            oSite.BankName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MAINTAIN_BANKACCOUNTID, oSite.BankNo)
            oSite.SettledType = 1
            oSite.CdtDbtObjectNo = "1256"
            oSite.CdtDbtObjectName = "司机结算"
            oSite.BankCashCode = G_objService.FL_GenerateFlowNo(1500, "")
            oSite.MakingDate = Now()
            oSite.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oSite.LatestDate = Now()
            oSite.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oSite.DepartmentNo = G_objService.LG_GetParaStr(100)
            oSite.SectionNo = G_objService.LG_GetParaStr(111)
            oSite.BankCurrency = 0

            oSite.SaveToDB()

        Next
        Return True
    End Function

    Public Function ExcelImpMTPackage(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        oExcelImp.SetService(G_objService)
        Dim oDtl As New WMSMTPackage
        oDtl.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1
            oDtl.ClearData(False)
            ' MakeDataToObject copies the row's cells into the object using the column mapping of
            ' rule lEDIRuleIdx.
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oDtl, Object), objIndex)
            ' A blank package number left after mapping is replaced by the value SB_GetNextIndex
            ' produces over MTPackage.PackageNo.
            If oDtl.PackageNo.Length = 0 Then
                oDtl.PackageNo = G_objService.SB_GetNextIndex("MTPackage", "PackageNo", "", "0001")
            End If


            oDtl.SaveToDB()
        Next
        Return True
    End Function


    ''' <summary>
    ''' 导入B2C导入订单
    ''' </summary>
    ''' <returns></returns>
    Public Function ExcelImpOrderB2C(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim objTemp As Integer
        Dim oExcelImp As New ExcelImp()
        oExcelImp.SetService(G_objService)
        Dim oOrderObj As New B2CExpress()
        oOrderObj.SetService(G_objService)

        Dim oDtl As New WMSOutPreItem
        oDtl.SetService(G_objService)
        Dim objRecordset As ADODB.Recordset
        Dim strSQL As String

        ' Finds the sheet column mapped to B2CTraceCode. A negative index means the rule has no
        ' such column, and the rows then stay in their original order.
        objTemp = oExcelImp.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "B2CTraceCode")
        If objTemp >= 0 Then
            ' Sorting puts all rows of one order next to each other, which the header-change test
            ' below relies on. Unsorted input where one code appears in separate runs would
            ' produce a header for each run.
            oExcelImp.MakeDataSort(oData, objTemp, True)
        End If

        ' Initial marker only: any first row whose trace code differs from it opens a header.
        Dim LastOut As String = "Google_Baidu_Yahoo"
        For objIndex = 0 To oData.Rows.Count - 1
            ' A change of trace code closes the previous order and starts a new one. ExpressID
            ' above 0 shows that a header was saved earlier, so CheckTotal runs on it before the
            ' object is cleared and reused.
            If oData.Rows(objIndex).Item("B2CTraceCode") <> LastOut Then
                If oOrderObj.ExpressID > 0 Then
                    oOrderObj.CheckTotal(oOrderObj.ExpressID)
                End If
                oOrderObj.ClearData(False)
                oOrderObj.WareHouseNo = G_objService.LG_GetParaStr(110)
                oOrderObj.MakeingDate = Now()
                oOrderObj.MakeingPerson = G_objService.LG_GetParaStr(101)
                oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
                ' Saving here gives the header its ExpressID, which each detail row below copies.
                oOrderObj.SaveToDB()
                ' Remembers the trace code as mapped onto the header, and that value is what later
                ' rows are compared against.
                LastOut = oOrderObj.B2CTraceCode
            End If

            oDtl.ClearData(False)
            ' Every row, including the one that opened the header, also becomes a WMSOutPreItem
            ' detail.
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oDtl, Object), objIndex)

            ' Code and style numbers come from the material master by the row's cargo number. If
            ' no material matches, whatever the mapping set is kept.
            strSQL = "Select  CargoCodeNo,CargoStyleNo from MTMaterial where MaterialNo='" & SqlText(oData.Rows(objIndex).Item("OutPreItemCargoNo")) & "'"
            objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRecordset.EOF = False Then
                oDtl.OutPreItemCodeNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("CargoCodeNo").Value)
                oDtl.OutPreItemStyleNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("CargoStyleNo").Value)
            End If


            ' The line amount is price times quantity, rounded to a whole number with Math.Round's
            ' default banker's rounding. For example, 2.5 × 3 = 7.5 gives 8, while 2.5 × 1 = 2.5
            ' gives 2.
            oDtl.OutPreItemAmount = Math.Round(oDtl.OutPreItemPri * oDtl.OutPreItemQty, 0)
            oDtl.ExpressID = oOrderObj.ExpressID
            oDtl.SaveToDB()
        Next
        ' The last order never sees a code change, so its totals are checked after the loop.
        If oOrderObj.ExpressID > 0 Then
            oOrderObj.CheckTotal(oOrderObj.ExpressID)
        End If


        Return True
    End Function

    Public Function ExcelImpOrderInPreItem(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSInPreItem
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1
            oOrderObj.ClearData(False)
            ' Parameter 0 is the order bill every imported line belongs to. It is assigned before
            ' the row mapping runs.
            oOrderObj.OrderBillID = G_objService.SB_MyVal(m_ArrPara(0))
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
            oOrderObj.MakeDefFromMaterial()
            ' Total weight is computed after both the mapping and MakeDefFromMaterial, from the
            ' quantity and unit weight they leave, e.g. 4 × 2.5 = 10.
            oOrderObj.InPreItemTolWt = oOrderObj.InPreItemQty * oOrderObj.InPreItemWeight
            oOrderObj.SaveToDB()
        Next

        Return True
    End Function

    Public Function ExcelImpTsObjAddress(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        oExcelImp.SetService(G_objService)
        Dim oDtl As New AWSvcMain.TsObjAddress()
        oDtl.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1
            oDtl.ClearData(False)
            ' Parameter 0 supplies the owning object number before the row is mapped.
            oDtl.ObjectNo = G_objService.SB_MyVal(m_ArrPara(0))
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oDtl, Object), objIndex)
            ' Addresses whose sheet ObjectNo cell is empty get UseType 1, and all others get
            ' UseType 0.
            If oData.Rows(objIndex).Item("ObjectNo") = "" Then
                oDtl.UseType = 1
            Else
                oDtl.UseType = 0
            End If
            oDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oDtl.MakingDate = Now()

            oDtl.SaveToDB()
        Next

        Return True
    End Function

    Public Function ExcelImpOrderInItem(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSInItem
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1
            oOrderObj.ClearData(False)
            ' Here parameter 1 is the order bill and parameter 0 the receiving main record, the
            ' reverse of the single-ID imports.
            oOrderObj.OrderBillID = G_objService.SB_MyVal(m_ArrPara(1))
            oOrderObj.InMainID = G_objService.SB_MyVal(m_ArrPara(0))
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
            oOrderObj.MakeDefFromMaterial()
            oOrderObj.SaveToDB()
        Next

        Return True
    End Function

    Public Function ExcelImpStk(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSTsImpStkDtl
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1
            oOrderObj.ClearData(False)
            ' Every detail line is attached to the stock import header passed as parameter 0.
            oOrderObj.ImpStkMainID = G_objService.SB_MyVal(m_ArrPara(0))
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
            oOrderObj.SaveToDB()
        Next

        Return True
    End Function


    Public Function ExcelImpInItemDtl(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oInItem As New WMSInItemDtl()
        Dim oRS As ADODB.Recordset
        Dim objOrderID As Integer
        oExcelImp.SetService(G_objService)
        oInItem.SetService(G_objService)

        For objIndex = 0 To oData.Rows.Count - 1
            ' Resolves the receiving line by code number, style number and the main record in
            ' parameter 0. Rows without a match are skipped silently, and if several lines match,
            ' the first one returned is used.
            oRS = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem Where InItemCodeNo='" & SqlText(oData.Rows(objIndex).Item("InItemCodeNo")) & "' and InItemStyleNo='" & SqlText(oData.Rows(objIndex).Item("InItemStyleNo")) & "' and InMainID=" & CStr(G_objService.SB_MyVal(m_ArrPara(0))), False)
            If oRS.EOF = False Then
                oInItem.ClearData(False)
                objOrderID = G_objService.SB_MyVal(oRS.Fields.Item(0).Value)
                oInItem.InMainID = G_objService.SB_MyVal(m_ArrPara(0))
                ' Both parent IDs are set before mapping so that the detail is attached to the
                ' resolved line.
                oInItem.InItemID = objOrderID
                oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oInItem, Object), objIndex)
                oInItem.SaveToDB()
            End If
            ' The lookup recordset is closed on every row, whether it matched or not.
            oRS.Close()
        Next

        Return True
    End Function

    Public Function ExcelImpOrderOutPreItem(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSOutPreItem
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)

        For objIndex = 0 To oData.Rows.Count - 1
            oOrderObj.ClearData(False)
            oOrderObj.OrderBillID = G_objService.SB_MyVal(m_ArrPara(0))
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
            oOrderObj.MakeDefFromMaterial()
            ' Net weight from the sheet replaces the mapped or material-derived value only when
            ' SB_MyVal gives a value above zero.
            If G_objService.SB_MyVal(oData.Rows(objIndex).Item("OutPreItemNetWt")) > 0 Then
                oOrderObj.OutPreItemNetWt = G_objService.SB_MyVal(oData.Rows(objIndex).Item("OutPreItemNetWt"))
            End If
            oOrderObj.SaveToDB()
        Next

        Return True
    End Function

    Public Function ExcelImpBomOutPreItem(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oExcelImp As New ExcelImp()
        ' Each row becomes an inbound pre-item here. The outbound sale object is used only after
        ' the loop, to build the processing BOM.
        Dim oOrderObj As New WMSInPreItem
        Dim oOutOrderObj As New WMSOPOutSale
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        oOutOrderObj.SetService(G_objService)

        Dim objRecordset As ADODB.Recordset
        Dim strSQL As String
        Dim strCargoCodeNo As String = ""
        For objIndex = 0 To oData.Rows.Count - 1
            oOrderObj.ClearData(False)
            ' Parameter 1 is the inbound pre-main record the lines attach to.
            oOrderObj.InPreMainID = G_objService.SB_MyVal(m_ArrPara(1))

            strCargoCodeNo = ""
            ' The cargo code number is looked up and assigned before the row mapping runs. An
            ' unknown material leaves it empty.
            strSQL = "Select CargoCodeNo From MTMaterial Where MaterialNo='" & SqlText(oData.Rows(objIndex).Item("InPreItemCargoNo")) & "'"
            objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRecordset.EOF = False Then
                strCargoCodeNo = G_objService.SB_MyTrim(objRecordset.Fields.Item(0).Value)
            End If
            objRecordset.Close()

            oOrderObj.InPreItemCodeNo = strCargoCodeNo


            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
            oOrderObj.SaveToDB()
        Next
        Dim InPreMainID As Integer
        ' Parameter 0 names the record MakeProcessBom works on. With 0 or less, no BOM processing
        ' runs.
        InPreMainID = G_objService.SB_MyVal(m_ArrPara(0))

        If InPreMainID > 0 Then
            ' A failed BOM build is only written to the debug log, and the method still returns
            ' True.
            If oOutOrderObj.MakeProcessBom(InPreMainID) = False Then
                G_objService.Sys_WriteDebug("MakeProcessBom Error", oOutOrderObj.ErrorMessage)
            End If
        End If

        Return True
    End Function
    Public Function ExcelImpBom(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim objTemp As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSMTProcess
        Dim oPrcDetail As New WMSMTPrcDetail()
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        oPrcDetail.SetService(G_objService)

        Dim objRecordset As ADODB.Recordset
        Dim strSQL As String

        ' Sorting by BomCode keeps each BOM's rows together when the rule maps that column.
        objTemp = oExcelImp.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "BomCode")
        If objTemp >= 0 Then
            oExcelImp.MakeDataSort(oData, objTemp, True)
        End If

        Dim LastOut As String = "Google_Baidu_Yahoo"

        For objIndex = 0 To oData.Rows.Count - 1
            ' Looks up an existing process header by trimmed BomCode. A header saved for an
            ' earlier row with the same code is found here, so later rows only add details.
            strSQL = "Select WMSProcessID From WMSMTProcess Where BomCode='" & SqlText(G_objService.SB_MyTrim(oData.Rows(objIndex).Item("BomCode"))) & "'"
            objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRecordset.EOF = False Then
                oPrcDetail.ClearData(False)
                oPrcDetail.WMSProcessID = G_objService.SB_MyTrim(objRecordset.Fields.Item("WMSProcessID").Value)
                oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oPrcDetail, Object), objIndex)
                ' A detail is saved only when the process has no line yet for the same SubCargoNo,
                ' so importing the same sheet again adds no repeated components.
                strSQL = "Select  WMSPrcDetailID from  WMSMTPrcDetail where  WMSProcessID=" & CStr(oPrcDetail.WMSProcessID) & " And  SubCargoNo='" & SqlText(oData.Rows(objIndex).Item("SubCargoNo")) & "'"
                objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)
                If objRecordset.EOF = False Then
                Else
                    oPrcDetail.SaveToDB()
                End If
            Else
                oOrderObj.ClearData(False)
                oOrderObj.MakingDate = Now()
                oOrderObj.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' New headers start with a cargo quantity of 1 before the mapping runs.
                oOrderObj.CargoQty = 1
                oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
                ' The first detail is written only if the header saved, because it needs the
                ' header's new WMSProcessID.
                If oOrderObj.SaveToDB = True Then
                    oPrcDetail.ClearData(False)
                    oPrcDetail.WMSProcessID = oOrderObj.WMSProcessID
                    oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oPrcDetail, Object), objIndex)
                    oPrcDetail.SaveToDB()
                End If

            End If

        Next

        Return True
    End Function


    Public Function ExcelImpOutBoxDtl(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim objTemp As Integer
        Dim oExcelImp As New ExcelImp()
        Dim oOrderObj As New WMSOutBox
        Dim oOutOrderObj As New WMSOutBoxDtl
        oExcelImp.SetService(G_objService)
        oOrderObj.SetService(G_objService)
        oOutOrderObj.SetService(G_objService)

        ' Sorts by box barcode so that each box's rows are consecutive and produce one WMSOutBox.
        objTemp = oExcelImp.MakeCvtColNameToIdx(lEDIRuleIdx, 0, "OutBoxBarCode")
        If objTemp >= 0 Then
            oExcelImp.MakeDataSort(oData, objTemp, True)
        End If

        Dim LastOut As String = "Google_Baidu_Yahoo"

        For objIndex = 0 To oData.Rows.Count - 1
            ' A new barcode starts a box under the outbound pre-main record in parameter 0. The
            ' box is saved at once so that its OutBoxID exists for the details.
            If oData.Rows(objIndex).Item("OutBoxBarCode") <> LastOut Then
                oOrderObj.ClearData(False)
                oOrderObj.OutPreMainID = G_objService.SB_MyVal(m_ArrPara(0))
                oOrderObj.MakingDate = Now()
                oOrderObj.MakingPersonNo = G_objService.LG_GetParaStr(101)

                oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOrderObj, Object), objIndex)
                oOrderObj.SaveToDB()
                LastOut = oOrderObj.OutBoxBarCode
            End If

            oOutOrderObj.ClearData(False)
            oExcelImp.MakeDataToObject(lEDIRuleIdx, CType(oData, Object), CType(oOutOrderObj, Object), objIndex)
            ' The box ID is assigned after mapping, so each detail points at the current box
            ' whatever the sheet holds.
            oOutOrderObj.OutBoxID = oOrderObj.OutBoxID
            oOutOrderObj.SaveToDB()
        Next

        Return True
    End Function


    ''' <summary>
    ''' Keeps only the digits and slashes of the input and drops everything else, e.g. a1/b2 gives
    ''' 1/2. An empty input gives an empty string.
    ''' </summary>
    Protected Function GETDate(ByVal day As String) As String
        Dim objResultDate As String = ""
        Dim objAfterDate As String = "/"
        Dim objTempChar As String

        For Each objTempChar In day
            If IsNumeric(objTempChar) = True Or objTempChar = objAfterDate Then
                objResultDate = objResultDate + objTempChar
            End If
        Next
        Return objResultDate
    End Function


    Public Function ExcelImpTMSCargoItemAdd(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim oDanger As String
        Dim oTempItem As Fennoza.AWTruckMain.TrkCargoItem = New Fennoza.AWTruckMain.TrkCargoItem()
        oTempItem.SetService(G_objService)
        Dim objTemp As String = ""
        Dim iCurrID As Integer = -1
        Dim stSQL As String
        Dim oRS As ADODB.Recordset
        For objIndex = 0 To oData.Rows.Count - 1

            ' The danger class text maps to a code: general goods 0, dangerous goods 1, frozen
            ' goods 2, valuables 3, and anything else 0. The result is held as text in oDanger.
            oDanger = oData.Rows(objIndex).Item("DangerousLevel")
            Select Case oDanger
                Case "普货"
                    oDanger = 0
                Case "危险品"
                    oDanger = 1
                Case "冷冻品"
                    oDanger = 2
                Case "贵重品"
                    oDanger = 3
                Case Else
                    oDanger = 0
            End Select


            ' Rows are saved only when the cargo number exists in the material master, which also
            ' supplies the name, style and code fields.
            stSQL = "select * from MTMaterial where MaterialNo='" & SqlText(oData.Rows(objIndex).Item("TrkCargoNo")) & "'"
            oRS = G_objService.DB_ExecSelectSQL(stSQL, False)
            If oRS.EOF = False Then
                ' The item is not cleared between rows, and every field below is reassigned from
                ' the current row each time.
                oTempItem.ObjStatus = 0
                ' OrderBillID is taken from the OrderBillCode column.
                oTempItem.OrderBillID = oData.Rows(objIndex).Item("OrderBillCode")
                oTempItem.TrkCargoNo = oData.Rows(objIndex).Item("TrkCargoNo")
                oTempItem.CargoItemQty = oData.Rows(objIndex).Item("CargoItemQty")
                oTempItem.CargoItemPkgQty = oData.Rows(objIndex).Item("CargoItemPkgQty")
                oTempItem.CargoItemPerWT = oData.Rows(objIndex).Item("CargoItemPerWT")
                oTempItem.CargoItemPerVol = oData.Rows(objIndex).Item("CargoItemPerVol")
                oTempItem.CargoItemPri = oData.Rows(objIndex).Item("CargoItemPri")
                oTempItem.CargoItemAmount = oData.Rows(objIndex).Item("CargoItemAmount")
                oTempItem.CargoItemLen = oData.Rows(objIndex).Item("CargoItemLen")
                oTempItem.CargoItemWid = oData.Rows(objIndex).Item("CargoItemWid")
                oTempItem.CargoItemHei = oData.Rows(objIndex).Item("CargoItemHei")
                oTempItem.CargoItemWT = oData.Rows(objIndex).Item("CargoItemWT")
                oTempItem.CargoItemVol = oData.Rows(objIndex).Item("CargoItemVol")
                oTempItem.CargoItemRow = oData.Rows(objIndex).Item("CargoItemRow")
                oTempItem.DangerousLevel = oDanger
                oTempItem.PageNumber = oData.Rows(objIndex).Item("PageNumber")
                oTempItem.UnNo = oData.Rows(objIndex).Item("UnNo")
                oTempItem.TrkCargoName = oRS.Fields.Item("MaterialNameC").Value
                oTempItem.CargoItemNote = oData.Rows(objIndex).Item("CargoItemNote")
                oTempItem.CargoItemStyleNo = oRS.Fields.Item("StyleName").Value
                oTempItem.CargoItemCodeNo = oRS.Fields.Item("RemberCode").Value
                oTempItem.MakingDate = Now()
                oTempItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oTempItem.SaveToDB()
            Else
                ' Records the 1-based row number. Because + binds tighter than &, index 2 adds 3,
                ' so bad rows at indexes 2 and 4 give 3,5, with the trailing comma kept.
                objTemp = objTemp & objIndex + 1 & ","
            End If
        Next
        ' Rows with a known material are already saved by this point. False only reports which
        ' rows were rejected.
        If objTemp <> "" Then
            strErrorMsg = "第" & objTemp & "有误"
            Return False
        End If

        Return True
    End Function

    Public Function ExcelImpTsObjAddressAdd(lEDIRuleIdx As Integer, oData As DataTable, ArrPara() As String) As Boolean
        m_ArrPara = ArrPara
        Dim objIndex As Integer
        Dim stringType As String
        Dim objTemp As String = ""
        Dim stSQL As String
        Dim oRS As ADODB.Recordset
        Dim oTempItem As AWSvcMain.TsObjAddress = New AWSvcMain.TsObjAddress()
        oTempItem.SetService(G_objService)
        For objIndex = 0 To oData.Rows.Count - 1

            oTempItem.ObjStatus = 0
            ' Address type text maps to 0 for pickup, 1 for delivery and 3 for both, and anything
            ' else also becomes 3.
            stringType = oData.Rows(objIndex).Item("AddressType")
            Select Case stringType
                Case "提货点"
                    oTempItem.AddressType = 0
                Case "送货点"
                    oTempItem.AddressType = 1
                Case "提货+送货"
                    oTempItem.AddressType = 3
                Case Else
                    oTempItem.AddressType = 3
            End Select

            oTempItem.AddressName = oData.Rows(objIndex).Item("AddressName")
            oTempItem.ObjectNo = oData.Rows(objIndex).Item("ObjectNo")
            oTempItem.AddressContact = oData.Rows(objIndex).Item("AddressContact")
            oTempItem.AddressTel = oData.Rows(objIndex).Item("AddressTel")
            oTempItem.AddressMobile = oData.Rows(objIndex).Item("AddressMobile")
            oTempItem.ProvinceNo = oData.Rows(objIndex).Item("ProvinceNo")
            oTempItem.CityNo = oData.Rows(objIndex).Item("CityNo")
            oTempItem.AreaNo = oData.Rows(objIndex).Item("AreaNo")
            oTempItem.DeliverAddress = oData.Rows(objIndex).Item("DeliverAddress")
            oTempItem.AddressNote = oData.Rows(objIndex).Item("AddressNote")
            oTempItem.OtherNote = oData.Rows(objIndex).Item("OtherNote")
            oTempItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oTempItem.MakingDate = Now()
            oTempItem.ValidFlag = 1

            ' A row counts as a duplicate when an existing address has the same ObjectNo,
            ' AddressName, AddressType and OtherNote. The sheet values are trimmed, and ISNULL
            ' makes missing database values match blank cells.
            stSQL = "select * from TsObjAddress where ISNULL(ObjectNo,'')='" & SqlText(Trim(oData.Rows(objIndex).Item("ObjectNo"))) & "' and ISNULL(AddressName,'')='" & SqlText(Trim(oData.Rows(objIndex).Item("AddressName"))) & "' and  ISNULL (AddressType,'')='" & Trim(oTempItem.AddressType) & "' and ISNULL (OtherNote ,'')='" & SqlText(Trim(oData.Rows(objIndex).Item("OtherNote"))) & "'"
            oRS = G_objService.DB_ExecSelectSQL(stSQL, False)
            If oRS.EOF = True Then
                If oTempItem.SaveToDB() = False Then
                    ' A save failure is only logged, tagged with the 0-based row index, and does
                    ' not change the returned result.
                    G_objService.Sys_WriteDebug("第" & objIndex, oTempItem.ErrorMessage)
                End If
            Else
                ' Duplicates are collected as 1-based row numbers, e.g. indexes 1 and 4 give 2,5,
                ' and Left strips the final comma before the message is built.
                objTemp = objTemp & objIndex + 1 & ","
            End If

        Next
        If objTemp <> "" Then
            strErrorMsg = "第" & Left(objTemp, objTemp.Length - 1) & "行数据重复"
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Converts display text to its stored code by matching Language0 in SysConst under the given
    ''' conversion type. No match returns 0, so missing text cannot be told apart from a value that
    ''' really is 0.
    ''' </summary>
    Public Function ConvertConstVal(ByVal lConstTypeID As Integer, ByVal strConstValue As String) As Integer
        Dim oRs As ADODB.Recordset, strSelect As String

        strSelect = "SELECT ConstValue FROM SysConst WHERE (ConvertIdx=" & lConstTypeID & " And Language0='" & SqlText(strConstValue) & "')"
        oRs = G_objService.DB_ExecSelectSQL(strSelect, False)
        If oRs.EOF = False Then
            ConvertConstVal = G_objService.SB_MyVal(oRs.Fields("ConstValue").Value)
        Else
            ConvertConstVal = 0
        End If
    End Function
End Class
