Imports System.Web
Imports WelraVio.CustomControls
Imports AWSvcMain


Partial Public Class TMSCarTravel_import
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Imports an uploaded Excel sheet of vehicle trips and records each row's trip locations as
    ''' tracking entries against an existing waybill and receipt order. A button click checks the
    ''' file extension, reads the first sheet with the matching .xls or .xlsx reader, passes the
    ''' table to SaveToDB, and binds what SaveToDB returns to the list view. Both readers place
    ''' sheet columns into positional columns No0 to No32 by matching the header text in row 0
    ''' against one fixed list of 33 names, so SaveToDB can address fields by position. SaveToDB
    ''' returns only the rows that failed, each with an errMsg. Before each trace is saved,
    ''' JudgeOrderStatus is checked so that a trip already recorded for the same order, waybill and
    ''' status is not written twice.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' NPOI reads the posted stream of this input directly, and this page never writes the upload
    ''' to disk.
    ''' </summary>
    Protected WithEvents SelectFile As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' List view that shows the rejected rows and their error messages after an import.
    ''' </summary>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListViewMy

    Private oMT As New MTFeeGroup
    Private oTsInPutFee As New TsInputFee

    ''' <summary>
    ''' Load is wired to Page_Load here in the constructor, so every instance of the page runs that
    ''' handler when it loads.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Runs the whole import in one postback: check the upload, read the sheet into No0 to No32
    ''' columns, save row by row, then show the rows that failed. Each early exit only sets
    ''' m_strErrorMsg and leaves the list view as it was.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        Dim strFileName As String = SelectFile.PostedFile.FileName

        ' An empty file name means the form was posted with no file chosen.
        If strFileName = "" Then
            m_strErrorMsg = "请上传文件"
            Exit Sub
        End If

        Dim strEx = IO.Path.GetExtension(strFileName)

        ' The extension is lower-cased and trimmed before the test, so "Trips.XLSX" passes. Only
        ' the extension decides which NPOI reader is used, and the file contents are not checked
        ' here.
        If strEx.ToLower.Trim = ".xls" OrElse strEx.ToLower.Trim() = ".xlsx" Then
            m_strErrorMsg = ""
        Else
            ' The message asks the user to upload an Excel file.
            m_strErrorMsg = "请上传excel文件。"
            Exit Sub
        End If


        ' strTitle starts empty because each reader appends the caption text to it through the
        ' ByRef parameter.
        Dim dt As DataTable = Nothing
        Dim strTitle As String = ""
        Select Case strEx.ToLower.Trim()
            Case ".xls"
                dt = ReadExecl_xls(SelectFile.PostedFile.InputStream, strTitle)

            Case ".xlsx"
                dt = ReadExecl_xlsx(SelectFile.PostedFile.InputStream, strTitle)
            Case Else
                Exit Sub
        End Select

        ' From here on, dt no longer holds the sheet. It holds only the rejected rows plus their
        ' errMsg column.
        dt = SaveToDB(dt)
        ' The caption has one entry per displayed column, in table order: the 33 header names
        ' built by the reader, then the errMsg column that SaveToDB adds. Adding a field means
        ' keeping the caption and the columns aligned.
        Ctllistview1.CaptionString = strTitle & ",错误消息[3000/2]"
        Ctllistview1.SetData(dt, False)


    End Sub

    ''' <summary>
    ''' Reads the first worksheet of an .xlsx stream into a table of 33 string columns and builds
    ''' the list view caption in strTitle. ReadExecl_xls repeats the same logic with the HSSF types,
    ''' so any change here must be made there too.
    ''' </summary>
    Private Function ReadExecl_xlsx(oStream As IO.Stream, ByRef strTitle As String) As DataTable
        Dim wk As New NPOI.XSSF.UserModel.XSSFWorkbook(oStream)
        Dim oSheet As NPOI.XSSF.UserModel.XSSFSheet = wk.GetSheetAt(0)

        ' Positional column names. Entry n here pairs with entry n of arrMyField, and SaveToDB
        ' depends on this: No3 is the waybill number, No4 the receipt number, and No16 to No27 the
        ' twelve trips.
        Dim strFields() As String = {"No0",      '0
                    "No1",      '1
                    "No2",      '2
                    "No3",      '3
                    "No4",      '4
                    "No5",      '5
                    "No6",      '6
                    "No7",      '7
                    "No8",      '8
                    "No9",      '9
                    "No10",      '10
                    "No11",      '11
                    "No12",      '12
                    "No13",      '13
                    "No14",      '14
                    "No15",      '15
                    "No16",      '16
                    "No17",      '17
                    "No18",      '18
                    "No19",      '19
                    "No20",      '20
                    "No21",      '21
                    "No22",      '22
                    "No23",      '23
                    "No24",      '24
                    "No25",      '25
                    "No26",      '26
                    "No27",      '27
                    "No28",      '28
                    "No29",      '29
                    "No30",      '30
                    "No31",      '31
                    "No32"      '32
                     }


        ' Header texts expected in row 0. Their order fixes each field's column index. A sheet
        ' header must equal one of these exactly as getCellValue returns it, or that sheet column
        ' is ignored. The order of columns in the sheet does not matter.
        Dim arrMyField As New ArrayList

        arrMyField.Add("委托托运单位")
        arrMyField.Add("发货地")
        arrMyField.Add("承运单位")
        arrMyField.Add("运单号")
        arrMyField.Add("收货单号")
        arrMyField.Add("提货地址")
        arrMyField.Add("接单日期")
        arrMyField.Add("发货日期")
        arrMyField.Add("省份")
        arrMyField.Add("城市")
        arrMyField.Add("收货单位")
        arrMyField.Add("收货地址")
        arrMyField.Add("联系人")
        arrMyField.Add("联系电话")
        arrMyField.Add("托运件数")
        arrMyField.Add("托运重量（KG)")
        arrMyField.Add("行程已一")
        arrMyField.Add("行程二")
        arrMyField.Add("行程三")
        arrMyField.Add("行程四")
        arrMyField.Add("行程五")
        arrMyField.Add("行程六")
        arrMyField.Add("行程七")
        arrMyField.Add("行程八")
        arrMyField.Add("行程九")
        arrMyField.Add("行程十")
        arrMyField.Add("行程十一")
        arrMyField.Add("行程十二")
        arrMyField.Add("要求到货日期")
        arrMyField.Add("实际到货日期")
        arrMyField.Add("是否准时")
        arrMyField.Add("供应商")
        arrMyField.Add("备注")

        Dim strf As String
        For Each strf In arrMyField
            ' Each name gets the same "[1500/2]" suffix and a comma, for example
            ' "委托托运单位[1500/2],发货地[1500/2],".
            strTitle &= strf & "[1500/2],"
        Next

        ' Removes the trailing comma left by the loop, so the caption ends on the last field's
        ' suffix.
        Do While Right(strTitle, 1) = ","
            strTitle = Microsoft.VisualBasic.Left(strTitle, strTitle.Length - 1)
        Loop

        Dim dt = New DataTable()

        ' Every column is a string, so numbers and dates arrive as whatever text getCellValue
        ' makes of them.
        For Each st In strFields
            dt.Columns.Add(st, Type.GetType("System.String"))
        Next

        ' Row 0 is the header, so data starts at row 1. A table row is added for every sheet row
        ' present, even one with all cells empty. SaveToDB later rejects such a row with the
        ' missing-waybill message.
        For rowCount As Integer = 1 To oSheet.LastRowNum
            ' The header row is fetched again for every data row; it is the same row each time.
            Dim dtFieldDesc As NPOI.XSSF.UserModel.XSSFRow = oSheet.GetRow(0)
            Dim dataFieldDesc As NPOI.XSSF.UserModel.XSSFRow = oSheet.GetRow(rowCount)
            If dataFieldDesc Is Nothing Then
                Continue For
            End If
            Dim cn = dt.NewRow()
            dt.Rows.Add(cn)

            ' The bound is inclusive, so the last index has no cell. GetCell gives Nothing there
            ' and for gaps, and the null check skips it. Cells that are never set stay DBNull.
            For i As Integer = 0 To dataFieldDesc.LastCellNum
                Dim CellDesc As NPOI.XSSF.UserModel.XSSFCell = dtFieldDesc.GetCell(i)
                Dim cell As NPOI.XSSF.UserModel.XSSFCell = dataFieldDesc.GetCell(i)

                ' Or evaluates both sides, which does no harm here because both are plain null
                ' tests.
                If cell Is Nothing Or CellDesc Is Nothing Then
                    Continue For
                End If

                ' If two sheet columns share a header, the one further right is written last and
                ' overwrites the other in cn.
                Dim myidx As Integer = arrMyField.IndexOf(getCellValue(CellDesc))

                If myidx > -1 Then
                    cn(myidx) = getCellValue(cell)
                End If

            Next
        Next

        Return dt

    End Function

    ''' <summary>
    ''' Turns a cell from either workbook type into trimmed text based on its CellType. The
    ''' parameter is Object, so the calls are late-bound and one method serves both XSSF and HSSF
    ''' cells. Numeric and Boolean values are handed to SB_MyTrim as they are, so their text depends
    ''' on that conversion.
    ''' </summary>
    Private Function getCellValue(ByVal cell As Object) As String

        Select Case cell.CellType
            Case NPOI.SS.UserModel.CellType.Unknown
                Return G_objService.SB_MyTrim(cell.StringCellValue)

            Case NPOI.SS.UserModel.CellType.Numeric
                Return G_objService.SB_MyTrim(cell.NumericCellValue)

            Case NPOI.SS.UserModel.CellType.String
                Return G_objService.SB_MyTrim(cell.StringCellValue)

            ' A formula cell is read through its cached value; it is not evaluated here.
            Case NPOI.SS.UserModel.CellType.Formula
                If cell.CachedFormulaResultType = NPOI.SS.UserModel.CellType.Numeric Then
                    Return G_objService.SB_MyTrim(cell.NumericCellValue)
                End If
                Return G_objService.SB_MyTrim(cell.StringCellValue)

            ' Blank cells and unknown types give an empty string, which SaveToDB treats as "not
            ' filled".
            Case NPOI.SS.UserModel.CellType.Blank
                Return ""

            Case NPOI.SS.UserModel.CellType.Boolean
                Return G_objService.SB_MyTrim(cell.BooleanCellValue)

            Case NPOI.SS.UserModel.CellType.Error
                If TypeOf cell Is NPOI.HSSF.UserModel.HSSFCell Then
                    Return G_objService.SB_MyTrim(NPOI.SS.UserModel.FormulaError.ForInt(CByte(cell.ErrorCellValue)).String)
                End If
                Return G_objService.SB_MyTrim(cell.ErrorCellString)

            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Same header-to-column mapping as ReadExecl_xlsx, but for the older .xls format through the
    ''' HSSF classes. The field list, caption and row loop must match the .xlsx version.
    ''' </summary>
    Private Function ReadExecl_xls(oStream As IO.Stream, ByRef strTitle As String) As DataTable


        Dim wk As New NPOI.HSSF.UserModel.HSSFWorkbook(oStream)
        Dim oSheet As NPOI.HSSF.UserModel.HSSFSheet = wk.GetSheetAt(0)

        ' Same positional names as the .xlsx reader. No3, No4 and No16 to No27 are the columns
        ' that SaveToDB reads.
        Dim strFields() As String = {"No0",      '0
                    "No1",      '1
                    "No2",      '2
                    "No3",      '3
                    "No4",      '4
                    "No5",      '5
                    "No6",      '6
                    "No7",      '7
                    "No8",      '8
                    "No9",      '9
                    "No10",      '10
                    "No11",      '11
                    "No12",      '12
                    "No13",      '13
                    "No14",      '14
                    "No15",      '15
                    "No16",      '16
                    "No17",      '17
                    "No18",      '18
                    "No19",      '19
                    "No20",      '20
                    "No21",      '21
                    "No22",      '22
                    "No23",      '23
                    "No24",      '24
                    "No25",      '25
                    "No26",      '26
                    "No27",      '27
                    "No28",      '28
                    "No29",      '29
                    "No30",      '30
                    "No31",      '31
                    "No32"      '32
                     }


        ' The same 33 header texts in the same order. A difference from the .xlsx list would shift
        ' fields for one file type only.
        Dim arrMyField As New ArrayList

        arrMyField.Add("委托托运单位")
        arrMyField.Add("发货地")
        arrMyField.Add("承运单位")
        arrMyField.Add("运单号")
        arrMyField.Add("收货单号")
        arrMyField.Add("提货地址")
        arrMyField.Add("接单日期")
        arrMyField.Add("发货日期")
        arrMyField.Add("省份")
        arrMyField.Add("城市")
        arrMyField.Add("收货单位")
        arrMyField.Add("收货地址")
        arrMyField.Add("联系人")
        arrMyField.Add("联系电话")
        arrMyField.Add("托运件数")
        arrMyField.Add("托运重量（KG)")
        arrMyField.Add("行程已一")
        arrMyField.Add("行程二")
        arrMyField.Add("行程三")
        arrMyField.Add("行程四")
        arrMyField.Add("行程五")
        arrMyField.Add("行程六")
        arrMyField.Add("行程七")
        arrMyField.Add("行程八")
        arrMyField.Add("行程九")
        arrMyField.Add("行程十")
        arrMyField.Add("行程十一")
        arrMyField.Add("行程十二")
        arrMyField.Add("要求到货日期")
        arrMyField.Add("实际到货日期")
        arrMyField.Add("是否准时")
        arrMyField.Add("供应商")
        arrMyField.Add("备注")


        Dim strf As String
        For Each strf In arrMyField
            strTitle &= strf & "[1500/2],"
        Next

        Do While Right(strTitle, 1) = ","
            strTitle = Microsoft.VisualBasic.Left(strTitle, strTitle.Length - 1)
        Loop

        Dim dt = New DataTable()

        For Each st In strFields
            dt.Columns.Add(st, Type.GetType("System.String"))
        Next

        ' Data starts at row 1 after the header. Every sheet row present produces a table row, empty
        ' ones included.
        For rowCount As Integer = 1 To oSheet.LastRowNum
            Dim dtFieldDesc As NPOI.HSSF.UserModel.HSSFRow = oSheet.GetRow(0)
            Dim dataFieldDesc As NPOI.HSSF.UserModel.HSSFRow = oSheet.GetRow(rowCount)
            If dataFieldDesc Is Nothing Then
                Continue For
            End If
            Dim cn = dt.NewRow()
            dt.Rows.Add(cn)

            ' Missing cells and the extra index at the end are skipped by the null check below,
            ' and their fields stay DBNull.
            For i As Integer = 0 To dataFieldDesc.LastCellNum
                Dim CellDesc As NPOI.HSSF.UserModel.HSSFCell = dtFieldDesc.GetCell(i)
                Dim cell As NPOI.HSSF.UserModel.HSSFCell = dataFieldDesc.GetCell(i)

                If cell Is Nothing Or CellDesc Is Nothing Then
                    Continue For
                End If

                Dim myidx As Integer = arrMyField.IndexOf(getCellValue(CellDesc))

                If myidx > -1 Then
                    cn(myidx) = getCellValue(cell)
                End If

            Next
        Next

        Return dt


    End Function


    ''' <summary>
    ''' Validates each imported row against the database and saves its trips. It returns a table
    ''' shaped like the input plus errMsg, holding one copy of each rejected row. A row stops at its
    ''' first failure, and the checks run in this order: waybill given, waybill found, receipt
    ''' given, receipt found, receipt linked to the waybill, then trips one to twelve. Rows that
    ''' pass every step do not appear, so an empty result means every row was saved.
    ''' </summary>
    Private Function SaveToDB(ByVal dataSource As DataTable) As DataTable

        ' Returns Nothing with the upload message set, and BtnSave_ServerClick binds that Nothing
        ' as the list data.
        If dataSource Is Nothing Then
            m_strErrorMsg = "请上传文件"
            Return Nothing
        End If

        ' One TrkTrace object serves every trace of every row. ClearData(False) is called before
        ' each fill, and every field used afterwards is set again each time.
        Dim objTrace As New Fennoza.AWTruckMain.TrkTrace

        objTrace.SetService(G_objService)

        ' Clone copies the No0 to No32 schema with no rows. errMsg becomes the 34th column, which
        ' matches the last entry of the caption.
        Dim dtResult = dataSource.Clone()
        dtResult.Columns.Add("errMsg", Type.GetType("System.String"))

        Dim strSql As String = ""
        Dim dtCheck As DataTable = Nothing

        For Each drCel As DataRow In dataSource.Rows

            ' No3 holds the 运单号 (waybill number) column.
            Dim NO3 As String = G_objService.SB_MyTrim(drCel("No3"))

            ' Despite its name, this holds TrkCarBill.TrkCarBillID, and it is later written to
            ' TrkCarBillID.
            Dim lOrderBillID As Integer = -1
            If NO3 = "" Then
                ' On every failure, the source row is copied into dtResult column by column,
                ' errMsg is set, and the loop moves to the next row. The same block repeats for
                ' each check below.
                Dim drNew = dtResult.NewRow()
                dtResult.Rows.Add(drNew)

                For Each col As DataColumn In dataSource.Columns
                    drNew(col.ColumnName) = drCel(col.ColumnName)
                Next

                drNew("errMsg") = "未指定运单号"
                Continue For
            End If

            strSql = ""
            strSql &= vbNewLine & "Select "
            strSql &= vbNewLine & "	TrkCarBill.TrkCarBillID "
            strSql &= vbNewLine & "From "
            strSql &= vbNewLine & "	TrkCarBill "
            strSql &= vbNewLine & "Where "
            ' Single quotes are doubled, so a number such as O'1 stays inside the SQL string
            ' literal. If several car bills share the flow number, the first row returned is used.
            strSql &= vbNewLine & "	TrkCarBill.CarBillFlowNo='" & NO3.Replace("'", "''") & "'"

            dtCheck = G_objService.DB_ExecSelectSQLTable(strSql, False)

            If dtCheck.Rows.Count > 0 Then
                lOrderBillID = CInt(dtCheck.Rows(0)("TrkCarBillID"))
            Else
                Dim drNew = dtResult.NewRow()
                dtResult.Rows.Add(drNew)

                For Each col As DataColumn In dataSource.Columns
                    drNew(col.ColumnName) = drCel(col.ColumnName)
                Next

                drNew("errMsg") = "运单号在系统中不存在"
                Continue For
            End If

            ' No4 holds the 收货单号 (receipt number) column. It is checked only after the waybill has
            ' been found.
            Dim NO4 As String = G_objService.SB_MyTrim(drCel("No4"))
            Dim lMyOrderBillID As Integer = -1
            If NO4 = "" Then
                Dim drNew = dtResult.NewRow()
                dtResult.Rows.Add(drNew)

                For Each col As DataColumn In dataSource.Columns
                    drNew(col.ColumnName) = drCel(col.ColumnName)
                Next

                drNew("errMsg") = "请指定收货单号"
                Continue For
            End If

            strSql = ""
            strSql &= vbNewLine & "Select "
            strSql &= vbNewLine & "	SvcOrderBill.OrderBillID "
            strSql &= vbNewLine & "From "
            strSql &= vbNewLine & "	SvcOrderBill "
            strSql &= vbNewLine & "	Inner Join SvcOrderCustomer "
            strSql &= vbNewLine & "	On SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
            strSql &= vbNewLine & "	And SvcOrderBill.OBLInnerType=182 "
            ' Receipt numbers are matched against SvcOrderBill.VessleCode. Only bills with
            ' OBLInnerType 182 that join to an order customer count, and the first match wins.
            strSql &= vbNewLine & "	And SvcOrderBill.VessleCode='" & NO4.Replace("'", "''") & "'"


            dtCheck = G_objService.DB_ExecSelectSQLTable(strSql, False)

            If dtCheck.Rows.Count > 0 Then
                lMyOrderBillID = CInt(dtCheck.Rows(0)("OrderBillID"))
            Else
                Dim drNew = dtResult.NewRow()
                dtResult.Rows.Add(drNew)

                For Each col As DataColumn In dataSource.Columns
                    drNew(col.ColumnName) = drCel(col.ColumnName)
                Next

                drNew("errMsg") = "收货单号在系统中不存在"
                Continue For
            End If

            ' Both IDs are integers from the lookups above, so they are joined into the SQL
            ' directly. The receipt must also have a TrkTransBill row linking it to this car bill.
            ' Otherwise the row is rejected, even though both numbers exist.
            strSql = "Select TrkTransBill.TrkTransBillID From TrkTransBill Where TrkCarBillID=" & lOrderBillID & " And OrderBillID=" & lMyOrderBillID

            dtCheck = G_objService.DB_ExecSelectSQLTable(strSql, False)
            If dtCheck.Rows.Count = 0 Then
                Dim drNew = dtResult.NewRow()
                dtResult.Rows.Add(drNew)

                For Each col As DataColumn In dataSource.Columns
                    drNew(col.ColumnName) = drCel(col.ColumnName)
                Next

                drNew("errMsg") = "收货单号不属于此运单中！"
                Continue For
            End If

            ' Trip columns No16 to No27 (行程已一 to 行程十二) map one-to-one onto statuses 501 to 512. An
            ' empty cell skips only that trip.
            Dim NO16 = G_objService.SB_MyTrim(drCel("No16"))

            If NO16.Length > 0 Then
                ' A result of 0 means no trace exists yet for this order, car bill and status.
                ' Otherwise the trip is skipped without any message, and the existing trace keeps
                ' its address. As a result, re-importing a sheet does not duplicate trips, and a
                ' changed address for a recorded trip is not applied.
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 501) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO16
                    objTrace.CurrCBLStatus = 501
                    ' MakingPersonNo comes from parameter 101 of G_objService. MakingDate and
                    ' ShowDate are both the server's current time.
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    ' A failed save rejects the row with the trace's own error text and skips its
                    ' later trips, but traces already saved for earlier trips in this row stay.
                    ' For example, if trips one and two save and three fails, the result shows
                    ' "第三天行程保存失败，…" while statuses 501 and 502 remain. A re-upload then skips
                    ' those two and retries from 503.
                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第一天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            ' Second trip, status 502. The steps and failure handling are the same as for the
            ' first trip.
            Dim NO17 = G_objService.SB_MyTrim(drCel("No17"))

            If NO17.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 502) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO17
                    objTrace.CurrCBLStatus = 502
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第二天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            ' Third trip, status 503. Each trip block uses its own status, so the blocks can be
            ' filled in any combination.
            Dim NO18 = G_objService.SB_MyTrim(drCel("No18"))

            If NO18.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 503) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO18
                    objTrace.CurrCBLStatus = 503
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第三天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO19 = G_objService.SB_MyTrim(drCel("No19"))

            If NO19.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 504) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO19
                    objTrace.CurrCBLStatus = 504
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第四天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO20 = G_objService.SB_MyTrim(drCel("No20"))

            If NO20.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 505) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO20
                    objTrace.CurrCBLStatus = 505
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第五天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO21 = G_objService.SB_MyTrim(drCel("No21"))

            If NO21.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 506) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO21
                    objTrace.CurrCBLStatus = 506
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第六天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If


            ' Seventh trip, status 507. The error text names the trip's ordinal so the user can
            ' see which trip failed.
            Dim NO22 = G_objService.SB_MyTrim(drCel("No22"))

            If NO22.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 507) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO22
                    objTrace.CurrCBLStatus = 507
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第七天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO23 = G_objService.SB_MyTrim(drCel("No23"))

            If NO23.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 508) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO23
                    objTrace.CurrCBLStatus = 508
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第八天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO24 = G_objService.SB_MyTrim(drCel("No24"))

            If NO24.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 509) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO24
                    objTrace.CurrCBLStatus = 509
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第九天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO25 = G_objService.SB_MyTrim(drCel("No25"))

            If NO25.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 510) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO25
                    objTrace.CurrCBLStatus = 510
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第十天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            Dim NO26 = G_objService.SB_MyTrim(drCel("No26"))

            If NO26.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 511) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO26
                    objTrace.CurrCBLStatus = 511
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第十一天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

            ' Twelfth and last trip, status 512. A row that gets past this block is never added to
            ' dtResult.
            Dim NO27 = G_objService.SB_MyTrim(drCel("No27"))

            If NO27.Length > 0 Then
                If JudgeOrderStatus(lMyOrderBillID, lOrderBillID, 512) = 0 Then
                    objTrace.ClearData(False)
                    objTrace.OrderBillID = lMyOrderBillID
                    objTrace.TrkCarBillID = lOrderBillID
                    objTrace.TraceAddress = NO27
                    objTrace.CurrCBLStatus = 512
                    objTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objTrace.MakingDate = Now
                    objTrace.ShowDate = Now

                    If objTrace.SaveToDB() = False Then
                        Dim drNew = dtResult.NewRow()
                        dtResult.Rows.Add(drNew)

                        For Each col As DataColumn In dataSource.Columns
                            drNew(col.ColumnName) = drCel(col.ColumnName)
                        Next

                        drNew("errMsg") = "第十二天行程保存失败，" & objTrace.ErrorMessage

                        Continue For
                    End If
                End If
            End If

        Next

        ' Holds only the rejected rows. Rows that succeeded show up only as saved TrkTrace
        ' entries.
        Return dtResult


    End Function

    ''' <summary>
    ''' Counts the TrkTrace rows already recorded for one order, car bill and status. SaveToDB
    ''' treats 0 as "not yet recorded" and any other count as done. All three arguments are
    ''' integers, so they go into the SQL without quoting.
    ''' </summary>
    Public Function JudgeOrderStatus(ByVal lMyOrderBillID As Integer, ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As Integer) As Integer
        Dim strSql As String = ""

        strSql = ""
        strSql &= vbNewLine & "Select "
        strSql &= vbNewLine & "	TrkTrace.TrkTraceID "
        strSql &= vbNewLine & "From "
        strSql &= vbNewLine & "	TrkTrace "
        strSql &= vbNewLine & "Where "
        strSql &= vbNewLine & "	OrderBillID=" & lMyOrderBillID
        strSql &= vbNewLine & "	And TrkCarBillID=" & lMyTrkCarBillID
        strSql &= vbNewLine & "	And CurrCBLStatus=" & lMyStatus

        Dim dtMyCheck As System.Data.DataTable = Nothing
        dtMyCheck = G_objService.DB_ExecSelectSQLTable(strSql, False)

        ' Returns the row count, not a flag. Two existing traces give 2, which callers still treat
        ' as already recorded.
        Return dtMyCheck.Rows.Count
    End Function

End Class
