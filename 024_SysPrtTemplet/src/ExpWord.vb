' Builds a Word document in memory with NPOI. MakeDoc creates the document and keeps the output
' stream; SetPaperSize sets the section page size; the Add methods place content; MakeNewPage
' inserts a page break; and MakeEnd writes everything out. Each field, box, line and grid goes
' through SubFloatTable, so each becomes its own table anchored to the page at an absolute twip
' position, followed by a tiny spacer paragraph. MakeDoc must come before any other call, since
' all of them use oDoc, and MakeEnd must come last.
Imports System.Drawing
Imports System.IO
Imports NPOI.OpenXmlFormats.Wordprocessing
Imports NPOI.XWPF.UserModel

Namespace Global.AWSysExpWord
    ''' <summary>
    ''' 输出Word(docx, NPOI): 字段、线、框和表格都是按页面绝对定位的浮动表格(tblpPr)。
    ''' 位置和尺寸以毫米为单位, 字体大小以磅为单位。MakeDoc 开始, MakeEnd 写入流。
    ''' </summary>
    Public Class ExpWord
        ''' <summary>
        ''' 1440 twips per inch divided by 25.4 mm per inch is about 56.69; 10 mm becomes 567 after
        ''' SubTwips rounds.
        ''' </summary>
        Private Const conTwipsPerMM As Double = 1440 / 25.4
        Private oDoc As XWPFDocument
        ''' <summary>
        ''' Nothing reaches this stream until MakeEnd; all earlier calls only change oDoc in memory.
        ''' </summary>
        Private oStream As Stream

        ''' <summary>
        ''' 新建文档; strFileName 不打开也不写入, 结果只写到 oMemory。
        ''' </summary>
        Public Sub MakeDoc(ByVal oMemory As Stream, ByVal strFileName As String)
            oStream = oMemory
            oDoc = New XWPFDocument()
        End Sub

        Public Sub SetPaperSize(ByVal dWidth As Double, ByVal dLength As Double, ByVal bPortrait As Boolean)
            Dim oSect As CT_SectPr = oDoc.Document.body.AddNewSectPr()
            ' Width and length arrive in millimetres; A4 portrait, 210 by 297, becomes 11906 by
            ' 16838 twips. Setting orient does not swap w and h, so for landscape the caller
            ' passes the wider side as dWidth.
            oSect.pgSz = New CT_PageSz With {.w = SubTwips(dWidth), .wSpecified = True, .h = SubTwips(dLength), .hSpecified = True,
                .orient = IIf(bPortrait, ST_PageOrientation.portrait, ST_PageOrientation.landscape), .orientSpecified = True}
        End Sub

        Public Sub MakeNewPage()
            ' Tables created after this break fall on the following page, because their
            ' page-anchored position applies to the page their place in the text lands on.
            oDoc.CreateParagraph().CreateRun().AddBreak(BreakType.PAGE)
        End Sub

        ''' <summary>
        ''' 文本框: lDTFormat 的对齐(1 居中, 2 右), lColor 为 COLORREF(低字节为红), lWeight 不为400时加粗。
        ''' </summary>
        Public Sub AddField(ByVal dLeft As Double, ByVal dTop As Double, ByVal dWidth As Double, ByVal dHeight As Double, ByVal strValue As String,
                            ByVal lDTFormat As Integer, ByVal lFontSize As Double, ByVal strFont As String, ByVal lColor As Integer, ByVal lWeight As Integer)
            ' A single borderless cell with a fixed row height of dHeight holds the text.
            Dim oPara As XWPFParagraph = SubFloatTable(dLeft, dTop, {dWidth}, 1, dHeight, False).GetRow(0).GetCell(0).Paragraphs(0)
            ' Only the low two bits count, so a value of 6 gives 2, which is right, and 3 falls
            ' back to left.
            oPara.Alignment = {ParagraphAlignment.LEFT, ParagraphAlignment.CENTER, ParagraphAlignment.RIGHT, ParagraphAlignment.LEFT}(lDTFormat And 3)
            Dim oRun As XWPFRun = oPara.CreateRun()
            oRun.SetText(strValue)
            ' A size of 0 or less, or an empty font name, keeps Word's default.
            If lFontSize > 0 Then oRun.FontSize = lFontSize
            If Not String.IsNullOrEmpty(strFont) Then oRun.FontFamily = strFont
            Dim oColor As Color = Color.FromArgb(lColor)
            ' Color.FromArgb puts the low byte into B, so B here is the COLORREF's red: lColor
            ' &HFF gives "FF0000", which is red.
            oRun.SetColor(String.Format("{0:X2}{1:X2}{2:X2}", oColor.B, oColor.G, oColor.R))
            ' 400 is normal weight; any other value, including 0 or 700, gives bold.
            oRun.IsBold = lWeight <> 400
        End Sub

        ''' <summary>
        ''' 矩形框: 四边有线的单格浮动表格。lWid 为线宽(磅)。
        ''' </summary>
        Public Sub AddRect(ByVal lWid As Double, ByVal dLeft As Double, ByVal dTop As Double, ByVal dWidth As Double, ByVal dHeight As Double)
            Dim oCell As XWPFTableCell = SubFloatTable(dLeft, dTop, {dWidth}, 1, dHeight, False).GetRow(0).GetCell(0)
            ' Table borders are off for this cell, so only these four cell edges draw; 1 point
            ' becomes a size of 8.
            oCell.SetBorderTop(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
            oCell.SetBorderBottom(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
            oCell.SetBorderLeft(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
            oCell.SetBorderRight(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
        End Sub

        ''' <summary>
        ''' 直线: 横线为单格浮动表格的上边线, 竖线为左边线(斜线按较长的方向)。
        ''' </summary>
        Public Sub AddLine(ByVal lWid As Double, ByVal dFromX As Double, ByVal dFromY As Double, ByVal dToX As Double, ByVal dToY As Double)
            ' The cell spans the line's bounding box, and a zero extent is raised to 0.1 mm so the
            ' cell still exists: a line from (10,50) to (100,50) gives a 90 by 0.1 cell.
            Dim oCell As XWPFTableCell = SubFloatTable(Math.Min(dFromX, dToX), Math.Min(dFromY, dToY), {Math.Max(Math.Abs(dToX - dFromX), 0.1)}, 1, Math.Max(Math.Abs(dToY - dFromY), 0.1), False).GetRow(0).GetCell(0)
            ' When both extents are equal, the line is drawn as the top edge.
            If Math.Abs(dToX - dFromX) >= Math.Abs(dToY - dFromY) Then
                oCell.SetBorderTop(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
            Else
                oCell.SetBorderLeft(XWPFTable.XWPFBorderType.SINGLE, SubBorderSize(lWid), 0, "000000")
            End If
        End Sub

        ''' <summary>
        ''' 单格表格, 内容为 strText。
        ''' </summary>
        Public Sub AddGrid(ByVal strText As String, ByVal dLeft As Double, ByVal dTop As Double, ByVal dWidth As Double, ByVal dHeight As Double)
            Dim oTable As New DataTable
            oTable.Columns.Add("COL0")
            oTable.Rows.Add(strText)
            ' Page 1 is requested and ArrRowPage {1} puts the only row there, so it always draws,
            ' with grid lines, left alignment, no header and default font sizes.
            AddGrid(1, dLeft, dTop, {dWidth}, {0}, 0, {1}, oTable, True, 0, False, 0)
        End Sub

        ''' <summary>
        ''' 表格在第 lPage 页的行(ArrRowPage 为每行所在的页), 表头在每页重复; ArrAlign: 0 左, 1 右, 2 居中。
        ''' </summary>
        Public Sub AddGrid(ByVal lPage As Integer, ByVal dLeft As Double, ByVal dTop As Double, ByVal ArrWidth() As Double, ByVal ArrAlign() As Integer, ByVal lRelatePage As Integer,
                           ByVal ArrRowPage() As Integer, ByVal oDataTable As DataTable, ByVal bGridLine As Boolean, ByVal lDataFontSize As Double, ByVal bHeader As Boolean, ByVal lHeaderFontSize As Double)
            Dim i, j As Integer
            Dim lstRows As New List(Of String())
            If bHeader Then lstRows.Add(oDataTable.Columns.Cast(Of DataColumn).Select(Function(c) c.Caption).ToArray())
            For i = 0 To oDataTable.Rows.Count - 1
                ' Only rows assigned to lPage are kept: ArrRowPage {1,1,2} with lPage 2 keeps just
                ' the third row; rows beyond ArrRowPage are skipped.
                If i < ArrRowPage.Length AndAlso ArrRowPage(i) = lPage Then lstRows.Add(oDataTable.Rows(i).ItemArray.Select(Function(v) v.ToString).ToArray())
            Next
            ' A page with only a header row, or a table with no columns, adds nothing to the
            ' document.
            If lstRows.Count = IIf(bHeader, 1, 0) Or oDataTable.Columns.Count = 0 Then Exit Sub

            ' Widths are cut to the column count; if ArrWidth is shorter, the table has fewer
            ' columns, and the inner loop skips the extra data. A height of 0 leaves rows at their
            ' automatic height.
            Dim oTable As XWPFTable = SubFloatTable(dLeft, dTop, ArrWidth.Take(oDataTable.Columns.Count).ToArray(), lstRows.Count, 0, bGridLine)
            For i = 0 To lstRows.Count - 1
                For j = 0 To Math.Min(oDataTable.Columns.Count, ArrWidth.Length) - 1
                    Dim oPara As XWPFParagraph = oTable.GetRow(i).GetCell(j).Paragraphs(0)
                    Dim oRun As XWPFRun = oPara.CreateRun()
                    oRun.SetText(lstRows(i)(j))
                    Dim dSize As Double = IIf(bHeader And i = 0, lHeaderFontSize, lDataFontSize)
                    If dSize > 0 Then oRun.FontSize = dSize
                    ' The header row is always centred; data cells use 0 for left, 1 for right, 2
                    ' for centre, the codes from MakeGetParaAlign, and any other value means left.
                    oPara.Alignment = IIf(bHeader And i = 0, ParagraphAlignment.CENTER, {ParagraphAlignment.LEFT, ParagraphAlignment.RIGHT, ParagraphAlignment.CENTER}(IIf(j < ArrAlign.Length AndAlso ArrAlign(j) >= 0 AndAlso ArrAlign(j) <= 2, ArrAlign(j), 0)))
                Next
            Next
        End Sub

        Public Sub MakeEnd()
            oDoc.Write(oStream)
        End Sub

        ''' <summary>
        ''' 按页面绝对定位的浮动表格(tblpPr), 列宽(毫米); dHeight 大于0时为各行的固定高度。
        ''' </summary>
        Private Function SubFloatTable(ByVal dLeft As Double, ByVal dTop As Double, ByVal ArrWidth() As Double, ByVal lRows As Integer, ByVal dHeight As Double, ByVal bBorder As Boolean) As XWPFTable
            Dim i As Integer
            ' The table is appended at the end of the body, so the order of the Add calls is the
            ' order in the text.
            Dim oTable As XWPFTable = oDoc.CreateTable(lRows, ArrWidth.Length)
            Dim oPPr As CT_TblPPr = oTable.GetCTTbl().tblPr.AddNewTblPPr()
            oPPr.horzAnchor = ST_HAnchor.page : oPPr.horzAnchorSpecified = True
            oPPr.vertAnchor = ST_VAnchor.page : oPPr.vertAnchorSpecified = True
            ' Both anchors are the page edges, so tblpX and tblpY are offsets from the page's
            ' top-left corner: 20 mm becomes 1134 twips.
            oPPr.tblpX = SubTwips(dLeft).ToString : oPPr.tblpY = SubTwips(dTop).ToString
            ' Size 4, in eighths of a point, is a half-point grid line; with NONE, only borders
            ' set later on a cell show.
            Dim eBorder As XWPFTable.XWPFBorderType = IIf(bBorder, XWPFTable.XWPFBorderType.SINGLE, XWPFTable.XWPFBorderType.NONE)
            oTable.SetTopBorder(eBorder, 4, 0, "000000") : oTable.SetBottomBorder(eBorder, 4, 0, "000000")
            oTable.SetLeftBorder(eBorder, 4, 0, "000000") : oTable.SetRightBorder(eBorder, 4, 0, "000000")
            oTable.SetInsideHBorder(eBorder, 4, 0, "000000") : oTable.SetInsideVBorder(eBorder, 4, 0, "000000")
            For i = 0 To ArrWidth.Length - 1
                oTable.SetColumnWidth(i, SubTwips(ArrWidth(i)))
            Next
            If dHeight > 0 Then
                For i = 0 To lRows - 1
                    ' dHeight is applied to every row, so a multi-row call gives each row the same
                    ' height.
                    oTable.GetRow(i).Height = SubTwips(dHeight)
                Next
            End If
            ' Word joins tables that follow each other: a 1-point paragraph keeps each one apart.
            oDoc.CreateParagraph().GetCTP().AddNewPPr().spacing = New CT_Spacing With {.before = 0, .after = 0, .line = "20", .lineRule = ST_LineSpacingRule.exact, .lineRuleSpecified = True}
            Return oTable
        End Function

        ' 线宽以1/8磅为单位
        Private Function SubBorderSize(ByVal lWid As Double) As Integer
            ' 0.5 point gives 4, and anything below 0.25 point is raised to 2.
            Return CInt(Math.Max(2, lWid * 8))
        End Function

        Private Function SubTwips(ByVal dMM As Double) As ULong
            ' Negative millimetres are clamped to 0, since an unsigned value cannot hold them: -5
            ' gives 0.
            Return CULng(Math.Max(0, dMM) * conTwipsPerMM)
        End Function
    End Class
End Namespace
