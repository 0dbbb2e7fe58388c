''' <summary>
''' Two buttons run the same all-user privilege routine, passing the value and bit indices typed in
''' the text boxes, with True for one button and False for the other.
''' </summary>
Public Class frmPrvSetAllUser

    Private Sub BtnAllUserY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAllUserY.Click
        ' Both handlers convert the text through SB_MyVal before CInt.
        Call SubSetAllUserPrv(CInt(g_objservice.SB_MyVal(txtPrvBtnValIdx.Text)), CInt(g_objservice.SB_MyVal(txtPrvBtnBitIdx.Text)), True)
    End Sub

    Private Sub BtnAllUserN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAllUserN.Click
        Call SubSetAllUserPrv(CInt(g_objservice.SB_MyVal(txtPrvBtnValIdx.Text)), CInt(g_objservice.SB_MyVal(txtPrvBtnBitIdx.Text)), False)
    End Sub
End Class
