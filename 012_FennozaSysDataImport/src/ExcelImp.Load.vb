' Reads one sheet of an Excel stream through NPOI into two string tables. Sheet rows before lStart
' go to m_oDataHeader, and later rows that have any text go to m_oDataInit. Each cell becomes text
' through SubCellText. When reading fails, the message is left in strErrorMsg and False is
' returned.
Option Explicit On

Partial Public Class ExcelImp
    '读取Excel(xls/xlsx)到原始数据表m_oDataInit，标题行放到m_oDataHeader，两表最后一列为ErrorMsg
    Private Function SubMakeDataTableInit(ByVal oStream As IO.Stream, ByVal lSheet As Integer, ByVal lStart As Integer) As Boolean
        Try
            lSheetIdx = lSheet
            lRowStart = lStart
            ' WorkbookFactory.Create tells xls from xlsx by the stream content, so both formats go
            ' through the same path.
            Dim oBook As NPOI.SS.UserModel.IWorkbook = NPOI.SS.UserModel.WorkbookFactory.Create(oStream)
            Dim oSheet As NPOI.SS.UserModel.ISheet = oBook.GetSheetAt(lSheetIdx)
            Dim lRow, lCol, lColCount As Integer
            ' The first pass finds the widest row so that every row gets the same columns, and
            ' missing rows are skipped. LastCellNum is one past the last cell index, so cells A to
            ' C give 3 columns, named F1 to F3.
            For lRow = 0 To oSheet.LastRowNum
                If oSheet.GetRow(lRow) IsNot Nothing AndAlso oSheet.GetRow(lRow).LastCellNum > lColCount Then lColCount = oSheet.GetRow(lRow).LastCellNum
            Next
            m_oDataInit = New DataTable
            m_oDataHeader = New DataTable
            For lCol = 0 To lColCount - 1
                m_oDataInit.Columns.Add("F" & lCol + 1, GetType(String))
                m_oDataHeader.Columns.Add("F" & lCol + 1, GetType(String))
            Next
            m_oDataInit.Columns.Add("ErrorMsg", GetType(String))
            m_oDataHeader.Columns.Add("ErrorMsg", GetType(String))
            For lRow = 0 To oSheet.LastRowNum
                Dim oRow As NPOI.SS.UserModel.IRow = oSheet.GetRow(lRow)
                ' Rows are 0-based. With lStart 1, only sheet row 0 goes to the header table.
                Dim drNew As DataRow = IIf(lRow < lRowStart, m_oDataHeader, m_oDataInit).NewRow()
                Dim bEmpty As Boolean = True
                For lCol = 0 To lColCount - 1
                    ' A missing row or cell gives an empty string, so gaps still produce blank
                    ' cells.
                    Dim oCell As NPOI.SS.UserModel.ICell = If(oRow Is Nothing, Nothing, oRow.GetCell(lCol))
                    drNew(lCol) = SubCellText(oCell)
                    If drNew(lCol) <> "" Then bEmpty = False
                Next
                drNew("ErrorMsg") = ""
                ' Header rows are kept even when blank, but blank data rows are dropped, so data
                ' row positions can differ from sheet row positions.
                If lRow < lRowStart Then
                    m_oDataHeader.Rows.Add(drNew)
                ElseIf Not bEmpty Then
                    m_oDataInit.Rows.Add(drNew)
                End If
            Next
            Return True
        Catch ex As Exception
            strErrorMsg = "读取Excel文件错误：" & ex.Message
            Return False
        End Try
    End Function
    Private Function SubCellText(ByVal oCell As NPOI.SS.UserModel.ICell) As String
        If oCell Is Nothing Then Return ""
        Dim lType As NPOI.SS.UserModel.CellType = oCell.CellType
        ' A formula cell is read by the type of its cached result, so the last computed value is
        ' used and nothing is recalculated.
        If lType = NPOI.SS.UserModel.CellType.Formula Then lType = oCell.CachedFormulaResultType
        Select Case lType
            Case NPOI.SS.UserModel.CellType.Numeric
                If NPOI.SS.UserModel.DateUtil.IsCellDateFormatted(oCell) Then Return CDate(oCell.DateCellValue).ToString("yyyy-MM-dd HH:mm:ss")
                ' Non-date numbers use the invariant culture, so 1234.5 becomes "1234.5" whatever
                ' the server locale.
                Return oCell.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture)
            Case NPOI.SS.UserModel.CellType.String
                Return oCell.StringCellValue.Trim
            Case NPOI.SS.UserModel.CellType.Boolean
                ' Booleans become "1" or "0". Blank, error and any other cell types become empty
                ' strings.
                Return IIf(oCell.BooleanCellValue, "1", "0")
            Case Else
                Return ""
        End Select
    End Function
End Class
