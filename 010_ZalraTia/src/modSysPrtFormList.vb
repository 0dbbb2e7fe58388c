''' <summary>
''' Turns a stored form list into print-data XML. GetXMLDataFormList creates a grids container and
''' passes it to GetXMLOneFormList. That function loads the list definition, runs its SQL with the
''' extra clause appended, and writes one column item per field and one row item per record. The
''' container's count attribute then records how many grids were added. Each row's field values are
''' joined into a single value attribute with the local separator.
''' </summary>
Module modSysPrtFormList
   

    ''' <summary>
    ''' Wraps one list definition in a grids container whose count is the number of grids written
    ''' into it, then appends it under oNode.
    ''' </summary>
    Public Function GetXMLDataFormList(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, _
                       ByVal lFormListIndex As Integer, ByVal strAttachSQL As String) As Boolean
        Dim oGrid As Xml.XmlNode

        oGrid = oXML.CreateElement(conXMLDataGrds)
        '把表格内容提出来
        Call GetXMLOneFormList(oXML, oGrid, lFormListIndex, strAttachSQL, "List Data")

        ' GetXMLOneFormList appends nothing when the list fails to load, so this count is 0 or 1.
        Call XMLAttrAdd(oXML, oGrid, conXMLStandarCount, oGrid.ChildNodes.Count)
        oNode.AppendChild(oGrid)

        GetXMLDataFormList = True

    End Function

    Public Function GetXMLOneFormList(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal lFormListIndex As Integer, ByVal strAttachSQL As String, ByVal strCaption As String) As Boolean
        Dim i As Integer, j As Integer
        Dim oList As Xml.XmlNode, oRows As Xml.XmlNode
        Dim oGrid As CalvoBex.SysFormList
        Dim rs As New ADODB.Recordset, sSQL As String, strRowInfo As String

        oGrid = New CalvoBex.SysFormList

        oGrid.SetService(G_objService)     '可以不要，但是为了保险采用全部
        ' When LoadFormList fails, no grid is written, yet the function still returns True.
        If oGrid.LoadFormList(lFormListIndex) Then
            sSQL = oGrid.GetSQLList(False)
            '加入附加语句
            sSQL = G_objService.SB_AddSQLString(sSQL, strAttachSQL)
            '插入一行数据

            rs.Open(sSQL, G_objService.DBConnection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ' The grid element is always named DataGrd0, so every list written here carries index
            ' 0.
            oList = oXML.CreateElement("DataGrd0")

            Call XMLAttrAdd(oXML, oList, conXMLStandarCaption, strCaption)
            '加入列,要判断属性是否含有附加语句
            oRows = oXML.CreateElement(conXMLDataGrdCols)
            ' The column count comes from oGrid.FieldCount, matching the column items written
            ' below.
            Call XMLAttrAdd(oXML, oRows, conXMLStandarCount, oGrid.FieldCount)
            For i = 0 To oGrid.FieldCount - 1
                ' Each column item is named DataCol plus its position, for example DataCol2 for
                ' the third field, with the caption as its value.
                Call SaveXMLDataOneDataWithCreate(oXML, oRows, conXMLDataGrdColItem, oGrid.Fields(i).CurrentCaption, i, oGrid.Fields(i).DBFieldIndex)

            Next i
            oList.AppendChild(oRows)

            j = 0

            oRows = oXML.CreateElement(conXMLDataGrdRows)
            ' The static cursor opened above is what lets RecordCount report the real row total
            ' here rather than -1.
            Call XMLAttrAdd(oXML, oRows, conXMLStandarCount, rs.RecordCount)

            Do While Not rs.EOF
                strRowInfo = ""
                For i = 0 To oGrid.FieldCount - 1
                    ' Every value, including the last, is followed by the separator, so three
                    ' fields a, b and c give a|!|b|!|c|!|.
                    strRowInfo = strRowInfo & oGrid.ConvertValue(rs, i) & conLocalSeperator
                Next i

                ' Row elements are numbered from j in recordset order, giving DataRow0, DataRow1
                ' and so on.
                Call SaveXMLDataOneDataWithCreate(oXML, oRows, conXMLDataGrdRowItem, strRowInfo, j, -1)
                j = j + 1
                rs.MoveNext()

            Loop
            rs.Close()
            oList.AppendChild(oRows)
            oNode.AppendChild(oList)
        End If

        GetXMLOneFormList = True

    End Function

End Module
