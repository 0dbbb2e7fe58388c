Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Public Class TMSStowageCountry
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The Load handler has no body, so the page output comes entirely from its markup and the base
    ''' page class.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
