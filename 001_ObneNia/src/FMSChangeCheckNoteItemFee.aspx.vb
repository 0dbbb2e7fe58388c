Imports Fennoza.AWFinMain
Public Class FMSChangeCheckNoteItemFee
    Inherits WelraVio.SysPageBase
    Protected oChk As New Fennoza.AWFinMain.SvcCheckNote
    Protected strMainKeys As String

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oChk.SetService(G_objService)
    End Sub

    '保存
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        strMainKeys = G_objService.SB_MyTrim(Me.Request("MainKeys"))
        
        ' One amount is read and written to every selected item.
        Dim decTemp As Decimal = Me.nmFeeAmount.Value()
        Dim i As Integer
        Dim lcontractitemkey As Integer
        ' Keys are taken by 1-based position from the comma list in MainKeys; a zero count skips
        ' the loop.
        For i = 1 To G_objService.SB_SeperateGetCount(strMainKeys, ",")

            lcontractitemkey = G_objService.SB_SeperateGetItem(strMainKeys, i, ",")
            If oChk.ChangeDetailAmount(lcontractitemkey, decTemp) = False Then
                ' Each failing item writes its own alert with the service's message, and later
                ' items are still tried.
                Me.Response.Write("<script>alert('" & oChk.ErrorMessage & "')</script>")
            End If
        Next

        ' Written after any alerts, so they show before the dialog closes.
        Me.Response.Write("<script>G_DialogClose();</script>")
    End Sub
End Class
