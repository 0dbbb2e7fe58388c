Imports Fennoza.SysInterface

Public Class TMSGetSignNum
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Set to 1 after either outcome, so it shows that a sign-off call ran, not that it succeeded.
    ''' </summary>
    Public lok As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The range defaults to three days ago through now on the first request only, so dates the
        ' user edits survive postbacks.
        If Page.IsPostBack = False Then
            dtstartDate.Value = Now.AddDays(-3)
            dtendDate.Value = Now
        End If

        ' The button caption and tooltip are looked up by caption ID on every request.
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        '将入库单同步至第三方系统
        Dim oEDI As New EDIInterface
        oEDI.SetService(G_objService)
        Dim oReceive As New EDIReceive
        Dim oResult As New EDIResult
        oReceive.Method = "TMS.SignDeliverybill"
        ' Both dates are sent as yyyy-MM-dd strings, start in KeyID and end in MainKey, so the
        ' time of day is dropped.
        oReceive.KeyID = dtstartDate.Value.ToString("yyyy-MM-dd")
        oReceive.MainKey = dtendDate.Value.ToString("yyyy-MM-dd")
        If oEDI.EDIExecMethod(oReceive, oResult) = False Then
            ' On failure, the service's own error text follows the fixed message.
            m_strErrorMsg = "同步入库单失败，" & oResult.ErrorMessage
            lok = 1
        Else
            m_strErrorMsg = "同步入库单成功"
            lok = 1
        End If
    End Sub

End Class
