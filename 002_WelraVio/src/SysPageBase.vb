' Base page that pages in the application inherit to share database access, login handling,
' permission locking and client-side required-field checks. The constructor opens an ADODB
' connection and hands it to a shared SysServer instance, and Unload closes it. Load reads query
' parameters such as MainKey, FatherKey, ReadOnly, SysAttSQL and LGPara into public fields, then
' runs session or auto-login checks that may redirect. The PageChkPrv* methods only ever lower
' m_lPrvValue, and they lock controls when the result is read-only. PreRender registers the
' required-input script, and Render merges SQL from the registered query and list controls just
' before output, so derived pages must set m_lInputChkIdx and call PageChkPrvForm before those
' stages.
Imports CalvoBex
Imports ADODB
Imports WelraVio.CustomControls
Imports System.Web.UI.WebControls
Imports System.Text

''' <summary>
''' Derived pages read and write the public m_ fields directly, so these fields are the shared state
''' between this base and each page.
''' </summary>
Public Class SysPageBase
    Inherits System.Web.UI.Page

#Region "内部局部变量"
    'add 2016-01-12
    Private Const ConVSIDKey As String = "VS_IDKey"
    ''' <summary>
    ''' Opened in the constructor, published through G_objService.DBConnection, and closed in
    ''' DBClose during Unload.
    ''' </summary>
    Private cn As ADODB.Connection = Nothing
    ''' <summary>
    ''' Created per page instance in New, before DBConnect, because the connection string comes from
    ''' it.
    ''' </summary>
    Public G_objService As SysServer = Nothing    '全局变量
    '定义变量
    Public m_bCheckLogin As Boolean = True                              '检查登录
    Public m_bCheckUSBKey As Boolean = False                            '检查USB
    ''' <summary>
    ''' Starts as editable; the ReadOnly parameter and the PageChkPrv* methods only move it down,
    ''' never back up.
    ''' </summary>
    Public m_lPrvValue As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.OP_EDITABLE '检查权限
    ''' <summary>
    ''' Built up in Render from the query control, the list view's privilege SQL and m_strSysAttSQL.
    ''' </summary>
    Public m_strPrintSQL As String = ""                                 '控件打印语句
    ''' <summary>
    ''' Filled from the SysAttSQL parameter after Base64 and then URL decoding, and appended to the
    ''' list view's AttSQL in Render.
    ''' </summary>
    Public m_strSysAttSQL As String = ""                                '系统查询字句
    Public m_strShowMsg As String = ""                                  'alert消息
    Public m_strErrorMsg As String = ""                                 '错误消息
    Public m_bMessage As Boolean = False                                '判断是否全局弹出消息Alert(AutoEnter)
    ''' <summary>
    ''' Any value below 1 is normalised to -1, so callers can test for "no record" with &lt; 1.
    ''' </summary>
    Public m_lKeyID As Integer = -1                                     '主键
    Public m_lFatherID As Integer = -1                                  '父主键
    Public m_strKeyNo As String = ""                                    '主键
    ''' <summary>
    ''' Set by the PageChkPrvForm overloads that take controls, and read only in Render.
    ''' </summary>
    Private m_oCtlListView As CtlListView = Nothing                     'ListView控件
    Private m_oCtlQry As CtlQuery = Nothing                             '查询控件
    ''' <summary>
    ''' A positive value is a system-value index that names the required controls; it enables
    ''' AddValidatorCtl and PageIsCtrlMustInput.
    ''' </summary>
    Public m_lInputChkIdx As Integer = -1                               '强制输入用
    ''' <summary>
    ''' When True, Page_Load requires LGPara and requires its fourth item to match a positive
    ''' MainKey.
    ''' </summary>
    Public m_bCertKeyID As Boolean = False  '判断是否验证身份认证
    ''' <summary>
    ''' Script fragments queued by PageAddExtOnReadyScritp and emitted once inside Ext.onReady in
    ''' Render.
    ''' </summary>
    Private m_strExtOnReady As String = ""          'add 2016-01-07
    ''' <summary>
    ''' Comma-separated control names from SubGetChkEmpty, filled only during PreRender.
    ''' </summary>
    Private m_strChkCtls As String = ""
#End Region
#Region "外部方法"
    ''' <summary>
    ''' The page can be built with no HttpContext, for example by a designer; IsDesignMode then
    ''' returns True and no database connection is attempted.
    ''' </summary>
    Public Sub New()
        G_objService = New SysServer()
        If IsDesignMode() = False Then
            DBConnect()
        End If
    End Sub
    ''' <summary>
    ''' Runs after all Load and event handlers, so a derived page can set m_lInputChkIdx as late as
    ''' its own event code and still get the validator.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        AddValidatorCtl()
        Response.Charset = Response.ContentEncoding.WebName
    End Sub
    ''' <summary>
    ''' Unload is the last page event, so the connection stays open for Render and every event
    ''' handler.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        DBClose()
    End Sub
    'Load 上同一方法只挂一次: 页面既 AddHandler Load 又 Handles Me.Load/MyBase.Load 时, 各 Page_Load 每次只执行一次
    Private m_lstLoad As List(Of EventHandler)
    ''' <summary>
    ''' Shadows the base Load event so the same handler is attached to MyBase.Load only once. For
    ''' example, a Page_Load wired by Handles and also by AddHandler runs once instead of twice.
    ''' RaiseEvent is empty because the base Page raises MyBase.Load itself.
    ''' </summary>
    Public Shadows Custom Event Load As EventHandler
        AddHandler(ByVal value As EventHandler)
            If m_lstLoad Is Nothing Then m_lstLoad = New List(Of EventHandler)
            ' List.Contains compares delegates by target and method, so a second subscription of
            ' the same method on the same instance is ignored.
            If m_lstLoad.Contains(value) Then Return
            m_lstLoad.Add(value)
            AddHandler MyBase.Load, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            ' Removes the handler from both the tracking list and the base event, so it can be
            ' added again later.
            If m_lstLoad IsNot Nothing Then m_lstLoad.Remove(value)
            RemoveHandler MyBase.Load, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    '2015/12/12 支持多租户系统
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '是否多租户系统？
        Dim bMutil As Boolean
        ' Multi-tenant mode is on when system value 10300 is positive; in that mode the full
        ' request URL must pass Safe_ChkParaJS, otherwise the request is redirected.
        bMutil = (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10300)) > 0)
        If bMutil Then
            If G_objService.Safe_ChkParaJS(Request.Url.ToString) = False Then
                Response.Redirect("../SysForm/SysShowMsg.aspx?MSGID=6000337")
            End If
        End If
        '获取登录参数
        Dim strLoginParaValue As String
        ' Whether LGPara is empty decides between the normal session check and the auto-login
        ' branch further down.
        strLoginParaValue = G_objService.SB_MyTrim(Request("LGPara"))
        Dim strCertCode As String = G_objService.SB_MyTrim(Request("CertCode"))
        Try
            m_strKeyNo = G_objService.SB_MyTrim(Request("MainKey"))
            ' DBCvt_MyValInt returns 0 for a missing or non-numeric MainKey, so "" and "abc" both
            ' fall through to the ViewState fallback.
            m_lKeyID = DBCvt_MyValInt(m_strKeyNo)
            ' Example: a first GET with MainKey=57 stores 57 in ViewState, and a later postback
            ' whose URL lacks MainKey reads 57 back; with neither present the key becomes -1.
            If m_lKeyID < 1 Then
                '2016-01-12
                '解决跳转到子窗口时，附加页面编辑使用时，保存继续新增时，传递Mainkey参数清空的问题
                m_lKeyID = G_objService.SB_MyVal(ViewState(ConVSIDKey))
                If m_lKeyID < 1 Then
                    m_lKeyID = -1
                End If
            Else
                ViewState(ConVSIDKey) = m_lKeyID
            End If
            ' FatherKey follows the same rule: below 1 means none (-1), with no ViewState
            ' fallback.
            m_lFatherID = G_objService.SB_MyVal(Request("FatherKey"))
            If (m_lFatherID < 1) Then
                m_lFatherID = -1
            End If
            Dim lLockForm As Integer
            lLockForm = G_objService.SB_MyVal(Request("ReadOnly"))
            ' Any positive ReadOnly value forces read-only and locks controls at once, before any
            ' PageChkPrvForm call, which can only keep it read-only or lower it.
            If lLockForm > 0 Then
                m_lPrvValue = SysConst.PrvFormOperatorConstants.OP_READONLY
                PageLockForm()
            End If
            m_strSysAttSQL = G_objService.SB_MyTrim(Request("SysAttSQL"))
            If m_strSysAttSQL.Length > 0 Then
                ' Decoding order matters: Base64 first, then URL decoding, then PV_ConvertSQLVar
                ' substitutes variables into the resulting SQL text.
                m_strSysAttSQL = G_objService.PV_ConvertSQLVar(System.Web.HttpUtility.UrlDecode(G_objService.SB_Base64Decode(m_strSysAttSQL)))
            End If
            '身份认证
            If Me.m_bCertKeyID = True Then
                ' The LGPara value is resolved through Sys_GetSysPara(8889, ...), and its fourth
                ' comma item must equal MainKey. A MainKey below 1 passes, and an empty LGPara
                ' always redirects.
                If strLoginParaValue.Length > 0 Then
                    Dim strMyPara As String
                    strMyPara = G_objService.Sys_GetSysPara(8889, 0, strLoginParaValue, "")
                    Dim lMyParaMainKey As Integer
                    lMyParaMainKey = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strMyPara, 4, ","))
                    If m_lKeyID > 0 And m_lKeyID <> lMyParaMainKey Then
                        G_objService.Sys_WriteDebug("CertID", "m_lKeyID=" & m_lKeyID & " lMyParaMainKey=" & lMyParaMainKey)
                        JumpToCertKeyIDFalse()
                    End If
                Else
                    G_objService.Sys_WriteDebug("CertID-8", "m_lKeyID=" & m_lKeyID)
                    JumpToCertKeyIDFalse()
                End If
            End If
            ' With no LGPara the existing session is checked. With LGPara the request tries to log
            ' in automatically from the resolved parameter string.
            If strLoginParaValue.Length = 0 Then
                Dim lConnectStatus As Integer = 0
                ' Redirects only when the check fails and m_bCheckLogin is True. The target page
                ' name comes from LG_GetParaStr(200), and status 11 adds ErrorType=100 and the UID
                ' from LG_GetParaStr(101). Login pages are skipped so that a login page never
                ' redirects to itself.
                If G_objService.Web_CheckConnect(Me, lConnectStatus) = False And m_bCheckLogin = True Then

                    '未登录,而且有强制登录的要求'，
                    '如果出错，需要判断是否是登陆页，否则就弹出消息框
                    If System.Web.HttpContext.Current Is Nothing = False Then
                        Dim lAppType As Integer
                        lAppType = G_objService.SB_MyVal(Request("AppType"))
                        If IsLoginPage(Request.Url.ToString) = False Then
                            If lConnectStatus = 11 Then
                                Response.Redirect("../SysForm/" & G_objService.LG_GetParaStr(200) & "?AppType=" & lAppType.ToString & "&ErrorType=100&UID=" & G_objService.LG_GetParaStr(101))
                            Else
                                Response.Redirect("../SysForm/" & G_objService.LG_GetParaStr(200) & "?AppType=" & lAppType.ToString)
                            End If
                        End If
                    End If
                End If
            Else
                Dim lAppType As Integer = 0
                Dim strUserNo As String = ""
                Dim strUserPwd As String = ""
                Dim lSystemID As Integer = -1
                Dim bCheckMac As Boolean = False
                Dim strLoginUrl As String = ""
                If strLoginParaValue.Length > 0 Then
                    Try
                        ' The resolved string is comma-separated: 1 app type, 2 user number, 3
                        ' password, 4 system id, 5 URL-check flag, 6 expected URL. Errors are
                        ' swallowed, leaving the defaults, so an empty password then leads to the
                        ' redirect below.
                        strLoginParaValue = G_objService.Sys_GetSysPara(8889, 0, strLoginParaValue, "")
                        lAppType = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strLoginParaValue, 1, ","))
                        strUserNo = G_objService.SB_SeperateGetItem(strLoginParaValue, 2, ",")
                        strUserPwd = G_objService.SB_SeperateGetItem(strLoginParaValue, 3, ",")
                        lSystemID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strLoginParaValue, 4, ","))
                        If G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strLoginParaValue, 5, ",")) > 0 Then
                            bCheckMac = True
                        Else
                            bCheckMac = False
                        End If
                        strLoginUrl = G_objService.SB_SeperateGetItem(strLoginParaValue, 6, ",")
                    Catch ex As Exception

                    End Try
                End If
                ' The login is attempted only when there is no current connection. A missing
                ' password redirects straight to the login page, with no login-page test.
                If G_objService.Web_CheckConnect(Me, 0) = False Then
                    '自动登录,登录那里只取值页面地址
                    If strUserPwd.Length > 0 Then
                        If G_objService.LG_Login(strUserNo, strUserPwd, lAppType, Me, strCertCode) = False Then
                            If IsLoginPage(Request.Url.ToString) = False Then
                                Response.Redirect("../SysForm/" & G_objService.LG_GetParaStr(200))
                            End If
                        End If
                    Else
                        Response.Redirect("../SysForm/" & G_objService.LG_GetParaStr(200))
                    End If
                End If
                '判断是否是自己的应用编号
                If m_lKeyID > 0 And m_lKeyID <> lSystemID Then
                    JumpToCertKeyIDFalse()
                End If
                '是否检验地址?
                If (bCheckMac = True) Then
                    If (InStr(Request.Url.ToString, strLoginUrl, CompareMethod.Text) <= 0) Then
                        If IsLoginPage(Request.Url.ToString) = False Then
                            Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=6000332")
                        End If
                    End If
                End If
            End If
            ' Pages that set m_bCheckUSBKey need a non-empty USBKEY session value, or they are
            ' redirected.
            If m_bCheckUSBKey = True Then
                Dim strUSBKey As String
                strUSBKey = G_objService.SB_MyTrim(Session("USBKEY"))
                If strUSBKey.Length = 0 Then
                    Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=6000315")
                End If
            End If
            ' Forced read-only applies when login parameter 1504 equals 100, except on login
            ' pages.
            If IsLoginPage(Request.Url.ToString) = False Then
                '强制只读
                If G_objService.LG_GetParaInt(1504) = 100 Then
                    PageLockForm()
                End If
            End If
            '是否锁屏，此动作需要放在强制只读锁定之后，因为这个语句会锁定页面
            If GetAWErrorValue(G_objService) = 1 And IsLoginPage(Request.Url.ToString) = False Then
                PageLockForm()
            End If
            SetMTControlAttSQL(G_objService, Page.FindControl("Form1"))
        Catch ex As Exception
            ' Response.Redirect aborts the thread with a ThreadAbortException whose message
            ' contains "was being aborted". That text is filtered out so redirects are not logged,
            ' and the runtime re-raises the abort after the Catch, so the redirect still happens.
            If InStr(ex.Message, "was being aborted", CompareMethod.Binary) < 1 Then
                G_objService.Sys_WriteDebug("SysPageBase:Page_Load", ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shared exit for identity mismatches; login pages are exempt so they can still be shown.
    ''' </summary>
    Private Sub JumpToCertKeyIDFalse()
        If IsLoginPage(Request.Url.ToString) = False Then
            Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=6000331")
        End If
    End Sub
    ''' <summary>
    ''' Any error jumps to the handler, which only logs it, so the page goes on running with
    ''' whatever connection state was reached.
    ''' </summary>
    Private Sub DBConnect()
        On Error GoTo DBConnectErrorHandler

        cn = New ADODB.Connection()
        cn.Provider = "MSDataShape"
        cn.Open(G_objService.Sys_ConnString(0))

        ' Commands on this connection may run for up to 300 seconds.
        cn.CommandTimeout = 300
        G_objService.DBConnection = cn

        ' When GetAWErrorValue returns 21, only a message is logged; the connection assigned above
        ' stays on G_objService.
        Select Case GetAWErrorValue(G_objService)
            Case 21
                G_objService.Sys_WriteDebug("DBConnect Error", "无法打开登录 '" & "CargoWeb" & "' 中请求的数据库。登录失败。")
            Case Else
                G_objService.DBConnection = cn
        End Select

        Exit Sub
DBConnectErrorHandler:
        G_objService.Sys_WriteDebug("DBConnect Error", ErrorToString())
    End Sub

    ''' <summary>
    ''' Closes only an open connection, and then clears both the field and the service reference. If
    ''' closing throws, the service reference is cleared and the error is logged.
    ''' </summary>
    Private Sub DBClose()
        Try
            If cn Is Nothing = False Then
                If cn.State = ObjectStateEnum.adStateOpen Then
                    cn.Close()
                    G_objService.DBConnection = Nothing
                    cn = Nothing
                End If
            End If

        Catch ex As Exception
            G_objService.DBConnection = Nothing
            G_objService.Sys_WriteDebug("DBClose Error", ErrorToString())
        End Try
    End Sub
    '页面直接调用的服务方法
    Public Function SB_MyTrim(ByVal oValue As Object) As String
        Return G_objService.SB_MyTrim(oValue)
    End Function
    Public Function SB_MyVal(ByVal oValue As Object) As Double
        Return G_objService.SB_MyVal(oValue)
    End Function
    Public Function DB_GetFieldCaption(ByVal lCapIdx As Integer) As String
        Return G_objService.DB_GetFieldCaption(lCapIdx)
    End Function
    Public Function LG_GetParaStr(ByVal lIdx As Integer) As String
        Return G_objService.LG_GetParaStr(lIdx)
    End Function
    '跳转系统消息
    Public Sub PageJumpShowMSG(ByVal lMSGID As Integer)
        Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=" & lMSGID.ToString)
    End Sub
    ''' <summary>
    ''' Redirects after a save. Type 0 rebuilds the current URL with the new MainKey and keeps every
    ''' other query key; type 1 uses the path, MainKey and strAttURL; type 2 uses strAttURL as
    ''' given. A non-empty strAttURL passed with type 0 is promoted to type 1. Example:
    ''' /a.aspx?MainKey=-1&amp;Mode=2 with key "57" and type 0 becomes
    ''' /a.aspx?MainKey=57&amp;Mode=2.
    ''' </summary>
    Public Sub PageAfterSaveInit(ByVal strKey As String, Optional ByVal strAttURL As String = "", Optional ByVal lURLType As Integer = 0)
        Dim strForWardURL As String = ""
        Dim strAddURL As String = ""
        If strAttURL.Length > 0 And lURLType = 0 Then
            lURLType = 1
        End If
        Try
            Select Case lURLType
                Case 0
                    strAddURL = "?MainKey=" & strKey
                    For i As Integer = 0 To Request.QueryString.Count - 1
                        ' The key match ignores case, so "MAINKEY" is also dropped and replaced by
                        ' the new value.
                        If Request.QueryString.Keys(i).ToLower <> "mainkey" Then
                            strAddURL = strAddURL & "&" & Request.QueryString.Keys(i) & "=" & Request(Request.QueryString.Keys(i))
                        End If
                    Next
                    strForWardURL = Request.Url.GetLeftPart(UriPartial.Path) + strAddURL

                Case 1
                    strAddURL = "?MainKey=" & strKey
                    If strAttURL.Length > 0 Then
                        ' Avoids a doubled separator: "&x=1" is appended as given, while "x=1"
                        ' gets "&" in front.
                        If Left(strAttURL, 1) = "&" Then
                            strForWardURL = Request.Url.GetLeftPart(UriPartial.Path) + strAddURL & strAttURL
                        Else
                            strForWardURL = Request.Url.GetLeftPart(UriPartial.Path) + strAddURL & "&" & strAttURL
                        End If
                    Else
                        strForWardURL = Request.Url.GetLeftPart(UriPartial.Path) + strAddURL
                    End If

                Case 2
                    strForWardURL = strAttURL

            End Select
            ' An unknown lURLType leaves the URL empty, and then no redirect happens.
            If strForWardURL.Length > 0 Then
                Response.Redirect(strForWardURL)
            End If
        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
            G_objService.Sys_WriteDebug("PageAfterSaveInit", ex.Message & "  " & strForWardURL)
        End Try
    End Sub
#End Region
#Region "虚方法"
    ''' <summary>
    ''' A form index of 0 or less returns editable and changes no state. Otherwise the form right
    ''' replaces m_lPrvValue only when it is lower, then OP_OFF redirects to the message page and
    ''' OP_READONLY locks controls. The return value is the form's own right, not the combined
    ''' m_lPrvValue.
    ''' </summary>
    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer) As SysConst.PrvFormOperatorConstants
        Dim lPrv As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.OP_EDITABLE
        If lFormIndex > 0 Then
            lPrv = G_objService.PV_GetFormOPPrv(lFormIndex)
            If lPrv < m_lPrvValue Then
                m_lPrvValue = lPrv
            End If

            '判断权限
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.OP_OFF Then
                PageJumpShowMSG(SysConst.SysMessageConstants.MI_6000320)
            End If
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.OP_READONLY Then
                PageLockForm()
            End If
        End If
        Return lPrv
    End Function
    ''' <summary>
    ''' The list view's FormPrv gets the combined m_lPrvValue, not the returned form right. The list
    ''' view is stored for Render even when no form index is given.
    ''' </summary>
    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer, ByVal oCtlListView As CtlListView) As SysConst.PrvFormOperatorConstants
        Dim lPrv As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.OP_EDITABLE
        If lFormIndex > 0 Then
            lPrv = PageChkPrvForm(lFormIndex)
            oCtlListView.FormPrv = m_lPrvValue
        End If
        m_oCtlListView = oCtlListView
        Return lPrv
    End Function
    ''' <summary>
    ''' The query control is stored first, so Render can add its SQL to m_strPrintSQL.
    ''' </summary>
    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer, ByVal oCtlQry As CtlQuery, ByVal oCtlListView As CtlListView) As SysConst.PrvFormOperatorConstants
        m_oCtlQry = oCtlQry
        Return PageChkPrvForm(lFormIndex, oCtlListView)
    End Function
    ''' <summary>
    ''' Checks rights on a record object instead of the whole form. ObjStatus is read late-bound,
    ''' and a record marked OBJ_KILL returns editable at once. The Return before the label keeps the
    ''' handler for errors only, and an error returns the value reached so far.
    ''' </summary>
    Public Overridable Function PageChkPrvObject(ByVal lFormIndex As Integer, ByVal oObject As Object) As SysConst.PrvFormOperatorConstants
        Dim lPrv As SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.OP_EDITABLE
        On Error GoTo ChkPrvObjectErrorHandler
        If lFormIndex > 0 Then

            '2009/01/05，获取窗体权限改为获取记录权限
            '如果记录被删除, 不检查权限
            If CallByName(oObject, "ObjStatus", CallType.Get) = SysConst.SysObjStatusConstants.OBJ_KILL Then Return lPrv
            lPrv = G_objService.PV_GetObjectPrv(oObject, lFormIndex)
            If lPrv < m_lPrvValue Then
                m_lPrvValue = lPrv
            End If

            '判断权限
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.OP_OFF Then
                PageJumpShowMSG(SysConst.SysMessageConstants.MI_6000320)
            End If
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.OP_READONLY Then
                PageLockForm()
            End If
        End If
        Return lPrv
ChkPrvObjectErrorHandler:
        G_objService.Sys_WriteDebug("PageChkPrvObject", ErrorToString())
        Return lPrv
    End Function
    ''' <summary>
    ''' Bit test on the privilege value at lOPValueIdx (default 19). Example: value 6 with mask 4
    ''' gives 4, so True; with mask 1 it gives 0, so False.
    ''' </summary>
    Public Overridable Function PageChkPrvOperate(ByVal lOPBitIdx As Integer, Optional ByVal lOPValueIdx As Integer = 19) As Boolean
        If (G_objService.PV_GetPreviligeValue(lOPValueIdx) And lOPBitIdx) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    '形成一个原则，只要Lock type == 10 的时候，控件可用
    Public Overridable Function PageChkPrvControl(ByVal lFormIndex As Integer) As Boolean
        Dim iLoop As Integer
        Dim dtTemp As DataTable
        Dim strSQL As String
        Dim oCtl As System.Web.UI.Control
        Dim strCtrlName As String
        Dim iValue As Double
        Try
            ' Reads the control rules for this form and for the current privilege id, taken from
            ' login parameter 1000. Rows with LockType 0 or less are excluded by the query.
            strSQL = "Select ControlName,LockType From SysPrvControl Where LockType>0 And FormListIndex=" & lFormIndex & " And PreviligeID=" & G_objService.LG_GetParaInt(1000)
            dtTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            For iLoop = 0 To dtTemp.Rows.Count - 1
                strCtrlName = G_objService.SB_MyTrim(dtTemp.Rows(iLoop)("ControlName"))
                ' Only direct children of Form1 are matched by ID; controls nested deeper are not
                ' found, and their rows are skipped.
                oCtl = Me.GetControlByName(strCtrlName)
                If Not (oCtl Is Nothing) Then
                    iValue = G_objService.SB_MyVal(dtTemp.Rows(iLoop)("LockType"))
                    If iValue = 10 Then    '可用的
                        LockCtrl(oCtl, False)
                    Else    '禁用的
                        LockCtrl(oCtl, True)
                    End If
                End If
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("PageChkPrvControl", lFormIndex.ToString & "--" & ErrorToString())
        End Try

    End Function
#End Region
#Region "非虚方法"
    ''' <summary>
    ''' Locks the page's direct children and the children of its first control. Deeper descendants
    ''' are reached only if LockCtrl's target handles them itself.
    ''' </summary>
    Public Sub PageLockForm()
        Dim iloop As Integer

        With Me
            For iloop = 0 To .Controls.Count - 1
                LockCtrl(.Controls(iloop), True)
            Next
            If Me.Controls.Count > 0 Then
                For iloop = 0 To Me.Controls(0).Controls.Count - 1
                    LockCtrl(Me.Controls(0).Controls(iloop), True)
                Next
            End If

        End With
    End Sub
    Public Sub PageUnLockForm()
        Dim iloop As Integer

        With Me
            ' Unlocks only the children of the first control, not the page's direct children that
            ' PageLockForm also locks.
            For iloop = 0 To Me.Controls(0).Controls.Count - 1
                LockCtrl(Me.Controls(0).Controls(iloop), False)
            Next
        End With
    End Sub
    Public Sub PageLockCtrl(ByVal oCtl As System.Web.UI.Control)
        LockCtrl(oCtl, True)
    End Sub
    Public Sub PageUnLockCtrl(ByVal oCtl As System.Web.UI.Control)
        LockCtrl(oCtl, False)
    End Sub
    ''' <summary>
    ''' Scans the application-wide G_Running table for the user, ignoring case. The last matching
    ''' row wins and gives "user,LoginTime,RemoteAddr,HostName", and no match gives "".
    ''' </summary>
    Public Function PageLoginUserInfo(ByVal strUserNo As String) As String
        Dim iLoop As Integer
        Dim dtTemp As DataTable
        Dim strInfo As String = ""

        dtTemp = CType(Application("G_Running"), DataTable)
        For iLoop = 0 To dtTemp.Rows.Count - 1
            If UCase(dtTemp.Rows(iLoop)("User")) = UCase(strUserNo) Then
                '2006/06/05 把登录IP改为HostName
                strInfo = strUserNo & "," & dtTemp.Rows(iLoop)("LoginTime") & "," & dtTemp.Rows(iLoop)("RemoteAddr") & "," & dtTemp.Rows(iLoop)("HostName")
            End If
        Next
        Return strInfo
    End Function
#End Region

#Region "内部方法"
    ''' <summary>
    ''' Matches the exact runtime type name, so subclasses of these controls fall to Case Else and
    ''' are left unchanged. Custom controls get Locked and HTML buttons get Disabled, both set
    ''' late-bound, and any failure is only logged.
    ''' </summary>
    Private Sub LockCtrl(ByVal oCtl As System.Web.UI.Control, ByVal bLock As Boolean)
        Try
            Dim strCtlName As String = oCtl.GetType.ToString()
            Select Case strCtlName
                Case "WelraVio.CustomControls.CtlText"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlMT"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlConst"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlNumber"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlDate"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlCheckList"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlListView"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlGridEdit"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "WelraVio.CustomControls.CtlTabExt"
                    CallByName(oCtl, "Locked", vbSet, bLock)
                Case "System.Web.UI.HtmlControls.HtmlInputButton"
                    CallByName(oCtl, "Disabled", vbSet, bLock)
                Case Else
            End Select
        Catch ex As Exception
            G_objService.Sys_WriteDebug("LockCtrl", oCtl.GetType.ToString & "错误!" & ex.Message)
        End Try
    End Sub
#End Region
#Region "2015/12/12 增加Render方法"
    ''' <summary>
    ''' Runs after all events, so SQL and scripts added during Load or postback handlers are
    ''' included. The list view's AttSQL gets the system SQL here, just before it renders. The
    ''' startup script must be registered before MyBase.Render writes the form.
    ''' </summary>
    Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
        If Not m_oCtlQry Is Nothing Then
            m_strPrintSQL = m_strPrintSQL & m_oCtlQry.GetQrySQL()
        End If
        If Not m_oCtlListView Is Nothing Then
            If m_oCtlListView.ListPrvAttSQL.Length > 0 Then
                m_strPrintSQL = m_strPrintSQL & " " & m_oCtlListView.ListPrvAttSQL
            End If
            m_oCtlListView.AttSQL = m_oCtlListView.AttSQL & " " & m_strSysAttSQL
            m_strPrintSQL = m_strPrintSQL & " " & m_strSysAttSQL
        End If
        If m_strExtOnReady.Length > 0 Then
            ClientScript.RegisterStartupScript(Me.GetType, "ExtOnReady", "Ext.onReady(function(){" & m_strExtOnReady & "});", True)
        End If
        MyBase.Render(writer)
    End Sub
#End Region
#Region "强制输入"
    ''' <summary>
    ''' No HttpContext means the page is not serving a request, which this code treats as design
    ''' mode.
    ''' </summary>
    Private Function IsDesignMode() As Boolean
        If System.Web.HttpContext.Current Is Nothing = False Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Needs a positive m_lInputChkIdx and a non-empty control list. The validator calls the client
    ''' function ChkFormInput and is added under the first CtlText in Form1. If there is none, the
    ''' validator is skipped but the check script is still registered.
    ''' </summary>
    Private Sub AddValidatorCtl()
        If m_lInputChkIdx > 0 Then
            m_strChkCtls = SubGetChkEmpty(m_lInputChkIdx)
            If m_strChkCtls.Length > 0 Then
                Try
                    Dim valCtl As New CustomValidator
                    valCtl.ID = "CtlValidator"
                    valCtl.EnableClientScript = True
                    valCtl.ClientValidationFunction = "ChkFormInput"
                    valCtl.Text = ""
                    valCtl.IsValid = True
                    valCtl.Enabled = True
                    valCtl.EnableClientScript = True
                    valCtl.ErrorMessage = ""
                    Dim oCtl As System.Web.UI.Control

                    oCtl = GetControl()
                    If oCtl Is Nothing = False Then
                        oCtl.Controls.Add(valCtl)
                    End If
                    Call SbuMakeFormInputChk(m_strChkCtls)
                Catch ex As Exception
                    G_objService.Sys_WriteDebug("AddValidatorCtl", ErrorToString())
                End Try

            End If
        End If
    End Sub
    ''' <summary>
    ''' strKey is not used. Scripts are concatenated in call order with no de-duplication, so
    ''' calling twice with the same script runs it twice.
    ''' </summary>
    Public Sub PageAddExtOnReadyScritp(ByVal strKey As String, ByVal strScript As String)
        m_strExtOnReady = m_strExtOnReady & strScript
    End Sub
    ''' <summary>
    ''' Compares ToString with the CtlText type name, which relies on the control not overriding
    ''' ToString. Only direct children of Form1 are searched, and the first match wins.
    ''' </summary>
    Private Function GetControl() As System.Web.UI.Control
        Dim oFrom As System.Web.UI.Control
        oFrom = FindControl("Form1")
        If oFrom Is Nothing = False Then
            For i As Integer = 0 To oFrom.Controls.Count - 1
                If oFrom.Controls(i).ToString = "WelraVio.CustomControls.CtlText" Then
                    Return oFrom.Controls(i)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 按控件名获取控件;
    ''' </summary>
    ''' <param name="strCtlName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetControlByName(ByVal strCtlName As String) As System.Web.UI.Control
        ' The comparison ignores case and skips controls without an ID; only Form1's direct
        ' children are searched.
        Dim oFrom As System.Web.UI.Control
        oFrom = FindControl("Form1")
        If oFrom Is Nothing = False Then
            For i As Integer = 0 To oFrom.Controls.Count - 1
                If oFrom.Controls(i).ID IsNot Nothing AndAlso oFrom.Controls(i).ID.ToLower = strCtlName.ToLower Then
                    Return oFrom.Controls(i)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the client function ChkInputValid from the comma list, choosing a check by the first
    ''' two letters of each name, ignoring case. "nm" fails on an empty value or '0'. "mt" fails
    ''' only when _ctlNo is empty and _ctlMain is empty or has no '/' after its first character.
    ''' "ct" reads the combo caption through objAjax. Any failed check appends the control's caption
    ''' and a message, shows an alert and returns false.
    ''' </summary>
    Private Sub SbuMakeFormInputChk(ByVal strCtrls As String)
        Dim strScript As New StringBuilder("")
        strScript.Append("function ChkInputValid(){")
        strScript.Append("var strMsgCtl='';")
        For I As Integer = 1 To G_objService.SB_SeperateGetCount(strCtrls, ",")
            Dim strTemp As String = ""
            Dim strCtl As String = G_objService.SB_SeperateGetItem(strCtrls, I, ",")
            Select Case LCase(Left(strCtl, 2))
                Case "nm"
                    strTemp = "if (document.all('" & strCtl & "_ctlMain').value.length==0 | document.all('" & strCtl & "_ctlMain').value=='0') {strMsgCtl=strMsgCtl+document.all('" & strCtl & "').innerText+' " & G_objService.DB_GetFieldCaption(6000333) & "'}"
                    strScript.Append(strTemp)
                Case "ch"
                    strTemp = "if (_getv(document.all('" & strCtl & "')).length==0){strMsgCtl=strMsgCtl+document.all('" & strCtl & "_lbl').innerText+' " & G_objService.DB_GetFieldCaption(6000334) & "';}"
                    strScript.Append(strTemp)
                Case "mt"
                    strTemp = "if (document.all('" & strCtl & "_ctlNo').value.trim().length==0 && (document.all('" & strCtl & "_ctlMain').value.trim().length==0 || document.all('" & strCtl & "_ctlMain').value.indexOf('/')<=0)) {strMsgCtl=strMsgCtl+document.all('" & strCtl & "').innerText+' " & G_objService.DB_GetFieldCaption(6000334) & "';}"
                    strScript.Append(strTemp)
                Case "ct"
                    strTemp = "if (objAjax.ctlGetCboboxCaption('" & strCtl & "').length==0) {strMsgCtl=strMsgCtl+document.all('" & strCtl & "').firstChild.innerText+' " & G_objService.DB_GetFieldCaption(6000334) & "';}"
                    strScript.Append(strTemp)
                Case Else
                    strTemp = "if (document.all('" & strCtl & "_ctlMain').value.trim().length==0) {strMsgCtl=strMsgCtl+document.all('" & strCtl & "').innerText+' " & G_objService.DB_GetFieldCaption(6000334) & "';}"
                    strScript.Append(strTemp)
            End Select

        Next
        ' Example: for "nmQty,txtName" with both empty, the alert lists both captions and the
        ' function returns false.
        strScript.Append("if(strMsgCtl.length>0){alert(strMsgCtl);return false;}else{return true;}")
        strScript.AppendLine("}")
        'add 2014-01-20 begin
        ClientScript.RegisterStartupScript(Me.GetType, "CheckEmptyNew", strScript.ToString, True)
        'add 2014-01-20 end
    End Sub
    ''' <summary>
    ''' True for any URL containing "syslogin" in any case, even in the query string.
    ''' </summary>
    Private Function IsLoginPage(ByVal strURL As String) As Boolean
        Dim lPos As Integer
        lPos = InStr(strURL.ToLower, "syslogin", CompareMethod.Text)
        If lPos <= 0 Then
            Return (False)
        Else
            Return (True)
        End If
    End Function
    ''' <summary>
    ''' The parameter is a String, so IsDBNull is False and the implicit Integer conversion decides
    ''' the result: "12" gives 12, while "" or "abc" throw and give 0.
    ''' </summary>
    Private Function DBCvt_MyValInt(ByVal oValue As String) As Integer
        Try
            If IsDBNull(oValue) = True Then
                Return 0
            Else
                Return oValue
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The default list is system value lChkIdx. When system value 10135 is positive, a
    ''' SystemSetExt row for the user's department (login parameter 100, quotes doubled) overrides
    ''' it. The first row wins, and no rows or an error fall back to the default.
    ''' </summary>
    Private Function SubGetChkEmpty(ByVal lChkIdx As Integer) As String
        Dim strstr As String = G_objService.DB_GetSystemValue(lChkIdx)
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10135)) > 0 Then
            Try
                Dim dtTemp As DataTable
                dtTemp = G_objService.DB_ExecSelectSQLTable("Select SetValue From SystemSetExt Where MstType=100 And MstIdx=" & lChkIdx & " And DepartmentNo='" & Replace(G_objService.LG_GetParaStr(100), "'", "''") & "'", False)
                If dtTemp.Rows.Count > 0 Then
                    Return G_objService.SB_MyTrim(dtTemp.Rows(0)("SetValue"))
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("系统错误", "请添加表SystemSetExt")
            End Try

        End If
        Return strstr
    End Function
    ''' <summary>
    ''' A plain substring test on m_strChkCtls. That field is filled only in PreRender, so calls
    ''' made earlier in the page life cycle always return False.
    ''' </summary>
    Public Function PageIsCtrlMustInput(ByVal strCtlName As String) As Boolean
        If m_lInputChkIdx > 0 Then
            If InStr(m_strChkCtls, strCtlName) > 0 Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

End Class
