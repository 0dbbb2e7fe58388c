''' <summary>
''' Prepares a batch print of several records, taking the key list, print file and printer choice
''' from the request. It runs without the login check and decodes the attached SQL. It then fetches
''' the MyReport system parameter for the current host and looks up the PrtTemplet row for the form
''' index to fill the template and display indexes.
''' </summary>
Public Class SysPrintMulti
    Inherits WelraVio.SysPageBase

    Public lOPType As Integer
    Public strKeyIDs As String = ""
    Public lFormIndex As Integer
    Public strAttachSQL As String
    Public strPara As String
    Public lAjax As Integer = 0

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不检测登陆状态
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lOPType = G_objService.SB_MyVal(Request("OPType"))
        lFormIndex = G_objService.SB_MyVal(Request("FormIndex"))
        strKeyIDs = G_objService.SB_MyTrim(Request("MainKeys"))
        lAjax = G_objService.SB_MyVal(Request("Ajax"))
        lSysPrtFileID = G_objService.SB_MyVal(Request("PrtFileID"))
        lPrinterIdx = G_objService.SB_MyVal(Request("PrinterIdx"))
        '对传入的SQL进行解码
        strAttachSQL = Server.UrlDecode(G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request("AttachSQL"))))
        If Request.Url.Port = 80 Then
            strPara = G_objService.Sys_GetSysPara(100, 0, "MyReport", Request.ServerVariables("SERVER_NAME") & "/" & G_objService.SB_SeperateGetItem(Request.ServerVariables("URL"), 2, "/"))
        Else
            strPara = G_objService.Sys_GetSysPara(100, 0, "MyReport", Request.ServerVariables("SERVER_NAME") & ":" & Request.Url.Port.ToString & "/" & G_objService.SB_SeperateGetItem(Request.ServerVariables("URL"), 2, "/"))
        End If

        ' The value stays -1 if no template row matches, and lShowIdx then keeps its default of 0.
        lTempletIndex = -1
        Dim strSQL As String
        strSQL = "Select TempletIndex,TempletValue From PrtTemplet Where (TempletIndex=" & lFormIndex & ")"
        Dim RsTemp As ADODB.Recordset
        RsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not RsTemp.EOF Then
            lTempletIndex = G_objService.SB_MyVal(RsTemp.Fields("TempletIndex").Value)

            lShowIdx = G_objService.SB_MyVal(RsTemp.Fields("TempletValue").Value)
        End If
        RsTemp.Close()
    End Sub
    Public lTempletIndex As Integer = 0
    Public lShowIdx As Integer = 0
    '传入进行连续打印的打印文件ID
    Public lSysPrtFileID As Integer = -1
    '传入进行连续打印要选择的打印机（目前仅针对支持控件打印）
    Public lPrinterIdx As Integer = -1
End Class
