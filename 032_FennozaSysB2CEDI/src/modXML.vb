' Small helpers for writing and reading attributes and child elements on XmlDocument nodes. The
' readers return an empty string when the item is absent, so callers can read optional fields
' without null checks.
Imports System.Xml
Module modXML
    Public Function WriteXMLAttrAdd(ByRef oXML As XmlDocument, ByRef oNode As XmlNode, ByVal strAttrib As String, ByVal strValue As String) As Boolean

        Dim oAttr As XmlAttribute = oXML.CreateAttribute(strAttrib)
        If Not oAttr Is Nothing Then
            oAttr.Value = strValue
            ' SetNamedItem replaces an existing attribute of the same name rather than adding a
            ' duplicate.
            oNode.Attributes.SetNamedItem(oAttr)
            WriteXMLAttrAdd = True
        Else
            WriteXMLAttrAdd = False
        End If
    End Function


    Public Function WriteXMLNodeAdd(ByRef oXML As XmlDocument, ByRef oNode As XmlNode, ByVal strNodeName As String, ByVal strValue As String) As XmlElement

        ' The element is created in oXML and appended as oNode's last child. oNode must belong to
        ' oXML, or AppendChild throws.
        Dim ChildNode As XmlElement = oXML.CreateElement(strNodeName)
        If Not ChildNode Is Nothing Then
            ChildNode.InnerText = strValue
            oNode.AppendChild(ChildNode)
            WriteXMLNodeAdd = ChildNode
        Else
            WriteXMLNodeAdd = Nothing
        End If
    End Function

    Public Function ReadXMLAttrValue(ByRef oNode As XmlNode, ByVal strAttrib As String) As String

        Dim objItem As Object
        Dim oAttr As XmlAttribute
        ' A missing attribute and an attribute whose value is empty both come back as an empty
        ' string.
        objItem = oNode.Attributes.GetNamedItem(strAttrib)
        If Not objItem Is Nothing Then
            oAttr = CType(objItem, XmlAttribute)
            If Not oAttr Is Nothing Then
                ReadXMLAttrValue = oAttr.Value
                Exit Function
            End If
        End If
        ReadXMLAttrValue = ""
    End Function

    Public Function ReadXMLNodeValue(ByRef oNode As XmlNode, ByVal strNodeName As String) As String

        Dim objItem As XmlNode
        Dim oChildNode As XmlNode
        ' strNodeName is an XPath expression relative to oNode, and only the first match is used.
        ' InnerText joins the text of all descendants, so a nested element returns its combined
        ' text.
        objItem = oNode.SelectSingleNode(strNodeName)
        If Not objItem Is Nothing Then
            oChildNode = CType(objItem, XmlNode)
            If Not oChildNode Is Nothing Then
                ReadXMLNodeValue = objItem.InnerText
                Exit Function
            End If
        End If
        ReadXMLNodeValue = ""
    End Function
End Module
