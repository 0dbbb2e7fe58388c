' Extends the base bill class with operations on a single bill record, stored in the SvcHBill
' table. UPHBLStatus recomputes a status code from the record's flags and logs the change.
' ISBLRepeat checks that a BLCode is not used by another record. Two ImPortExcel overloads write a
' titled NPOI sheet. Most flag methods follow the same sequence: LoadFromDB into this instance,
' reject a request that changes nothing, set the flag with its date and person, SaveToDB, then run
' any follow-up SQL. Failures return False and leave their text in strErrorMsg.
Imports CalvoBex.GzBase
Imports LanleTec
Imports CalvoBex

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill
    ''' <summary>
    ''' Works on a separate DorneZo.SvcHBill instance loaded by ID, not on Me. Only strErrorMsg on
    ''' this instance is touched, and only when the save fails.
    ''' </summary>
    Public Sub UPHBLStatus(ByVal G_objService As CalvoBex.SysServer, lHBLID As Integer)
        Dim oHBill As New DorneZo.SvcHBill
        oHBill.SetService(G_objService)
        ' A load failure exits quietly: no error message is set and no log entry is written.
        If Not oHBill.LoadFromDB(lHBLID) Then '加载失败
            Exit Sub
        End If
        Dim lStatus = oHBill.StatusHBillType
        ' The old status label is captured before any assignment, so the log entry can show both
        ' the old and the new status.
        Dim strLog = GetLog(lStatus)
        oHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.edited
        ' The If statements below run in order, and each later match overwrites the earlier value,
        ' so the highest applicable code wins. Example: ChFlag=1, IOType=1, CustomRelFlag=0,
        ' OverFlag=1, FinFlag=0 gives 1, then 2, then 4, so the saved status is 4. FinFlag=1
        ' yields 6 whatever the other flags are.
        If oHBill.ChFlag = 1 Then
            oHBill.StatusHBillType = 1 '关联
        Else
            oHBill.StatusHBillType = 0 '有效
        End If
        '已关联测试中
        If oHBill.ChFlag = 1 And oHBill.IOType = 1 Then oHBill.StatusHBillType = 2 '测试
        '显示海关草单，如果已经执行海关草单 则显示 海关版本号
        If oHBill.CustomRelFlag = 1 Then oHBill.StatusHBillType = 3 '海关

        If oHBill.OverFlag = 1 Then oHBill.StatusHBillType = 4 '完结
        If oHBill.FinFlag = 1 Then
            oHBill.StatusHBillType = 6 '结账
        End If
        ' When the save fails, the error is copied to this instance and written to the debug log,
        ' and no history entry is written.
        If Not oHBill.SaveToDB Then
            strErrorMsg = oHBill.ErrorMessage
            G_objService.Sys_WriteDebug("Filed", oHBill.ErrorMessage)
            Exit Sub
        End If
        ' The entry is written even when the derived status equals the old one, for example "3" to
        ' "3".
        HBillLog(G_objService, lHBLID, "节点从" & strLog & "转换到" & GetLog(oHBill.StatusHBillType) & "!")
    End Sub

    '检测单号是否重复
    Public Function ISBLRepeat(ByVal lMyDRCode As String, ByVal lMyHBID As Integer) As Boolean
        ' Returns True when the code is free and False when it is a duplicate. When lMyHBID is
        ' above 0 the bill's own row and blank codes are excluded, so an edit does not collide
        ' with itself. Single quotes are doubled before the code is placed in the SQL.
        Dim lsql As String
        Dim ltb As DataTable
        If lMyHBID > 0 Then '不等于0 时
            lsql = "select BLCode from SvcHBill where SvcHBill.DeleteFlag<>1 and BLCode<>'' and BLCode='" & Replace(lMyDRCode, "'", "''") & "'" & " and hbillID <>" & lMyHBID
            ltb = G_objService.DB_ExecSelectSQLTable(lsql, False)
        Else
            lsql = "select BLCode from SvcHBill where SvcHBill.DeleteFlag<>1 and BLCode='" & Replace(lMyDRCode, "'", "''") & "' "
            ltb = G_objService.DB_ExecSelectSQLTable(lsql, False)
        End If
        ' Example: "ABC" is held by another record that is not deleted, so one row comes back and
        ' the method returns False. With an empty code, the check on the next line still returns
        ' True even if blank rows matched.
        If ltb.Rows.Count > 0 Then
            If lMyDRCode <> "" Then
                strErrorMsg = "夸流程分单分单号填写重复，请仔细检查"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the record into this instance through the base class. It returns True only when the
    ''' load succeeds, and copies the base error text otherwise.
    ''' </summary>
    Public Function GetHBLLOG(ByVal lMyHBID As Integer, ByVal strChange As String, ByVal strNew As Integer) As Boolean
        If Not MyBase.LoadFromDB(lMyHBID) Then '加载
            strErrorMsg = MyBase.ErrorMessage
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Lays out the sheet as follows: row 0 is a title merged across one column per comma-separated
    ''' header in str, row 1 holds the headers, and data starts at row 2. Each data cell is read by
    ''' column position, so the query's column order must match the header order. Example: with str
    ''' "A,B,C", columns 0 to 2 are merged and filled, and result row i lands on sheet row i+2.
    ''' </summary>
    Public Sub ImPortExcel(ByVal strAttSQL As String, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook, ByVal str As String, ByVal name As String)
        '导出excel表

        Dim intLoop1 As Integer
        Dim intLoop2 As Integer
        Dim lNum As Integer
        Dim oSheet As NPOI.SS.UserModel.ISheet
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell

        oSheet = oWork.CreateSheet(name)
        oRow = oSheet.CreateRow(0)
        Dim style_tagsd2 As NPOI.SS.UserModel.ICellStyle
        Dim font_tagsd As NPOI.SS.UserModel.IFont
        Dim font_tagsd2 As NPOI.SS.UserModel.IFont
        Dim font_tagsd3 As NPOI.SS.UserModel.IFont
        style_tagsd2 = oWork.CreateCellStyle
        font_tagsd3 = oWork.CreateFont

        style_tagsd2.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER

        Dim items As String = str
        ' Split on "," keeps empty entries, so "A,,B" yields three columns with a blank middle
        ' header.
        Dim arr() As String = items.Split(",") '自定义导出表头
        lNum = arr.Length
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, lNum - 1))
        '-1合并单元格后,创建一行
        oCell = oRow.CreateCell(0)
        '-1首行头添加标题文字
        oCell.SetCellValue(name)
        oCell.CellStyle = style_tagsd2

        ' NPOI column widths are in 1/256 of a character, so 4500 is about 17.6 characters per
        ' column.
        For intLoop1 = 0 To lNum - 1
            '-1给表头所有的单元格设置宽度
            oSheet.SetColumnWidth(intLoop1, 4500)
        Next

        Dim cellStyle1 As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '创建格式（标题行）
        font_tagsd = oWork.CreateFont()
        cellStyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        cellStyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        cellStyle1.WrapText = True
        cellStyle1.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium

        ' FontHeight is in twentieths of a point, so 200 gives a 10-point font.
        font_tagsd.Boldweight = 32767
        font_tagsd.FontHeight = 200
        font_tagsd.FontName = "Arial"
        cellStyle1.SetFont(font_tagsd)
        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        ' Row heights are in twentieths of a point: 1200 is 60 points here and 800 is 40 points
        ' for the data rows.
        oRow.Height = 1200 '行高度
        For intLoop1 = 0 To lNum - 1
            oCell = Nothing
            oCell = oRow.CreateCell(intLoop1)
            oCell.SetCellValue(arr(intLoop1))
            oCell.CellStyle = cellStyle1
        Next
        Dim rs As DataTable
        ' The statement runs through the shared service object. A Nothing table, or a row with
        ' fewer columns than headers, raises inside the Try below, where the message is written to
        ' the debug log and the exception is rethrown.
        rs = G_objService.DB_ExecSelectSQLTable(strAttSQL, False)
        Dim cellStyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '创建格式（其他行）
        font_tagsd2 = oWork.CreateFont()
        cellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        cellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        cellStyle.WrapText = True
        font_tagsd2.Boldweight = 32767
        font_tagsd2.FontHeight = 200
        font_tagsd2.FontName = "Arial"
        cellStyle.SetFont(font_tagsd2)
        Try '取得列数
            For intLoop1 = 0 To rs.Rows.Count - 1
                oRow = oSheet.CreateRow(intLoop1 + 2)
                oRow.Height = 800 '行高度
                For intLoop2 = 0 To lNum - 1
                    oCell = Nothing
                    oCell = oRow.CreateCell(intLoop2)
                    ' Every value is written as text. DBNull.ToString gives an empty string, so a
                    ' null renders as an empty cell.
                    oCell.SetCellValue(rs.Rows(intLoop1)(intLoop2).ToString)
                    oCell.CellStyle = cellStyle
                Next
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' Produces the same layout as the overload above, but the caller supplies the rows directly
    ''' instead of a query. The first lNum columns of each row are read by position.
    ''' </summary>
    Public Sub ImPortExcel(rs As DataTable, ByRef oWork As NPOI.HSSF.UserModel.HSSFWorkbook, str As String, name As String)
        '导出excel表
        Dim intLoop1 As Integer
        Dim intLoop2 As Integer
        Dim lNum As Integer
        Dim oSheet As NPOI.SS.UserModel.ISheet
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell

        oSheet = oWork.CreateSheet(name)
        oRow = oSheet.CreateRow(0)
        Dim style_tagsd2 As NPOI.SS.UserModel.ICellStyle
        Dim font_tagsd As NPOI.SS.UserModel.IFont
        Dim font_tagsd2 As NPOI.SS.UserModel.IFont
        Dim font_tagsd3 As NPOI.SS.UserModel.IFont
        style_tagsd2 = oWork.CreateCellStyle
        font_tagsd3 = oWork.CreateFont

        style_tagsd2.BorderTop = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.BorderRight = NPOI.SS.UserModel.BorderStyle.Dotted
        style_tagsd2.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER

        Dim items As String = str
        Dim arr() As String = items.Split(",") '自定义导出表头
        lNum = arr.Length
        oSheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(0, 0, 0, lNum - 1))
        '-1合并单元格后,创建一行
        oCell = oRow.CreateCell(0)
        '-1首行头添加标题文字
        oCell.SetCellValue(name)
        oCell.CellStyle = style_tagsd2

        For intLoop1 = 0 To lNum - 1
            '-1给表头所有的单元格设置宽度
            oSheet.SetColumnWidth(intLoop1, 4500)
        Next

        Dim cellStyle1 As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '创建格式（标题行）
        font_tagsd = oWork.CreateFont()
        cellStyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        cellStyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        cellStyle1.WrapText = True
        cellStyle1.BorderBottom = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderLeft = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderTop = NPOI.SS.UserModel.BorderStyle.Medium
        cellStyle1.BorderRight = NPOI.SS.UserModel.BorderStyle.Medium

        font_tagsd.Boldweight = 32767
        font_tagsd.FontHeight = 200
        font_tagsd.FontName = "Arial"
        cellStyle1.SetFont(font_tagsd)
        oRow = Nothing
        oRow = oSheet.CreateRow(1)
        oRow.Height = 1200 '行高度
        For intLoop1 = 0 To lNum - 1
            oCell = Nothing
            oCell = oRow.CreateCell(intLoop1)
            oCell.SetCellValue(arr(intLoop1))
            oCell.CellStyle = cellStyle1
        Next
        Dim cellStyle As NPOI.SS.UserModel.ICellStyle = oWork.CreateCellStyle() '创建格式（其他行）
        font_tagsd2 = oWork.CreateFont()
        cellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        cellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        cellStyle.WrapText = True
        font_tagsd2.Boldweight = 32767
        font_tagsd2.FontHeight = 200
        font_tagsd2.FontName = "Arial"
        cellStyle.SetFont(font_tagsd2)
        Try '取得列数
            For intLoop1 = 0 To rs.Rows.Count - 1
                oRow = oSheet.CreateRow(intLoop1 + 2)
                oRow.Height = 800 '行高度
                For intLoop2 = 0 To lNum - 1
                    oCell = Nothing
                    oCell = oRow.CreateCell(intLoop2)
                    oCell.SetCellValue(rs.Rows(intLoop1)(intLoop2).ToString)
                    oCell.CellStyle = cellStyle
                Next
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcImportExcel", ex.Message)
            Throw ex
        End Try
        oSheet = Nothing
    End Sub

    ''' <summary>
    ''' 刷新Match标识
    ''' </summary>
    ''' <param name="oHBill">分单</param>
    ''' <param name="lValue">标识值</param>
    Private Sub RefreshFlag_Match(oHBill As SvcHBill, lValue As Integer, dtDate As DateTime, strPerson As String)
        ' Changes only the in-memory fields of the given object. Nothing is saved, and a Nothing
        ' object is ignored.
        If oHBill Is Nothing Then Return
        oHBill.MatchFlag = lValue
        oHBill.MatchDate = dtDate
        oHBill.MatchPersonNo = strPerson
    End Sub


    ''' <summary>
    ''' 刷新Reservation标识
    ''' </summary>
    ''' <param name="oHBill">分单</param>
    ''' <param name="lValue">标识值</param>
    Private Sub RefreshFlag_Reservation(oHBill As SvcHBill, lValue As Integer, dtDate As DateTime)
        ' Clears the reservation person name and number only when the flag returns to 0. For any
        ' other value the existing person fields are kept and only the flag and date change.
        If oHBill Is Nothing Then Return
        oHBill.ReservationFlag = lValue
        oHBill.ReservationDate = dtDate
        If lValue = 0 Then
            oHBill.ReservationPersonName = ""
            oHBill.ReservationPersonNo = ""
        End If
    End Sub

    ''' <summary>
    ''' 刷新Fin标识
    ''' </summary>
    ''' <param name="oHBill">分单</param>
    ''' <param name="lValue">标识值</param>
    Private Sub RefreshFlag_Fin(oHBill As SvcHBill, lValue As Integer, dtDate As DateTime, strPerson As String)
        ' Sets the close flag, date and person in memory on the given object. The caller must save
        ' it.
        If oHBill Is Nothing Then Return
        oHBill.FinFlag = lValue
        oHBill.FinDate = dtDate
        oHBill.FinPerNo = strPerson
    End Sub

    ''' <summary>
    ''' 刷新Delete标识
    ''' </summary>
    ''' <param name="oHBill">分单</param>
    ''' <param name="lValue">标识值</param>
    Private Sub RefreshFlag_Delete(oHBill As SvcHBill, lValue As Integer, dtDate As DateTime, strPerson As String)
        ' Sets the delete flag, date and person in memory. Nothing is written to the database
        ' here.
        If oHBill Is Nothing Then Return
        oHBill.DeleteFlag = lValue
        oHBill.DeleteDate = dtDate
        oHBill.DeletePersonNo = strPerson
    End Sub

    ''' <summary>
    ''' 刷新允许下达委托标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshAllowOrderFlag(lHBLID As Integer, lType As Integer) As Boolean
        ' Each early return below leaves the database untouched, because SaveToDB is not reached.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' A bill with ReservationFlag 2 (as set by UpdateReservation) cannot be reverted to 0.
        If lType = 0 AndAlso ReservationFlag = 2 Then
            strErrorMsg = "已预约状态，不允许回滚"
            Return False
        End If
        ' A request equal to the current AllowOrderFlag is rejected, so repeat clicks do not touch
        ' dates or fees.
        If AllowOrderFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        ' ReservationFlag is forced to the same value as AllowOrderFlag. Example: lType 1 sets
        ' both to 1, which DoLiveOrder later requires before it accepts lType 2.
        ReservationFlag = lType
        AllowOrderFlag = lType
        AllowOrderDate = Now
        AllowOrderPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' The cleanup runs only after the flag is saved. Fee rows are deleted first because they
        ' are found by joining to the matching SvcAccount rows, which the second statement then
        ' removes. The statement's result is not inspected, so True follows a successful save.
        If lType = 0 Then
            Dim lstr As String = ""
            lstr = "Delete SvcOrderFee from SvcOrderFee "
            lstr += " inner join SvcAccount on SvcAccount.AccountID =SvcOrderFee.AccountID"
            lstr += " And SvcAccount.CreditDebitType =1"
            lstr += " And SvcAccount.FeeObjectNo='" & "1477" & "'"
            lstr += " And SvcAccount.FeeTypeNo ='" & "342" & "'"
            lstr += " And SvcAccount.HBillID =" & lHBLID & vbCrLf
            lstr += " Delete  SvcAccount where "
            lstr += " CreditDebitType =1"
            lstr += " And FeeObjectNo='" & "1477" & "'"
            lstr += " And FeeTypeNo ='" & "342" & "'"
            lstr += " And HBillID =" & lHBLID
            G_objService.DB_ExecUpdateSQL(lstr, False)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新是否下票标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">0-取消预约</param>
    Public Function DoLiveOrder(lHBLID As Integer, lType As Integer) As Boolean
        ' Early returns before SaveToDB leave the stored record unchanged.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If ReservationFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        ' The fields are assigned before the AllowOrderFlag check. If lType is 2 and the check
        ' fails, this instance keeps the new values in memory even though nothing is saved.
        ReservationFlag = lType
        ReservationDate = Now
        ' The name and the number both receive the same LG_GetParaStr(101) value.
        ReservationPersonName = G_objService.LG_GetParaStr(101)
        ReservationPersonNo = G_objService.LG_GetParaStr(101)
        ' Only value 2 requires AllowOrderFlag to be 1. Other values, including 0, pass without
        ' that check.
        If lType = 2 Then
            If Not AllowOrderFlag = 1 Then
                strErrorMsg = "当前JOB为不可预约状态！"
                Return False
            End If
        End If
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新允许下达票标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshAllowInvoFlag(lHBLID As Integer, lType As Integer) As Boolean
        ' Follows the shared load, duplicate-check and save pattern. Follow-up SQL runs only after
        ' a successful save.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If AllowInvoFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        AllowInvoFlag = lType
        AllowInvoDate = Now
        AllowInvoPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' Setting the flag to 1 confirms every unconfirmed SvcAccount row of the bill, stamped
        ' with Now and the current parameter value. Setting it back to 0 does not unconfirm them.
        If lType = 1 Then  '当允许开票的时候将费用直接确认
            G_objService.DB_ExecUpdateSQL(" update SvcAccount set ConfirmFlag=1,ConfirmDate='" & Now & "' ,ConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' where ConfirmFlag=0 And HBillID =" & lHBLID, False)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新换单标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshChangeDocFlag(lHBLID As Integer, lType As Integer, ByRef lInvoID As Integer, dtDate As DateTime) As Boolean
        ' Requires ReservationFlag 2 and a changed flag value. It also checks the invoice of the
        ' "037" credit account, when such a row exists, before saving.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Not ReservationFlag = 2 Then
            strErrorMsg = "未预约，不允许换单"
            Return False
        End If
        If ChangeDocFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        '换单的时候将费用确认
        Dim lstr As String = ""
        Dim TBL As DataTable
        ' Only the first matching row is examined. If no row exists the check passes and lInvoID
        ' keeps the caller's value.
        lstr = "select InvoID from SvcAccount "
        lstr += " Where "
        lstr += " SvcAccount.CreditDebitType=1"
        lstr += " and SvcAccount.HBillID =" & lHBLID
        lstr += " and SvcAccount.FeeTypeNo ='" & "037" & "'"
        TBL = G_objService.DB_ExecSelectSQLTable(lstr, False)
        If TBL.Rows.Count > 0 Then
            If G_objService.SB_MyVal(TBL.Rows(0)("InvoID")) <= 0 Then
                strErrorMsg = "未申请发票，不允许换单"
                Return False
            Else
                ' lInvoID is returned to the caller ByRef. The invoice's ApplyPersonNo is updated
                ' here, before SaveToDB, so it stays updated even if the save below fails.
                lInvoID = CInt(G_objService.SB_MyVal(TBL.Rows(0)("InvoID")))
                G_objService.DB_ExecUpdateSQL("update SvcInvoice set ApplyPersonNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where InvoiceID=" & lInvoID, False)
            End If
        End If
        ChangeDocFlag = lType
        ' The date comes from the caller, unlike the person, which is taken from
        ' LG_GetParaStr(101).
        ChangeDocDate = dtDate
        ChangeDocPersonNo = G_objService.LG_GetParaStr(101)

        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' As in RefreshAllowInvoFlag, a value of 1 confirms the bill's remaining unconfirmed
        ' SvcAccount rows, and 0 leaves confirmations as they are.
        If lType = 1 Then  '当换单的时候将费用直接确认
            G_objService.DB_ExecUpdateSQL(" update SvcAccount set ConfirmFlag=1,ConfirmDate='" & Now & "' ,ConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' where ConfirmFlag=0 And HBillID =" & lHBLID, False)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新回件标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshChkAccFlag(lHBLID As Integer, lType As Integer) As Boolean
        ' Plain toggle: load, reject an unchanged value, stamp Now and the current parameter
        ' value, then save.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If ChkAccFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        ChkAccFlag = lType
        ChkAccDate = Now
        ChkAccPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新返还标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshReturnFlag(lHBLID As Integer, lType As Integer, dtDate As DateTime) As Boolean
        ' Same toggle pattern, except that the date is supplied by the caller rather than taken
        ' from Now.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If ReturnFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        ReturnFlag = lType
        ReturnDate = dtDate
        ReturnPersonNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 刷新关账标识
    ''' </summary>
    ''' <param name="lHBLID">HBL主键</param>
    ''' <param name="lType">标识值</param>
    Public Function RefreshFinFlag(lHBLID As Integer, lType As Integer) As Boolean
        ' Only the flag, date and person are saved. StatusHBillType is not recomputed here;
        ' UPHBLStatus derives status 6 from FinFlag when it runs.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If FinFlag = lType Then
            strErrorMsg = "已是当前状态，请勿重复操作"
            Return False
        End If
        FinFlag = lType
        FinDate = Now
        FinPerNo = G_objService.LG_GetParaStr(101)
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 更新委托人
    ''' </summary>
    ''' <param name="lHBLID">分单主键</param>
    ''' <param name="strName">委托客户名称</param>
    Public Function UpdateReservation(lHBLID As Integer, strName As String, dtDate As DateTime, strTaxCode As String, strTaxAddress As String, strBankCode As String, strBankname As String, lChannel As Integer, Optional strRegstNo As String = "") As Boolean
        ' Sets ReservationFlag to 2 on every call. Unlike DoLiveOrder, it has no duplicate check
        ' and no AllowOrderFlag check.
        If Not LoadFromDB(lHBLID) Then
            strErrorMsg = "加载失败"
            Return False
        End If
        ReservationFlag = 2
        ReservationDate = dtDate
        ReservationPersonName = strName
        ' An omitted or empty registration number falls back to the LG_GetParaStr(101) value.
        If strRegstNo = "" Then
            ReservationPersonNo = G_objService.LG_GetParaStr(101)
        Else
            ReservationPersonNo = strRegstNo
        End If
        Channel = lChannel
        ' The shipper number is whatever ChkAndMakeMTObject returns for this name and these tax
        ' and bank details. It is stored together with the name.
        ShipperNo = ChkAndMakeMTObject(strName, strTaxCode, strTaxAddress, strBankCode, strBankname)
        ShipperName = strName
        If Not SaveToDB() Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' Runs after the save, and only fills SvcAccount rows whose FeeObjectNo is empty. Rows
        ' already assigned to a fee object keep it.
        G_objService.DB_ExecUpdateSQL("update SvcAccount set FeeObjectNo ='" & Replace(ShipperNo, "'", "''") & "' where HBillID =" & lHBLID & " and FeeObjectNo=''", False) '更新所有没有约定客户的服务为预约客户
        Return True
    End Function

    Public Function UpdateObjName(strNo As String, strTaxCode As String, strTaxAddress As String, strBankCode As String, strBankname As String) As Boolean
        ' An empty number returns False. A Nothing string would raise on .Length instead.
        If strNo.Length <= 0 Then
            Return False
        End If
        Dim oMT As New MTObject
        oMT.SetService(G_objService)
        If Not oMT.LoadFromDB(strNo) Then
            Return False
        End If

        ' The old values are captured before they are overwritten, so the mail can show the old
        ' data next to the new.
        Dim taxCode As String = oMT.TaxCode
        Dim address As String = oMT.EMail3
        Dim bankCode As String = oMT.RMBBankCode
        Dim bankName As String = oMT.RMBBankName

        oMT.TaxCode = strTaxCode
        oMT.EMail3 = strTaxAddress
        oMT.RMBBankCode = strBankCode
        oMT.RMBBankName = strBankname

        ' The record is saved even when all four values are unchanged. The change check only
        ' decides whether mail is sent.
        If Not oMT.SaveToDB Then
            Return False
        End If
        '发送邮件
        Dim strChange_WHere As String
        Dim strname As String = "", onlyCode As String = ""
        ' The lookup keys MTDSVRegistID on the LG_GetParaStr(101) value. If no row is found, both
        ' fields stay empty and the line reads "/".
        Dim tstr As String = "select UserName,RegistNo from MTDSVRegist where MTDSVRegistID='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "'"
        Dim TBL As New DataTable
        TBL = G_objService.DB_ExecSelectSQLTable(tstr, False)
        If Not TBL Is Nothing Then
            If TBL.Rows.Count > 0 Then
                onlyCode = G_objService.SB_MyTrim(TBL.Rows(0)("RegistNo"))
                strname = G_objService.SB_MyTrim(TBL.Rows(0)("UserName"))
            End If
        End If
        Dim toAddrList As New List(Of String)
        strChange_WHere = "你好!<br /><br />"
        strChange_WHere = strChange_WHere & "客户：" & oMT.ObjectNameC & " 信息发生变更<br /><br />"
        strChange_WHere = strChange_WHere & "修改人：" & onlyCode & "/" & strname & "<br /><br />"
        strChange_WHere = strChange_WHere & "原数据:" & taxCode & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & address & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & bankCode & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & bankName & "<br /><br /><br />"
        strChange_WHere = strChange_WHere & "现数据:" & strTaxCode & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & strTaxAddress & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & strBankCode & "<br /><br />"
        strChange_WHere = strChange_WHere & "       " & strBankname & "<br /><br />"
        ' Mail is sent only if at least one of the four fields differs. The sender credential is
        ' read from application settings, and the recipient list passed in is empty. Its outcome
        ' does not affect the return value.
        If taxCode <> strTaxCode Or address <> strTaxAddress Or bankCode <> strBankCode Or bankName <> strBankname Then
            SendMailNew(G_objService, "客户业务信息变更提醒", strChange_WHere, "system@mailer.example", System.Configuration.ConfigurationManager.AppSettings("CustomerChangeMailPassword"), "support@vendor.example", "manager@customer.example", toAddrList)
        End If
        Return True
    End Function
    Private Sub OBL_Obsolete()
        ' A bill without a parent order bill (ID below 1) has nothing to check.
        If OrderBillID < 1 Then
            Return
        End If
        Dim sSQL As String = ""

        ' Counts the sibling bills that are still live, meaning DeleteFlag exactly 0, under the
        ' same OrderBillID. This bill must already be saved as deleted, or it counts itself and
        ' the order bill is kept.
        sSQL += vbCrLf & "Select"
        sSQL += vbCrLf & vbTab & "COUNT(*) As UnDeleteNum"
        sSQL += vbCrLf & "From"
        sSQL += vbCrLf & vbTab & "SvcHBill"
        sSQL += vbCrLf & "Where"
        sSQL += vbCrLf & vbTab & "SvcHBill.DeleteFlag = 0"
        sSQL += vbCrLf & vbTab & "And SvcHBill.OrderBillID = " & OrderBillID

        Dim rs As DataTable = G_objService.DB_ExecSelectSQLTable(sSQL, False)
        If rs Is Nothing Then
            Return
        End If
        ' COUNT(*) always returns exactly one row, so Rows(0) exists. Any live sibling stops the
        ' parent from being marked deleted.
        If G_objService.SB_MyVal(rs.Rows(0)("UnDeleteNum")) > 0 Then
            Return
        End If
        Dim oOBL As New SvcOrderBill
        oOBL.SetService(G_objService)
        If Not oOBL.LoadFromDB(OrderBillID) Then Return
        oOBL.DeleteFlag = 1
        oOBL.DeleteDate = Now
        oOBL.DeletePersonNo = G_objService.LG_GetParaStr(101)
        ' The save result is ignored, and the method reports nothing to its caller.
        oOBL.SaveToDB()
    End Sub

    Private Sub Rollback_OBL_Obsolete()
        ' Reverses OBL_Obsolete without checking siblings: the parent order bill is restored on
        ' every call that has a valid ID.
        If OrderBillID < 1 Then
            Return
        End If
        Dim oOBL As New SvcOrderBill
        oOBL.SetService(G_objService)
        If Not oOBL.LoadFromDB(OrderBillID) Then Return
        oOBL.DeleteFlag = 0
        ' The string is converted implicitly to a DateTime, serving as the cleared delete date,
        ' and the person is reset to empty.
        oOBL.DeleteDate = "1900-01-01"
        oOBL.DeletePersonNo = ""
        oOBL.SaveToDB()
    End Sub
End Class
