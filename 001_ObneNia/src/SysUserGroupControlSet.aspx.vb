Imports System.Web.UI.WebControls.WebControl
Imports CalvoBex.SysPage
Imports System.Data.SqlClient
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFunc
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysPrevlige

Partial Public Class SysUserGroupControlSet
    Inherits WelraVio.SysPageBase

    Public oMT As New MTUserGroup
    ''' <summary>
    ''' lKey holds the permission key of the user group being edited, taken from the MainKey
    ''' query value. It is reset on every load, postbacks included.
    ''' </summary>
    Public lKey As Int32

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    '****************************************************************************************
    '   对象属性设置区
    '****************************************************************************************


    '****************************************************************************************
    '   方法定义区
    '****************************************************************************************

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Whatever SB_MyVal returns is passed through CInt. Any result of zero or less takes
        ' the Else branch below.
        lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        If lKey > 0 Then
            ' The filter is SQL text that begins with " And", so it is appended to the list
            ' view's own query and keeps only controls of this key. Because lKey is an Int32,
            ' only digits reach the string; for example, MainKey=12 gives " And
            ' SysPrvControl.PreviligeID=12".
            Ctllistview1.AttSQL = " And SysPrvControl.PreviligeID=" + CStr(lKey)
            Ctllistview1.DoNewUpdate = 1
            Ctllistview2.DoNewUpdate = 1
        Else
            ' Both lists get the same DoNewUpdate setting on either path. Only this branch
            ' also sets Running to False, because without a key there is no PreviligeID filter
            ' for Ctllistview1.
            Ctllistview1.DoNewUpdate = 1
            Ctllistview2.DoNewUpdate = 1

            Ctllistview1.Running = False
            Ctllistview2.Running = False
        End If
        ' This is set after the branch, so it applies whether or not a key was given.
        Ctllistview2.IsMultiGrid = True    '该列表控件会与其他控件组件节点关联
    End Sub


    '****************************************************************************************
    '   函数定义区
    '****************************************************************************************

    Private Sub PrvCheck()

    End Sub

End Class
