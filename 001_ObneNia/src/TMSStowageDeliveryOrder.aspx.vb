Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Public Class TMSStowageDeliveryOrder
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The Load handler does nothing, so each request or postback renders the markup without
    ''' server-side processing here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
