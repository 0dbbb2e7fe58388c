Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Partial Class TMSStowagePre
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Page_Load is empty, so the page renders only its form markup and runs no server code on
    ''' load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
