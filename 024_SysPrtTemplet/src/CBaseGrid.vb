' Lays out one template table for output. MakeGridData copies the visible columns of m_oDataTable
' into oDataRet and sets estimated heights, MakeCaculateHeight remeasures those heights with an
' iTextSharp PdfPTable, and MakeCaculatePage splits the rows into pages. Calls must come in that
' order, because each step reads m_dHeaderHei and m_ArrRowHei, which only the earlier steps fill.
' A table placed relative to another reads that table's m_iGridPages, m_lRelatePage and m_dBottom,
' so the referenced table must already be paged. MakeGetParaWid and MakeGetParaAlign return values
' for the same visible columns, in the same order as oDataRet.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

''' <summary>
''' 模板中的一个表格: 列定义(m_ArrCols)、数据(m_oDataTable, 列 COL0..COLn)和分页结果。
''' 位置和高度以0.1毫米为单位; oArrRowPage 为每一数据行所在的页(从1开始)。
''' </summary>
Public Class CBaseGrid
    Public m_bVisible As Boolean
    Public m_bPrintHeader As Boolean
    Public m_bSameCaption As Boolean
    Public m_bPrintGridLine As Boolean
    Public m_bEveryPage As Boolean
    Public m_bOutside As Boolean
    Friend m_HeaderFont As LogFont
    Friend m_DataFont As LogFont
    Public m_strColsOrderBy As String = ""
    Public m_strColsGroupBy As String = ""
    Public m_strColsSubTotal As String = ""
    Public m_iHeaderLeft As Integer
    Public m_iHeaderTop As Integer
    Public m_iColCount As Integer
    Public m_iRowCount As Integer
    Public m_iRowHeight As Integer
    Public m_iGroupShowType As Integer
    Public m_lDataLineType As Integer
    Public m_lGridLineWidth As Integer
    Public m_iPageType As Integer
    '相对表格定位
    Public m_bRelateTable As Boolean
    Public m_lRelateIdx As Integer
    Public m_lRelateTop As Integer
    Public m_lRelateOrderIdx As Integer = -1
    Public m_ArrCols As New ArrayList
    Public m_oDataTable As New DataTable

    '计算结果: 输出数据(可见列)、每行所在页、起始页(从0开始)、页数和最后一页的表格底部
    Public oDataRet As New DataTable
    ''' <summary>
    ''' Starts empty; MakeCaculatePage resizes it to hold one entry per row of m_ArrRowHei.
    ''' </summary>
    Public oArrRowPage(-1) As Integer
    Public m_lRelatePage As Integer
    ''' <summary>
    ''' Before paging, these defaults let a dependent table compute start page 1 + 0 - 1 = 0 and a
    ''' top of just m_lRelateTop.
    ''' </summary>
    Public m_iGridPages As Integer = 1
    Public m_dBottom As Single
    ''' <summary>
    ''' Header height in 0.1 mm; it is 0 when no header is printed, so paging then adds nothing for
    ''' it.
    ''' </summary>
    Private m_dHeaderHei As Single
    Private m_ArrRowHei(-1) As Single

    ''' <summary>
    ''' 生成输出数据: 可见列按模板顺序, 标题为 PrintCaption; 行高取 RowHeight, 没有时按数据字体估算。
    ''' </summary>
    Public Sub MakeGridData()
        Dim k As Integer
        Dim oCol As CBaseGridCol
        Dim lstCols As New List(Of Integer)

        ' A new table on each call, so calling again does not pile up columns.
        oDataRet = New DataTable
        For k = 0 To m_ArrCols.Count - 1
            oCol = CType(m_ArrCols(k), CBaseGridCol)
            If oCol.m_bVisible = True Then
                ' COLk keeps the source index k, so names can skip numbers: if only columns 0 and
                ' 2 are visible, they become COL0 and COL2.
                lstCols.Add(k)
                oDataRet.Columns.Add("COL" + CStr(k)).Caption = oCol.m_strPrintCaption
            End If
        Next
        For Each oRow As DataRow In m_oDataTable.Rows
            ' Values are picked by position, so m_oDataTable must have a column at every visible
            ' index of m_ArrCols.
            oDataRet.Rows.Add(lstCols.Select(Function(c) oRow(c)).ToArray())
        Next

        ' 0.1毫米: 字高(0.1磅)约 0.35 毫米每磅, 另加 2 毫米的行距
        Dim dHei As Single = IIf(m_iRowHeight > 0, m_iRowHeight, m_DataFont.lfHeight * 0.5 + 20)
        m_dHeaderHei = IIf(m_bPrintHeader, IIf(m_iRowHeight > 0, m_iRowHeight, m_HeaderFont.lfHeight * 0.5 + 20), 0)
        ' With no rows, this gives an empty array, and paging then places nothing.
        ReDim m_ArrRowHei(oDataRet.Rows.Count - 1)
        For k = 0 To m_ArrRowHei.Length - 1
            m_ArrRowHei(k) = dHei
        Next
    End Sub

    ''' <summary>
    ''' 生成输出数据, 并按PDF输出时的字体和列宽量出表头和各行的高度。
    ''' </summary>
    Public Sub MakeCaculateHeight(ByVal oPaper As CBasePaper)
        Dim i As Integer
        MakeGridData()
        ' With no visible columns, no PdfPTable is built and the estimates from MakeGridData are
        ' kept.
        If oDataRet.Columns.Count = 0 Then Exit Sub

        Dim oBaseFont As BaseFont = BaseFont.CreateFont("STSong-Light", "UniGB-UCS2-H", BaseFont.NOT_EMBEDDED)
        Dim oTable As New PdfPTable(oDataRet.Columns.Count)
        ' Template widths go from 0.1 mm to millimetres, so each cell wraps text at the same width
        ' as the output.
        oTable.SetTotalWidth(MakeGetParaWid(oDataRet.Columns.Count).Select(Function(d) SubCvtMM2Metrix(d)).ToArray())
        If m_bPrintHeader Then
            For Each oCol As DataColumn In oDataRet.Columns
                ' lfHeight is in 0.1 point, so 105 gives a 10.5-point font.
                oTable.AddCell(New Phrase(oCol.Caption, New Font(oBaseFont, m_HeaderFont.lfHeight / 10)))
            Next
            ' The header cells fill exactly row 0, and its height is converted back to 0.1 mm.
            m_dHeaderHei = SubCvtMetrix2MM(oTable.GetRowHeight(0)) * 10
        End If
        For Each oRow As DataRow In oDataRet.Rows
            For Each oCol As DataColumn In oDataRet.Columns
                ' Each data row adds exactly one cell per column, so table row i (plus 1 when a
                ' header is printed) is data row i.
                oTable.AddCell(New Phrase(oRow(oCol).ToString, New Font(oBaseFont, m_DataFont.lfHeight / 10)))
            Next
        Next
        For i = 0 To oDataRet.Rows.Count - 1
            ' The template height acts as a minimum: with m_iRowHeight 60, a measured 45 gives 60
            ' and a measured 90 gives 90; when it is 0, the measured height is used alone.
            m_ArrRowHei(i) = Math.Max(m_iRowHeight, SubCvtMetrix2MM(oTable.GetRowHeight(i + IIf(m_bPrintHeader, 1, 0))) * 10)
        Next
    End Sub

    ''' <summary>
    ''' 分页: 从表格顶部(或相对表格的底部加 RelateTop)往下排行, 超过纸张长度减下边距时换页,
    ''' 新页从上边距开始; 表头在每页重复。结果写入 oArrRowPage, m_lRelatePage, m_iGridPages, m_dBottom。
    ''' </summary>
    Public Sub MakeCaculatePage(ByVal oPaper As CBasePaper, ByVal oHeaders As ArrayList)
        Dim i As Integer
        Dim oParent As CBaseGrid
        ' Abs lets a bottom margin stored as negative still shorten the page; a length of 2970
        ' with margin 100 gives 2870.
        Dim dLimit As Single = oPaper.m_iPaperLength - Math.Abs(oPaper.m_rcMargin.Bottom)
        Dim lPage As Integer = 1
        Dim dY As Single
        Dim bRowOnPage As Boolean = False

        m_lRelatePage = 0
        ' An index outside oHeaders leaves the table at its own m_iHeaderTop, starting on page 1.
        If m_bRelateTable = True And m_lRelateIdx >= 0 And m_lRelateIdx < oHeaders.Count Then
            oParent = CType(oHeaders(m_lRelateIdx), CBaseGrid)
            ' Start on the parent's last page, counted from 0: parent start 0 with 3 pages gives
            ' 2, and the first row gets page 2 + 1 = 3.
            m_lRelatePage = oParent.m_iGridPages + oParent.m_lRelatePage - 1
            m_iHeaderTop = oParent.m_dBottom + m_lRelateTop
            ' Only the header is tested here; if it does not fit below the parent, the whole table
            ' moves to the top margin of the next page.
            If m_iHeaderTop + m_dHeaderHei > dLimit Then
                m_lRelatePage = m_lRelatePage + 1
                m_iHeaderTop = oPaper.m_rcMargin.Top
            End If
        End If

        dY = m_iHeaderTop + m_dHeaderHei
        ReDim oArrRowPage(m_ArrRowHei.Length - 1)
        For i = 0 To m_ArrRowHei.Length - 1
            ' The first row is always placed on the starting page. After that, a row that would
            ' end past dLimit breaks the page: with limit 2870 and dY 2800, a 70 row fits exactly
            ' and a 71 row moves on.
            If dY + m_ArrRowHei(i) > dLimit And bRowOnPage = True Then
                lPage = lPage + 1
                ' Each new page starts at the top margin plus the header height, because the
                ' header repeats on every page.
                dY = oPaper.m_rcMargin.Top + m_dHeaderHei
            End If
            oArrRowPage(i) = m_lRelatePage + lPage
            dY = dY + m_ArrRowHei(i)
            bRowOnPage = True
        Next
        ' Dependent tables read these two values: the page count and the bottom of the last row on
        ' the last page.
        m_iGridPages = lPage
        m_dBottom = dY
    End Sub

    ''' <summary>
    ''' 可见列的宽度(毫米)。
    ''' </summary>
    Public Function MakeGetParaWid(ByVal lCount As Integer) As Single()
        ' Passing oDataRet.Columns.Count keeps the result in step with oDataRet; a width of 250
        ' becomes 25 mm.
        Return m_ArrCols.Cast(Of CBaseGridCol).Where(Function(c) c.m_bVisible).Take(lCount).Select(Function(c) CSng(c.m_lWidth / 10)).ToArray()
    End Function

    ''' <summary>
    ''' 可见列的对齐, 按ExportPDF的代码: 0 左, 1 右, 2 居中。
    ''' </summary>
    Public Function MakeGetParaAlign(ByVal lCount As Integer) As Integer()
        ' Only the low two bits count: 0 gives 0, 1 gives 2, 2 gives 1, and 3 gives 0; a format of
        ' 5 acts as 1, which is centred.
        Return m_ArrCols.Cast(Of CBaseGridCol).Where(Function(c) c.m_bVisible).Take(lCount).Select(Function(c) {0, 2, 1, 0}(c.m_lDTFormat And 3)).ToArray()
    End Function
End Class
