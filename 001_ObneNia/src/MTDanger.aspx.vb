Imports System
Imports System.Web
Imports Fennoza.AWSysPrevlige
Imports Fennoza.SelriLio
Imports WelraVio
Imports CalvoBex.SysConst
Imports AWSvcMain


Partial Public Class MTDanger
    Inherits SysPageBase

    ''' <summary>
    ''' Subscribes Page_Load to the page's Load event so that it runs on each request.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler Load, AddressOf Page_Load
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), MaintainTypeConstants)
        lOPType = CInt(G_objService.SB_MyVal(Request("OPType")))
        If Not IsPostBack Then
            PrvCheck()
        End If
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Dangerous-goods object for this page; PrvCheck passes it to the object-level rights check.
    ''' </summary>
    Public oMT As New TsDanger

    Public lMaintainType As MaintainTypeConstants
    Public strKey As String
    Public lOPType As Integer

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

    End Sub

    ''' <summary>
    ''' Checks rights under code 1403 in two steps: first against the oMT object, then for the form
    ''' itself.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1403, oMT)

        'Model权限检查
        PageChkPrvForm(1403)
    End Sub

End Class
