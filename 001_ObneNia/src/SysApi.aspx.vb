' Serves as an API entry point that needs no login. It reads the Method parameter and the raw
' request body into an EDIReceive record, passes that record to EDIInterface.EDIExecMethod, and
' writes the API result text. A call without a method is logged and answered with error code 001.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports WelraVio
Imports Fennoza.SysScript
Imports System.IO
Imports Fennoza.SysInterface
Public Class SysApi
    Inherits SysPageBase

    ''' <summary>
    ''' Login checking is turned off, and form and query values are decoded as UTF-8 before Load
    ''' reads them.
    ''' </summary>
    Private Sub SysAllApi_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False  '不进行登录检查
        Request.ContentEncoding = System.Text.Encoding.UTF8
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim oEDIRecItem As New EDIReceive
        oEDIRecItem.SetService(G_objService)
        oEDIRecItem.Method = G_objService.SB_MyTrim(Request("Method"))
        oEDIRecItem.Note = "IP:" & Request.UserHostAddress
        Dim sReader As New StreamReader(Request.InputStream,
            System.Text.Encoding.GetEncoding("UTF-8"))
        ' The whole body is read as UTF-8 and stored only when non-empty, next to the caller IP
        ' kept in Note.
        Dim strMyData As String = sReader.ReadToEnd()

        If strMyData <> "" Then
            '这个是传来的data的内容 记录在数据库，方便查看
            oEDIRecItem.DataContent = strMyData  '这个是接收到可能业务数据
        End If
        If G_objService.SB_MyTrim(Request("OpenID")) <> "" Then
            oEDIRecItem.MainKey = G_objService.SB_MyTrim(Request("OpenID"))
        End If
        If G_objService.SB_MyTrim(Request("ObjectNo")) <> "" Then
            oEDIRecItem.FlowNo = G_objService.SB_MyTrim(Request("ObjectNo"))
        End If

        Dim oEDIRet As New EDIResult
        If oEDIRecItem.Method.Length > 0 Then
            Dim oEDIIntf As New EDIInterface
            oEDIIntf.SetService(G_objService)
            Dim strRet As String = ""
            ' EDIExecMethod fills oEDIRet; MakeResult_Api then gets 1 on success and 0 on failure.
            If oEDIIntf.EDIExecMethod(oEDIRecItem, oEDIRet) = True Then
                strRet = oEDIRet.MakeResult_Api(1)
                Response.Write(strRet)
                Response.End()

            Else
                strRet = oEDIRet.MakeResult_Api(0)
                Response.Write(strRet)
                Response.End()
            End If
        Else
            Dim oEDIOpMain As New Fennoza.AWSysPrevlige.SysEDIOpMain
            oEDIOpMain.SetService(G_objService)
            ' A call without Method is first logged through SysEDIOpMain with the body and IP,
            ' then answered with the error.
            oEDIOpMain.MakeEDIResult(100, True, 0, "SysAllApi的Method参数不能为空！", -1, -1, "",
                                     oEDIRecItem.DataContent, "", "IP:" & Request.UserHostAddress, 0)

            oEDIRet.OK = False
            oEDIRet.ErrorCode = "001"
            oEDIRet.ErrorMessage = "Method参数不能为空"
            Response.Write(oEDIRet.MakeResult_Api(0))
            Response.End()
        End If
        '上面是API处理


    End Sub


End Class
