' EDIImport: reading the uploaded Excel sheet into m_oDataInit (the rest of the class is in EDIImport.vb).
Partial Public Class EDIImport

    '================================================================================
    'Description: 读入Excel，建立m_oDataInit DataTable（列按Excel列次序，从lRowStartIdx行开始）
    'Parameters: oStream - Excel文件流(xls/xlsx)
    '            lSheet - 工作页次序
    '            lRowStartIdx - 开始行(0起)
    '================================================================================
    Private Function SubMakeDataTable(ByVal oStream As IO.Stream, ByVal lSheet As Integer, ByVal lRowStartIdx As Integer) As Boolean
        Dim oSheet As NPOI.SS.UserModel.ISheet
        Dim oRow As NPOI.SS.UserModel.IRow
        Dim oCell As NPOI.SS.UserModel.ICell
        Dim lRow As Integer, lCol As Integer, lColCount As Integer
        Dim oValues() As Object

        Try
            ' Keeps the sheet index and start row in class fields for the class's other members.
            lSheetIdx = lSheet
            lRowStart = lRowStartIdx
            ' WorkbookFactory detects from the stream's content whether it is xls or xlsx.
            oSheet = NPOI.SS.UserModel.WorkbookFactory.Create(oStream).GetSheetAt(lSheetIdx)

            ' Columns are cleared as well as rows, so a narrower sheet does not keep the previous
            ' import's extra columns.
            m_oDataInit.Rows.Clear()
            m_oDataInit.Columns.Clear()
            ' The first pass finds the widest row. LastCellNum is one past the last cell index, so
            ' a row with cells A to E gives 5 and columns Col0 to Col4.
            For lRow = lRowStart To oSheet.LastRowNum
                oRow = oSheet.GetRow(lRow)
                If oRow IsNot Nothing AndAlso oRow.LastCellNum > lColCount Then lColCount = oRow.LastCellNum
            Next
            For lCol = 0 To lColCount - 1
                m_oDataInit.Columns.Add("Col" & lCol, GetType(Object))
            Next

            For lRow = lRowStart To oSheet.LastRowNum
                oRow = oSheet.GetRow(lRow)
                ' Rows missing from the sheet are skipped, so row i of m_oDataInit is not always
                ' sheet row lRowStart+i.
                If oRow Is Nothing Then Continue For
                ReDim oValues(lColCount - 1)
                For lCol = 0 To lColCount - 1
                    oCell = oRow.GetCell(lCol)
                    ' Missing, blank and error cells stay as an empty string.
                    oValues(lCol) = ""
                    If oCell Is Nothing Then Continue For
                    ' A formula cell is read by its cached result type, so the value is the last
                    ' calculated result.
                    Select Case If(oCell.CellType = NPOI.SS.UserModel.CellType.Formula, oCell.CachedFormulaResultType, oCell.CellType)
                        Case NPOI.SS.UserModel.CellType.Numeric
                            ' Numeric cells with a date format become DateTime; other numeric
                            ' cells become Double.
                            If NPOI.SS.UserModel.DateUtil.IsCellDateFormatted(oCell) Then
                                oValues(lCol) = oCell.DateCellValue
                            Else
                                oValues(lCol) = oCell.NumericCellValue
                            End If
                        Case NPOI.SS.UserModel.CellType.String
                            oValues(lCol) = oCell.StringCellValue
                        Case NPOI.SS.UserModel.CellType.Boolean
                            oValues(lCol) = oCell.BooleanCellValue
                    End Select
                Next
                m_oDataInit.Rows.Add(oValues)
            Next
            SubMakeDataTable = True
        Catch objError As Exception
            ' After a failure, m_oDataInit may hold a partial table, and the message is also
            ' written to the debug log.
            strErrorMsg = "读入Excel错误!" & objError.Message
            G_objService.Sys_WriteDebug("EDIImport-MakeDataTable", strErrorMsg)
            SubMakeDataTable = False
        End Try
    End Function
End Class
