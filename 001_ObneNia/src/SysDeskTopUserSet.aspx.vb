Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports System.Web.HttpUtility
Imports CalvoBex
Imports WelraVio
Imports WelraVio.CustomControls

Partial Class SysDeskTopUserSet
    Inherits SysPageBase

    Public oEmployee As New Fennoza.AWSysPrevlige.MTEmployee
    Public lPreviligeID As Integer

    ''' <summary>
    ''' Load is wired to Page_Load at construction here rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oEmployee to the service; the first request shows the employee named by MainKey (as
    ''' MTEmployee loads it) or the blank one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oEmployee.SetService(G_objService)
        If Not IsPostBack Then
            If m_strKeyNo.Length > 0 Then
                If oEmployee.LoadFromDB(m_strKeyNo) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oEmployee.ErrorMessage
            Else
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub
    
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web窗体设计器要求该方法调用
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills the controls from oEmployee one way only: employee number, name and active flag.
    ''' </summary>
    Private Sub ShowFrObj()

        mtEmployeeNo.Value = oEmployee.EmployeeNo
        txtEmployeeNameC.Value = oEmployee.EmployeeNameC
        ctValidFlag.Value = oEmployee.ValidFlag

    End Sub

    Private Sub PrvCheck()
    End Sub

End Class
