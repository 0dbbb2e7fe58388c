''' <summary>
''' Builds the data-grids section of a print XML document. GetXMLDataGrids reads the enabled PrtGrid
''' rows for one template in ArrayIndex order and works out a filter clause for each grid. It hands
''' each grid to GetXMLOneGrid, which loads the grid's list definition, runs its query with that
''' clause, and writes a caption, a column list and one delimited string per record. Each grid's
''' element is named with the running index as a suffix. All grid elements go under one container
''' that is given a StdCnt attribute and then appended to the caller's node.
''' </summary>
Module modSysXMLGrid

    'Function：获取所有表格数据
    'Parameters: oXML: 主的XML文件的Document,作为生成节点时的必要参数
    '            oNode:要加入节点的节点，在该节点下生成节点
    Public Function GetXMLDataGrids(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal Index As Integer, ByVal strAttachSQL As String, ByVal lMainKey As Integer) As Boolean
        Dim i As Integer
        Dim oGrids As Xml.XmlNode
        Dim rs As New ADODB.Recordset '获取各表格内容
        Dim strSql As String, strAttachPart As String, strFormList As String
        '获取各表格内容
        i = 0
        oGrids = oXML.CreateElement(conXMLDataGrds)
        ' Index is concatenated straight into the SQL as a number, and ArrayIndex ordering fixes
        ' the order of the grid elements and their suffixes.
        strSql = "Select GridIndex,ArrayIndex,GridName,FormListIndex,ForceCondition from PrtGrid Where ValidFlag=1 And TempletIndex=" & Index & " Order By ArrayIndex"

        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        Do While Not rs.EOF
            '把表格内容提出来
            If G_objService.SB_MyTrim(rs.Fields("ForceCondition").Value).Length = 0 Then
                strAttachPart = strAttachSQL
            Else
                strAttachPart = Replace(G_objService.SB_MyTrim(rs.Fields("ForceCondition").Value), "%1%", CStr(lMainKey))
            End If
            ' The form list's extra SQL is added after a space, on top of whichever clause was
            ' chosen.
            If G_objService.SB_MyVal(rs.Fields("FormListIndex").Value) > 0 Then
                strFormList = G_objService.PV_GetFormAttSQL(G_objService.SB_MyVal(rs.Fields("FormListIndex").Value))
                If strFormList.Length > 0 Then
                    strAttachPart = strAttachPart & " " & strFormList
                End If
            End If
            Call GetXMLOneGrid(oXML, oGrids, rs.Fields("GridIndex").Value, strAttachPart, i, G_objService.SB_MyTrim(rs.Fields("GridName").Value))
            rs.MoveNext()
            ' i rises for every PrtGrid row, even when that grid fails to load, so StdCnt and the
            ' name suffixes count rows read, not grids appended.
            i = i + 1
        Loop
        rs.Close()

        ' StdCnt is written only after the loop, so it equals the number of PrtGrid rows read.
        Call XMLAttrAdd(oXML, oGrids, "StdCnt", CStr(i))
        oNode.AppendChild(oGrids)
        GetXMLDataGrids = True

    End Function


    'oNode:该表格存放的节点
    Public Function GetXMLOneGrid(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal lGridID As Integer, ByVal strAttachSQL As String, ByVal lArrayIndex As Integer, ByVal strCaption As String) As Boolean
        Dim i As Integer, j As Integer
        Dim oList As Xml.XmlNode, oRows As Xml.XmlNode
        Dim oGrid As CalvoBex.SysFormList
        Dim rs As New ADODB.Recordset, sSQL As String, strRowInfo As String

        oGrid = New CalvoBex.SysFormList

        oGrid.SetService(G_objService)     '可以不要，但是为了保险采用全部
        ' When LoadPrintList returns False, nothing is appended for this grid, yet the function
        ' still returns True.
        If oGrid.LoadPrintList(lGridID) Then
            ' GetSQLList gives the grid's own query, and SB_AddSQLString merges in the clause
            ' chosen by the caller.
            sSQL = oGrid.GetSQLList(False)
            '加入附加语句
            sSQL = G_objService.SB_AddSQLString(sSQL, strAttachSQL)
            '插入一行数据
            G_objService.Sys_WriteDebug(CStr(1), sSQL)
            rs.Open(sSQL, G_objService.DBConnection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            oList = oXML.CreateElement(conXMLDataGrdItem & CStr(lArrayIndex))

            Call XMLAttrAdd(oXML, oList, conXMLStandarCaption, strCaption)
            '加入列,要判断属性是否含有附加语句
            oRows = oXML.CreateElement(conXMLDataGrdCols)
            ' The column count comes from oGrid.FieldCount, matching the column items written
            ' below.
            Call XMLAttrAdd(oXML, oRows, conXMLStandarCount, oGrid.FieldCount)
            For i = 0 To oGrid.FieldCount - 1
                ' Each column item records the caption, its position i and the field's
                ' DBFieldIndex, so readers can map row values back to columns.
                Call SaveXMLDataOneDataWithCreate(oXML, oRows, conXMLDataGrdColItem, oGrid.Fields(i).CurrentCaption, i, oGrid.Fields(i).DBFieldIndex)

            Next i
            oList.AppendChild(oRows)

            j = 0

            oRows = oXML.CreateElement(conXMLDataGrdRows)
            ' RecordCount relies on the static cursor opened above.
            Call XMLAttrAdd(oXML, oRows, conXMLStandarCount, rs.RecordCount)

            Do While Not rs.EOF
                strRowInfo = ""
                For i = 0 To oGrid.FieldCount - 1
                    ' Every value is followed by the separator, including the last, so three
                    ' fields yield a string ending in a separator.
                    strRowInfo = strRowInfo & oGrid.ConvertValue(rs, i) & conLocalSeperator
                Next i

                ' Row items reuse the column writer, with the record number j and -1 where columns
                ' pass DBFieldIndex.
                Call SaveXMLDataOneDataWithCreate(oXML, oRows, conXMLDataGrdRowItem, strRowInfo, j, -1)
                j = j + 1
                rs.MoveNext()

            Loop
            rs.Close()
            oList.AppendChild(oRows)
            ' The grid element joins the container only after both its column and row sections are
            ' complete.
            oNode.AppendChild(oList)
        End If

        GetXMLOneGrid = True
    End Function

End Module
