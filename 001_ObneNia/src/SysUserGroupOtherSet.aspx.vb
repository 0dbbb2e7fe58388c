Imports System.Web.UI.WebControls.WebControl
Imports CalvoBex.SysPage
Imports System.Data.SqlClient
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFunc
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysPrevlige

Partial Public Class SysUserGroupOtherSet
    Inherits WelraVio.SysPageBase

    Public oMT As New MTUserGroup
    ''' <summary>
    ''' lKey holds the permission key from the MainKey query value and is reset on every load,
    ''' postbacks included.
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
        ' CInt turns the result of SB_MyVal into the key. Zero or less selects the Else
        ' branch.
        lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        If lKey > 0 Then
            ' Three fragments are joined into one condition. It links SysPrvAllItem to
            ' SysPrvAllDetail through PrvAllItemID, keeps rows with ValidFlag=1, and limits
            ' them to this key; for example, lKey=7 ends the text with " And PreviligeID=7".
            Ctllistview1.AttSQL = " And SysPrvAllItem.PrvAllItemID=SysPrvAllDetail.PrvAllItemID " & _
                                  " And ValidFlag=1" & _
                                  " And PreviligeID=" + CStr(lKey)
            ' The button named BtnAdd runs the client script DoChange() when clicked. Its
            ' caption is the text for field caption 50261503 written twice with a comma
            ' between. It is added only when a key is present.
            Ctllistview1.AddBtn("BtnAdd", G_objService.DB_GetFieldCaption(50261503) & "," & G_objService.DB_GetFieldCaption(50261503), "DoChange()", False, 70, False)
            ' Ctllistview2 is filtered only by ValidFlag=1, not by the key, so it lists every
            ' valid item.
            Ctllistview2.AttSQL = " And ValidFlag=1"
            Ctllistview1.DoNewUpdate = 1
            Ctllistview2.DoNewUpdate = 1
        Else
            Ctllistview1.DoNewUpdate = 1
            Ctllistview2.DoNewUpdate = 1

            ' Both lists stop running when there is no key, so neither is filtered by
            ' PreviligeID on this path.
            Ctllistview1.Running = False
            Ctllistview2.Running = False
        End If
        Ctllistview2.IsMultiGrid = True    '该列表控件会与其他控件组件节点关联
    End Sub


    '****************************************************************************************
    '   函数定义区
    '****************************************************************************************

    Private Sub PrvCheck()

    End Sub

End Class
