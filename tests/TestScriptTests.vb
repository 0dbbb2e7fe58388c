Imports Xunit
Imports System.Windows.Forms

' TestScript's forms (033), opened headless; FormsUI (Click, Find) stands in tests/FormsTests.vb.
Public Class TestScriptTests
    <Fact>
    Public Sub TestScriptMainFormConnectsAndFormListsAreReadFromTheDatabase()
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmCompareFormList
                frm.Show()
                Dim dt = TestDB.Service().DB_ExecSelectSQLTable("Select FormListIndex,FormName From SysFormList Order By FormListIndex")
                Dim lst = Find(Of ListBox)(frm, "cboForm")
                Assert.True(dt.Rows.Count > 0)
                Assert.Equal(dt.Rows.Count, lst.Items.Count)
                Assert.Equal(Format(dt.Rows(0)("FormListIndex"), "00") & "/" & Trim(dt.Rows(0)("FormName")), lst.Items(0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TestScriptRunsAServerScriptAndShowsItsResult()
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmExecCode
                frm.Show()
                Find(Of TabControl)(frm, "ssTab").SelectedIndex = 2
                Find(Of TextBox)(frm, "txtPara1").Text = "40"
                Find(Of Control)(frm, "txtServerBody").Text = "Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)" & vbCrLf &
                    "oRet.AddRetPara(""Sum"", CStr(CInt(oArrPara(0)) + 2))"
                Dim oTexts = Click(frm, "BtnRunning")
                Assert.True(oTexts.Count = 1, Find(Of Control)(frm, "txtError").Text)
                Assert.Contains("<Sum>42</Sum>", oTexts(0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PrivilegeBitIsClearedAndSetForEveryUser()
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmPrvSetAllUser
                frm.Show()
                Find(Of TextBox)(frm, "txtPrvBtnValIdx").Text = "2"
                Find(Of TextBox)(frm, "txtPrvBtnBitIdx").Text = "3"
                Dim strSQL = "Select PrvChar From SysPrevilige Where PreviligeID=1"
                Click(frm, "BtnAllUserN")
                Assert.StartsWith("-1,-1,-9,", TestDB.Service().DB_ExecSelectSQLTable(strSQL).Rows(0)(0).ToString())
                Click(frm, "BtnAllUserY")
                Assert.StartsWith("-1,-1,-1,", TestDB.Service().DB_ExecSelectSQLTable(strSQL).Rows(0)(0).ToString())
            End Using
        End Using
    End Sub
End Class
