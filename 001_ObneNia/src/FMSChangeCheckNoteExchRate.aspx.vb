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
        Dim blnFailed As Boolean = False
        ' Positions run from 1; with a count of zero the loop is skipped and the dialog simply
        ' closes.
        For i = 1 To G_objService.SB_SeperateGetCount(strMainKeys, ",")

            lcontractitemkey = G_objService.SB_SeperateGetItem(strMainKeys, i, ",")
            ' A False result is remembered; later items are still changed and the user is told afterwards.
            If oChk.ChangeDetailExchangeRate(lcontractitemkey, decTemp) = False Then
                blnFailed = True
            End If
        Next

        If blnFailed Then
            Me.Response.Write("<script>alert('The exchange rate could not be changed for some of the selected items.');</script>")
        Else
            Me.Response.Write("<script>G_DialogClose();</script>")
        End If
    End Sub
End Class
