' Accepts an XML request posted in the request body, dispatches it by the OPType number under its
' MethodPara root, and answers with an XML document. OPType 61500 is handled here as a login that
' checks the credentials and an MTEmployee row and then returns a start URL. Any other positive
' OPType goes to WMSFunHandle.HandlePrcMain with the SysHandleRecv/SysHandleSend pair, and the
' send side builds that reply. A missing or non-positive OPType and any exception produce a reply
' with Result 0 and an error text.
Imports System.Xml
Imports SysPrtTemplet.SysHandle
Imports CalvoBex.SysServer
Imports CalvoBex.Common
Imports ADODB
Imports System.IO
Imports System.Text.RegularExpressions
Imports Fennoza.AWWMSMain

Partial Public Class HandleOperate
    Inherits WelraVio.SysPageBase

#Region "页面事件定义"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lOPType As Integer = 0
        Dim oXMLRecv As New XmlDocument
        Dim oHdlRecv As New SysHandleRecv
        Dim oHdlSend As New SysHandleSend
        Dim strRet As String = ""
        oHdlRecv.SetService(G_objService)
        Try
            Dim MyReader As StreamReader = New StreamReader(Request.InputStream)

            Dim strREQText = MyReader.ReadToEnd()
            ' When system setting 21450 is positive, the raw request is logged with the text of
            ' any PWD element's Value attribute replaced, so <PWD Value="abc"/> is logged as <PWD
            ' Value="***"/>.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21450)) > 0 Then G_objService.Sys_WriteDebug("Handle_XML", Regex.Replace(strREQText, "(<PWD\b[^>]*?\bValue\s*=\s*"")[^""]*", "$1***"))
            ' Malformed XML throws here and ends in the Catch reply.
            oXMLRecv.LoadXml(strREQText)


            Dim bOK As Boolean = oHdlRecv.MakeXMLLoad(oXMLRecv.InnerXml)
            If bOK Then
            Else

            End If

            Dim oRetXML As New XmlDocument
            Dim oXMLRetRoot As XmlElement = oRetXML.CreateElement("XMLMethodRet")
            Dim oCls As New WMSFunHandle
            oCls.SetService(G_objService)
            ' The base URL is set from this request before oHdlRecv is passed to HandlePrcMain.
            oHdlRecv.BaseURL = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)

            '调用自定义程序
            Dim oRootPara As XmlElement
            ' LoadBasePara returns -1 when the MethodPara root or its OPType child is absent, so
            ' only a positive OPType reaches the dispatch; it also fills oRootPara for
            ' HandleScanLogin.
            lOPType = LoadBasePara(oXMLRecv, oRootPara)
            If lOPType > 0 Then
                Select Case lOPType
                    Case 61500
                        HandleScanLogin(oXMLRecv, oRootPara, oRetXML, oXMLRetRoot)
                        ' The login path only adds elements to the root, so the root is attached
                        ' here; the other path gets a complete string from MakeRetXML.
                        oRetXML.AppendChild(oXMLRetRoot)
                        strRet = oRetXML.OuterXml
                    Case Else
                        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21450)) > 0 Then
                            G_objService.Sys_WriteDebug("After-HandleScanLogin", G_objService.LG_GetParaStr(100) & "--------" & G_objService.LG_GetParaStr(101))
                            G_objService.Sys_WriteDebug("lOPType", lOPType)
                        End If

                        oCls.HandlePrcMain(oHdlRecv, oHdlSend)
                        strRet = oHdlSend.MakeRetXML()
                End Select
            Else
                GetXmlRetBase(oRetXML, oXMLRetRoot, False, "Load ParaXML Error!")
                oRetXML.AppendChild(oXMLRetRoot)
                strRet = oRetXML.OuterXml
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("HandleOperate", Err.Description)
            Dim oErrXML As New XmlDocument
            Dim oErrRoot As XmlElement = oErrXML.CreateElement("XMLMethodRet")
            GetXmlRetBase(oErrXML, oErrRoot, False, "Handle Process Error!")
            oErrXML.AppendChild(oErrRoot)
            strRet = oErrXML.OuterXml
        End Try
        ' Setting 21451 controls logging of the reply, error replies included.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21451)) > 0 Then G_objService.Sys_WriteDebug("Handle_Ret", strRet)

        Response.Charset = "gb2312"

        Response.ContentType = "text/xml"
        Response.Expires = 0
        Response.Buffer = False

        Response.Write(strRet)
        Response.End()
    End Sub
#End Region

#Region "参数处理函数"
    ''' <summary>
    ''' The XPath is evaluated from the document node, so the document element itself must be
    ''' MethodPara. OPType is read from element text, unlike the Value attributes that GetParaByName
    ''' reads, so &lt;OPType&gt;61500&lt;/OPType&gt; gives 61500. Any runtime error is appended to
    ''' m_strErrorMsg and yields -1.
    ''' </summary>
    Private Function LoadBasePara(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement) As Integer
        On Error GoTo UILoadErr
        Dim lRetValue As Integer = -1

        oRoot = oXML.SelectSingleNode("MethodPara")
        If Not oRoot Is Nothing Then
            Dim oNode As XmlNode
            oNode = oRoot.SelectSingleNode("OPType")
            If oNode IsNot Nothing Then lRetValue = G_objService.SB_MyVal(oNode.InnerText)
        End If
        Return lRetValue
        Exit Function
UILoadErr:
        m_strErrorMsg += ErrorToString()
        Return -1
    End Function

    ''' <summary>
    ''' Returns the Value attribute of the named child, so &lt;UID Value="E01"/&gt; gives E01. A
    ''' missing element gives an empty string, while an element without Value throws, and
    ''' Page_Load's Catch turns that into the generic error reply.
    ''' </summary>
    Private Function GetParaByName(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal strParaName As String) As String
        Dim oNode As XmlNode = oRoot.SelectSingleNode(strParaName)
        If Not oNode Is Nothing Then
            Return oNode.Attributes("Value").InnerText
        Else
            Return ""
        End If

    End Function
#End Region

#Region "返回值处理函数"
    ''' <summary>
    ''' Adds Result as 1 or 0, then ErrMsg, to the reply root; callers ignore the return value.
    ''' </summary>
    Private Function GetXmlRetBase(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal bResult As Boolean, ByVal strShowError As String) As Object
        AddOneElem(oXML, oRoot, "Result", IIf(bResult, "1", "0"))
        AddOneElem(oXML, oRoot, "ErrMsg", strShowError)
        Exit Function
    End Function

    Private Sub AddOneElem(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal strElemName As String, ByVal strValue As String)
        Dim oNewElem As XmlElement
        oNewElem = oXML.CreateElement(strElemName)
        oNewElem.InnerText = strValue
        oRoot.AppendChild(oNewElem)
        Exit Sub
    End Sub
#End Region

#Region "操作方法(Handle)定义"
    ''' <summary>
    ''' Writes one Result/ErrMsg pair into the reply, and on success adds URLShow, UserName and
    ''' WarehouseName. An empty UID fails before any login or lookup.
    ''' </summary>
    Public Function HandleScanLogin(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim bRet As Boolean = False
        Dim lLoginType As Integer
        Dim strErrorMsg As String = ""

        Dim strHelperID As String = GetParaByName(oXMLPara, oRootPara, "UID")
        Dim strPWD As String = GetParaByName(oXMLPara, oRootPara, "PWD")
        Dim strHWCode As String = GetParaByName(oXMLPara, oRootPara, "HWCode")
        lLoginType = G_objService.SB_MyVal(GetParaByName(oXMLPara, oRootPara, "LoginType"))
        Dim strURL As String = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)
        If strHelperID.Length > 0 Then
            ' The password check runs before the employee query, so on success Session("AppUID")
            ' is set even if the query then finds no qualifying row.
            Dim blnHelpLogin As Boolean = G_objService.LG_Login(strHelperID, strPWD, 0, Me, "")
            If blnHelpLogin Then
                G_objService.Sys_WriteDebug("HandleScanLogin", G_objService.LG_GetParaStr(100) & "--------" & G_objService.LG_GetParaStr(101))
                Session("AppUID") = strHelperID
            End If

            ' Single quotes are doubled because the UID is concatenated into the SQL text.
            Dim strSafeID As String = Replace(strHelperID, "'", "''")
            ' Only rows with ValidFlag 1 and bit 10 of InetFlag set (value 1024) qualify.
            Dim rsTmpHelper As Recordset = G_objService.DB_ExecSelectSQL("Select * from MTEmployee Where ValidFlag=1 And ((InetFlag & Power(2,10))!=0) And EmployeeNo='" & strSafeID & "'", False)
            ' No row gives the user-name error; a row paired with a failed login gives the
            ' password error.
            If rsTmpHelper.EOF = False Then
                If blnHelpLogin Then
                    bRet = True
                    G_objService.DB_ExecSelectSQL("Update MTEmployee set LoginType='" & lLoginType & "' where EmployeeNo='" & strSafeID & "'", False)
                    GetXmlRetBase(oXMLRet, oRootRet, True, "Login Successfully!")
                    Dim strTarget As String = G_objService.DB_GetSystemValue(21080)
                    If strTarget.Length = 0 Then strTarget = "HandleMain.aspx"
                    ' For UID E01 and an empty setting 21080, this is the base URL followed by
                    ' /WMSHandle/HandleMain.aspx?UID=E01.
                    AddOneElem(oXMLRet, oRootRet, "URLShow", strURL & "/WMSHandle/" & strTarget & "?UID=" & strHelperID & "")

                    AddOneElem(oXMLRet, oRootRet, "UserName", G_objService.SB_MyTrim(rsTmpHelper.Fields("EmployeeNameC").Value))
                    ' The employee's WareHouseNo is turned into a display name through
                    ' MT_GetFieldContent.
                    AddOneElem(oXMLRet, oRootRet, "WarehouseName", G_objService.MT_GetFieldContent(MaintainType_WareHouse, G_objService.SB_MyTrim(rsTmpHelper.Fields("WareHouseNo").Value)))

                    rsTmpHelper.Close()
                    ' Returns after closing the recordset, which skips the shared close and the
                    ' failure reply below.
                    Return True
                Else
                    strErrorMsg = "密码错误!"
                End If
            Else
                strErrorMsg = "用户名错误!"
            End If
            rsTmpHelper.Close()

        Else
            strErrorMsg = "用户名不能为空!"
        End If
        GetXmlRetBase(oXMLRet, oRootRet, False, strErrorMsg)
        Return False
    End Function

#End Region

End Class
