' Stand-in for Senparc.Weixin: the WeChat API calls WXMain makes, sent as JSON over HTTP to ApiHost (appSetting WeixinApiHost).
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Namespace Senparc.Weixin
    Public Enum ReturnCode
        请求成功 = 0
    End Enum

    Public Module ApiHost
        Public Host As String = If(System.Configuration.ConfigurationManager.AppSettings("WeixinApiHost"), "https://api.weixin.qq.com")

        Friend Function Fetch(strPath As String) As Byte()
            Using oWeb As New WebClient
                Return oWeb.DownloadData(Host & strPath)
            End Using
        End Function

        ''' <summary>
        ''' Senparc's request helpers throw an ErrorJsonResultException when the reply's errcode is
        ''' not 0; here the parsed result comes back with errcode and errmsg set, and nothing is
        ''' thrown, so callers must check errcode themselves.
        ''' </summary>
        Friend Function GetJson(Of T)(strPath As String) As T
            Return JsonConvert.DeserializeObject(Of T)(Encoding.UTF8.GetString(Fetch(strPath)))
        End Function

        Friend Function PostJson(Of T)(strPath As String, oBody As Object) As T
            Using oWeb As New WebClient
                oWeb.Encoding = Encoding.UTF8
                oWeb.Headers(HttpRequestHeader.ContentType) = "application/json"
                Dim strBody = JsonConvert.SerializeObject(oBody, New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore})
                Return JsonConvert.DeserializeObject(Of T)(oWeb.UploadString(Host & strPath, strBody))
            End Using
        End Function

        Friend Function Q(str As String) As String
            Return Uri.EscapeDataString(If(str, ""))
        End Function
    End Module
End Namespace

Namespace Senparc.Weixin.Entities
    Public Class WxJsonResult
        Public Property errcode As ReturnCode
        Public Property errmsg As String
    End Class
End Namespace

Namespace Senparc.Weixin.MP.CommonAPIs
    Public Class AccessTokenResult
        Inherits Entities.WxJsonResult
        Public Property access_token As String
        Public Property expires_in As Integer
    End Class

    Public Class JsApiTicketResult
        Inherits Entities.WxJsonResult
        Public Property ticket As String
    End Class

    Public Class CommonApi
        Public Shared Function GetToken(appId As String, appSecret As String) As AccessTokenResult
            Return GetJson(Of AccessTokenResult)("/cgi-bin/token?grant_type=client_credential&appid=" & Q(appId) & "&secret=" & Q(appSecret))
        End Function
    End Class

    Public Class AccessTokenContainer
        ''' <summary>
        ''' Senparc's AccessTokenContainer caches the access token and the JS-API ticket until they
        ''' expire; this one asks the server for a new access token and then a new ticket on every
        ''' call, so each call makes two HTTP requests.
        ''' </summary>
        Public Shared Function TryGetJsApiTicket(appId As String, appSecret As String) As String
            Dim strToken = CommonApi.GetToken(appId, appSecret).access_token
            Return GetJson(Of JsApiTicketResult)("/cgi-bin/ticket/getticket?type=jsapi&access_token=" & Q(strToken)).ticket
        End Function
    End Class
End Namespace

Namespace Senparc.Weixin.MP.AdvancedAPIs.User
    Public Class OpenIdResultData
        Public Property openid As List(Of String)
    End Class

    Public Class OpenIdResultJson
        Inherits Entities.WxJsonResult
        Public Property total As Integer
        Public Property count As Integer
        Public Property data As OpenIdResultData
        Public Property next_openid As String
    End Class

    Public Class UserInfoJson
        Inherits Entities.WxJsonResult
        Public Property openid As String
        Public Property nickname As String
        Public Property sex As Integer
        Public Property city As String
        Public Property country As String
        Public Property province As String
        Public Property language As String
        Public Property headimgurl As String
        Public Property subscribe_time As Long
    End Class
End Namespace

Namespace Senparc.Weixin.MP.AdvancedAPIs.OAuth
    Public Class OAuthAccessTokenResult
        Inherits Entities.WxJsonResult
        Public Property access_token As String
        Public Property openid As String
    End Class
End Namespace

Namespace Senparc.Weixin.MP.AdvancedAPIs.TemplateMessage
    Public Class TemplateDataItem
        Public Property value As String
        Public Property color As String
        Public Sub New(v As String, Optional c As String = "#173177")
            value = v
            color = c
        End Sub
    End Class

    Public Class SendTemplateMessageResult
        Inherits Entities.WxJsonResult
        Public Property msgid As Long
    End Class
End Namespace

Namespace Senparc.Weixin.MP.AdvancedAPIs
    Public Class MediaApi
        Public Shared Sub [Get](accessToken As String, mediaId As String, stream As Stream)
            Dim bData = Fetch("/cgi-bin/media/get?access_token=" & Q(accessToken) & "&media_id=" & Q(mediaId))
            stream.Write(bData, 0, bData.Length)
        End Sub
    End Class

    Public Class UserApi
        Public Shared Function [Get](accessToken As String, nextOpenId As String) As User.OpenIdResultJson
            Return GetJson(Of User.OpenIdResultJson)("/cgi-bin/user/get?access_token=" & Q(accessToken) & "&next_openid=" & Q(nextOpenId))
        End Function

        Public Shared Function Info(accessToken As String, openId As String) As User.UserInfoJson
            Return GetJson(Of User.UserInfoJson)("/cgi-bin/user/info?lang=zh_CN&access_token=" & Q(accessToken) & "&openid=" & Q(openId))
        End Function
    End Class

    Public Class OAuthApi
        Public Shared Function GetAccessToken(appId As String, secret As String, code As String) As OAuth.OAuthAccessTokenResult
            Return GetJson(Of OAuth.OAuthAccessTokenResult)("/sns/oauth2/access_token?grant_type=authorization_code&appid=" & Q(appId) & "&secret=" & Q(secret) & "&code=" & Q(code))
        End Function
    End Class

    Public Class CustomApi
        Public Shared Function SendText(accessToken As String, openId As String, content As String) As Entities.WxJsonResult
            Return PostJson(Of Entities.WxJsonResult)("/cgi-bin/message/custom/send?access_token=" & Q(accessToken), New With {.touser = openId, .msgtype = "text", .text = New With {.content = content}})
        End Function
    End Class

    Public Class TemplateApi
        Public Shared Function SendTemplateMessage(accessToken As String, openId As String, templateId As String, topcolor As String, url As String, data As Object) As TemplateMessage.SendTemplateMessageResult
            Return PostJson(Of TemplateMessage.SendTemplateMessageResult)("/cgi-bin/message/template/send?access_token=" & Q(accessToken), New With {.touser = openId, .template_id = templateId, .topcolor = topcolor, .url = url, .data = data})
        End Function
    End Class
End Namespace
