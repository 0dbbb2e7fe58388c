' Provides helpers that drive Windows Forms in tests. Click presses a button while a timer closes
' any message box window and collects its text. Find looks up a control by name anywhere in the
' form. The single test shows the purge confirmation form, presses its inventory button and reads
' the result the form hands back.
Imports Xunit
Imports System.Windows.Forms

' The Windows Forms programs' forms, opened headless (run-tests.sh runs the tests under xvfb-run).
Public Module FormsUI
    ' Clicks a form's button; each message box it shows (MsgBox) is closed and its text given back.
    Public Function Click(ByVal frm As Form, ByVal strButton As String) As List(Of String)
        Dim oTexts As New List(Of String)
        ' The timer is started before PerformClick because a message box runs a modal loop that
        ' blocks the click until the box closes. The Windows Forms timer keeps firing every 100 ms
        ' inside that loop.
        Using oTimer As New Timer With {.Interval = 100}
            AddHandler oTimer.Tick, Sub()
                                        ' ToList copies the open forms first, since closing a form
                                        ' changes Application.OpenForms during the loop.
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If f.GetType.Name = "MessageBoxForm" AndAlso f.Visible Then
                                                ' The text is read through reflection from the
                                                ' non-public msgbox_text field, so this depends on
                                                ' that internal field name.
                                                oTexts.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                f.Close()
                                            End If
                                        Next
                                    End Sub
            oTimer.Start()
            CType(frm.Controls.Find(strButton, True)(0), Button).PerformClick()
        End Using
        Return oTexts
    End Function

    Public Function Find(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        ' Searches child controls recursively and takes the first match; a name with no match
        ' throws on index 0.
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function
End Module

Public Class FormsTests
    <Fact>
    Public Sub WMSPurgeDialogOpensAndHandsBackTheChosenFunction()
        Using frm As New Fennoza.AWWMSMain.frmCfmWMSDel
            frm.Show()
            Find(Of Button)(frm, "btnDelInventory").PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            ' Pressing the inventory button must set DialogResult to OK and Log_FuncNum to 3.
            Assert.Equal(3, frm.Log_FuncNum)
        End Using
    End Sub
End Class
