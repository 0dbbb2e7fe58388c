Imports System.Web.UI.Page
Imports System.Data.SqlClient
Imports WelraVio

Imports Fennoza.AWSysScript
Imports Fennoza.AWWMSMain
Imports Fennoza.DorneZo
Imports Fennoza.AWFinMain
Partial Public Class SvcBreakRateInvChkAcc
    Inherits SysPageBase

    Public oInvo As New SvcInvoice
    Public oHBL As New DorneZo.SvcCBPartBill
    Public lChkAccID As Integer
    Public lCDType As Integer
    Public strFeeIDs As String
    ''' <summary>
    ''' Starts at -1, unlike the invoice-choice page whose lOK starts at 0, so code here must treat
    ''' -1 as its initial state.
    ''' </summary>
    Public lOK As Integer = -1

    Public strName As String = ""


End Class
