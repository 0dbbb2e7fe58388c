' Holds order-bill and truck-bill IDs, the order code, the UID and a save flag. Init sets
' m_bCheckLogin to False, and the constructor attaches Page_Load to the Load event.
Imports CalvoBex.CompConst
Imports CalvoBex.DBConst
Imports System.Web
Imports CalvoBex.MyString
Imports CalvoBex.CRVTool
Imports CalvoBex.Encrypt


Partial Public Class ScanOrderOperateList
    Inherits WelraVio.SysPageBase

    Public oOBL As New AWSvcMain.SvcCBWholeBill
    Public strOrderBillCode As String
    Public lTruckBillID As Integer
    Public lOrderBillID As Integer
    Public strUID As String = ""
    Public bSaveOK As Boolean = False

    Public Sub New()
        ' Without a Handles clause, Page_Load would never run on Load without this line.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
End Class
