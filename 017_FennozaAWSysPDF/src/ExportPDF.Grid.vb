' Draws the rows of a data grid that fall on one page, from the first to the last index whose
' ArrRowPage entry equals lPage. Example: ArrRowPage {1,1,2,2,2} with lPage 2 draws rows 2 to 4,
' and a page with no rows draws nothing. Widths are scaled by conMatrixToMM into a new array.
Partial Public Class ExportPDF
    ''' <summary>
    ''' 输出表格在第 lPage 页的行(ArrRowPage 为每行所在的页, 从1开始), 表头在每页重复。
    ''' 宽度为毫米, 不改动调用者的数组。
    ''' </summary>
    Public Sub AddGridNew(lPage As Integer, dLeft As Single, dTop As Single, ArrWidth() As Single, ArrAlign() As Integer, lRelatePage As Integer, ArrRowPage() As Integer, oDataTable As DataTable, bGridLine As Boolean,
                          Optional lDataFontSize As Integer = 0, Optional bHeader As Boolean = False, Optional lHeaderFontSize As Integer = 0)
        Dim lFrom As Integer = Array.IndexOf(ArrRowPage, lPage)
        If lFrom < 0 Then Exit Sub
        SubGridMakeGrid(dLeft, dTop, ArrWidth.Select(Function(d) d * conMatrixToMM).ToArray(), ArrAlign, oDataTable, lFrom, Array.LastIndexOf(ArrRowPage, lPage), bGridLine, lDataFontSize, bHeader, lHeaderFontSize)
    End Sub
End Class
