Imports CalvoBex
Imports WelraVio
Imports System.Web.Script.Serialization
Imports AWSvcMain
Imports SelveLio

Partial Class ScanDriverOPRec
    Inherits SysPageBase

    Public oOBL As New SvcCBWholeBill
    Dim oPrc As New SvcOrderProcess

    Public strOrderBillCode As String
    Public lOrderProcessID As Integer
    Public lOrderBillID As Integer

    Public strUID As String = ""

    Public bSaveOK As Boolean = False

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

End Class
