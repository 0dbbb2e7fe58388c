''' <summary>
''' Shows the caller-set strText in a text box, focused and fully selected when the form loads.
''' </summary>
Public Class frmSysShow
    Public strText As String

    Private Sub frmSysShow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtShowText.Text = strText
        txtShowText.Focus()
        txtShowText.SelectAll()
    End Sub
End Class
