Option Strict Off
Option Explicit On

Imports AWSysWeb.AWSysEnvi
Imports CalvoBex.AWDataDefBase

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


''' <summary>
''' Code-behind for the house bill status page, which adds no logic of its own to the inherited page
''' base; its flag, date, person and number controls come from the partial class.
''' </summary>
Public Class FMSHBLStatusRec
    Inherits WelraVio.SysPageBase


#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动用于 Web 窗体设计器所必需的下面这行代码
        '使用 Web 窗体设计器可修改本代码。
        'CODEGEN: Web 窗体设计器要求使用此方法调用
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Empty, so nothing is loaded into the status controls here on first load or postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '在此处放置初始化页面的用户代码
    End Sub

End Class
