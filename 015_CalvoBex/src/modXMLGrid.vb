''' <summary>
''' Copies ADODB recordset rows into a DataTable and writes a DataTable out as an XML "Recordset"
''' element of numbered Row and C elements. Column 1 holds row tags, and strTotalCols is a
''' comma-separated list of column indexes to sum. Each MakeRsToTable call can add a "SubTotal" row
''' covering only its own rows. MakeToXML can then add one "Total" row that skips SubTotal and Total
''' rows, so repeated fills get per-batch subtotals plus a grand total.
''' </summary>
Module modXMLGrid

    Public Function MakeToXML(ByRef oXML As Xml.XmlDocument, ByRef oData As DataTable, strTotalCols As String, Optional bWithHead As Boolean = False, Optional lColFrom As Integer = -1, Optional lColTo As Integer = -1, Optional lTotalDiv As Integer = 1) As Boolean
        MakeToXML = False
        ' An empty table returns False and leaves oXML untouched.
        If oData.Rows.Count <= 0 Then Exit Function

        Dim i, j As Integer
        Dim lBase As Integer = 0
        If lColFrom < 0 Then lColFrom = 0
        ' An out-of-range upper bound is clamped to the last column; with 5 columns and lColTo 9,
        ' lColTo becomes 4.
        If lColTo < 0 Or lColTo >= oData.Columns.Count Then lColTo = oData.Columns.Count - 1
        If Len(strTotalCols) > 0 Then
            Dim fTotal As Double = 0
            Dim oNewRow As DataRow = oData.NewRow
            oNewRow.Item(1) = "Total"
            For i = 1 To FC_SeperateGetCount(strTotalCols, ",")
                fTotal = 0
                j = Convert.ToInt32(FC_SeperateGetItem(strTotalCols, i, ","))
                ' Column indexes outside the table are skipped silently, leaving that cell of the
                ' Total row empty.
                If j >= 0 And j < oData.Columns.Count Then
                    For k As Integer = 0 To oData.Rows.Count - 1
                        ' Commas are stripped because cells may already hold thousands-formatted
                        ' text. Earlier subtotal and totals rows are skipped.
                        Dim strRowTag As String = DBCvt_MyTrim(oData.Rows(k).Item(1))
                        If strRowTag <> "SubTotal" AndAlso strRowTag <> "Total" Then
                            fTotal = fTotal + DBCvt_MyVal(DBCvt_MyTrim(oData.Rows(k).Item(j)).Replace(",", ""))
                        End If
                    Next
                    ' The sum is scaled before formatting; a sum of 2500000 with lTotalDiv 1000
                    ' gives "2,500.00".
                    oNewRow.Item(j) = Format(fTotal / lTotalDiv, "###,###,###,###,###,##0.00")
                End If
            Next
            ' The Total row is added to the caller's table itself, so it persists there and is
            ' serialized as the last row.
            oData.Rows.Add(oNewRow)
        End If
        Dim oAtt As Xml.XmlAttribute
        Dim oNodeRow, oNode As Xml.XmlNode
        Dim oRecordset As Xml.XmlElement
        oRecordset = oXML.CreateElement("Recordset")
        If bWithHead = True Then
            lBase = 1
            ' The header row takes Row0 from column captions, and lBase shifts data rows so
            ' numbering stays continuous.
            oNodeRow = oXML.CreateNode(Xml.XmlNodeType.Element, "Row" & Trim(0), "")
            For i = lColFrom To lColTo
                ' Element names use the absolute column index, so with lColFrom 2 the first
                ' element is C2, not C0.
                oNode = oXML.CreateNode(Xml.XmlNodeType.Element, "C" & Trim(i), "")
                oNode.InnerText = oData.Columns.Item(i).Caption
                oNodeRow.AppendChild(oNode)
            Next
            oRecordset.AppendChild(oNodeRow)
        End If
        For j = 0 To oData.Rows.Count - 1
            oNodeRow = oXML.CreateNode(Xml.XmlNodeType.Element, "Row" & Trim(j + lBase), "")
            For i = lColFrom To lColTo
                oNode = oXML.CreateNode(Xml.XmlNodeType.Element, "C" & Trim(i), "")
                oNode.InnerText = DBCvt_MyTrim(oData.Rows(j).Item(i))
                oNodeRow.AppendChild(oNode)
            Next
            oRecordset.AppendChild(oNodeRow)
        Next

        oAtt = oXML.CreateAttribute("RowsCount")
        ' The count includes the header row and any Total row just added.
        oAtt.Value = Trim(oData.Rows.Count + lBase)
        oRecordset.Attributes.SetNamedItem(oAtt)
        ' XmlDocument accepts only one root element, so the document must not already have one.
        oXML.AppendChild(oRecordset)

        MakeToXML = True
    End Function

    Public Function MakeRsToTable(ByRef oData As DataTable, ByRef rs As ADODB.Recordset, strTotalCols As String, lBaseCol As Integer, Optional bChkCol As Boolean = False) As Integer
        Dim i, j As Integer
        Dim lTotalRow As Integer = 0
        ' Field i of the recordset goes to table column i + lBaseCol, and the function returns the
        ' number of rows read.
        Do While Not rs.EOF
            lTotalRow = lTotalRow + 1
            Dim oNewRow As DataRow = oData.NewRow
            For i = 0 To rs.Fields.Count - 1
                If bChkCol = False Then
                    oNewRow.Item(i + lBaseCol) = DBCvt_MyTrim(rs.Fields(i).Value)
                Else
                    Select Case rs.Fields(i).Type
                        ' When bChkCol is set, date-typed fields are formatted by DBCvt_ShowDate
                        ' and nulls stay DBNull.
                        Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp
                            If IsDBNull(rs.Fields(i).Value) Then
                                oNewRow.Item(i + lBaseCol) = DBNull.Value
                            Else
                                oNewRow.Item(i + lBaseCol) = DBCvt_ShowDate(CDate(rs.Fields(i).Value))
                            End If
                        Case Else
                            oNewRow.Item(i + lBaseCol) = DBCvt_MyTrim(rs.Fields(i).Value)
                    End Select
                End If
            Next
            oData.Rows.Add(oNewRow)
            rs.MoveNext()
        Loop
        If Len(strTotalCols) > 0 Then
            Dim fTotal As Double = 0
            Dim oNewRow As DataRow = oData.NewRow
            oNewRow.Item(1) = "SubTotal"
            For i = 1 To FC_SeperateGetCount(strTotalCols, ",")
                fTotal = 0
                j = Convert.ToInt32(FC_SeperateGetItem(strTotalCols, i, ","))
                ' This sums the last lTotalRow rows, which are exactly the rows this call added;
                ' if none were read, the subtotals are 0.
                For k As Integer = 0 To lTotalRow - 1
                    fTotal = fTotal + DBCvt_MyVal(oData.Rows(oData.Rows.Count - 1 - k).Item(j))
                Next
                ' The subtotal is stored as a raw number, unlike the formatted text of the Total
                ' row.
                oNewRow.Item(j) = fTotal
            Next
            oData.Rows.Add(oNewRow)
        End If
        MakeRsToTable = lTotalRow
    End Function

End Module
