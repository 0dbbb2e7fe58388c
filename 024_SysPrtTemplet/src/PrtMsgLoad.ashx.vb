' Returns a stored print message to the client as XML. The request's SysPrtSendID is converted to
' an integer. When it is positive and SysPrtSend.LoadFromDB finds that record, its SendData text
' is written as the response body without change. G_CheckConnect runs first so that G_objService
' has an open connection before SetService and the load use it.
Option Strict On
Option Explicit On

Imports System.Web

Imports System.Xml
Public Class PrtMsgLoad
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim oReq As HttpRequest
        Dim oResp As HttpResponse

        Dim oSysPrtSend As SysPrtSend
        Dim lSysPrtSendID As Integer

        Dim strUserNo As String
        Dim strPwd As String
        Dim strDepNo As String

        oReq = context.Request
        oResp = context.Response


        G_CheckConnect()

        oSysPrtSend = New SysPrtSend
        lSysPrtSendID = CInt(G_objService.SB_MyVal(oReq.Item("SysPrtSendID")))

        strUserNo = G_objService.SB_MyTrim(oReq.Item("CurrUserNo"))
        strPwd = G_objService.SB_MyTrim(oReq.Item("CurrPwd"))
        strDepNo = G_objService.SB_MyTrim(oReq.Item("CurrDepNo"))

        '检查系统中是否已经存在记录
        If lSysPrtSendID > 0 Then
            oSysPrtSend.SetService(G_objService)
            ' If the ID is zero or negative, or no record loads, nothing is written, so the client
            ' gets an empty body instead of an error document.
            If oSysPrtSend.LoadFromDB(lSysPrtSendID) Then
                oResp.ContentType = "text/xml"
                oResp.Expires = 0
                oResp.Buffer = False

                '发送XML格式数据
                oResp.Write(oSysPrtSend.SendData)
                oResp.End()
            End If
        End If
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
