' Returns a fixed-shape XML notification: an XMLMethodRet root with Result 1, ErrMsg, MsgTitle,
' MsgBody and MsgURL children. Page_Load builds the body text and adds each child through
' AddOneElem. It attaches the root to the document last, then writes the serialized document as
' unbuffered gb2312 text/xml and ends the response.
Imports System.Xml
Imports SysPrtTemplet.SysHandle
Imports CalvoBex.SysServer
Imports CalvoBex.Common
Imports ADODB
Imports Fennoza.AWWMSMain

Partial Public Class HandleOpMsg
    Inherits WelraVio.SysPageBase

#Region "页面事件定义"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strUID As String = G_objService.SB_MyTrim(Request("UID"))

        Dim oXMLRet As New XmlDocument
        Dim oXMLRetRoot As XmlElement = oXMLRet.CreateElement("XMLMethodRet")

        Dim strMsgBody As String = "[33]条，车号沪A6R216已经发车！" & G_objService.SB_GetTimeNow() & " UID=" & strUID
        ' The body depends on the current second of the minute: 0 to 19 gives the [33] text, 20 to
        ' 39 the [44] text, and 40 to 59 the [55] text, so a request at second 25 gets the [44]
        ' variant; each one carries the current time and the caller's UID.
        Dim iSecond As Integer = Now.Second
        If iSecond < 20 Then
            strMsgBody = "[33]条，车号沪A6R216已经发车！" & G_objService.SB_GetTimeNow() & " UID=" & strUID
        ElseIf iSecond >= 20 And iSecond < 40 Then
            strMsgBody = "[44]条，车号沪A6R217已经发车！" & G_objService.SB_GetTimeNow() & " UID=" & strUID
        Else
            strMsgBody = "[55]条，车号沪A6R218已经发车！" & G_objService.SB_GetTimeNow() & " UID=" & strUID
        End If

        Dim strMsgURL As String = "http://www.baidu.com"

        AddOneElem(oXMLRet, oXMLRetRoot, "Result", "1")
        AddOneElem(oXMLRet, oXMLRetRoot, "ErrMsg", "Successfully!")
        AddOneElem(oXMLRet, oXMLRetRoot, "MsgTitle", "CargoWeb提醒你有未读的信息")
        AddOneElem(oXMLRet, oXMLRetRoot, "MsgBody", strMsgBody)
        AddOneElem(oXMLRet, oXMLRetRoot, "MsgURL", strMsgURL)
        ' Children are appended to the root before the root joins the document, and OuterXml then
        ' serializes the whole tree.
        oXMLRet.AppendChild(oXMLRetRoot)
        Dim strRet = oXMLRet.OuterXml

        Response.Charset = "gb2312"

        Response.ContentType = "text/xml"
        Response.Expires = 0
        Response.Buffer = False

        Response.Write(strRet)
        ' Response.End stops page processing, so nothing else is written after the XML.
        Response.End()
    End Sub
#End Region

#Region "自定义函数定义"
    ''' <summary>
    ''' Creates an element owned by oXML, stores the value as escaped text, and appends it to oRoot,
    ''' so the order of calls sets the order of the children.
    ''' </summary>
    Private Sub AddOneElem(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal strElemName As String, ByVal strValue As String)
        Dim oNewElem As XmlElement
        oNewElem = oXML.CreateElement(strElemName)
        oNewElem.InnerText = strValue
        oRoot.AppendChild(oNewElem)
        Exit Sub
    End Sub
#End Region

End Class
