Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Public Class TMSStowageCountryOrder
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' This Load handler is empty, so the page performs no server-side work of its own on each
    ''' request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
