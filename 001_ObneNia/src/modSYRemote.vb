Imports System.Web.Script.Serialization
Imports System.Web.HttpUtility
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Xml

Imports CalvoBex

Module modSYRemote


    ''' <summary>
    ''' Endpoint that receives MethodPara documents for the numbered operations sent by
    ''' DBRMT_ExecOperate.
    ''' </summary>
    Const G_URL_DBOperate As String = "http://203.0.113.10/ObneNiaWebExt/DBOperate.aspx"
    ''' <summary>
    ''' Endpoint that receives DBMethod documents carrying SQL text, used by DBRMT_ExecRemote.
    ''' </summary>
    Const G_URL_DBExec As String = "http://203.0.113.11/RemoteDB/DBExecSQL.aspx"
    ''' <summary>
    ''' One SysServer for the module, shared by every call here; in this module it is used only to
    ''' encode SQL and to write debug entries.
    ''' </summary>
    Private G_objService As New SysServer

    ''' <summary>
    ''' Sends an insert as OPType 1 and reads the new key from &lt;DBResult&gt;&lt;InsertID&gt;; a
    ''' failed request, an empty reply or a missing InsertID all give -1, and Val maps text such as
    ''' "57" to 57 and non-numeric text to 0.
    ''' </summary>
    Function DBDBRMT_GetInsertID(ByVal strInsertSQL As String) As Integer
        Dim oXML As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement
        Dim oNode As Xml.XmlNode

        oXML = DBRMT_ExecRemote(1, strInsertSQL)
        If oXML Is Nothing = False Then
            DBDBRMT_GetInsertID = -1
            If oXML.InnerXml.Length > 0 Then
                oRoot = oXML.SelectSingleNode("DBResult")
                oNode = Nothing
                If oRoot Is Nothing = False Then oNode = oRoot.SelectSingleNode("InsertID")
                If oNode Is Nothing = False Then
                    DBDBRMT_GetInsertID = Val(oNode.InnerText)
                End If
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Sends the statement as OPType 2 and reports True only when &lt;DBResult&gt;&lt;Result&gt;
    ''' holds a number above zero; e.g. "3" gives True, while "0", a missing node, an empty reply or
    ''' a failed request give False.
    ''' </summary>
    Function DBRMT_ExecUpdateSQL(ByVal strUpdateSQL As String) As Boolean
        Dim oXML As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement
        Dim oNode As Xml.XmlNode

        oXML = DBRMT_ExecRemote(2, strUpdateSQL)
        If oXML Is Nothing = False Then
            DBRMT_ExecUpdateSQL = -1
            If oXML.InnerXml.Length > 0 Then
                oRoot = oXML.SelectSingleNode("DBResult")
                oNode = Nothing
                If oRoot Is Nothing = False Then oNode = oRoot.SelectSingleNode("Result")
                If oNode Is Nothing = False Then
                    If Val(oNode.InnerText) > 0 Then
                        DBRMT_ExecUpdateSQL = True
                    Else
                        DBRMT_ExecUpdateSQL = False
                    End If
                Else
                    DBRMT_ExecUpdateSQL = False
                End If

            Else
                DBRMT_ExecUpdateSQL = False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' OPType 0 makes DBRMT_ExecRemote parse the reply into a DataSet; a failed request comes back
    ''' as Nothing.
    ''' </summary>
    Function DBRMT_ExecSelectSQL(ByVal strSelectSQL As String) As DataSet
        Return DBRMT_ExecRemote(0, strSelectSQL)
    End Function

    ''' <summary>
    ''' Posts &lt;DBMethod&gt;&lt;OPType&gt;n&lt;/OPType&gt;&lt;SQL&gt;encoded
    ''' text&lt;/SQL&gt;&lt;/DBMethod&gt; to the SQL endpoint and returns an XmlDocument for OPType
    ''' 1 or 2 or a DataSet for anything else, typed as Object so each caller converts it; any
    ''' transport or parse error is logged and gives Nothing.
    ''' </summary>
    Function DBRMT_ExecRemote(ByVal lOPType As Integer, ByVal strSQL As String) As Object
        Dim oWebRequest As Net.HttpWebRequest
        Dim oWebResponse As Net.HttpWebResponse
        Dim oXML As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement
        Dim oChild As Xml.XmlElement
        Dim oXMLRET As Xml.XmlDocument
        Dim byteArray() As Byte
        Dim oRQStream As Stream
        Dim oRPStream As Stream
        Dim oReader As StreamReader
        Dim iRet As Integer
        Dim xmlRet As Xml.XmlDocument
        Dim oRetData As Object

        oXML = New Xml.XmlDocument()

        oRoot = oXML.CreateElement("DBMethod")

        oChild = oXML.CreateElement("OPType")
        oChild.InnerText = lOPType.ToString
        oRoot.AppendChild(oChild)

        oChild = oXML.CreateElement("SQL")
        ' The SQL text is passed through SB_Base64Encode before it goes into the element.
        oChild.InnerText = G_objService.SB_Base64Encode(strSQL)
        oRoot.AppendChild(oChild)

        oXML.AppendChild(oRoot)
        oRetData = Nothing
        Try
            ' 创建http请求  
            Dim myri As New System.Uri(G_URL_DBExec)
            Dim oRQ As HttpWebRequest = DirectCast(HttpWebRequest.Create(myri), HttpWebRequest)
            ' Allows 180000 ms, three minutes, for the statement to run, against 5000 ms for
            ' numbered operations.
            oRQ.Timeout = 180000
            oRQ.Method = "POST"
            oRQ.ContentType = "application/x-www-form-urlencoded"
            '请求的数据  
            ' 定义http请求参数  
            byteArray = Encoding.ASCII.GetBytes(oXML.InnerXml)
            ' The body is the serialized XML as ASCII bytes, and ContentLength must equal that
            ' byte count before the request stream is written.
            oRQ.ContentLength = byteArray.Length
            '写入请求流  
            oRQStream = oRQ.GetRequestStream()
            oRQStream.Write(byteArray, 0, byteArray.Length)
            oRQStream.Close()


            ' GetResponse throws for non-success HTTP status codes, which lands in the outer
            ' Catch; the reply body is then read as GB2312 text.
            oWebResponse = DirectCast(oRQ.GetResponse(), HttpWebResponse)

            ' 获取响应内容  
            oReader = New StreamReader(oWebResponse.GetResponseStream(), System.Text.Encoding.GetEncoding("GB2312"))
            ' OPType 1 and 2 expect a single XML document such as <DBResult>; any other value is
            ' read as DataSet XML.
            Select Case lOPType
                Case 1
                    xmlRet = New System.Xml.XmlDocument
                    xmlRet.Load(oReader)
                    oRetData = xmlRet
                Case 2
                    xmlRet = New System.Xml.XmlDocument
                    xmlRet.Load(oReader)
                    oRetData = xmlRet
                Case Else
                    Dim ds As New System.Data.DataSet
                    Try
                        ds.ReadXml(oReader)
                        oRetData = ds
                    Catch ex As Exception
                        ' A DataSet read failure is logged, and Nothing is returned once the
                        ' reader and response are closed.
                        G_objService.Sys_WriteDebug("DBRMT_ExecSelectSQL", ex.Message)
                        oRetData = Nothing
                    End Try
            End Select

            oReader.Close()
            oWebResponse.Close()
            Return oRetData
        Catch ex As Exception
            G_objService.Sys_WriteDebug("DBRMT_ExecRemote", ex.Message)
            If oReader Is Nothing = False Then oReader.Close()
            If oWebResponse Is Nothing = False Then oWebResponse.Close()

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Posts a prepared MethodPara document to the operation endpoint and loads the reply into the
    ''' caller's oXMLRet, replacing its content; True only means the exchange and parse succeeded,
    ''' so callers still check the service's verdict with DBRMT_RETSubGetResult.
    ''' </summary>
    Function DBRMT_ExecOperate(ByVal oXMLPara As System.Xml.XmlDocument, ByVal oXMLRet As System.Xml.XmlDocument) As Boolean
        Dim iRet As Integer
        Dim oRetData As Object
        Dim a() As Byte

        DBRMT_ExecOperate = False


        oRetData = Nothing
        Try
            ' 创建http请求  
            Dim myri As New System.Uri(G_URL_DBOperate)
            Dim oRQ As HttpWebRequest = DirectCast(HttpWebRequest.Create(myri), HttpWebRequest)
            ' Numbered operations get 5000 ms before the request times out and the call returns
            ' False.
            oRQ.Timeout = 5000
            oRQ.Method = "POST"
            oRQ.ContentType = "application/x-www-form-urlencoded"
            '请求的数据  
            ' 定义http请求参数  
            a = Encoding.ASCII.GetBytes(oXMLPara.InnerXml)
            oRQ.ContentLength = a.Length
            '写入请求流  
            Dim oRQStream As Stream = oRQ.GetRequestStream()
            oRQStream.Write(a, 0, a.Length)
            oRQStream.Close()


            Dim oWebResponse As HttpWebResponse = DirectCast(oRQ.GetResponse(), HttpWebResponse)

            ' 获取响应内容  
            Dim oReader As StreamReader = New StreamReader(oWebResponse.GetResponseStream(), Encoding.Default)
            ' The reply is decoded with the machine's default ANSI code page, unlike the GB2312
            ' used for SQL replies.
            Try
                oXMLRet.Load(oReader)
            Finally
                oReader.Close()
                oWebResponse.Close()
            End Try
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("DBRMT_ExecOperate", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the OPType element that tells the service which numbered operation to run; callers add
    ''' it before the parameters.
    ''' </summary>
    Sub DBRMT_OPSubAddParaBase(ByVal oXML As Xml.XmlDocument, ByVal oRoot As Xml.XmlElement, ByVal lOPType As Integer)
        Dim oChild As Xml.XmlElement

        oChild = oXML.CreateElement("OPType")
        oChild.InnerText = lOPType.ToString
        oRoot.AppendChild(oChild)
    End Sub

    ''' <summary>
    ''' Appends an element named Para plus the index, carrying Type and Value attributes; e.g. lIdx
    ''' 1, lType 1 and value "42" give &lt;Para1 Type="1" Value="42"/&gt;, and callers number
    ''' parameters from 1 upward.
    ''' </summary>
    Sub DBRMT_OPSubAddParaOther(ByVal oXML As Xml.XmlDocument, ByVal oRoot As Xml.XmlElement, ByVal lIdx As Integer, ByVal lType As Integer, ByVal strMyValue As String)
        Dim oChild As Xml.XmlElement
        Dim node As Xml.XmlAttribute
        Dim oAttributes As XmlAttributeCollection

        oChild = oXML.CreateElement("Para" & lIdx.ToString)
        node = oXML.CreateAttribute("Type")
        ' The integer converts implicitly to the attribute's string value.
        node.Value = lType
        oAttributes = oChild.Attributes
        oAttributes.SetNamedItem(node)
        node = oXML.CreateAttribute("Value")
        node.Value = strMyValue
        oAttributes.SetNamedItem(node)
        oRoot.AppendChild(oChild)
    End Sub

    ''' <summary>
    ''' Reads ErrMsg under the XMLMethodRet root and gives an empty string when either element is
    ''' absent.
    ''' </summary>
    Function DBRMT_RETSubGetError(ByVal oXML As Xml.XmlDocument) As String
        Dim oRoot As Xml.XmlElement
        Dim oNode As Xml.XmlNode

        oRoot = oXML.SelectSingleNode("XMLMethodRet")
        If oRoot Is Nothing = False Then
            oNode = oRoot.SelectSingleNode("ErrMsg")
            If oNode Is Nothing = False Then
                Return oNode.InnerText
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Success requires the Result text to be exactly "1"; "0", " 1", a missing node or a different
    ''' root all give False.
    ''' </summary>
    Function DBRMT_RETSubGetResult(ByVal oXML As Xml.XmlDocument) As Boolean
        Dim oRoot As Xml.XmlElement
        Dim oNode As Xml.XmlNode

        oRoot = oXML.SelectSingleNode("XMLMethodRet")
        If oRoot Is Nothing = False Then
            oNode = oRoot.SelectSingleNode("Result")
            If oNode Is Nothing = False Then
                If oNode.InnerText = "1" Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the text of the named child of XMLMethodRet, or an empty string when the root or the
    ''' child is absent.
    ''' </summary>
    Function DBRMT_RETSubGetRetvalue(ByVal oXML As Xml.XmlDocument, ByVal strKey As String) As String
        Dim oRoot As Xml.XmlElement
        Dim oNode As Xml.XmlNode

        oRoot = oXML.SelectSingleNode("XMLMethodRet")
        If oRoot Is Nothing = False Then
            oNode = oRoot.SelectSingleNode(strKey)
            If oNode Is Nothing = False Then
                Return oNode.InnerText
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Runs operation 101 with the flow index as Para1 and returns the FlowNo value; a failed
    ''' request or a Result other than 1 gives an empty string.
    ''' </summary>
    Function OPGetFlowNo(ByVal lFlowIndex As Integer) As String
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oXMLOPResult As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, 101)
        ' The integer is converted to text for the Value attribute, e.g. 7 becomes "7".
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, lFlowIndex)
        oXMLOP.AppendChild(oRoot)
        oXMLOPResult = New Xml.XmlDocument
        If DBRMT_ExecOperate(oXMLOP, oXMLOPResult) = True Then
            If DBRMT_RETSubGetResult(oXMLOPResult) = True Then
                Return DBRMT_RETSubGetRetvalue(oXMLOPResult, "FlowNo")
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Sends operation lOPType with four text parameters as Para1 to Para4, each of Type 1, and
    ''' returns True only when the request completes and Result is 1.
    ''' </summary>
    Function OPMyOperateBOOL(ByVal lOPType As Integer, ByVal strPara1 As String, ByVal strPara2 As String, ByVal strPara3 As String, ByVal strPara4 As String) As Boolean
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oXMLOPResult As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, lOPType)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, strPara1)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 2, 1, strPara2)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 3, 1, strPara3)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 4, 1, strPara4)
        oXMLOP.AppendChild(oRoot)

        oXMLOPResult = New Xml.XmlDocument
        If DBRMT_ExecOperate(oXMLOP, oXMLOPResult) = True Then
            If DBRMT_RETSubGetResult(oXMLOPResult) = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the same request as OPMyOperateBOOL, but the reply lands in the caller's oXMLRet, so
    ''' it can be read afterwards with DBRMT_RETSubGetRetvalue or DBRMT_RETSubGetError even when
    ''' Result is not 1.
    ''' </summary>
    Function OPMyOperateXML(ByVal oXMLRet As Xml.XmlDocument, ByVal lOPType As Integer, ByVal strPara1 As String, ByVal strPara2 As String, ByVal strPara3 As String, ByVal strPara4 As String) As Boolean
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, lOPType)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, strPara1)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 2, 1, strPara2)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 3, 1, strPara3)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 4, 1, strPara4)
        oXMLOP.AppendChild(oRoot)

        If DBRMT_ExecOperate(oXMLOP, oXMLRet) = True Then
            If DBRMT_RETSubGetResult(oXMLRet) = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs operation 102 with the ID as Para1 and returns the reply's FlowNo value, or an empty
    ''' string when the request fails or Result is not 1.
    ''' </summary>
    Function UpdateInMainPCS(ByVal lInPreMianID As Integer) As String
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oXMLOPResult As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, 102)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, lInPreMianID)
        oXMLOP.AppendChild(oRoot)
        oXMLOPResult = New Xml.XmlDocument
        If DBRMT_ExecOperate(oXMLOP, oXMLOPResult) = True Then
            If DBRMT_RETSubGetResult(oXMLOPResult) = True Then
                Return DBRMT_RETSubGetRetvalue(oXMLOPResult, "FlowNo")
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Runs operation 103, building the request and reading the reply the same way as
    ''' UpdateInMainPCS.
    ''' </summary>
    Function UpdateOutPreMainPCS(ByVal lOutPreMianID As Integer) As String
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oXMLOPResult As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, 103)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, lOutPreMianID)
        oXMLOP.AppendChild(oRoot)
        oXMLOPResult = New Xml.XmlDocument
        If DBRMT_ExecOperate(oXMLOP, oXMLOPResult) = True Then
            If DBRMT_RETSubGetResult(oXMLOPResult) = True Then
                Return DBRMT_RETSubGetRetvalue(oXMLOPResult, "FlowNo")
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Runs operation 104 with the ID as Para1 and likewise returns FlowNo or an empty string.
    ''' </summary>
    Function InMainOut(ByVal lOutPreMianID As Integer) As String
        Dim strMyValue As String
        Dim oXMLOP As Xml.XmlDocument
        Dim oXMLOPResult As Xml.XmlDocument
        Dim oRoot As Xml.XmlElement

        oXMLOP = New Xml.XmlDocument
        oRoot = oXMLOP.CreateElement("MethodPara")
        DBRMT_OPSubAddParaBase(oXMLOP, oRoot, 104)
        DBRMT_OPSubAddParaOther(oXMLOP, oRoot, 1, 1, lOutPreMianID)
        oXMLOP.AppendChild(oRoot)
        oXMLOPResult = New Xml.XmlDocument
        If DBRMT_ExecOperate(oXMLOP, oXMLOPResult) = True Then
            If DBRMT_RETSubGetResult(oXMLOPResult) = True Then
                Return DBRMT_RETSubGetRetvalue(oXMLOPResult, "FlowNo")
            End If
        End If
        Return ""
    End Function

End Module
