''' <summary>
''' Low-level XML helpers. XMLAttrAdd sets one attribute on a node. SaveXMLDataOneDataWithCreate
''' builds a child element named by a prefix plus an index and keeps its text in the StdVal
''' attribute. CvtDBFIdxToName maps a field index to table.field through SysDBField.
''' </summary>
Module modSysXML
    '作用：增加一个节点属性，并将结果加载到oNode节点下
    '参数:oXML:主XML文件document,生成节点
    '     oNode:要加入节点的节点
    '     strAttrib:属性名称
    '     StrValue:节点的值
    Public Function XMLAttrAdd(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal strAttrib As String, ByVal strValue As String) As Boolean
        Dim oAttr As Xml.XmlAttribute

        oAttr = oXML.CreateAttribute(strAttrib)
        If Not oAttr Is Nothing Then

            oAttr.Value = strValue
            ' SetNamedItem replaces any attribute of the same name, so setting it twice keeps only
            ' the last value.
            oNode.Attributes.SetNamedItem(oAttr)
            XMLAttrAdd = True
        Else
            XMLAttrAdd = False
        End If
        Exit Function

    End Function

    Public Function SaveXMLDataOneDataWithCreate(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode, ByVal strItem As Object, ByVal strValue As String, ByVal lIndex As Integer, ByVal lFieldIdx As Integer) As Boolean

        Dim oNew As Xml.XmlElement

        ' The prefix and index are joined as text, so DataApp and 3 give the element name
        ' DataApp3.
        oNew = oXML.CreateElement(strItem & lIndex)
        '分类设置属性
        Call XMLAttrAdd(oXML, oNew, conXMLStandarValue, strValue)
        '分类设置结束
        oNode.AppendChild(oNew)
        SaveXMLDataOneDataWithCreate = True
    End Function

    Public Function CvtDBFIdxToName(ByVal lFieldIdx As Integer) As String
        Dim RSTemp As ADODB.Recordset
        RSTemp = G_objService.DBConnection.Execute("Select TableName,FieldName From SysDBField Where DBFieldIndex=" & lFieldIdx)
        ' A field index with no SysDBField row yields an empty string instead of a name.
        If Not RSTemp.EOF Then
            CvtDBFIdxToName = G_objService.SB_MyTrim(RSTemp.Fields(0).Value) & "." & G_objService.SB_MyTrim(RSTemp.Fields(1).Value)
        Else
            CvtDBFIdxToName = ""
        End If
        RSTemp.Close()
    End Function
End Module
