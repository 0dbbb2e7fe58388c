' Drives the script-tool forms headlessly against the test database, reading controls with Find
' and pressing buttons with Click. Each test first shows frmMainForm and keeps it open while the
' form under test is shown inside it. Expected values come from SQL run through TestDB.Service(),
' so the assertions compare what a form lists or writes with what the tables hold. The EDI tests
' seed their own SysEDIObject and SysEDIObjField rows. They select list rows, raise a double-click
' through reflection, and check the stored rows after the forms are disposed.
Imports Xunit
Imports System.Windows.Forms

' TestScript's forms (033), opened headless; FormsUI (Click, Find) stands in tests/FormsTests.vb.
Public Class TestScriptTests
    <Fact>
    Public Sub TestScriptMainFormConnectsAndFormListsAreReadFromTheDatabase()
        ' frmMainForm is shown before the form under test and disposed after it, so the inner form
        ' always runs while it is open.
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmCompareFormList
                frm.Show()
                ' The expected list comes straight from SysFormList in FormListIndex order, the
                ' same order in which the ListBox items are compared.
                Dim dt = TestDB.Service().DB_ExecSelectSQLTable("Select FormListIndex,FormName From SysFormList Order By FormListIndex")
                Dim lst = Find(Of ListBox)(frm, "cboForm")
                Assert.True(dt.Rows.Count > 0)
                Assert.Equal(dt.Rows.Count, lst.Items.Count)
                ' Each entry is the index padded to two digits, a slash and the trimmed name:
                ' index 3 with name "Order " reads "03/Order". Only the first entry is compared;
                ' the count check above covers the rest.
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
                ' Index 2 selects the third tab page before its text boxes are filled.
                Find(Of TabControl)(frm, "ssTab").SelectedIndex = 2
                Find(Of TextBox)(frm, "txtPara1").Text = "40"
                ' The script reads its first argument from txtPara1 through oArrPara(0) and
                ' answers through the first element of oRetPara: 40 + 2 is returned as 42 under
                ' the tag Sum.
                Find(Of Control)(frm, "txtServerBody").Text = "Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)" & vbCrLf &
                    "oRet.AddRetPara(""Sum"", CStr(CInt(oArrPara(0)) + 2))"
                Dim oTexts = Click(frm, "BtnRunning")
                ' Exactly one text is expected back from the click; otherwise txtError's content
                ' becomes the failure message.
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
                ' Value index 2 picks the third comma-separated number of PrvChar, and bit index 3
                ' picks the bit of weight 8.
                Find(Of TextBox)(frm, "txtPrvBtnValIdx").Text = "2"
                Find(Of TextBox)(frm, "txtPrvBtnBitIdx").Text = "3"
                Dim strSQL = "Select PrvChar From SysPrevilige Where PreviligeID=1"
                Click(frm, "BtnAllUserN")
                ' Clearing bit 3 of -1, which has every bit set, gives -1 - 8 = -9, so only the
                ' third field changes and the first two stay -1.
                Assert.StartsWith("-1,-1,-9,", TestDB.Service().DB_ExecSelectSQLTable(strSQL).Rows(0)(0).ToString())
                Click(frm, "BtnAllUserY")
                ' Setting the bit again restores -1. Only the row with PreviligeID=1 is read as
                ' the sample of all users.
                Assert.StartsWith("-1,-1,-1,", TestDB.Service().DB_ExecSelectSQLTable(strSQL).Rows(0)(0).ToString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EDIImportSaveKeepsTheGridRowsUnderTheTemplateOpenedInTheGrid()
        Dim o = TestDB.Service()
        ' Two templates with rule indexes of their own. Only A gets a field, so the last assertion
        ' shows whether saving moved FA under B.
        Dim lA = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIDesc,RowStart,ValidFlag) Values (9701,'A',1,1)")
        Dim lB = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIDesc,RowStart,ValidFlag) Values (9702,'B',1,1)")
        Dim lF = o.DB_GetInsertID("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,FieldName) Values (1," & lA & ",1,'FA')")
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmEDIImportMain
                frm.Show()
                Dim lv = Find(Of ListView)(frm, "lvListview")
                ' Selects exactly one list row, the one whose second column equals the template
                ' ID. First throws if that ID is not listed.
                Dim Pick = Sub(lID As Integer)
                               lv.SelectedItems.Clear()
                               lv.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = CStr(lID)).Selected = True
                           End Sub
                ' Template A is opened in the grid, then B is selected and its script editor opened and closed unsaved.
                Pick(lA)
                ' OnDoubleClick is protected on Control, so it is reached through reflection. This
                ' opens the selected template A in the grid as a user's double-click would.
                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {EventArgs.Empty})
                Pick(lB)
                ' The timer closes any open frmEDICode window every 100 ms. Its Tick runs on the
                ' UI message loop, so the editor opened by BtnScripOver is closed unsaved and the
                ' click can return. End Using disposes the timer.
                Using oTimer As New Timer With {.Interval = 100}
                    AddHandler oTimer.Tick, Sub() Application.OpenForms.OfType(Of TestScript.frmEDICode).ToList().ForEach(Sub(f) f.Close())
                    oTimer.Start()
                    Click(frm, "BtnScripOver")
                End Using
                ' Template B is still the selected row when saving, while A is the one open in the
                ' grid.
                Assert.Contains("保存成功!", Click(frm, "BtnSave"))
            End Using
        End Using
        ' Checked after the forms are disposed: field FA must still carry template A's ID.
        Assert.Equal(lA, CInt(o.DB_ExecSelectSQLTable("Select EDIObjectID From SysEDIObjField Where EDIObjFieldID=" & lF).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub OldEDIImportSaveKeepsTheFieldScripts()
        Dim o = TestDB.Service()
        Dim lA = o.DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIDesc,RowStart,ValidFlag) Values (9703,'C',1,1)")
        ' The field holds a convert script and a duplicate-check SQL, so the save can be checked
        ' for keeping both.
        o.DB_ExecUpdateSQL("Insert Into SysEDIObjField (ValidFlag,EDIObjectID,MatchColIdx,FieldName,FieldCvtScript,DuplicateChkSQL) Values (1," & lA & ",1,'FC','strRet = 1','Select 1')")
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmEDIImportMainOld
                frm.Show()
                Dim lv = Find(Of ListView)(frm, "lvListview")
                lv.SelectedItems.Clear()
                lv.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = CStr(lA)).Selected = True
                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {EventArgs.Empty})
                Assert.Contains("保存成功!", Click(frm, "BtnSave"))
            End Using
        End Using
        Dim dt = o.DB_ExecSelectSQLTable("Select FieldName,FieldCvtScript,DuplicateChkSQL From SysEDIObjField Where EDIObjectID=" & lA)
        ' Each row's three columns are joined with "|" and the rows are joined with "|" too. One
        ' intact row gives "FC|strRet = 1|Select 1", so a lost script or an extra row changes the
        ' string.
        Assert.Equal("FC|strRet = 1|Select 1", String.Join("|", dt.Rows.Cast(Of Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub FrameListFormListsTheFrames()
        Using frmMain As New TestScript.frmMainForm
            frmMain.Show()
            Using frm As New TestScript.frmTabMain
                frm.Show()
                ' The list view must hold one item per SysFrame row.
                Assert.Equal(TestDB.Service().DB_ExecSelectSQLTable("Select FrameIndex From SysFrame").Rows.Count, Find(Of ListView)(frm, "lvListview").Items.Count)
            End Using
        End Using
    End Sub
End Class
