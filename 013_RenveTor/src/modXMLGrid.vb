' Moves tabular data between an ADODB recordset, a DataTable and XML, and appends numeric summary
' rows. MakeToXML renders a table as a Recordset element holding RowN elements with Cc children;
' the other routines fill or rewrite a DataTable in place. Column lists such as "3,5" are split
' through G_objService, which also does the trimming and numeric parsing. G_objService starts as
' Nothing, so it must be assigned before any routine here runs.
Option Strict Off
Option Explicit On

Module modXMLGrid

    '============================
    '把内存整个表格转换为XML数据
    '============================
    Public Function MakeToXML(ByRef oXML As System.Xml.XmlDocument, _
                              ByRef oData As DataTable, Optional ByVal bWithHead As Boolean = False, _
                              Optional ByVal lColFrom As Integer = -1, Optional ByVal lColTo As Integer = -1) As Boolean
        Dim r As Integer
        Dim c As Integer
        Dim rt As Boolean
        Dim lINCVar As Integer
        Dim rNode As System.Xml.XmlNode
        Dim cNode As System.Xml.XmlNode
        Dim aNode As System.Xml.XmlElement
        Dim xAttrb As System.Xml.XmlAttribute
        Dim strValue As String

        rt = False
        ' An empty table returns False and leaves oXML untouched, with no Recordset element.
        If oData.Rows.Count > 0 Then
            lINCVar = 0
            If lColFrom < 0 Then lColFrom = 0
            ' A negative or too-large end column means the last column: with 5 columns, lColTo = 9
            ' becomes 4. lColFrom is only clamped at the low end.
            If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1
            aNode = oXML.CreateElement("Recordset")
            If bWithHead Then
                ' The header takes Row0, so data row r is named Row(r+1) and the RowsCount
                ' attribute includes it.
                lINCVar = 1
                '生成所有的列Head
                rNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "Row" & Trim(0), "")
                For c = lColFrom To lColTo
                    ' Element names use the absolute column index, not the position in the range:
                    ' lColFrom = 2 yields C2, C3 and so on.
                    cNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "C" & Trim(c), "")
                    cNode.InnerText = oData.Columns(c).Caption
                    rNode.AppendChild(cNode)
                Next
                aNode.AppendChild(rNode)
            End If

            '开始生成所有的数据行
            For r = 0 To oData.Rows.Count - 1
                rNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "Row" & Trim(r + lINCVar), "")
                '开始生成列
                For c = lColFrom To lColTo
                    cNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, "C" & Trim(c), "")
                    cNode.InnerText = G_objService.SB_MyTrim(oData.Rows(r).Item(c))
                    rNode.AppendChild(cNode)
                Next
                aNode.AppendChild(rNode)
            Next
            xAttrb = oXML.CreateAttribute("RowsCount")
            ' With a header and 3 data rows this is "4"; without a header it is "3".
            xAttrb.Value = Trim(oData.Rows.Count + lINCVar)
            aNode.Attributes.SetNamedItem(xAttrb)
            ' The Recordset element becomes the document root, and an XmlDocument accepts only one
            ' root element, so oXML must not already have one.
            oXML.AppendChild(aNode)
            rt = True
        End If

        MakeToXML = rt
    End Function

    '传入 rs 最后想要使用的数据表 oData 的传入列ID号
    Public Function MakeRsToTable(ByRef oData As DataTable, ByRef rs As ADODB.Recordset, ByVal strTotalCols As String, _
                                Optional ByVal lBaseCol As Integer = 0) As Integer
        '把数据复制到DataTable中
        Dim lIndex As Integer
        Dim i As Integer
        Dim lRows As Integer
        Dim myRow As DataRow
        Dim lCol As Integer
        Dim dblSum As Double

        lRows = 0
        ' Reads from the recordset's current position to EOF and leaves it at EOF, so a second
        ' call copies nothing.
        Do While Not rs.EOF()
            lRows = lRows + 1
            myRow = oData.NewRow()
            For lIndex = 0 To rs.Fields.Count - 1
                ' Field i lands in column i + lBaseCol, so oData needs at least Fields.Count +
                ' lBaseCol columns.
                myRow(lIndex + lBaseCol) = G_objService.SB_MyTrim(rs.Fields(lIndex).Value)
            Next lIndex
            oData.Rows.Add(myRow)
            rs.MoveNext()
        Loop
        '合计数据
        If Len(strTotalCols) > 0 Then
            dblSum = 0
            myRow = oData.NewRow
            ' The label goes in column 1, while MakeDataTableTotal uses column 0.
            myRow(1) = "SubTotal"
            For lIndex = 1 To G_objService.SB_SeperateGetCount(strTotalCols, ",")
                dblSum = 0
                ' Items are numbered from 1: for "3,5" the count is 2, item 1 is column 3 and item
                ' 2 is column 5.
                lCol = Convert.ToInt32(G_objService.SB_SeperateGetItem(strTotalCols, lIndex, ","))
                For i = 0 To lRows - 1
                    ' Only the last lRows rows, the ones just copied, are summed. If the table
                    ' already had 2 rows and 3 were added, rows 4, 3 and 2 are read.
                    dblSum = dblSum + G_objService.SB_MyVal(oData.Rows(oData.Rows.Count - 1 - i).Item(lCol))
                Next
                ' Only the listed columns get a value in the summary row; the rest stay DBNull.
                myRow(lCol) = dblSum
            Next
            oData.Rows.Add(myRow)
        End If
        ' The count excludes the SubTotal row.
        MakeRsToTable = lRows
    End Function

    Public Sub MakeDataTableTotal(ByRef oData As DataTable, ByVal strTotalCols As String)
        If Len(strTotalCols) > 0 Then
            Dim i As Integer
            Dim lIndex As Integer
            Dim lRows As Integer
            Dim myRow As DataRow
            Dim lCol As Integer
            Dim dblSum As Double

            dblSum = 0
            myRow = oData.NewRow
            ' The sum covers every row present, including any SubTotal rows that MakeRsToTable
            ' added earlier.
            myRow(0) = "Total"
            For lIndex = 1 To G_objService.SB_SeperateGetCount(strTotalCols, ",")
                dblSum = 0
                lCol = Convert.ToInt32(G_objService.SB_SeperateGetItem(strTotalCols, lIndex, ","))
                For i = 0 To oData.Rows.Count - 1
                    dblSum = dblSum + G_objService.SB_MyVal(oData.Rows(oData.Rows.Count - 1 - i).Item(lCol))
                Next
                myRow(lCol) = dblSum
            Next
            oData.Rows.Add(myRow)
        End If

    End Sub

    '将数据转化为整数
    Public Sub MakeDataTableInt(ByRef oData As DataTable, ByVal strTotalCols As String)
        If Len(strTotalCols) > 0 Then
            '变成数字类型
            For lIndex As Integer = 1 To G_objService.SB_SeperateGetCount(strTotalCols, ",")
                Dim icol As Integer = Convert.ToInt32(G_objService.SB_SeperateGetItem(strTotalCols, lIndex, ","))
                For i As Integer = 0 To oData.Rows.Count - 1
                    ' Math.Round on a Double rounds halves to even, so 2.5 becomes 2 and 3.5
                    ' becomes 4.
                    oData.Rows(i).Item(icol) = Math.Round(G_objService.SB_MyVal(oData.Rows(i).Item(icol)))
                Next
            Next
        End If
    End Sub

    '帮助用户将DataTable中内容经过变换
    Public Sub CvttDataTableConst(ByVal oData As DataTable, ByVal lCol As Integer, ByVal lConstType As Integer)
        Dim i As Integer
        For i = 0 To oData.Rows.Count - 1
            ' The cell is parsed to a number and CInt rounds it, halves to even. The integer and
            ' lConstType go to CO_ConvertToString, whose text replaces the cell. oData is passed
            ' ByVal, but the rows are the caller's own.
            oData.Rows(i).Item(lCol) = G_objService.CO_ConvertToString(lConstType, CInt(G_objService.SB_MyVal(oData.Rows(i).Item(lCol))))
        Next i
    End Sub

End Module
