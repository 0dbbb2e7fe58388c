Imports System.IO
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Fennoza.AWTruckMain
Imports NPOI.XSSF.UserModel
Imports Fennoza.AWWMSMain
Partial Public Class TMSCargoItem
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents SelectFile As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListViewMy

    Private oOBL As New TrkOrderBill
    Private oMTMaterial As New MTMaterial
    Private oWMSMTPackage As New WMSMTPackage
    Private oTrkCargoItem As New TrkCargoItem
    Private lMyOrderBillID As Integer = -1
    Private strMyCustomer As String = ""

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the import's objects to the service and takes the order (OrderBillID) the cargo lines join,
    ''' with its customer for new materials.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        oMTMaterial.SetService(G_objService)
        oWMSMTPackage.SetService(G_objService)
        oTrkCargoItem.SetService(G_objService)
        lMyOrderBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select CustomerNo From SvcOrderBill,SvcOrderCustomer Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderBillID=" & lMyOrderBillID, False)
        If Not rs.EOF Then strMyCustomer = G_objService.SB_MyTrim(rs.Fields(0).Value)
    End Sub

    ''' <summary>
    ''' Runs when Save is clicked. It checks that a file was chosen and that it is an Excel file,
    ''' then reads the first sheet with the reader for that format. The rows go through SaveToDB,
    ''' and the list view shows only the rows that come back from it: the rejected ones, each with
    ''' its reason.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim strSourceFileName As String = SelectFile.PostedFile.FileName '原始文件名
        ' An empty file name means nothing was selected, so the message is set and no reading or
        ' saving takes place.
        If strSourceFileName = "" Then '未添加文件
            m_strErrorMsg = "请上传文件"
            Exit Sub
        End If

        Dim strExtension As String = Path.GetExtension(strSourceFileName)
        ' The extension is trimmed and lowercased before the test, so ".XLS" or ".Xlsx" also pass.
        ' Any other extension leaves here, so the second Select below always reaches one of its
        ' two cases.
        Select Case strExtension.ToLower().Trim()
            Case ".xls", ".xlsx"
            Case Else
                m_strErrorMsg = "请上传excel文件。"
                Exit Sub
        End Select
        Dim dataSource As DataTable = Nothing
        Dim strMsg As String = ""
        Select Case strExtension.ToLower().Trim()
            Case ".xls"
                dataSource = ReadExecl_xls(SelectFile.PostedFile.InputStream, strMsg)
            Case ".xlsx"
                dataSource = ReadExecl_xlsx(SelectFile.PostedFile.InputStream, strMsg)
        End Select

        ' SaveToDB keeps only the rows that failed. Rows that were saved are not in the returned
        ' table, so a clean upload shows an empty list.
        dataSource = SaveToDB(dataSource)
        ' strMsg is the column caption string built by the reader. The caption for the errMsg
        ' column that SaveToDB adds is appended last, so the captions line up with the table's
        ' columns.
        Ctllistview1.CaptionString = strMsg & ",错误消息[3000/2]"
        Ctllistview1.SetData(dataSource, False)
    End Sub
    ''' <summary>
    ''' Reads the first worksheet of an .xlsx workbook, taking row 0 as the header. A header cell is
    ''' used only if its text is one of the entries in arrField, and that entry's position selects
    ''' the DataTable column of the same position in strMemoField. The two arrays must therefore
    ''' stay in the same order. The columns can appear in any order in the sheet, and columns with
    ''' unknown headers are ignored.
    ''' </summary>
    Private Function ReadExecl_xlsx(oStream As Stream, ByRef strTitle As String) As DataTable
        Dim oWBK As New XSSFWorkbook(oStream)
        'HSSFSheet 
        Dim oXSSFSheet As XSSFSheet = oWBK.GetSheetAt(0)

        Dim strMemoField As String() = {"TrkCargoNo", "TrkCargoName", "CargoItemLen", "CargoItemWid", "CargoItemHei", "CargoItemQty", "CargoItemWT", "CargoItemVol", "CargoItemNote"}
        Dim arrField As New ArrayList
        arrField.Add("物料唯一码")
        arrField.Add("物料品名")
        arrField.Add("长(cm)")
        arrField.Add("宽(cm)")
        arrField.Add("高(cm)")
        arrField.Add("件数")
        arrField.Add("重量(kg)")
        arrField.Add("体积(M3)")
        arrField.Add("类型")
        ' Builds captions such as "物料唯一码[1500/2],物料品名[1500/2],...". The value is appended to
        ' whatever the caller passed ByRef, and the loop below removes the trailing comma.
        For Each strTemp As String In arrField
            strTitle = strTitle & strTemp & "[1500/2],"
        Next
        '去除后面的
        Do While Right(strTitle, 1) = ","
            strTitle = Left(strTitle, strTitle.Length - 1)
        Loop
        Dim dtTable As New DataTable
        For Each strTemp As String In strMemoField
            ' Every column is a string. SaveToDB converts the numeric fields later.
            dtTable.Columns.Add(strTemp, Type.GetType("System.String"))
        Next
        ' Starting at 1 skips the header row. For example, a header plus three data rows gives
        ' LastRowNum = 3, so i runs from 1 to 3.
        For i As Integer = 1 To oXSSFSheet.LastRowNum '行
            Dim hssfRowTitle As XSSFRow = oXSSFSheet.GetRow(0)
            Dim hssfRowValue As XSSFRow = oXSSFSheet.GetRow(i)
            If hssfRowValue Is Nothing Then Continue For
            Dim drNew As DataRow = dtTable.NewRow
            ' The row is added before any cell is read, so a row with no matching cells still
            ' reaches SaveToDB and comes back as "未指定物料唯一码".
            dtTable.Rows.Add(drNew)
            For iCol As Integer = 0 To hssfRowValue.LastCellNum '列
                Dim hssfCellTitle As XSSFCell = hssfRowTitle.GetCell(iCol)
                Dim hssfCell As XSSFCell = hssfRowValue.GetCell(iCol)
                ' A missing header cell or value cell leaves that DataTable field as DBNull.
                If hssfCell Is Nothing Or hssfCellTitle Is Nothing Then Continue For
                ' The header must match exactly, after getCellValue trims it, including the
                ' full-width brackets and units, for example "重量(kg)".
                Dim iIndex As Integer = arrField.IndexOf(getCellValue(hssfCellTitle))
                If iIndex > -1 Then
                    drNew.Item(iIndex) = getCellValue(hssfCell)
                End If
            Next
        Next

        Return dtTable
    End Function
    ''' <summary>
    ''' Works like ReadExecl_xlsx but for the older .xls format, using the HSSF types. One
    ''' difference is that the inner column loop here is bounded by the header row's cell count, not
    ''' the data row's.
    ''' </summary>
    Private Function ReadExecl_xls(oStream As Stream, ByRef strTitle As String) As DataTable
        Dim oWBK As New HSSFWorkbook(oStream)
        'HSSFSheet 
        Dim oXSSFSheet As HSSFSheet = oWBK.GetSheetAt(0)

        Dim strMemoField As String() = {"TrkCargoNo", "TrkCargoName", "CargoItemLen", "CargoItemWid", "CargoItemHei", "CargoItemQty", "CargoItemWT", "CargoItemVol", "CargoItemNote"}
        Dim arrField As New ArrayList
        arrField.Add("物料唯一码")
        arrField.Add("物料品名")
        arrField.Add("长(cm)")
        arrField.Add("宽(cm)")
        arrField.Add("高(cm)")
        arrField.Add("件数")
        arrField.Add("重量(kg)")
        arrField.Add("体积(M3)")
        arrField.Add("类型")
        For Each strTemp As String In arrField
            strTitle = strTitle & strTemp & "[1500/2],"
        Next
        '去除后面的
        Do While Right(strTitle, 1) = ","
            strTitle = Left(strTitle, strTitle.Length - 1)
        Loop
        Dim dtTable As New DataTable
        For Each strTemp As String In strMemoField
            dtTable.Columns.Add(strTemp, Type.GetType("System.String"))
        Next
        For i As Integer = 1 To oXSSFSheet.LastRowNum '行
            Dim hssfRowTitle As HSSFRow = oXSSFSheet.GetRow(0)
            Dim hssfRowValue As HSSFRow = oXSSFSheet.GetRow(i)
            If hssfRowValue Is Nothing Then Continue For
            Dim drNew As DataRow = dtTable.NewRow
            dtTable.Rows.Add(drNew)
            For iCol As Integer = 0 To hssfRowTitle.PhysicalNumberOfCells '列
                Dim hssfCellTitle As HSSFCell = hssfRowTitle.GetCell(iCol)
                Dim hssfCell As HSSFCell = hssfRowValue.GetCell(iCol)
                If hssfCell Is Nothing Or hssfCellTitle Is Nothing Then Continue For
                Dim iIndex As Integer = arrField.IndexOf(getCellValue(hssfCellTitle))
                If iIndex > -1 Then
                    drNew.Item(iIndex) = getCellValue(hssfCell)
                End If
            Next
        Next

        Return dtTable
    End Function

    ''' <summary>
    ''' Processes each uploaded row in turn. It checks the code, name and measures, finds the
    ''' material by barcode or creates it, then saves a cargo item for the order. Every failing row
    ''' is copied into the returned table with its reason in errMsg. A row stops at the first check
    ''' it fails, so it carries exactly one message.
    ''' </summary>
    Private Function SaveToDB(ByVal dataSource As DataTable) As DataTable
        If dataSource Is Nothing Then
            m_strErrorMsg = "请上传文件"
            Return Nothing
        End If
        ' Clone copies only the column schema, so the result starts with no rows and gets the
        ' extra errMsg column.
        Dim dt As DataTable = dataSource.Clone
        dt.Columns.Add("errMsg", Type.GetType("System.String"))
        Dim strCmd As String = "", oTable As DataTable = Nothing
        For Each drRow As DataRow In dataSource.Rows
            Dim strCargoNo As String = G_objService.SB_MyTrim(drRow.Item("TrkCargoNo"))
            If strCargoNo = "" Then
                Dim drNew As DataRow = dt.NewRow
                dt.Rows.Add(drNew)
                For Each dcColumn As DataColumn In dataSource.Columns
                    drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                Next
                drNew("errMsg") = "未指定物料唯一码"
                Continue For
            End If
            Dim strCargoName As String = drRow.Item("TrkCargoName").ToString()
            If strCargoName = "" Then
                Dim drNew As DataRow = dt.NewRow
                dt.Rows.Add(drNew)
                For Each dcColumn As DataColumn In dataSource.Columns
                    drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                Next
                drNew("errMsg") = "请指定物料品名"
                Continue For
            End If
            Dim CargoItemLen As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemLen")) '长
            Dim CargoItemWid As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemWid")) '宽
            Dim CargoItemHei As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemHei")) '高
            Dim CargoItemQty As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemQty")) '件数
            Dim CargoItemWT As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemWT"))
            Dim CargoItemVol As Decimal = G_objService.SB_MyVal(drRow.Item("CargoItemVol"))
            Dim CargoItemNote As String = G_objService.SB_MyTrim(drRow.Item("CargoItemNote"))
            ' A quantity of 0 (blank or unreadable) is taken as 1. This also keeps the per-piece
            ' weight division below from dividing by zero.
            If CargoItemQty = 0 Then
                CargoItemQty = 1
            End If

            ' At least one of weight or volume must be non-zero. For example, weight 0 and volume
            ' 2.5 passes, while both 0 is rejected.
            If CargoItemWT = 0 And CargoItemVol = 0 Then
                Dim drNew As DataRow = dt.NewRow
                dt.Rows.Add(drNew)
                For Each dcColumn As DataColumn In dataSource.Columns
                    drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                Next
                drNew("errMsg") = "请指定重量或者体积"
                Continue For
            End If
            Dim strMTMaterialNo As String = ""
            ' Looks up the material whose barcode equals the uploaded cargo code. Single quotes
            ' are doubled so the code stays inside one SQL string literal.
            strCmd = "Select MTMaterial.MaterialNo from MTMaterial Where MTMaterial.MaterialBarCode='" & strCargoNo.Replace("'", "''") & "'"

            ' A Nothing result is treated as a query failure and is handled by the final Else,
            ' which reports the row without saving anything.
            oTable = G_objService.DB_ExecSelectSQLTable(strCmd, False)
            If Not oTable Is Nothing Then
                If oTable.Rows.Count > 0 Then
                    '已有物料
                    strMTMaterialNo = G_objService.SB_MyTrim(oTable.Rows(0).Item("MaterialNo"))
                Else
                    '无物料信息，创建物料信息
                    oMTMaterial.ClearData()
                    ' The package record is saved first so that its WMSPackageID exists and can be
                    ' set on the new material.
                    oWMSMTPackage.ClearData(False)
                    If oWMSMTPackage.SaveToDB() Then
                        oMTMaterial.MaterialNo = G_objService.SB_GetNextIndex("MTMaterial", "MaterialNo", "", "000001")
                        oMTMaterial.WMSPackageID = oWMSMTPackage.WMSPackageID
                        oMTMaterial.MaterialNameC = strCargoName
                        oMTMaterial.MaterialNameE = strCargoName
                        ' The uploaded code is stored as the barcode, so a later row with the same
                        ' code finds this material through the query above instead of creating a
                        ' second one.
                        oMTMaterial.MaterialBarCode = strCargoNo
                        oMTMaterial.RemberCode = strCargoNo
                        oMTMaterial.CargoCodeNo = strCargoNo
                        oMTMaterial.CustomerNo = strMyCustomer
                        oMTMaterial.MakingDate = Now
                        oMTMaterial.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        oMTMaterial.Note = CargoItemNote & " 系统导入新增！"
                        If oMTMaterial.SaveToDB() Then
                            strMTMaterialNo = oMTMaterial.MaterialNo
                        Else
                            Dim drNew As DataRow = dt.NewRow
                            dt.Rows.Add(drNew)
                            For Each dcColumn As DataColumn In dataSource.Columns
                                drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                            Next
                            drNew("errMsg") = "物料信息保存失败！" & oMTMaterial.ErrorMessage
                            Continue For
                        End If
                    Else
                        Dim drNew As DataRow = dt.NewRow
                        dt.Rows.Add(drNew)
                        For Each dcColumn As DataColumn In dataSource.Columns
                            drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                        Next
                        drNew("errMsg") = "包装信息保存失败！"
                        Continue For
                    End If
                End If
                ' ClearData runs before each row so that values from the previous row's item do
                ' not carry over. The item stores the material number, not the uploaded code.
                oTrkCargoItem.ClearData(False)
                oTrkCargoItem.OrderBillID = lMyOrderBillID
                oTrkCargoItem.TrkCargoNo = strMTMaterialNo
                oTrkCargoItem.CargoItemLen = CargoItemLen
                oTrkCargoItem.CargoItemWid = CargoItemWid
                oTrkCargoItem.CargoItemHei = CargoItemHei
                oTrkCargoItem.CargoItemQty = CargoItemQty
                oTrkCargoItem.CargoItemWT = CargoItemWT
                oTrkCargoItem.CargoItemVol = CargoItemVol
                oTrkCargoItem.CargoItemNote = CargoItemNote
                oTrkCargoItem.TrkCargoName = strCargoName
                ' Weight per piece is total weight divided by quantity. For example, 100 kg over 4
                ' pieces gives 25.
                oTrkCargoItem.CargoItemPerWT = CargoItemWT / CargoItemQty
                oTrkCargoItem.MakingDate = Now
                oTrkCargoItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' A failed save adds the row with the object's error text, and the loop moves on
                ' to the next row.
                If oTrkCargoItem.SaveToDB() = False Then
                    Dim drNew As DataRow = dt.NewRow
                    dt.Rows.Add(drNew)
                    For Each dcColumn As DataColumn In dataSource.Columns
                        drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                    Next
                    drNew("errMsg") = "货物信息保存失败！" & oTrkCargoItem.ErrorMessage
                    Continue For
                End If
            Else
                Dim drNew As DataRow = dt.NewRow
                dt.Rows.Add(drNew)
                For Each dcColumn As DataColumn In dataSource.Columns
                    drNew.Item(dcColumn.ColumnName) = drRow.Item(dcColumn.ColumnName)
                Next
                ' This is the last statement in the loop body, so no Continue For is needed.
                drNew("errMsg") = "信息查询失败，请联系系统管理员！"
            End If
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Takes Object so that both HSSF and XSSF cells can be passed in. The members are therefore
    ''' resolved by late binding at run time. Numbers and booleans come back as text through
    ''' SB_MyTrim. Header cells go through the same conversion, so they are matched as trimmed text.
    ''' </summary>
    Private Function getCellValue(cell As Object) As String
        Select Case cell.CellType
            Case CellType.String '字符串 
                Return G_objService.SB_MyTrim(cell.StringCellValue)
            Case CellType.Numeric '' 数值型 
                Return G_objService.SB_MyTrim(cell.NumericCellValue)
            Case CellType.Unknown '无值 
                Return G_objService.SB_MyTrim(cell.StringCellValue)
            Case CellType.Formula '公式
                If cell.CachedFormulaResultType = CellType.Numeric Then Return G_objService.SB_MyTrim(cell.NumericCellValue)
                Return G_objService.SB_MyTrim(cell.StringCellValue)
            ' Blank cells, and any cell type not listed, give an empty string. In SaveToDB an
            ' empty code or name fails its check.
            Case CellType.Blank '空值 
                Return ""
            Case CellType.Boolean '布尔值 
                Return G_objService.SB_MyTrim(cell.BooleanCellValue)
            Case CellType.Error '错误 
                If TypeOf cell Is HSSFCell Then Return G_objService.SB_MyTrim(NPOI.SS.UserModel.FormulaError.ForInt(CByte(cell.ErrorCellValue)).String)
                Return G_objService.SB_MyTrim(cell.ErrorCellString)
            Case Else
                Return ""
        End Select

    End Function
End Class
