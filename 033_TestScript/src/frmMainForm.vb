''' <summary>
''' Acts as a launcher: it connects to a database at start, then opens modal dialogs chosen from a
''' tree of named nodes. Load takes the first connection string from g_objservice, shows it in
''' txtConn and runs the connect handler; the button reruns that handler after the text is edited. A
''' successful connection is handed to g_objservice together with oArray, and G_ConnStr keeps the
''' last string that worked.
''' </summary>
Public Class frmMainForm
    Dim strConn As String = ""
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConn.TextChanged

    End Sub

    Private Sub frmMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strConn = g_objservice.Sys_ConnString(0)
        txtConn.Text = strConn
        Call BtnConn_Click(Nothing, Nothing)
        TreeView1.ExpandAll()
    End Sub

    Private Sub BtnConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConn.Click
        strConn = txtConn.Text
        ' An empty text box leaves the current connection as it is.
        If strConn.Length = 0 Then Exit Sub
        Dim blnWasOpen As Boolean = (oConn.State = ADODB.ObjectStateEnum.adStateOpen)
        ' An open ADODB connection has to be closed before Open can be called on it again.
        If blnWasOpen Then oConn.Close()
        Try
            oConn.Open(strConn, "", "", -1)
        Catch
            ' On failure the previous connection is reopened with G_ConnStr, which still holds the
            ' last good string because it is only updated at the end, and the error is then passed
            ' on.
            If blnWasOpen Then oConn.Open(G_ConnStr, "", "", -1)
            Throw
        End Try
        oArray.InitArrayFrmDB(True, 0)
        g_objservice.DBConnection = oConn
        g_objservice.GlobalArray = oArray
        G_ConnStr = strConn
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        ' Dispatch uses the lower-cased node Name, not its text; each dialog is modal and disposed
        ' after it closes, and a node that matches no case does nothing.
        Select Case TreeView1.SelectedNode.Name.ToLower
            Case "ajaxbtn"
                Dim _frmFormListBtn As New frmFormListBtn
                _frmFormListBtn.ShowDialog()
                _frmFormListBtn.Dispose()
            Case "ajaxindex"
                Dim _frmIndex As New frmAjaxBtnList
                _frmIndex.ShowDialog()
                _frmIndex.Dispose()
            Case "ajaxbtncompare"
                Dim _frm As New frmCompareFormList
                _frm.ShowDialog()
                _frm.Dispose()
            Case "ediimport"
                Dim _frm As New frmEDIImportMain
                _frm.ShowDialog()
                _frm.Dispose()
            Case "ediimportold"
                Dim _frm As New frmEDIImportMainOld
                _frm.ShowDialog()
                _frm.Dispose()
            Case "formtab"
                Dim _frm As New frmTabMain
                _frm.ShowDialog()
                _frm.Dispose()
            Case "monthgrp"
                Dim _frm As New frmMonthGrp
                _frm.ShowDialog()
                _frm.Dispose()
            Case "prvbtn"
                Dim _frm As New frmMonthGrp
                _frm.ShowDialog()
                _frm.Dispose()
            Case "prvtree"
                Dim _frm As New frmPrvUsed
                _frm.ShowDialog()
                _frm.Dispose()
            Case "prvmenu"
                Dim _frm As New frmPrvMenu
                _frm.ShowDialog()
                _frm.Dispose()
            Case "tools"
                Dim _frm As New frmSysTools
                _frm.ShowDialog()
                _frm.Dispose()
        End Select
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

    End Sub
End Class
