Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports CalvoBex
Imports CalvoBex.Exception
Imports CalvoBex.PublicVariable
Imports CalvoBex.PublicFun
Imports AWSvcMain
Imports WelraVio.PageBase
Public Class ScanAttitudeRec
    Inherits WelraVio.SysPageBase

    Public oOBL As SvcCBWholeBill = New SvcCBWholeBill
    Private oPrc As SvcOrderProcess = New SvcOrderProcess
    Public strOrderBillCode As String
    Public lOrderProcessID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objRequest As System.Web.HttpRequest = Request
        lOrderBillID = CInt(G_objService.SB_MyVal(objRequest("OrderBillID")))
        lOrderProcessID = CInt(G_objService.SB_MyVal(objRequest("OrderProcessID")))
        strUID = G_objService.SB_MyTrim(objRequest("UID"))
        If Not IsPostBack Then
            Return
        End If
    End Sub
    '带入初始化
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
        AddHandler ImageButton1.Click, AddressOf ImageButton1_ServerClick
    End Sub


End Class
