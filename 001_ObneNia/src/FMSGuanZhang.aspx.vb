' Runs a finance period close, cancel or redo, chosen by the OPType request value. Page_Load
' rereads the op type and the stored period on every request, so the save handler sees them on
' postback. Saving calls the matching voucher method with the form's period and date.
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

    'OPType: 0-关账 1-取消关账 2-重新关账; 上次关账日期与账期在系统设置10800/10801
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oFin.SetService(G_objService)
        lOpType = G_objService.SB_MyVal(Request("OPType"))
        ' Choose is 1-based, so the index is the op type plus one: type 2 selects 重新关账.
        strTitle = Choose(lOpType + 1, "关账", "取消关账", "重新关账")
        ZhangQi = G_objService.DB_GetSystemValue(10801)
        Times = G_objService.DB_GetSystemValue(10800)
        ' Defaults are filled only on first load, so the user's edits survive the postback.
        If Not IsPostBack Then
            txtZhangqi.Value = ZhangQi
            dtCloseDate.Value = Now
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bOK As Boolean
        ' Any value other than 1 or 2, including 0, performs a close.
        Select Case lOpType
            Case 1 : bOK = oFin.CancelGuanZhang(txtZhangqi.Value)
            Case 2 : bOK = oFin.ResetGuanZhang(dtCloseDate.Value, txtZhangqi.Value)
            Case Else : bOK = oFin.MakeGuanZhang(dtCloseDate.Value, txtZhangqi.Value)
        End Select
        If bOK Then m_strShowMsg = strTitle & "成功!" Else m_strErrorMsg = oFin.ErrorMessage
    End Sub
End Class
