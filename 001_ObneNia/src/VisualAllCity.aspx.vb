' Declares a page class whose Load handler does nothing, leaving requests to default
' System.Web.UI.Page processing.
Imports System.Drawing.Color
Imports CalvoBex.AWFun
Imports CalvoBex.MTTable
Imports dotnetCHARTING
Imports System.Data.OleDb
Imports AWSysWeb.ClientScript

Public Class VisualAllCity
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
