Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Public Class TMSStowageCity
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Page_Load is empty, so this page serves only its markup and runs no server code on load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
