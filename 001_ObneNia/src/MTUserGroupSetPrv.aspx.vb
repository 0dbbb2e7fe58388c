' Saves an existing user group again and pushes its privileges to the group's members. Page_Load
' shows the record named by MainKey, but DoSave reloads that record and saves it without copying
' anything back from the controls. After a successful save, DoSave calls SetPrvToAllUser and then
' sets DocumentLevel to 8888 in every SysPrevilige row linked to an employee in the group. When
' MainKey is empty, the controls stay blank and saving does nothing.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Public Class MTUserGroupSetPrv
    Inherits WelraVio.SysPageBase
    Public oMT As New Fennoza.AWSysPrevlige.MTUserGroup

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        ' The controls are filled only on the first request and are not read during a save.
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        '功能：保存
        '参数：空
        '返回：成功/失败
        Dim strKey As String


        '生成旧的主键以装载对象
        strKey = G_objService.SB_MyTrim(Request("MainKey"))

        If strKey.Length > 0 Then
            If oMT.LoadFromDB(strKey) = True Then
                ' The record is saved exactly as it was loaded, because no control values are
                ' copied into oMT first.
                If oMT.SaveToDB = True Then
                    '保存成功
                    '保存成功的话才将同组其它人的权限也更新
                    oMT.SetPrvToAllUser(oMT.UserGroupNo)

                    ' SysPrevilige rows are matched to employees through MTEmployee.PreviligeID,
                    ' and to the group through SysSetUserGroup.EmployeeNo. Replace doubles each
                    ' single quote in the group number before it goes into the literal, so O'X
                    ' becomes O''X.
                    G_objService.DB_ExecUpdateSQL("update SysPrevilige set DocumentLevel=8888 from MTEmployee,SysSetUserGroup where SysPrevilige.PreviligeID=MTEmployee.PreviligeID and MTEmployee.EmployeeNo=SysSetUserGroup.EmployeeNo and UserGroupNo='" & Replace(oMT.UserGroupNo, "'", "''") & "'", False)
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        End If


    End Function
    Private Sub ShowFrObj()
        txtUserGroupNo.Value = oMT.UserGroupNo
        txtUserGroupNameC.Value = oMT.UserGroupNameC
        txtUserGroupNameE.Value = oMT.UserGroupNameE
        txtRemberCode.Value = oMT.RemberCode
        ctValidFlag.Value = oMT.ValidFlag
        txtNote.Value = oMT.Note
        mtDepartmentNo.Value = oMT.DepartmentNo
        nmPrvLevel.Value = oMT.PrvLevel

    End Sub
End Class
