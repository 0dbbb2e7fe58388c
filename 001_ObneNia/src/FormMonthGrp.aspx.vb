' Declares a page holding public caption, data and title strings and a SysMonthGrpRun instance.
' Its constructor attaches Page_Load to the Load event, and Init calls the empty designer method
' and then clears m_bCheckLogin.
Imports System
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports CalvoBex.BaseConst
Imports CalvoBex.BaseFunc
Imports AWSysMonthGrp
Partial Public Class FormMouthGrp
    Inherits WelraVio.SysPageBase
    Public strCaption As String
    Public strData As String
    Public strTitle As String
    Public oMonth As SysMonthGrpRun = New SysMonthGrpRun

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器需要该方法调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
        MyBase.m_bCheckLogin = False
    End Sub

#End Region
End Class
