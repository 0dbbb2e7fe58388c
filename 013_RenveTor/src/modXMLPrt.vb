' Builds print XML from a DataTable. MakeToXMLPrt calls MakeXMLFile, which appends an XMLPrint
' root and returns its RealDatas child through a ByRef parameter. DTApps and DTGrds elements go
' under it, and GetXMLOneGrid fills DTGrds with one DataGrdN element. That element lists the
' column names as DataColN items and each row as a DataRowN item whose StdVal holds all cell
' values joined by "|!|". XMLAttrAdd and SaveXMLDataOneDataWithCreate are the helpers for
' attributes and for single value elements. MakeXMLFileHeader builds a separate XMLMain element
' under any node it is given.
Option Strict Off
Option Explicit On

Module modXMLPrt
    '==========================================
    'XML中间商：把一张表格整体转换成XML文件格式
    '使用：就是需要将整个表格画到XML中
    Public Const conSeperator As String = """|!|"""  '采用的分离符号为“|”
    ''' <summary>
    ''' Appended after every cell, the last one included: cells a and b give "a|!|b|!|". A cell that
    ''' itself contains |!| cannot be told apart when the text is split.
    ''' </summary>
    Public Const conLocalSeperator As String = "|!|"
    '   TempFileStructure ----> File
    '   |          |-----> Datas
    '   |---> Templet
    Public Const conXMLTemplet As String = "XMLPrint"
    Public Const conXMLTempletFrame As String = "Templet"
    Public Const conXMLTempletDatas As String = "RealDatas"
    Public Const conXMLTypeFDApps As String = "FDApps"
    Public Const conXMLTypeFDConsts As String = "FDCons"
    Public Const conXMLTypeFDTotals As String = "FDTals"
    Public Const conXMLTypeFDCols As String = "FDCols"   '本Section列的数量，可以有多个Section，这个是标志Section不能加日期
    Public Const conXMLTypeFDSyss As String = "FDSyss"

    Public Const conXMLStandarFont As String = "StdFont"
    Public Const conXMLStandarRect As String = "StdRect"
    Public Const conXMLStandarCount As String = "StdCnt"
    Public Const conXMLStandarEveryPage As String = "StdIsEpg"
    Public Const conXMLStandarVisible As String = "StdIsVis"
    Public Const conXMLStandarCaption As String = "StdCap"          '显示主题标题
    Public Const conXMLStandarValue As String = "StdVal"
    Public Const conXMLStandarFieldName As String = "StdFN"


    Public Const conXMLDataApps As String = "DTApps"
    Public Const conXMLDataGrds As String = "DTGrds"

    Public Const conXMLDataAppItem As String = "DataApp"
    Public Const conXMLDataGrdItem As String = "DataGrd"
    Public Const conXMLDataGrdCols As String = "DTCols"
    Public Const conXMLDataGrdRows As String = "DTRows"
    Public Const conXMLDataGrdColItem As String = "DataCol"
    Public Const conXMLDataGrdRowItem As String = "DataRow"

    Public Const conXMLTempletMain As String = "XMLMain"
    Public Const conXMLTempletID As String = "XMLID"
    Public Const conXMLTempletVersion As String = "MainVer"
    Public Const conXMLTempletFileName As String = "FileName"
    Public Const conXMLTempletDescription As String = "Description"
    Public Const conXMLTempletActionType As String = "ActionType"
    Public Const conXMLTempletShowType As String = "ShowType"

    Public Const conXMLTempletIsWithData As String = "IsWithData"
    Public Const conXMLTempletIsWithTemplet As String = "IsWithTemplet"
    Public Const conXMLTempletIsWithPic As String = "IsWithPic"

    Public Const conXMLTempletFromComputer As String = "FromComputer"
    Public Const conXMLTempletFromDate As String = "FromDate"
    Public Const conXMLTempletFromPerson As String = "FromPerson"
    Public Const conXMLTempletToComputer As String = "ToComputer"
    Public Const conXMLTempletToDate As String = "ToDate"
    Public Const conXMLTempletToPerson As String = "ToPerson"

    '将表格上的一页数据打到XML中
    Public Function MakeToXMLPrt(ByRef oXML As System.Xml.XmlDocument, _
                           ByRef oData As DataTable, ByVal lGridIdx As Integer) As Boolean
        Dim oNode As System.Xml.XmlNode = Nothing
        Dim dNode As System.Xml.XmlNode

        ' MakeXMLFile sets oNode to the new RealDatas element, which every later AppendChild
        ' needs.
        If MakeXMLFile(oXML, oNode) Then
            '开始生成数据
            dNode = oXML.CreateElement(conXMLDataApps)
            ' The application-data section is written with a count of "0" and no items.
            XMLAttrAdd(oXML, dNode, conXMLStandarCount, "0")
            oNode.AppendChild(dNode)

            dNode = oXML.CreateElement(conXMLDataGrds)
            ' The count is lGridIdx + 1, yet only one grid element is added: lGridIdx = 2 gives
            ' StdCnt "3" and a single child, DataGrd2.
            XMLAttrAdd(oXML, dNode, conXMLStandarCount, lGridIdx + 1)
            oNode.AppendChild(dNode)
            GetXMLOneGrid(oXML, dNode, oData, lGridIdx)
        End If
        ' Returns True whatever MakeXMLFile returned.
        MakeToXMLPrt = True
    End Function

    '将一个Grid的数据打入到 oNode中
    Public Function GetXMLOneGrid(ByRef oXML As System.Xml.XmlDocument, ByRef oNode As System.Xml.XmlNode, ByRef oData As DataTable, ByVal lGridIdx As Integer) As Boolean
        Dim r As Integer
        Dim c As Integer
        Dim dNode As System.Xml.XmlNode  'Data node
        Dim cNode As System.Xml.XmlNode  'Col Node
        Dim strLine As String
        Dim lCnt As Integer

        lCnt = 0
        ' The grid index becomes part of the element name, as in DataGrd0.
        dNode = oXML.CreateElement(conXMLDataGrdItem & lGridIdx)
        cNode = oXML.CreateElement(conXMLDataGrdCols)
        XMLAttrAdd(oXML, cNode, conXMLStandarCount, oData.Columns.Count)
        For c = 0 To oData.Columns.Count - 1
            ' Column c becomes DataColc, with the column name in its StdVal attribute.
            SaveXMLDataOneDataWithCreate(oXML, cNode, conXMLDataGrdColItem, oData.Columns(c).ColumnName, c)
        Next
        dNode.AppendChild(cNode)

        '生成所有的数据行
        cNode = oXML.CreateElement(conXMLDataGrdRows)
        ' StdCnt holds the row count, so the reader knows how many DataRowN elements follow.
        XMLAttrAdd(oXML, cNode, conXMLStandarCount, oData.Rows.Count)
        For r = 0 To oData.Rows.Count - 1
            strLine = ""
            For c = 0 To oData.Columns.Count - 1
                strLine = strLine & oData.Rows(r).Item(c) & conLocalSeperator
            Next
            ' lCnt moves in step with r, so rows are named DataRow0, DataRow1 and so on.
            SaveXMLDataOneDataWithCreate(oXML, cNode, conXMLDataGrdRowItem, strLine, lCnt)
            lCnt = lCnt + 1
        Next
        dNode.AppendChild(cNode)

        oNode.AppendChild(dNode)

        GetXMLOneGrid = True
    End Function

    '生成XML文件的格式
    Public Function MakeXMLFile(ByRef oXML As System.Xml.XmlDocument, ByRef oData As System.Xml.XmlNode) As Boolean
        Dim xFile As System.Xml.XmlNode

        '增加主文件节点
        xFile = oXML.CreateElement(conXMLTemplet)
        ' The root carries two fixed attributes, Templet="Templet" and RealDatas="Data".
        XMLAttrAdd(oXML, xFile, conXMLTempletFrame, conXMLTempletFrame)
        XMLAttrAdd(oXML, xFile, conXMLTempletDatas, "Data")

        '增加Datas 文件节点
        oData = oXML.CreateElement(conXMLTempletDatas)
        xFile.AppendChild(oData)

        ' The root goes straight onto the document, so oXML must still be empty or the call fails.
        oXML.AppendChild(xFile)

        MakeXMLFile = True
    End Function

    '生成写到XML的文件头
    Public Function MakeXMLFileHeader(ByRef oXML As System.Xml.XmlDocument, ByRef oNode As System.Xml.XmlNode) As Boolean
        Dim xMain As System.Xml.XmlElement  '主文件节点

        ' Every header value is a fixed literal, and the six From/To attributes are empty strings.
        xMain = oXML.CreateElement(conXMLTempletMain)
        XMLAttrAdd(oXML, xMain, conXMLTempletID, "12345")
        XMLAttrAdd(oXML, xMain, conXMLTempletVersion, "1.23")
        XMLAttrAdd(oXML, xMain, conXMLTempletFileName, "Google.rpt")
        XMLAttrAdd(oXML, xMain, conXMLTempletActionType, "1")
        XMLAttrAdd(oXML, xMain, conXMLTempletShowType, "1")

        XMLAttrAdd(oXML, xMain, conXMLTempletDescription, "Doing")
        XMLAttrAdd(oXML, xMain, conXMLTempletIsWithData, CStr(True))
        XMLAttrAdd(oXML, xMain, conXMLTempletIsWithTemplet, CStr(True))
        XMLAttrAdd(oXML, xMain, conXMLTempletIsWithPic, CStr(False))

        XMLAttrAdd(oXML, xMain, conXMLTempletFromComputer, "")
        XMLAttrAdd(oXML, xMain, conXMLTempletFromDate, "")
        XMLAttrAdd(oXML, xMain, conXMLTempletFromPerson, "")
        XMLAttrAdd(oXML, xMain, conXMLTempletToComputer, "")
        XMLAttrAdd(oXML, xMain, conXMLTempletToDate, "")
        XMLAttrAdd(oXML, xMain, conXMLTempletToPerson, "")

        ' The header is attached wherever the caller points, not placed by MakeXMLFile.
        oNode.AppendChild(xMain)
        MakeXMLFileHeader = True
    End Function

    '给节点增加一个属性
    Public Function XMLAttrAdd(ByRef oXML As System.Xml.XmlDocument, ByRef oNode As System.Xml.XmlElement, ByVal strAttrib As String, ByVal strValue As String) As Boolean
        ' Callers pass XmlNode variables; with Option Strict Off these are narrowed to XmlElement
        ' at run time, so the node must be an element. SetNamedItem replaces an existing attribute
        ' of the same name, so the last value written wins.
        Dim xAttrb As System.Xml.XmlAttribute = oXML.CreateAttribute(strAttrib)

        If Not xAttrb Is Nothing Then
            xAttrb.Value = strValue
            oNode.Attributes.SetNamedItem(xAttrb)
            XMLAttrAdd = True
        Else
            XMLAttrAdd = False
        End If
    End Function

    '创建一个数据节点并保存数值
    Public Function SaveXMLDataOneDataWithCreate(ByRef oXML As System.Xml.XmlDocument, ByRef oNode As System.Xml.XmlNode, ByVal strItem As Object, ByVal strValue As String, ByVal lIndex As Integer, Optional ByVal lFieldIdx As Integer = -1) As Boolean
        ' strItem is joined to the index to form the element name, as in "DataCol" and 3 giving
        ' DataCol3. The result must be a valid XML name.
        Dim xNode As System.Xml.XmlElement = oXML.CreateElement(strItem & lIndex)
        XMLAttrAdd(oXML, xNode, conXMLStandarValue, strValue)
        oNode.AppendChild(xNode)
        ' Always reports success.
        Dim rt As Boolean = True
        SaveXMLDataOneDataWithCreate = rt
    End Function


End Module
