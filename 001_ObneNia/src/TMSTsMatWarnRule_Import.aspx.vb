Imports System.IO
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports AWSvcMain

Partial Public Class TMSTsMatWarnRule_Import
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Imports a spreadsheet of freight fee template rules uploaded through SelectFile and shows
    ''' the rows in Ctllistview1. The click handler validates the file name and extension, then
    ''' sends the upload stream to the .xls (HSSF) or .xlsx (XSSF) reader. Both readers use the same
    ''' header-caption list to map the sheet's first row onto a fixed set of 22 string columns, and
    ''' they fill the list view caption through a ByRef argument. The resulting table passes through
    ''' SaveToDB, and its output is what gets displayed.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents SelectFile As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListViewMy

    Dim oMT As New AWSvcMain.MTFeeGroup
    Dim oTsInPutFee As New TsInputFee
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oMT.SetService(G_objService)
        oTsInPutFee.SetService(G_objService)
        Ctllistview1.DoNewUpdate = 512
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.ServerClick

        ' Only an empty client file name is rejected here. Content is not checked until NPOI opens
        ' the stream.
        Dim strFilePath As String = SelectFile.PostedFile.FileName
        If strFilePath = "" Then
            m_strErrorMsg = "请上传文件"
            Return
        End If

        ' GetExtension keeps the leading dot, and the comparison ignores case, so "Rules.XLSX"
        ' yields ".xlsx" and passes.
        Dim strExeName As String = Path.GetExtension(strFilePath)
        Dim strFileExt = strExeName.ToLower().Trim()
        If strFileExt = ".xls" OrElse strFileExt = ".xlsx" Then
        Else
            m_strErrorMsg = "请上传excel文件。"
            Return
        End If
        Dim dt As DataTable = Nothing
        Dim strTilte As String = ""
        ' This repeats the same lower-case and trim normalisation as the check above. Because that
        ' check passed, exactly one branch runs and dt is always assigned.
        Select Case strExeName.ToLower().Trim()
            Case ".xls"
                dt = ReadExecl_xls(SelectFile.PostedFile.InputStream, strTilte)
            Case ".xlsx"
                dt = ReadExecl_xlsx(SelectFile.PostedFile.InputStream, strTilte)
        End Select
        dt = SaveToDB(dt)
        ' The reader's title string gets one extra caption for the error message column, written
        ' in the same bracketed width format as the other captions.
        Ctllistview1.CaptionString = strTilte + ",错误消息[3000/2]"
        Ctllistview1.SetData(dt, False)
    End Sub
    Private Function ReadExecl_xlsx(ByVal oStream As System.IO.Stream, ByRef strTitle As String) As DataTable
        Dim wk As XSSFWorkbook = New XSSFWorkbook(oStream)
        Dim sheet As XSSFSheet = wk.GetSheetAt(0)

        Dim rowTitle As XSSFRow
        Dim row As XSSFRow
        Dim cell As XSSFCell
        Dim cellTile As XSSFCell


        ' Column names line up by index with the caption list below. A header whose caption is
        ' found at position i in lsTitle fills column i. For example, "线路" is at index 8, so it
        ' fills "LinerNo".
        Dim sColName() As String = {"FeeFroupName", "InnerType", "Customer", "Depament", "Sention", "Probject", "FromCity", "DesCity", "LinerNo", "FeeName", _
                                    "FeeObject", "ProfitCenter", "TheScopeS", "TheScopeE", "UnitPrice", "UnitPriceS", _
                                    "NumType", "CarType", "MinMoney", "Cash", "OrderType", "DayNum"}

        Dim iName As Integer

        Dim lsTitle As New ArrayList
        lsTitle.Add("费用模板名称") : lsTitle.Add("业务类型") : lsTitle.Add("客户") : lsTitle.Add("分公司")
        lsTitle.Add("部门") : lsTitle.Add("所属项目") : lsTitle.Add("始发站点") : lsTitle.Add("目的站点")
        lsTitle.Add("线路") : lsTitle.Add("费用类型") : lsTitle.Add("费用对象") : lsTitle.Add("利润中心")
        lsTitle.Add("范围从") : lsTitle.Add("范围到") : lsTitle.Add("单价(主)") : lsTitle.Add("单价(次)")
        lsTitle.Add("数量类型") : lsTitle.Add("车型") : lsTitle.Add("最低费用") : lsTitle.Add("收付")
        lsTitle.Add("订单类型") : lsTitle.Add("要求到达天数")

        Dim strTitleColName As ArrayList = lsTitle
        For Each strTitleex As String In strTitleColName
            ' This builds "费用模板名称[1500/2],业务类型[1500/2],…". Because strTitle is ByRef, the text is
            ' appended to whatever the caller passed in, which is empty from the click handler.
            strTitle = strTitle & strTitleex & "[1500/2],"
        Next

        ' The loop removes every trailing comma, so the caption ends with the last field's width
        ' token.
        While Right(strTitle, 1) = ","
            strTitle = Left(strTitle, strTitle.Length - 1)
        End While

        Dim dtSql As New DataTable
        For Each item In sColName
            dtSql.Columns.Add(item, Type.GetType("System.String"))
        Next

        ' Row 0 is treated as the header, and data is read from row 1 up to LastRowNum.
        For i = 1 To sheet.LastRowNum '循环行
            rowTitle = sheet.GetRow(0) '取得标题行数
            row = sheet.GetRow(i)
            If row Is Nothing Then Continue For
            Dim drAdd As DataRow = dtSql.NewRow
            ' The row is added before any cell is read. A sheet row with no recognised cells still
            ' becomes an all-DBNull row.
            dtSql.Rows.Add(drAdd)
            For j = 0 To row.LastCellNum - 1 '循环列数
                cellTile = rowTitle.GetCell(j)
                cell = row.GetCell(j)
                ' If either the header cell or the data cell is missing, that column is skipped
                ' and its value stays DBNull.
                If cell Is Nothing Or cellTile Is Nothing Then
                    '此行没有数据
                Else
                    ' Matching uses the exact trimmed header text. Unknown headers are ignored, so
                    ' sheet columns may appear in any order.
                    iName = strTitleColName.IndexOf(getCellValue(cellTile))
                    If iName > -1 Then
                        drAdd(iName) = getCellValue(cell)
                    End If
                End If
            Next
        Next
        Return dtSql
    End Function
    ''' <summary>
    ''' The parameter is declared as Object, so the properties are late-bound and the same function
    ''' serves both HSSFCell and XSSFCell. Each cell type is read through its matching accessor and
    ''' trimmed by SB_MyTrim. Formula cells with a numeric result are read through NumericCellValue;
    ''' other Formula and Unknown cells are read through StringCellValue. Blank
    ''' cells and any other type return "".
    ''' </summary>
    Private Function getCellValue(ByVal cell As Object) As String
        Dim iType As Object = cell.CellType
        If iType = NPOI.SS.UserModel.CellType.Unknown Then
            Return G_objService.SB_MyTrim(cell.StringCellValue)
        ElseIf iType = NPOI.SS.UserModel.CellType.Numeric Then
            Return G_objService.SB_MyTrim(cell.NumericCellValue)
        ElseIf iType = NPOI.SS.UserModel.CellType.String Then
            Return G_objService.SB_MyTrim(cell.StringCellValue)
        ElseIf iType = NPOI.SS.UserModel.CellType.Formula Then
            If cell.CachedFormulaResultType = NPOI.SS.UserModel.CellType.Numeric Then
                Return G_objService.SB_MyTrim(cell.NumericCellValue)
            End If
            Return G_objService.SB_MyTrim(cell.StringCellValue)
        ElseIf iType = NPOI.SS.UserModel.CellType.Blank Then
            Return ""
        ElseIf iType = NPOI.SS.UserModel.CellType.Boolean Then
            Return G_objService.SB_MyTrim(cell.BooleanCellValue)
        ElseIf iType = NPOI.SS.UserModel.CellType.Error Then
            If TypeOf cell Is HSSFCell Then Return G_objService.SB_MyTrim(NPOI.SS.UserModel.FormulaError.ForInt(CByte(cell.ErrorCellValue)).String)
            Return G_objService.SB_MyTrim(cell.ErrorCellString)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' This is the .xls counterpart of ReadExecl_xlsx, using HSSF types with the same caption list,
    ''' column order, title building and header matching.
    ''' </summary>
    Private Function ReadExecl_xls(ByVal oStream As System.IO.Stream, ByRef strTitle As String) As DataTable
        Dim wk As New HSSFWorkbook(oStream)
        Dim sheet As HSSFSheet = wk.GetSheetAt(0)

        Dim rowTitle As HSSFRow
        Dim row As HSSFRow
        Dim cell As HSSFCell
        Dim cellTile As HSSFCell

        Dim sColName() As String = {"FeeFroupName", "InnerType", "Customer", "Depament", "Sention", "Probject", "FromCity", "DesCity", "LinerNo", "FeeName", _
                                    "FeeObject", "ProfitCenter", "TheScopeS", "TheScopeE", "UnitPrice", "UnitPriceS", _
                                    "NumType", "CarType", "MinMoney", "Cash", "OrderType", "DayNum"}

        Dim iName As Integer

        Dim lsTitle As New ArrayList
        lsTitle.Add("费用模板名称") : lsTitle.Add("业务类型") : lsTitle.Add("客户") : lsTitle.Add("分公司")
        lsTitle.Add("部门") : lsTitle.Add("所属项目") : lsTitle.Add("始发站点") : lsTitle.Add("目的站点")
        lsTitle.Add("线路") : lsTitle.Add("费用类型") : lsTitle.Add("费用对象") : lsTitle.Add("利润中心")
        lsTitle.Add("范围从") : lsTitle.Add("范围到") : lsTitle.Add("单价(主)") : lsTitle.Add("单价(次)")
        lsTitle.Add("数量类型") : lsTitle.Add("车型") : lsTitle.Add("最低费用") : lsTitle.Add("收付")
        lsTitle.Add("订单类型") : lsTitle.Add("要求到达天数")

        Dim strTitleColName As ArrayList = lsTitle
        For Each strTitleex As String In strTitleColName
            strTitle = strTitle & strTitleex & "[1500/2],"
        Next

        While Right(strTitle, 1) = ","
            strTitle = Left(strTitle, strTitle.Length - 1)
        End While

        Dim dtSql As New DataTable
        For Each item In sColName
            dtSql.Columns.Add(item, Type.GetType("System.String"))
        Next

        For i = 1 To sheet.LastRowNum '循环行
            rowTitle = sheet.GetRow(0) '取得标题行数
            row = sheet.GetRow(i)
            If row Is Nothing Then Continue For
            Dim drAdd As DataRow = dtSql.NewRow
            dtSql.Rows.Add(drAdd)
            ' Here the column loop is bounded by the header row's cell count, whereas the .xlsx
            ' reader uses the data row's last cell number.
            For j = 0 To rowTitle.PhysicalNumberOfCells '循环列数
                cellTile = rowTitle.GetCell(j)
                cell = row.GetCell(j)
                If cell Is Nothing Or cellTile Is Nothing Then
                    '此行没有数据
                Else
                    iName = strTitleColName.IndexOf(getCellValue(cellTile))
                    If iName > -1 Then
                        drAdd(iName) = getCellValue(cell)
                    End If
                End If
            Next
        Next
        Return dtSql
    End Function
    '导入的每一行存为费用模板(按名称找到的MTFeeGroup)的一条费用(TsInputFee); 每行的错误写入最后的错误消息列
    Private Function SaveToDB(ByVal dt As DataTable) As DataTable
        dt.Columns.Add("ErrMsg", GetType(String))
        For Each dr As DataRow In dt.Rows
            Dim strGroupNo As String = SubGetNo("Select FeeGroupNo From MTFeeGroup Where FeeGroupNameC=?", dr("FeeFroupName"))
            Dim strFeeTypeNo As String = SubGetNo("Select FeeTypeNo From MTFeeType Where FeeTypeNameC=?", dr("FeeName"))
            If strGroupNo.Length = 0 Then
                dr("ErrMsg") = "费用模板不存在"
            ElseIf strFeeTypeNo.Length = 0 Then
                dr("ErrMsg") = "费用类型不存在"
            Else
                Dim oFee As New TsInputFee
                oFee.SetService(G_objService)
                oFee.FeeGroupNo = strGroupNo
                oFee.FeeTypeNo = strFeeTypeNo
                oFee.CreditDebitType = IIf(G_objService.SB_MyTrim(dr("Cash")) = "付", 1, 0)
                oFee.UnitPrice = G_objService.SB_MyVal(dr("UnitPrice"))
                oFee.UnitPrice1 = G_objService.SB_MyVal(dr("UnitPriceS"))
                oFee.MinFee = G_objService.SB_MyVal(dr("MinMoney"))
                oFee.StkFromDayCount = G_objService.SB_MyVal(dr("TheScopeS"))
                oFee.StkToDayCount = G_objService.SB_MyVal(dr("TheScopeE"))
                oFee.CarType = G_objService.SB_MyTrim(dr("CarType"))
                oFee.DepartmentNo = G_objService.SB_MyTrim(dr("Depament"))
                oFee.ProfitCenterNo = G_objService.SB_MyTrim(dr("ProfitCenter"))
                oFee.DefObjectNo = G_objService.SB_MyTrim(dr("FeeObject"))
                oFee.ValidFlag = 1
                dr("ErrMsg") = IIf(oFee.SaveToDB(), "", oFee.ErrorMessage)
            End If
        Next
        Return dt
    End Function
    Private Function SubGetNo(ByVal strSQL As String, ByVal oName As Object) As String
        Dim oCmd As New ADODB.Command
        oCmd.ActiveConnection = G_objService.DBConnection
        oCmd.CommandText = strSQL
        oCmd.Parameters.Append(oCmd.CreateParameter("Name", ADODB.DataTypeEnum.adVarWChar, , 500, G_objService.SB_MyTrim(oName)))
        Dim rs As ADODB.Recordset = oCmd.Execute()
        If rs.EOF Then Return ""
        Return G_objService.SB_MyTrim(rs.Fields(0).Value)
    End Function
End Class
