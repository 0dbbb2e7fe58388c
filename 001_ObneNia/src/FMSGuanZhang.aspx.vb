Imports Fennoza.AWFinMain
Imports System.Web.Script.Serialization
Imports WelraVio
Imports CalvoBex
Imports CalvoBex.SvrFunc
Imports AWConYard

Partial Public Class FMSGuanZhang
    Inherits SysPageBase
    Protected lOpType As Integer
    Protected strTitle As String
    Protected oFin As New FinVoucher

    Public ZhangQi As String
    Public Times As String

    ''' <summary>
    ''' Subscribes Page_Load to Load as each page instance is created, so it runs on every request,
    ''' postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub
End Class
