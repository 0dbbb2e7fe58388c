Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFun
Imports CalvoBex.SysFileStr
Imports Fennoza.AWSysPrevlige
Imports Newtonsoft.Json

Public Class SysMonthTabDtlAdd
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Read from the MyID query value only on the first request; each postback builds a new page
    ''' instance, so there it keeps its default 0.
    ''' </summary>
    Public lTabID As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            lTabID = G_objService.SB_MyVal(Request("MyID"))
        End If
        Ctllistview1.DoNewUpdate = 1
        Ctllistview1.AttSQL = ""
        ' The button's caption is the looked-up field caption plus a comma, and clicking it runs
        ' the client script DoAdd() instead of posting back.
        Ctllistview1.AddBtn("BtnAdd", G_objService.DB_GetFieldCaption(52500401) & ",", "DoAdd()", True, 0, False)
        PrvCheck()
    End Sub
    Private Sub PrvCheck()
        PageChkPrvForm(Ctllistview1.FormIndex, Ctllistview1)
    End Sub
End Class
