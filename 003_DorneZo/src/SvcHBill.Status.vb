' Moves a bill's status forward or back and sets the flags for each stage. It also computes a fee
' amount from rate rows, and imports rows from an Excel sheet while building a sheet of the rows
' that failed. The shared RefreshStatus and RollbackStatus load the bill, call the instance method
' of the same name, save, and then run an Obsolete hook only when the bill crosses into or out of
' Obsolete. The instance methods change memory only, and the forward path checks for fees before
' allowing Obsolete. MakeDSVHDFee picks customer-specific or default rate rows, prices each
' through GetUnit and passes the total to MakeBRIVEVIOFeeAcc twice.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports CalvoBex
Imports LanleTec
Imports OfficeOpenXml
Imports NPOI.SS.UserModel
Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

#Region "--- 状态 ---"

    ''' <summary>
    ''' On any failure this returns False with strMsg taken from the bill's ErrorMessage.
    ''' OBL_Obsolete runs only after SaveToDB succeeds, so a failed save never triggers it.
    ''' </summary>
    Public Shared Function RefreshStatus(ByVal G_objService As CalvoBex.SysServer, ByVal lHBillID As Integer, ByVal lStatus As SysConst.HBillStatus_BRIVEVIO, ByRef strMsg As String) As Boolean

        If strMsg Is Nothing Then strMsg = ""
        If G_objService Is Nothing Then
            strMsg = "未连接 DB"
            Return False
        End If

        Dim objBrivevioHbill As New SvcHBill
        objBrivevioHbill.SetService(G_objService)

        If Not objBrivevioHbill.LoadFromDB(lHBillID) Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        Dim isDelete As Boolean = False
        ' Records whether the bill was not yet Obsolete when loaded. For example, if it is already
        ' Obsolete and the target is Obsolete, the instance call is a successful no-op and
        ' isDelete stays False, so OBL_Obsolete runs only on the move into Obsolete.
        If objBrivevioHbill.StatusHBillType <> SysConst.HBillStatus_BRIVEVIO.Obsolete Then isDelete = True

        If Not objBrivevioHbill.RefreshStatus(lStatus) Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        If Not objBrivevioHbill.SaveToDB() Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        If lStatus = SysConst.HBillStatus_BRIVEVIO.Obsolete AndAlso isDelete Then
            objBrivevioHbill.OBL_Obsolete()
        End If
        Return True
    End Function


    ''' <summary>
    ''' Mirrors the forward method. Rollback_OBL_Obsolete runs only when the bill was Obsolete when
    ''' loaded and the target is any other status, and only after the save succeeds.
    ''' </summary>
    Public Shared Function RollbackStatus(ByVal G_objService As CalvoBex.SysServer, ByVal lHBillID As Integer, ByVal lStatus As SysConst.HBillStatus_BRIVEVIO, ByRef strMsg As String) As Boolean
        If strMsg Is Nothing Then strMsg = ""
        If G_objService Is Nothing Then
            strMsg = "未连接 DB"
            Return False
        End If

        Dim objBrivevioHbill As New SvcHBill
        objBrivevioHbill.SetService(G_objService)

        If Not objBrivevioHbill.LoadFromDB(lHBillID) Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        Dim isDelete As Boolean = False
        If objBrivevioHbill.StatusHBillType = SysConst.HBillStatus_BRIVEVIO.Obsolete Then isDelete = True


        If Not objBrivevioHbill.RollbackStatus(lStatus) Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        If Not objBrivevioHbill.SaveToDB() Then
            strMsg = objBrivevioHbill.ErrorMessage
            Return False
        End If

        If lStatus <> SysConst.HBillStatus_BRIVEVIO.Obsolete AndAlso isDelete Then
            objBrivevioHbill.Rollback_OBL_Obsolete()
        End If
        Return True
    End Function


    ''' <summary>
    ''' Moves status forward only, in the numeric order of HBillStatus_BRIVEVIO; the same status is a
    ''' successful no-op. The flags are changed in memory; the caller saves them.
    ''' </summary>
    Public Function RefreshStatus(ByVal lStatus As SysConst.HBillStatus_BRIVEVIO) As Boolean


        If Me Is Nothing Then Return False

        '退回不可向前刷新
        If Me.StatusHBillType > lStatus Then
            strErrorMsg = "不可向前刷新状态"
            Return False
        End If
        If Me.StatusHBillType = lStatus Then
            Return True
        End If


        ' The fee check runs before StatusHBillType is assigned, so a refusal leaves the bill at
        ' its old status. VerfiyObsolete_Can sets strErrorMsg itself when fees exist.
        If lStatus = SysConst.HBillStatus_BRIVEVIO.Obsolete Then
            If Not VerfiyObsolete_Can(Me.HBillID) Then
                Return False
            End If
        End If


        ' Only the flag of the target stage is written here; flags of earlier stages are left as
        ' they were, and Recovery writes no flag at all.
        Me.StatusHBillType = lStatus

        Select Case lStatus
            Case SysConst.HBillStatus_BRIVEVIO.Recovery
            Case SysConst.HBillStatus_BRIVEVIO.Match
                ' Match and Created both write the match flag, with values 2 and 1 respectively,
                ' stamped with Now() and service parameter 101.
                RefreshFlag_Match(Me, 2, Now(), Me.G_objService.LG_GetParaStr(101))

            Case SysConst.HBillStatus_BRIVEVIO.Created

                RefreshFlag_Match(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))

            Case SysConst.HBillStatus_BRIVEVIO.Set
                RefreshFlag_Reservation(Me, 1, Now())
            Case SysConst.HBillStatus_BRIVEVIO.Carriage
                RefreshFlag_Fin(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))
            Case SysConst.HBillStatus_BRIVEVIO.Obsolete
                RefreshFlag_Delete(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Moves status back only, to a target at or below the current value in enum order; an equal
    ''' target succeeds without changes. Like the forward method, it changes memory only and the
    ''' caller must save.
    ''' </summary>
    Public Function RollbackStatus(ByVal lStatus As SysConst.HBillStatus_BRIVEVIO) As Boolean

        If Me Is Nothing Then Return False
        If Me.StatusHBillType < lStatus Then
            strErrorMsg = "不可向后刷新状态"
            Return False
        Else
            If Me.StatusHBillType = lStatus Then
                Return True
            End If
        End If


        Me.StatusHBillType = lStatus

        ' Each case sets the target stage's flag and clears the flags of later stages, where
        ' clearing means value 0, date 1900-01-01 and an empty string. For example, rolling back
        ' to Set keeps reservation at 1, zeroes Fin and Delete, and leaves the match flag
        ' untouched.
        Select Case lStatus
            Case SysConst.HBillStatus_BRIVEVIO.Recovery
                '' Obsolete 之前的所有状态都恢复未提交  
                RefreshFlag_Match(Me, 0, CDate("1900-01-01"), "")
                RefreshFlag_Reservation(Me, 0, CDate("1900-01-01"))
                RefreshFlag_Fin(Me, 0, CDate("1900-01-01"), "")
                RefreshFlag_Delete(Me, 0, CDate("1900-01-01"), "")


            Case SysConst.HBillStatus_BRIVEVIO.Created

                RefreshFlag_Match(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))
                RefreshFlag_Reservation(Me, 0, CDate("1900-01-01"))
                RefreshFlag_Fin(Me, 0, CDate("1900-01-01"), "")
                RefreshFlag_Delete(Me, 0, CDate("1900-01-01"), "")

            Case SysConst.HBillStatus_BRIVEVIO.Match
                RefreshFlag_Match(Me, 2, Now(), Me.G_objService.LG_GetParaStr(101))
                RefreshFlag_Reservation(Me, 0, CDate("1900-01-01"))
                RefreshFlag_Fin(Me, 0, CDate("1900-01-01"), "")
                RefreshFlag_Delete(Me, 0, CDate("1900-01-01"), "")

            Case SysConst.HBillStatus_BRIVEVIO.Set
                RefreshFlag_Reservation(Me, 1, Now())
                RefreshFlag_Fin(Me, 0, CDate("1900-01-01"), "")
                RefreshFlag_Delete(Me, 0, CDate("1900-01-01"), "")

            Case SysConst.HBillStatus_BRIVEVIO.Carriage
                RefreshFlag_Fin(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))
                RefreshFlag_Delete(Me, 0, CDate("1900-01-01"), "")

            Case SysConst.HBillStatus_BRIVEVIO.Obsolete
                RefreshFlag_Delete(Me, 1, Now(), Me.G_objService.LG_GetParaStr(101))

        End Select

        Return True
    End Function

#End Region

#Region "--- 校验 ---"

    ''' <summary>
    ''' Returns False without setting strErrorMsg when the id is below 1 or the query returns
    ''' nothing; only the case with fee rows sets a message. The id is an Integer, so the
    ''' concatenated SQL gets only digits.
    ''' </summary>
    Private Function VerfiyObsolete_Can(ByVal lHBillID As Integer)
        ''校验运费
        If lHBillID < 1 Then Return False
        Dim strSQL As String = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + vbTab + "COUNT(*) As HFeeNum"
        strSQL += vbCrLf + "From"
        strSQL += vbCrLf + vbTab + "SvcOrderFee"
        strSQL += vbCrLf + "Where"
        strSQL += vbCrLf + vbTab + "SvcOrderFee.HBillID = " + CStr(lHBillID)

        Dim objData As DataTable
        objData = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If objData Is Nothing Then
            Me.G_objService.Sys_WriteDebug("查询分单费用异常", "")
            Return False
        End If

        ' COUNT(*) yields exactly one row, so Rows(0) exists whenever a table comes back.
        If Me.G_objService.SB_MyVal(objData.Rows(0)("HFeeNum")) > 0 Then
            strErrorMsg = "JOB单下存在费用,不能删除。请先移除费用"
            Return False
        End If

        Return True
    End Function

#End Region

#Region "生成DSV HD费用"
    ''' <summary>
    ''' A customer that loads with AccPayType 0 makes this return True without creating any fee,
    ''' while a failed customer load returns False. An empty CustomerNo skips the customer check
    ''' entirely.
    ''' </summary>
    Public Function MakeDSVHDFee(ByVal lHBLID As Integer) As Boolean
        If Not MyBase.LoadFromDB(lHBLID) Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Dim dHDANum As Decimal = 0
        Dim oCust As New LanleTec.MTObject
        oCust.SetService(G_objService)

        If MyBase.CustomerNo.Length > 0 Then
            If Not oCust.LoadFromDB(MyBase.CustomerNo) Then
                strErrorMsg = oCust.ErrorMessage
                Return False
            End If
            If oCust.AccPayType = 0 Then
                Return True
            End If
        End If
        ' Looks first for rate rows defined for this customer, with quotes doubled before
        ' concatenation. With an empty CustomerNo the query demands DefObjectNo='' and
        ' DefObjectNo<>'' together, so it finds nothing and the default rows are used.
        Dim strSQL As String = " select * from TsInputFee where FeeGroupNo='918' And ValidFlag=1 and DefObjectNo='" + Replace(MyBase.CustomerNo, "'", "''") + "' and DefObjectNo<>''"
        Dim objFeeData As New DataTable
        objFeeData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim objUnitFeeRow As DataRow
        ' A customer-specific set prices only its first row, while the default set sums every row.
        ' For example, default rows pricing at 30 and 50 give 80.
        If objFeeData.Rows.Count > 0 Then
            objUnitFeeRow = objFeeData.Rows(0)
            dHDANum = GetUnit(lHBLID, objUnitFeeRow)
        Else
            ' Default rows are limited to the bill's own FCLFlag value and exclude fee type '342'.
            strSQL = " select * from TsInputFee where FeeGroupNo='918' and DefObjectNo='' And ValidFlag=1 And FeeTypeNo<>'342' And FCLFlag=" + CStr(MyBase.FCLFlag)
            objFeeData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            For Each objUnitRow As DataRow In objFeeData.Rows
                dHDANum += GetUnit(lHBLID, objUnitRow)
            Next
        End If
        ' The same total goes to both calls, with 2 and 3 as the second argument; they run even
        ' when the total is 0.
        MakeBRIVEVIOFeeAcc(lHBLID, 2, dHDANum)
        MakeBRIVEVIOFeeAcc(lHBLID, 3, dHDANum)
        Return True
    End Function
    ''' <summary>
    ''' Reloads the bill on every call, so PreWT, PreVol, WMCount and PreQty come from the database;
    ''' a failed load prices the row at 0. Only unit types 0, 1, 3, 4 and 6 are priced, and any
    ''' other type gives 0.
    ''' </summary>
    Private Function GetUnit(ByVal lHBLID As Integer, oRow As DataRow) As Decimal
        Dim dHDANum As Decimal = 0
        If Not MyBase.LoadFromDB(lHBLID) Then Return 0
        Dim dUnitType As Double = G_objService.SB_MyVal(oRow("UnitType"))
        If dUnitType = 0 Then ''按重量
            dHDANum = G_objService.SB_MyVal(oRow("UnitPrice")) * MyBase.PreWT
        ElseIf dUnitType = 1 Then ''按体积
            dHDANum = G_objService.SB_MyVal(oRow("UnitPrice")) * MyBase.PreVol
        ElseIf dUnitType = 3 Then ''按票
            dHDANum = 1 * G_objService.SB_MyVal(oRow("UnitPrice"))
        ElseIf dUnitType = 4 Then ''按件
            ' The count is rounded up and MinFee acts as a floor. With WMCount 2.3, UnitPrice 10
            ' and MinFee 50, Ceiling gives 3, 3 × 10 = 30, and Max(30, 50) = 50.
            dHDANum = Math.Max(Math.Ceiling(MyBase.WMCount) * G_objService.SB_MyVal(oRow("UnitPrice")), G_objService.SB_MyVal(oRow("MinFee")))
        ElseIf dUnitType = 6 Then ''按柜
            dHDANum = G_objService.SB_MyVal(oRow("UnitPrice")) * MyBase.PreQty
        End If
        Return dHDANum
    End Function

#End Region

#Region "--导入DSV入库单--"
    ''' <summary>
    ''' The counters are only incremented, so the caller sets their starting values. The method
    ''' returns True even when the sheet is absent or rows fail, so outcomes are read from the
    ''' counters and the export workbook.
    ''' </summary>
    Public Function ExcelImportDSVJOB(importExcel As ExcelPackage, ByRef exportExcel As ExcelPackage, ByRef lMyNewCount As Integer, ByRef lMyUpdateCount As Integer, ByRef lMyErrCount As Integer) As Boolean

        Dim itemSheet As ExcelWorksheet
        itemSheet = importExcel.Workbook.Worksheets(1)

        If Not itemSheet Is Nothing Then

            Dim lastRowIndex As Integer = itemSheet.Dimension.End.Row  '行数  
            Dim FirstRowIndex As Integer = 1
            Dim dtbImport As New DataTable
            dtbImport = SubWorksheetToTable(itemSheet, FirstRowIndex, lastRowIndex, True)

            '设置导出样式
            Dim exportSheet As ExcelWorksheet
            ' The export sheet takes the import sheet's name, and the header row is copied cell by
            ' cell. A filled header cell gets a fixed colour instead of its own, and every header
            ' font is forced to bold black.
            exportSheet = exportExcel.Workbook.Worksheets.Add(itemSheet.Name)

            For lMyColIndex As Integer = 1 To itemSheet.Dimension.End.Column
                exportSheet.Cells(1, lMyColIndex).Value = itemSheet.Cells(1, lMyColIndex).Value
                exportSheet.Cells(1, lMyColIndex).Style.HorizontalAlignment = itemSheet.Cells(1, lMyColIndex).Style.HorizontalAlignment
                exportSheet.Cells(1, lMyColIndex).Style.VerticalAlignment = itemSheet.Cells(1, lMyColIndex).Style.VerticalAlignment
                exportSheet.Cells(1, lMyColIndex).Style.Fill.PatternType = itemSheet.Cells(1, lMyColIndex).Style.Fill.PatternType
                If exportSheet.Cells(1, lMyColIndex).Style.Fill.PatternType <> OfficeOpenXml.Style.ExcelFillStyle.None Then
                    exportSheet.Cells(1, lMyColIndex).Style.Fill.BackgroundColor.SetColor(Color.FromArgb(31, 73, 125))
                End If
                exportSheet.Cells(1, lMyColIndex).Style.Font.Bold = True
                exportSheet.Cells(1, lMyColIndex).Style.Font.Color.SetColor(Color.Black)
                exportSheet.Cells(1, lMyColIndex).Style.Font.Name = itemSheet.Cells(1, lMyColIndex).Style.Font.Name
                exportSheet.Cells(1, lMyColIndex).Style.Font.Size = itemSheet.Cells(1, lMyColIndex).Style.Font.Size
                exportSheet.Cells(1, lMyColIndex).Style.WrapText = True
            Next

            Dim jobIndex As Integer
            jobIndex = 1
            Dim myColIndex As Integer '列
            ' jobIndex stays 1 when the input already has an ErrInfo column; the error-row copy
            ' then skips the last input column and writes the new result there instead. It becomes
            ' 0 when a fresh ErrInfo header is appended after the copied headers.
            If Not dtbImport.Columns.Contains("ErrInfo") Then
                myColIndex = exportSheet.Dimension.End.Column + 1
                exportSheet.Cells(1, myColIndex).Value = "ErrInfo"
                exportSheet.Cells(1, myColIndex).Style.HorizontalAlignment = OfficeOpenXml.Style.ExcelHorizontalAlignment.Center
                exportSheet.Cells(1, myColIndex).Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Top
                exportSheet.Cells(1, myColIndex).Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                exportSheet.Cells(1, myColIndex).Style.Fill.BackgroundColor.SetColor(Color.FromArgb(31, 73, 125))
                exportSheet.Cells(1, myColIndex).Style.Font.Bold = True
                exportSheet.Cells(1, myColIndex).Style.Font.Color.SetColor(Color.White)
                exportSheet.Cells(1, myColIndex).Style.Font.Name = "微软雅黑"
                exportSheet.Cells(1, myColIndex).Style.Font.Size = 10
                exportSheet.Cells(1, myColIndex).Style.WrapText = True

                jobIndex = 0
            End If

            '遍历输入字段，可重复；导出可重复
            Dim dtbFee As New DataTable
            dtbFee = SubGetColData("BRIVEVIONew")

            For Each objRow As DataRow In dtbImport.Rows
                Dim resultStr As String = "" '操作返回结果
                Dim bIsNew As Boolean = False
                ' Rows whose first two cells are both empty are skipped and not counted anywhere.
                If objRow.Item(0).ToString.Length = 0 And objRow.Item(1).ToString.Length = 0 Then
                    Continue For
                End If

                ' SubDoBRIVEVIOImport does the per-row work. bIsNew picks the new or the update
                ' counter, and resultStr carries the text written out for a failed row.
                If SubDoBRIVEVIOImport(objRow, dtbImport.Columns, dtbFee, itemSheet.Name, bIsNew, resultStr) Then
                    '成功
                    If bIsNew Then
                        lMyNewCount += 1
                    Else
                        lMyUpdateCount += 1
                    End If
                Else
                    '失败
                    lMyErrCount += 1

                    Dim lmyRowIndex As Integer
                    ' Each failed row is appended below the last used row, so the export holds
                    ' only the header and the failures.
                    lmyRowIndex = exportSheet.Dimension.End.Row + 1

                    '导出错误列
                    For lMyJ As Integer = 0 To dtbImport.Columns.Count - 1 - jobIndex
                        '替换掉数字前面的单引号
                        If IsNumeric(objRow(lMyJ)) Then
                            exportSheet.Cells(lmyRowIndex, lMyJ + 1).Value = G_objService.SB_MyVal(objRow(lMyJ))
                        Else
                            exportSheet.Cells(lmyRowIndex, lMyJ + 1).Value = objRow(lMyJ)
                        End If
                        '导出最新的ErrInfo
                        exportSheet.Cells(lmyRowIndex, dtbImport.Columns.Count + 1 - jobIndex - 1).Value = resultStr
                    Next
                End If

            Next

            ' Column widths are fitted once, over the whole used range, after all rows are
            ' written.
            exportSheet.Cells(exportSheet.Dimension.Address).AutoFitColumns()
        End If
        Return True
    End Function


#End Region

End Class
