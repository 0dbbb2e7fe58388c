''' <summary>
''' Returns a print template as XML. Page_Load reads the print type, template index, main key and
''' extra values from the request and decodes the encoded string parameters. It passes them to
''' ZalraTia.SysPrintXML and writes the result behind an XML declaration. When PrtTempletIdx is zero
''' or less, nothing is written.
''' </summary>
Public Class GetDataPrint
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化页的用户代码
        '定义不校验权限
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

#Region " Web 窗体设计器生成的代码 "
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '定义不校验权限
        m_bCheckLogin = False
        Dim iPrtType, iPrtTempletIdx, iPrtMainKey, iPrtOtherInt As Integer
        Dim strPrtOtherStr, strPrtAttSQL As String


        iPrtType = G_objService.SB_MyVal(Request("PrtType"))
        iPrtTempletIdx = G_objService.SB_MyVal(Request("PrtTempletIdx"))

        iPrtMainKey = G_objService.SB_MyVal(Request("PrtMainKey"))
        iPrtOtherInt = G_objService.SB_MyVal(Request("PrtOtherInt"))
        strPrtOtherStr = G_objService.SB_MyTrim(Request("PrtOtherStr"))
        ' PrtOtherStr and PrtAttSQL arrive as Base64 over URL-encoded text, so they are
        ' Base64-decoded first and URL-decoded second.
        strPrtOtherStr = System.Web.HttpUtility.UrlDecode(G_objService.SB_Base64Decode(strPrtOtherStr))
        strPrtAttSQL = G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request("PrtAttSQL")))
        strPrtAttSQL = System.Web.HttpUtility.UrlDecode(strPrtAttSQL)
        Dim strSSID As String = G_objService.SB_MyTrim(Request("SSID"))
        ' On a new session the response sets the ASP.NET_SessionId cookie to the SSID sent by the
        ' caller.
        If Session.IsNewSession Then
            Response.AddHeader("Set-Cookie", "ASP.NET_SessionId=" & strSSID & ";")
        End If
        If iPrtTempletIdx > 0 Then
            Dim strXML, strXML02 As String
            Dim objPrintXML As New ZalraTia.SysPrintXML

            objPrintXML.SetService(G_objService)
            strXML02 = objPrintXML.GetXMLPrint(iPrtType, iPrtTempletIdx, iPrtMainKey, strPrtAttSQL, iPrtOtherInt, strPrtOtherStr)

            ' The declared encoding is taken from the response's own content encoding, so it
            ' matches the bytes written.
            strXML = "<?xml version=""1.0"" encoding=""" & Response.ContentEncoding.WebName & """ ?>" + strXML02
            Response.ContentType = "text/xml"
            Response.Expires = 0
            Response.Buffer = False
            Response.Write(strXML)
            Response.End()
        End If
    End Sub

End Class
