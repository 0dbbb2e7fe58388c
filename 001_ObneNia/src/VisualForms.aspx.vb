' Page that clears the inherited m_bCheckLogin flag during Init and, during Load, reads system
' value 21030 into the public strUrlBase.
Imports System.Drawing.Color
Imports CalvoBex.AWFun
Imports CalvoBex.MTTable
Imports dotnetCHARTING
Imports System.Data.OleDb
Imports AWSysWeb.ClientScript

Public Class VisualForms
    Inherits WelraVio.SysPageBase
    Public strUrlBase As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strUrlBase = G_objService.DB_GetSystemValue(21030)
    End Sub

End Class
