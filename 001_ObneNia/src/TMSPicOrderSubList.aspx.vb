' Reads the trimmed StrURL query value into a public field on each load and does nothing else on
' load.
Imports System.Web
Imports System.Web.UI.WebControls
Imports Fennoza.AWTruckMain
Imports ObneNia.AWConst
Imports WelraVio

Public Class TMSPicOrderSubList
    Inherits SysPageBase
    Public strURL As String
    Public otrans As New TrkTrace
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strURL = G_objService.SB_MyTrim(Request("StrURL"))
    End Sub

End Class
