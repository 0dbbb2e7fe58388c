Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Data.SqlClient
Imports CalvoBex
Imports AWFinBase
Imports WelraVio
Imports AWWebConst
Imports DorneZo
Partial Public Class TMSSetCompNum
    Inherits SysPageBase
    Public oRailWay As New WMSRailway
    Public strIDs As String
    ''' <summary>
    ''' lOK starts at -1 and keeps that value until other code on the page assigns it.
    ''' </summary>
    Public lOK As Int32 = -1
    Public strMyTitle As String = "承运商实际赔偿数量"

    Public Sub New()
        ' Page_Load is attached in the constructor rather than through a Handles clause, so it
        ' runs on every request to this page.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
