' Offers a modal choice of which category of stored data to delete, with one button per category.
' Each click handler adds the button's Tag to a fixed eumFuncNum member and writes the sum to
' Log_FuncNum. It then sets the result to OK and hides the form. No handler deletes anything
' itself: the opener must show the form modally, check for OK and then act on Log_FuncNum. Because
' the form is hidden rather than closed, the same instance can be shown again and reports only the
' most recent click.
Imports CalvoBex
''' <summary>
''' Selection dialog for the data to purge. Each button stores its function number in Log_FuncNum,
''' sets OK and hides the form, and the caller reads Log_FuncNum after the dialog returns.
''' </summary>
Partial Public Class frmCfmWMSDel
    Inherits System.Windows.Forms.Form

    Public m_FuncNum As eumFuncNum
    ''' <summary>
    ''' The cancel-all result is the CancelAll member offset by the Tag. The caller can tell it
    ''' apart from the delete choices only if the enum values and the Tags keep every sum distinct.
    ''' </summary>
    Private Sub btnCanAll_Click(sender As Object, e As EventArgs) Handles btnCanAll.Click
        ' Tag is an Object holding a string, so the sum is resolved at run time as a Double. A Tag
        ' that is not numeric raises InvalidCastException.
        Dim iPage As Double = eumFuncNum.CancelAll + btnCanAll.Tag
        ' The choice is handed back through this shared variable rather than a return value. It
        ' keeps the last selection until something overwrites it, and none of these handlers
        ' clears it.
        Log_FuncNum = iPage
        ' OK is the only result these handlers set. Closing with the window's close box leaves a
        ' modal dialog's result as Cancel, which tells the caller to ignore Log_FuncNum.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide, not Close, so the form stays usable after the dialog result is read.
        Me.Hide()
    End Sub

    Private Sub btnDelProduce_Click(sender As Object, e As EventArgs) Handles btnDelProduce.Click
        ' For example, an enum member worth 20 and a Tag of "3" give iPage = 23.0. Editing a Tag
        ' in the designer therefore changes the code the caller receives, without any change here.
        Dim iPage As Double = eumFuncNum.DelProduce + btnDelProduce.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelInventory_Click(sender As Object, e As EventArgs) Handles btnDelInventory.Click
        ' This is the same pattern as the other handlers: only the enum member and the button
        ' whose Tag is read differ. Adding a category needs an enum member, a button with a
        ' numeric Tag and a handler of this shape.
        Dim iPage As Double = eumFuncNum.DelInventory + btnDelInventory.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelOutSale_Click(sender As Object, e As EventArgs) Handles btnDelOutSale.Click
        Dim iPage As Double = eumFuncNum.DelOutSale + btnDelOutSale.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelProcess_Click(sender As Object, e As EventArgs) Handles btnDelProcess.Click
        Dim iPage As Double = eumFuncNum.DelProcess + btnDelProcess.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelAccMakeRPT_Click(sender As Object, e As EventArgs) Handles btnDelAccMakeRPT.Click
        Dim iPage As Double = eumFuncNum.DelAccMakeRPT + btnDelAccMakeRPT.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelAccMove_Click(sender As Object, e As EventArgs) Handles btnDelAccMove.Click
        ' Each handler reads its own button's Tag rather than using sender. A copied handler must
        ' have both the Handles clause and the Tag reference updated, or it reports another
        ' button's offset.
        Dim iPage As Double = eumFuncNum.DelAccMove + btnDelAccMove.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelInPreMain_Click(sender As Object, e As EventArgs) Handles btnDelInPreMain.Click
        Dim iPage As Double = eumFuncNum.DelInPreMain + btnDelInPreMain.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelPackage_Click(sender As Object, e As EventArgs) Handles btnDelPackage.Click
        ' This button uses DelInPackage. The name differs from the button name.
        Dim iPage As Double = eumFuncNum.DelInPackage + btnDelPackage.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelAccStkDtl_Click(sender As Object, e As EventArgs) Handles btnDelAccStkDtl.Click
        ' This button uses DelAccStkItem although the button is named btnDelAccStkDtl.
        Dim iPage As Double = eumFuncNum.DelAccStkItem + btnDelAccStkDtl.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelWhIn_Click(sender As Object, e As EventArgs) Handles btnDelWhIn.Click
        Dim iPage As Double = eumFuncNum.DelWhIn + btnDelWhIn.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelWhOut_Click(sender As Object, e As EventArgs) Handles btnDelWhOut.Click
        Dim iPage As Double = eumFuncNum.DelWhOut + btnDelWhOut.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelInStk_Click(sender As Object, e As EventArgs) Handles btnDelInStk.Click
        Dim iPage As Double = eumFuncNum.DelInStk + btnDelInStk.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelOutPreMain_Click(sender As Object, e As EventArgs) Handles btnDelOutPreMain.Click
        Dim iPage As Double = eumFuncNum.DelOutPreMain + btnDelOutPreMain.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelAllIn_Click(sender As Object, e As EventArgs) Handles btnDelAllIn.Click
        ' DelAllIn and DelAllOut are separate enum members. These two buttons report different
        ' codes unless their Tags bring the sums together.
        Dim iPage As Double = eumFuncNum.DelAllIn + btnDelAllIn.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnDelAllOut_Click(sender As Object, e As EventArgs) Handles btnDelAllOut.Click
        Dim iPage As Double = eumFuncNum.DelAllOut + btnDelAllOut.Tag
        Log_FuncNum = iPage
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
End Class
