' Page class for order process scanning that holds a whole bill service, bill code, truck and
' order bill IDs, UID and a save flag; its constructor attaches Page_Load to Load, and Page_Init
' clears m_bCheckLogin.
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.CallType
Imports Newtonsoft.Json
Imports CalvoBex.Utility.DebugFileAsString
Imports System.Web.UI

Partial Public Class ScanOrderProcess
    Inherits WelraVio.SysPageBase

    Public oOBL As New AWSvcMain.SvcCBWholeBill
    Public strOrderBillCode As String
    Public lTruckBillID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

End Class
