Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports CalvoBex
''' <summary>
''' Page class for the truck bill list; its Load handler is empty, so the code-behind adds no
''' behavior to the query and list view controls.
''' </summary>
Public Class SysTreeTruckBillList
    Inherits WelraVio.SysPageBase


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
