''' <summary>
''' Creates the skeleton of a template XML document. MakeXMLFile builds the root element and has
''' MakeXMLFileHeader attach a header element carrying fixed attribute values. It then creates the
''' data element and returns it through oData, so later code can append content under it. The header
''' is added before the data element, so it is the root's first child.
''' </summary>
Module modSysXMLTemplet
    '用于生成基本信息

    Public Function MakeXMLFile(ByRef oXML As Xml.XmlDocument, ByRef oData As Xml.XmlNode) As Boolean

        Dim oRoot As Xml.XmlNode

        oRoot = oXML.CreateElement(conXMLTemplet)

        Call XMLAttrAdd(oXML, oRoot, conXMLTempletFrame, conXMLTempletFrame)
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletDatas, "Data")
        Call MakeXMLFileHeader(oXML, oRoot)

        ' oData is ByRef, so whatever node the caller passed is replaced by this new data element.
        oData = oXML.CreateElement(conXMLTempletDatas)
        oRoot.AppendChild(oData)
        ' An XmlDocument accepts only one root element, so calling this twice on the same document
        ' fails here.
        oXML.AppendChild(oRoot)

        MakeXMLFile = True
    End Function


    '用于生成XML文件头
    Public Function MakeXMLFileHeader(ByRef oXML As Xml.XmlDocument, ByRef oNode As Xml.XmlNode) As Boolean
        Dim oRoot As Xml.XmlElement

        oRoot = oXML.CreateElement(conXMLTempletMain)
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletID, "12345")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletVersion, "1.23")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletFileName, "Google.rpt")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletActionType, "1")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletShowType, "1")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletDescription, "Doing")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletIsWithData, True)
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletIsWithTemplet, True)
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletIsWithPic, False)

        ' The from and to computer, date and person attributes are written as empty strings at
        ' creation.
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletFromComputer, "")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletFromDate, "")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletFromPerson, "")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletToComputer, "")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletToDate, "")
        Call XMLAttrAdd(oXML, oRoot, conXMLTempletToPerson, "")

        oNode.AppendChild(oRoot)
        Return True
    End Function

End Module
