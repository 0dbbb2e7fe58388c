Imports Fennoza.AWFinMain
Public Class FMSChangeCheckNoteExchRate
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
        ' MainKeys holds the chosen item keys separated by commas, read from the query string or
        ' the posted form.
        strMainKeys = G_objService.SB_MyTrim(Me.Request("MainKeys"))

        ' Read once, so every selected item gets this same rate.
        Dim decTemp As Decimal = Me.nmExchRate.Value()
        Dim i As Integer
        Dim lcontractitemkey As Integer
        ' Positions run from 1; with a count of zero the loop is skipped and the dialog simply
        ' closes.
        For i = 1 To G_objService.SB_SeperateGetCount(strMainKeys, ",")

            lcontractitemkey = G_objService.SB_SeperateGetItem(strMainKeys, i, ",")
            ' A False result is dropped, so later items are still changed and nothing is reported.
            If oChk.ChangeDetailExchangeRate(lcontractitemkey, decTemp) = False Then

            End If
        Next

        Me.Response.Write("<script>G_DialogClose();</script>")
    End Sub
End Class
