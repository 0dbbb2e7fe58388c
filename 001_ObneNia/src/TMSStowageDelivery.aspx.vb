Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Public Class TMSStowageDelivery
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The Load handler is empty, so this page's behaviour comes only from the markup and the
    ''' inherited base page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
