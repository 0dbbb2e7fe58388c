' Serves as a common base for web pages. Its constructor opens an ADODB connection for each page
' instance and hands it to a shared SysServer helper, and Unload closes it again. On Load it reads
' MainKey, FatherKey, ReadOnly and a Base64 SysAttSQL condition from the request, keeps MainKey
' across postbacks in ViewState, and can check MainKey against an LGPara lookup. The PageChkPrv
' overloads fold each permission result into m_lPrvValue, then redirect to a message page or lock
' controls. They can also register a query control and a list view. Render joins their SQL
' fragments into m_strPrintSQL and emits the buffered Ext.onReady script before base rendering.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.HttpContext
Imports System.IO
Imports System.Security.Cryptography


Public Class SysPageBase
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ViewState key under which MainKey is kept, so a postback without MainKey in the query string
    ''' still knows the record.
    ''' </summary>
    Const ConVSIDKey As String = "VS_IDKey"
    ''' <summary>
    ''' Opened in the constructor and closed in Page_Unload, so it lives only for one request's page
    ''' instance.
    ''' </summary>
    Private cn As ADODB.Connection = Nothing

    Public G_objService As CalvoBex.SysServer = Nothing
    Public m_bCheckLogin As Boolean = True
    Public m_bCheckUSBKey As Boolean = False
    Public m_lPrvValue As CalvoBex.SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.SysOperatorUndefined
    Public m_strPrintSQL As String = ""
    ''' <summary>
    ''' Holds the decoded condition. Render appends it to the list view's AttSQL and to
    ''' m_strPrintSQL.
    ''' </summary>
    Public m_strSysAttSQL As String = "" 'http传入的附加SQL条件

    Public m_strShowMsg As String = ""
    Public m_strErrorMsg As String = ""
    Public m_bMessage As Boolean = False
    ''' <summary>
    ''' Stays -1 when neither the request nor ViewState gives a value of 1 or more.
    ''' </summary>
    Public m_lKeyID As Integer = -1 'http传入的MainKey
    Public m_lFatherID As Integer = -1 'http传入的FatherKey

    '用于自动加入定义权限类型的qrycontrol SQL、ListView筛选、排序到查询语句最后
    Private m_oCtlListView As CustomControls.CtlListView = Nothing
    Private m_oCtlQry As CustomControls.CtlQuery = Nothing

    '自动增加校验公式控件
    Public m_bValidator As Boolean = False
    ''' <summary>
    ''' A subclass sets this to True before Load to require that MainKey matches the value looked up
    ''' from LGPara.
    ''' </summary>
    Public m_bCertKeyID As Boolean = False 'MainKey验证通过

    '扩展
    Dim m_strExtOnReady As String = ""


    ''' <summary>
    ''' The connection is opened only when an HttpContext exists. In a designer there is none, so no
    ''' database access is tried.
    ''' </summary>
    Sub New()
        MyBase.new()
        G_objService = New CalvoBex.SysServer
        If IsDesignMode() = False Then
            DBConnect()
        End If
    End Sub

#Region "页面事件-PageLoad,PageUnload"
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        '------------------------------------------------------------------------------------------
        '用途:   PreRender中，触发一个CUSTOMVALIDATOR，完成该页面所有的控件校验；
        '------------------------------------------------------------------------------------------
    End Sub


    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        '------------------------------------------------------------------------------------------
        '用途:   页面关闭时执行
        '------------------------------------------------------------------------------------------
        DBClose()

    End Sub

    'Load 上同一方法只挂一次: 页面既 AddHandler Load 又 Handles Me.Load/MyBase.Load 时, 各 Page_Load 每次只执行一次
    Private m_lstLoad As List(Of EventHandler)
    ''' <summary>
    ''' Shadows the base Load event so that AddHandler and Handles clauses on pages route through
    ''' here. The same delegate (same target and method) is attached to MyBase.Load at most once.
    ''' RaiseEvent is empty because the base Page raises Load itself.
    ''' </summary>
    Public Shadows Custom Event Load As EventHandler
        AddHandler(ByVal value As EventHandler)
            If m_lstLoad Is Nothing Then m_lstLoad = New List(Of EventHandler)
            If m_lstLoad.Contains(value) Then Return
            m_lstLoad.Add(value)
            AddHandler MyBase.Load, value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            If m_lstLoad IsNot Nothing Then m_lstLoad.Remove(value)
            RemoveHandler MyBase.Load, value
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Runs on every request, including postbacks, before any Page_Load handler a subclass adds
    ''' later in the chain.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------------------------------------------------------------------------------
        '用途:   页面加载时 获取 传入的相关参数，并判断是否是只读等
        '------------------------------------------------------------------------------------------
        Dim lReadOnly As Integer
        Dim strMyParaCheck As String = G_objService.SB_MyTrim(Request("LGPara"))
        Dim strCertCode = G_objService.SB_MyTrim(Request("CertCode"))

        ' MainKey from the query string wins. For example, a first GET with MainKey=42 stores 42
        ' in ViewState, and a postback without MainKey reads 42 back.
        m_lKeyID = G_objService.SB_MyVal(Request("MainKey"))
        If m_lKeyID < 1 Then
            m_lKeyID = G_objService.SB_MyVal(Me.ViewState(ConVSIDKey))
            If m_lKeyID < 1 Then m_lKeyID = -1
        Else
            Me.ViewState(ConVSIDKey) = m_lKeyID
        End If

        m_lFatherID = G_objService.SB_MyVal(Request("FatherKey"))
        '处理只读打开选项 LGPara联动值为0，不检查权限值，直接打开查询，因此也不存在权限只读打开；
        lReadOnly = G_objService.SB_MyVal(Request("ReadOnly"))
        ' Forces read-only and locks the page before any PageChkPrv call. Later checks can only
        ' lower m_lPrvValue further.
        If lReadOnly > 0 Then '权限只读打开
            m_lPrvValue = SysConst.PrvFormOperatorConstants.SysOperatorReadOnly
            PageLockForm()
        End If

        '处理其它附加SQL条件；
        m_strSysAttSQL = G_objService.SB_MyTrim(Request("SysAttSQL"))
        If m_strSysAttSQL.Length > 0 Then
            ' The request carries the condition Base64-encoded. It is decoded here once and used
            ' raw in Render.
            m_strSysAttSQL = G_objService.SB_Base64Decode(m_strSysAttSQL)
        End If


        ' When the check is on, a request without LGPara is always redirected. A request with
        ' LGPara is redirected only if MainKey is positive and differs from item 4 of the
        ' looked-up comma-separated value.
        If m_bCertKeyID Then
            '加密验证通过
            If strMyParaCheck.Length > 0 Then
                Dim strMyPara As String
                Dim lMyParaMainKey As Integer

                strMyPara = G_objService.Sys_GetSysPara(8889, 0, strMyParaCheck, "")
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
    End Sub

    Private Sub JumpToCertKeyIDFalse()
        ' Skips the redirect on the login page itself, so that page keeps loading.
        If IsLoginPage(Request.Url.ToString) = False Then
            Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=" & 6000331)
        End If
    End Sub

    ''' <summary>
    ''' Uses On Error rather than Try. A failure only writes a debug entry and leaves
    ''' G_objService.DBConnection unset or set to an unusable connection.
    ''' </summary>
    Private Sub DBConnect()
        '------------------------------------------------------------------------------------------
        '用途:   打开数据库连接
        '备注:   
        '修改线程连接；
        '否则，一但连接出错后，上级调用ProcessRequest时报错，无法捕获；
        '并导致ErrorLocker死锁，无提示退出；
        '------------------------------------------------------------------------------------------
        On Error GoTo L0

        cn = New ADODB.Connection
        cn.Provider = "MSDataShape"
        cn.Open(G_objService.Sys_ConnString(0), "", "", -1)
        ' 300 seconds, applied to every command run through this connection.
        cn.CommandTimeout = 300
        G_objService.DBConnection = cn
        ' Only when GetAWErrorValue reports 21 is the failure message logged. Any other value
        ' keeps the connection assigned.
        If GetAWErrorValue(G_objService) <> 21 Then
            G_objService.DBConnection = cn
            Return
        End If

        G_objService.Sys_WriteDebug("DBConnect Error", "无法打开登录 'CargoWeb' 中请求的数据库。登录失败。")
        Exit Sub
L0:
        G_objService.Sys_WriteDebug("DBConnect Error", ErrorToString())

    End Sub

    Private Sub DBClose()
        '------------------------------------------------------------------------------------------
        '用途:   关闭数据库
        '------------------------------------------------------------------------------------------
        Try
            ' State 1 is ADO's open state. A connection that never opened is left alone, and cn is
            ' not cleared in that case.
            If cn IsNot Nothing AndAlso cn.State = 1 Then
                cn.Close()
                G_objService.DBConnection = Nothing
                cn = Nothing
            End If
        Catch ex As Exception
            ' Even when Close throws, the helper no longer points at the connection.
            G_objService.DBConnection = Nothing
            G_objService.Sys_WriteDebug("DBClose Error", ErrorToString())
        End Try
    End Sub

#End Region

#Region "通用方法"
    ' ----------------------------===============
    ' 方法名称   :PageJumpShowMSG
    ' 功能说明   :页面跳转到显示消息窗口
    ' 参数说明   :lMSGID:消息号
    ' ----------------------------===============
    Sub PageJumpShowMSG(ByVal lMSGID As Integer)
        ' Response.Redirect ends the current response, so code after a call to this method does
        ' not run.
        Response.Redirect("../sysform/SysShowMsg.aspx?MSGID=" & CStr(lMSGID))
    End Sub

    ''' <summary>
    ''' Redirects back after a save. Non-empty strAttURL with lURLType 0 is promoted to 1. If
    ''' lURLType is outside 0 to 2, or it is 2 with an empty strAttURL, no redirect happens.
    ''' </summary>
    Sub PageAfterSaveInit(ByVal strKey As String, Optional ByVal strAttURL As String = "", Optional ByVal lURLType As Integer = 0)
        '----------------------------===============
        ' 修改附加参数，完整传递原来参数，以前参数丢失；
        ' 传2个参数：附加查询条件，附加URL类型
        ' 默认0：仅附加列表区参数SQL
        '----------------------------===============

        Dim strRet As String
        Dim strAPP As String
        strRet = ""
        strAPP = ""


        If strAttURL.Length > 0 And lURLType = 0 Then lURLType = 1

        Select Case lURLType
            Case 0 '仅附加列表区参数SQL
                strAPP = "?MainKey=" & strKey
                Dim i As Integer
                ' Copies every other query-string key with its Request.Item value. For example,
                ' Edit.aspx?MainKey=5&Mode=2 with strKey 9 becomes Edit.aspx?MainKey=9&Mode=2.
                For i = 0 To Request.QueryString.Count - 1
                    If Request.QueryString.Keys(i).ToLower <> "mainkey" Then
                        strAPP = strAPP & "&" & Request.QueryString.Keys(i) & "=" & Request.Item(Request.QueryString.Keys(i))
                    End If

                Next
                strRet = Request.Url.GetLeftPart(UriPartial.Path) & strAPP


            Case 1 '附加列表区参数SQL及 附加查询语句到url
                strAPP = "?MainKey=" & strKey

                ' Avoids a doubled separator. Both "Type=3" and "&Type=3" give ?MainKey=9&Type=3.
                If Mid(strAttURL, 1, 1) = "&" Then
                    strRet = Request.Url.GetLeftPart(UriPartial.Path) & strAPP & strAttURL
                Else
                    strRet = Request.Url.GetLeftPart(UriPartial.Path) & strAPP & "&" & strAttURL
                End If


            Case 2 '直接URL字符串
                strRet = strAttURL

        End Select

        If strRet.Length > 0 Then
            Response.Redirect(strRet)
        End If

    End Sub

    ''' <summary>
    ''' Returns the form's own privilege, while m_lPrvValue keeps the lowest value seen so far. If
    ''' lFormIndex is 0 or less, nothing is checked and Undefined is returned.
    ''' </summary>
    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer) As CalvoBex.SysConst.PrvFormOperatorConstants
        '------------------------------------------------------------------------------------------
        '备注:   检查FormIndex权限，如果没有权限，跳转到消息页面；只读时锁定页面。
        '        该函数，仅应用于过程中的如保存过程时，查找时检查权限等。
        '    参数： lFormIndex - 窗体编号
        '------------------------------------------------------------------------------------------
        Dim lFormOPPrv As CalvoBex.SysConst.PrvFormOperatorConstants = SysConst.PrvFormOperatorConstants.SysOperatorUndefined

        ' 设置PageControls权限
        If lFormIndex > 0 Then
            lFormOPPrv = G_objService.PV_GetFormOPPrv(lFormIndex)
            If lFormOPPrv < m_lPrvValue Then m_lPrvValue = lFormOPPrv
            ' Tests the accumulated value, not just this form's result, so an earlier lower result
            ' also triggers the redirect or lock.
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.SysOperatorNone Then
                PageJumpShowMSG(6000320)
            End If

            If m_lPrvValue = SysConst.PrvFormOperatorConstants.SysOperatorReadOnly Then
                PageLockForm()
            End If
        End If

        Return lFormOPPrv
    End Function

    ''' <summary>
    ''' Passes the accumulated privilege to the list view. It stores the list view for Render even
    ''' when lFormIndex is 0 or less.
    ''' </summary>
    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer, ByVal oCtlListView As CustomControls.CtlListView) As CalvoBex.SysConst.PrvFormOperatorConstants
        '----------------------------===============
        ' 方法名称   : PageChkPrvForm
        ' 功能说明   : 检查网页权限，但限制ListView数据
        ' 参数说明   : lFormIndex:页面索引编号
        '              oCtlListView:需要过滤的控件listview
        ' ----------------------------===============
        Dim lFormOPPrv = SysConst.PrvFormOperatorConstants.SysOperatorUndefined
        ' 设置PageControls权限
        If lFormIndex > 0 Then
            lFormOPPrv = PageChkPrvForm(lFormIndex)
            oCtlListView.FormPrv = m_lPrvValue
        End If
        m_oCtlListView = oCtlListView

        Return lFormOPPrv
    End Function

    Public Overridable Function PageChkPrvForm(ByVal lFormIndex As Integer, ByVal oCtlQry As CustomControls.CtlQuery, ByVal oCtlListView As CustomControls.CtlListView) As CalvoBex.SysConst.PrvFormOperatorConstants
        '----------------------------===============
        ' 方法名称   : PageChkPrvForm
        ' 功能说明   : 检查网页权限，但限制ListView数据
        '              通过QueryControl创建CtlListControl时训求附加Qry控件定义的SQL；
        '              由于Qry属性函数调用在RENDER之后，因此，FORM设置附加SQL无效
        ' 参数说明   : lFormIndex:页面索引编号
        '              oCtlListView:需要过滤的控件listview
        ' ----------------------------===============

        m_oCtlQry = oCtlQry
        ' The query control is stored before the form check, so Render includes its SQL even if
        ' the check redirects nothing.
        Return PageChkPrvForm(lFormIndex, oCtlListView)

    End Function

    Public Overridable Function PageChkPrvObject(ByVal lFormIndex As Integer, _
                             ByVal oObject As System.Object) As CalvoBex.SysConst.PrvFormOperatorConstants
        '------------------------------------------------------------------------------------------
        '备注:   检查oObject权限，如果没有权限，跳转到消息页面；只读时锁定页面。
        '        该函数，仅应用于过程中的如保存过程时，查找时检查权限等。
        '------------------------------------------------------------------------------------------

        'Object权限检查：
        '控制Object可见性；
        'Object权限必须排列在PV_Form权限设置之后。
        '先控制可见性，Object的访问优先于只读访问；

        PageChkPrvObject = SysConst.PrvFormOperatorConstants.SysOperatorUndefined
        ' Any error, such as an object without an ObjStatus member, is logged at L0 and leaves the
        ' return at Undefined or the value already fetched.
        On Error GoTo L0

        If lFormIndex > 0 Then
            ' Late-bound read. An object whose status is None returns Undefined without changing
            ' m_lPrvValue.
            If CallByName(oObject, "ObjStatus", CallType.Get) = SysConst.SysObjStatusConstants.SysObjStatusNone Then
                Exit Function
            End If

            PageChkPrvObject = G_objService.PV_GetObjectPrv(oObject, lFormIndex)
            If PageChkPrvObject < m_lPrvValue Then m_lPrvValue = PageChkPrvObject
            If m_lPrvValue = SysConst.PrvFormOperatorConstants.SysOperatorNone Then
                PageJumpShowMSG(6000320)
            End If

            If m_lPrvValue = SysConst.PrvFormOperatorConstants.SysOperatorReadOnly Then
                PageLockForm()
            End If

        End If

        Exit Function
L0:
        G_objService.Sys_WriteDebug("PageChkPrvObject", ErrorToString())
    End Function


    ''' <summary>
    ''' Treats the privilege value as a bit mask. For example, a value of 6 with lOPBitIdx 4 gives 4
    ''' and True, and with lOPBitIdx 1 gives 0 and False.
    ''' </summary>
    Public Overridable Function PageChkPrvOperate(ByVal lOPBitIdx As Integer, Optional ByVal lOPValueIdx As Integer = 19) As Boolean
        '----------------------------===============
        ' 方法名称   : PageChkPrvOperate
        ' 功能说明   : 操作权限，直接比较，改为Page可终盖
        ' 参数说明   : lOPBitIdx:特定值的值
        '              lOPValueIdx:操作权限类型编号
        ' ----------------------------===============
        Dim bReturn As Boolean
        If G_objService.PV_GetPreviligeValue(lOPValueIdx) And lOPBitIdx Then
            bReturn = True
        Else
            bReturn = False
        End If
        Return bReturn
    End Function

    Public Overridable Function PageChkPrvControl(ByVal lFormIndex As Integer) As Boolean
        '----------------------------===============
        ' 方法名称   : PageChkPrvControl
        ' 功能说明   : 检查窗体上所有控件的权限锁定情况
        '              目前，LockControl如果设置未锁定，将直接打开；
        '              但，V4_SYS_LOCK中设置的锁定，必须锁定；因此，将两个分别设置
        ' 参数说明   : lFormIndex:窗体ID
        ' ----------------------------===============
        Dim rsPrvControl As ADODB.Recordset, oCtl As Control

        ' Errors from the query or from locking are logged, not thrown.
        Try
            ' 过滤出锁定控件 LockType=2 为鼠标锁定
            rsPrvControl = G_objService.DB_ExecSelectSQL("Select ControlName,LockType From SysPrvControl " & _
                                                            "Where LockType>0 And FormListIndex=" & lFormIndex & _
                                                            " And PreviligeID=" & G_objService.LG_GetParaInt(1000), False)
            ' Only direct children of Form1 are matched by ID, case-insensitively. Rows naming
            ' controls not found there are skipped.
            While Not rsPrvControl.EOF()
                ' 锁定指定的Control,FORM下
                oCtl = GetControlByName(G_objService.SB_MyTrim(rsPrvControl.Fields("ControlName").Value))

                If oCtl IsNot Nothing Then
                    Dim lCtlLockType As Double = G_objService.SB_MyVal(rsPrvControl.Fields("LockType").Value)
                    ' 可做进一步的划分，目前笼统的解锁 : 解锁只有解除鼠标锁，而不可以解除开发程序中设置的"只读锁"
                    If lCtlLockType = 10 Then
                        LockCtrl(oCtl, False) '解锁
                    Else
                        LockCtrl(oCtl, True)
                    End If
                End If
                rsPrvControl.MoveNext()
            End While
            rsPrvControl.Close()
        Catch ex As Exception
            G_objService.Sys_WriteDebug("PageChkPrvControl", lFormIndex.ToString & "--" & ErrorToString())
        End Try
    End Function

    ''' <summary>
    ''' Passes the index straight to the service and returns its result unchanged.
    ''' </summary>
    Public Function PageInputCheck(ByVal lSysIdx As Integer) As String
        Return G_objService.CK_GetFormInputChk(lSysIdx)
    End Function

    ''' <summary>
    ''' Locks the page's top-level controls, then the children of the first top-level control.
    ''' Deeper nesting is not visited.
    ''' </summary>
    Public Sub PageLockForm()
        '----------------------------===============
        ' 方法名称   : LockForm
        ' 功能说明   : 锁定窗体
        ' 参数说明   : immediately锁定
        ' ----------------------------===============
        Dim i As Integer

        '------------------设置各个控件----------------------------------
        If Me.Controls.Count > 0 Then
            For i = 0 To Me.Controls.Count - 1
                LockCtrl(Me.Controls(i), True)
            Next
        End If

        If Me.Controls.Count > 0 Then
            For i = 0 To Me.Controls(0).Controls.Count - 1
                LockCtrl(Me.Controls(0).Controls(i), True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Unlocks only the children of the first top-level control.
    ''' </summary>
    Public Sub PageUnLockForm()
        '----------------------------===============
        ' 方法名称   : UnLockForm
        ' 功能说明   : 解锁窗体
        ' 参数说明   : immediately解锁
        ' ----------------------------===============
        Dim i As Integer

        '------------------设置各个控件----------------------------------
        If Me.Controls(0).Controls.Count > 0 Then
            For i = 0 To Me.Controls(0).Controls.Count - 1
                LockCtrl(Me.Controls(0).Controls(i), False)
            Next
        End If

    End Sub


    Public Sub PageLockCtrl(ByVal oCtl As System.Web.UI.Control)
        ' 锁定单个指定的Control,锁定后只读
        LockCtrl(oCtl, True)
    End Sub

    Public Sub PageUnLockCtrl(ByVal oCtl As System.Web.UI.Control)
        ' 解锁单个指定的Control
        LockCtrl(oCtl, False)
    End Sub

    ''' <summary>
    ''' Reads the application-wide table of running sessions. If several rows match the user
    ''' case-insensitively, the last one wins. The result is user, login time, address and host
    ''' joined by commas.
    ''' </summary>
    Public Function PageLoginUserInfo(ByVal strUserNo As String) As String
        ' 获取指定用户的登录信息：用户,登录时间,登录地址,登录主机
        ' 如不存在，返回空串""
        Dim lIndex As Integer, dtLogin As DataTable
        Dim strLoginInfo As String = ""
        dtLogin = Application("G_Running")

        For lIndex = 0 To dtLogin.Rows.Count - 1
            If UCase(dtLogin.Rows(lIndex).Item("User")) = UCase(strUserNo) Then
                strLoginInfo = strUserNo & "," & dtLogin.Rows(lIndex).Item("LoginTime") & "," & dtLogin.Rows(lIndex).Item("RemoteAddr") & "," & dtLogin.Rows(lIndex).Item("HostName")
            End If
        Next

        Return strLoginInfo
    End Function

    ''' <summary>
    ''' Dispatches on the full runtime type name. Custom controls get Locked, and HTML input buttons
    ''' get Disabled. Any other type, including subclasses with different names, is left unchanged.
    ''' </summary>
    Private Sub LockCtrl(ByVal oCtl As System.Web.UI.Control, ByVal bLock As Boolean)
        '------------------------------------------------------------------------------------------
        ' 按控件类型设置Locked或Disabled属性
        '------------------------------------------------------------------------------------------
        Try
            Select Case oCtl.GetType.ToString

                '核心控件：文本框
                Case "WelraVio.CustomControls.CtlText"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)
                Case "WelraVio.CustomControls.CtlMT"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)
                Case "WelraVio.CustomControls.CtlConst"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)
                Case "WelraVio.CustomControls.CtlNumber"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)
                Case "WelraVio.CustomControls.CtlDate"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)

                    '核心控件：选择框
                Case "WelraVio.CustomControls.CtlCheckList"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)

                    '控件：表格 核心控件
                Case "WelraVio.CustomControls.CtlListView"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)
                Case "WelraVio.CustomControls.CtlGridEdit"
                    CallByName(oCtl, "Locked", CallType.Set, bLock)

                    ' Buttons
                Case "System.Web.UI.HtmlControls.HtmlInputButton"
                    CallByName(oCtl, "Disabled", CallType.Set, bLock)

            End Select
        Catch exp As Exception
            G_objService.Sys_WriteDebug("LockCtrl", oCtl.GetType.ToString & "错误!" & exp.Message)
        End Try

    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If m_oCtlQry IsNot Nothing Then
            ' Collected in Render, after load and event handlers have run, so their changes to the
            ' query control and list view are included.
            m_strPrintSQL = m_strPrintSQL & m_oCtlQry.GetQrySQL
        End If

        If m_oCtlListView IsNot Nothing Then
            If m_oCtlListView.ListPrvAttSQL.Length > 0 Then
                m_strPrintSQL = m_strPrintSQL & " " & m_oCtlListView.ListPrvAttSQL
            End If

            ' The decoded request condition is appended both to the list view's own filter and to
            ' the print SQL, each after a space.
            m_oCtlListView.AttSQL = m_oCtlListView.AttSQL & " " & m_strSysAttSQL
            m_strPrintSQL = m_strPrintSQL & " " & m_strSysAttSQL
        End If

        '扩展
        If m_strExtOnReady.Length > 0 Then
            ' All buffered fragments run inside one Ext.onReady callback, registered once under
            ' the key ExtOnReady.
            Me.ClientScript.RegisterStartupScript(Me.GetType, "ExtOnReady", "Ext.onReady(function(){" & m_strExtOnReady & "});", True)
        End If

        MyBase.Render(writer) '必须加这一行，默认会调用所有控件绘制自已
    End Sub

    Private Function IsDesignMode() As Boolean
        If HttpContext.Current IsNot Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Does nothing unless m_bValidator is True. The client check calls a ChkFormInput script
    ''' function, which the page must supply.
    ''' </summary>
    Public Sub AddValidatorCtl()
        If m_bValidator Then
            Try
                Dim oValidator As New CustomValidator
                Dim oCtl As Control
                oValidator.ID = "CtlValidator"
                oValidator.EnableClientScript = True
                oValidator.ClientValidationFunction = "ChkFormInput"
                oValidator.Text = ""
                oValidator.IsValid = True
                oValidator.Enabled = True
                oValidator.EnableClientScript = True
                oValidator.ErrorMessage = ""
                ' The validator is placed inside the first CtlText found, not on the form. With no
                ' such control it is not added.
                oCtl = GetControl()
                If oCtl IsNot Nothing Then
                    oCtl.Controls.Add(oValidator)
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("AddValidatorCtl", ErrorToString())
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fragments are concatenated in call order with no separator. Anything added after Render is
    ''' not emitted.
    ''' </summary>
    Public Sub PageAddExtOnReadyScritp(ByVal strKey As String, ByVal strScript As String)
        m_strExtOnReady += strScript
    End Sub

    Private Function GetControl() As Control
        Dim oCtlForm As Control
        Dim i As Integer
        oCtlForm = FindControl("Form1")
        If oCtlForm Is Nothing = False Then
            For i = 0 To oCtlForm.Controls.Count - 1
                ' Compares against Object.ToString, which by default gives the type's full name.
                If oCtlForm.Controls(i).ToString = "WelraVio.CustomControls.CtlText" Then
                    Return oCtlForm.Controls(i)
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function GetControlByName(ByVal strCtlName As String) As Control
        Dim oCtlForm As Control
        Dim i As Integer
        oCtlForm = FindControl("Form1")
        If oCtlForm Is Nothing = False Then
            For i = 0 To oCtlForm.Controls.Count - 1
                If oCtlForm.Controls(i).ID IsNot Nothing AndAlso oCtlForm.Controls(i).ID.ToLower = strCtlName.ToLower Then
                    Return oCtlForm.Controls(i)
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function IsLoginPage(ByVal strURL As String) As Boolean
        ' Case-insensitive substring test, so any URL containing syslogin anywhere counts as the
        ' login page.
        If InStr(strURL.ToLower, "syslogin", CompareMethod.Text) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


#End Region

End Class
