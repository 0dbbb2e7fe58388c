''' <summary>
''' Edits one user-group record held in oMT. On the first request, Page_Load reads MainKey: with a
''' key it loads that record and copies it into the form controls through ShowFrObj, and without one
''' it starts a blank record. On save, DoSave reads MainKey again. With a key it reloads the record,
''' overwrites it from the controls through SaveToObj, and saves it. Without a key it saves a new
''' record, calls SetPrvToAllUser for the new group and passes the new group number to
''' PageAfterSaveInit. Each failure puts oMT.ErrorMessage into m_strErrorMsg.
''' </summary>
Public Class MTUserGroup
    Inherits WelraVio.SysPageBase
    Public oMT As New Fennoza.AWSysPrevlige.MTUserGroup
    Public lMaintainType As CalvoBex.SysConst.MaintainTypeConstants
    Public lOpType As Integer

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SetService runs on every request, postbacks included, so oMT has the service before
        ' DoSave uses it later in the same request.
        oMT.SetService(G_objService)
        Dim strKey As String = G_objService.SB_MyTrim(Request("MainKey"))
        ' MTType and OPType are parsed on every request. lMaintainType is later sent to
        ' PageAfterSaveInit, so a value of 2 becomes "&MTType=2".
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), CalvoBex.SysConst.MaintainTypeConstants)
        lOpType = CInt(G_objService.SB_MyVal(Request("OPType")))
        ' Only the first request fills the controls. On a postback the controls keep the posted
        ' values, which SaveToObj then reads.
        If Not IsPostBack Then
            If strKey.Length > 0 Then
                If oMT.LoadFromDB(strKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                ' A new record starts with ValidFlag set to 1, so ctValidFlag shows that as its
                ' default.
                oMT.ValidFlag = 1
                ShowFrObj()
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

        ' A non-empty MainKey means the existing record is updated. An empty one means a new
        ' record is inserted.
        If strKey.Length > 0 Then
            ' oMT is a new object on each request, so the record is loaded first and the control
            ' values are then written over it.
            If oMT.LoadFromDB(strKey) = True Then
                SaveToObj()
                If oMT.SaveToDB = True Then
                    '保存成功
                Else
                    ' The update path does not call SetPrvToAllUser or PageAfterSaveInit, and on
                    ' success it leaves the page as it is.
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)
            End If
        Else
            SaveToObj()
            If oMT.SaveToDB = True Then
                ' SetPrvToAllUser runs only after the insert succeeds, and it uses the group
                ' number taken from the form.
                oMT.SetPrvToAllUser(oMT.UserGroupNo)
                Call PageAfterSaveInit(oMT.UserGroupNo, "&MTType=" & CInt(lMaintainType).ToString, 1)
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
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
    Private Sub SaveToObj()
        oMT.UserGroupNo = txtUserGroupNo.Value
        oMT.UserGroupNameC = txtUserGroupNameC.Value
        oMT.UserGroupNameE = txtUserGroupNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.Note = txtNote.Value
        ' PrvLevel is the only field converted here. CInt raises an exception if nmPrvLevel holds
        ' text that is not numeric.
        oMT.PrvLevel = CInt(nmPrvLevel.Value)
        oMT.DepartmentNo = mtDepartmentNo.Value
    End Sub

End Class
