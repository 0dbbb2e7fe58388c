' Receives a print message as the XML request body and stores it through SysPrtSend, together with
' the JIDFrom and JIDTo request values and a timestamp from the service. It answers with the
' result document built by XMLSendResult. An error raised after On Error is set, such as a
' malformed or empty body, jumps to ErrH and is reported as SysRet 0, ID -1 and the error text. A
' failure inside G_CheckConnect happens before the handler is set, so it is not caught here.
Option Strict On
Option Explicit On

Imports System.Web
Imports System.IO

Imports System.Xml
Public Class PrtMsgSave
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' This is sent as the error message on the normal path. Nothing in this class assigns it, so
    ''' both success and a failed SaveToDB report an empty message.
    ''' </summary>
    Dim strErrorMSG As String = ""

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim oReq As HttpRequest
        Dim oResp As HttpResponse
        Dim bRet As Boolean
        Dim lRecvID As Integer
        Dim objXMLIn As XmlDocument
        Dim objSetting As XmlReaderSettings
        Dim objReaderIn As XmlReader

        Dim strJIDFrom As String
        Dim strJIDTo As String

        Dim strUserNo As String
        Dim strPwd As String

        Dim strDepNo As String
        Dim oSysPrtSend As SysPrtSend

        oReq = context.Request
        oResp = context.Response

        G_CheckConnect()

        bRet = False
        On Error GoTo ErrH
        lRecvID = -1

        strJIDFrom = G_objService.SB_MyTrim(oReq.Item("JIDFrom"))
        strJIDTo = G_objService.SB_MyTrim(oReq.Item("JIDTo"))

        strUserNo = G_objService.SB_MyTrim(oReq.Item("CurrUserNo"))
        strPwd = G_objService.SB_MyTrim(oReq.Item("CurrPwd"))
        strDepNo = G_objService.SB_MyTrim(oReq.Item("CurrDepNo"))

        objXMLIn = New XmlDocument()
        objSetting = New XmlReaderSettings()
        ' With Prohibit, XmlReader throws on any DOCTYPE, and that throw lands in ErrH.
        ' IgnoreWhitespace keeps formatting whitespace out of the InnerXml that is stored.
        objSetting.DtdProcessing = DtdProcessing.Prohibit
        objSetting.IgnoreWhitespace = True
        objReaderIn = XmlReader.Create(oReq.InputStream, objSetting)
        objXMLIn.Load(objReaderIn)

        If objXMLIn.InnerXml.Length > 0 Then
            '先做保存到数据库处理
            oSysPrtSend = New SysPrtSend()
            oSysPrtSend.SetService(G_objService)
            oSysPrtSend.JIDFrom = strJIDFrom
            oSysPrtSend.JIDTo = strJIDTo
            ' The timestamp comes from G_objService.SB_GetTimeNow, not from the web server's local
            ' Now.
            oSysPrtSend.MakingDate = CType(G_objService.SB_GetTimeNow, Date)
            oSysPrtSend.SendData = objXMLIn.InnerXml
            If oSysPrtSend.SaveToDB Then
                bRet = True
                lRecvID = oSysPrtSend.SysPrtSendID
            End If
        End If

        On Error GoTo 0     'Response.End 的中止不再转入 ErrH
        XMLSendResult(oResp, bRet, lRecvID, strErrorMSG)
        Exit Sub

ErrH:
        XMLSendResult(oResp, False, -1, ErrorToString())
        Exit Sub
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
