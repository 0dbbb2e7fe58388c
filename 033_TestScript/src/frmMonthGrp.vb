''' <summary>
''' Shows the month groups from SysMonthGrp in a list view and lets the user edit the selected
''' group's month script. On load, four columns are built and the rows are filled in MonthGrpIdx
''' order. The button reads the index from the second column and loads that record. It then opens
''' frmEDICode as a modal dialog with the script and saves the edited script only when the dialog
''' reports OK.
''' </summary>
Public Class frmMonthGrp
    Dim lMonthGrpIdx As Integer = -1
    Private Sub frmMonthGrp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lvListview.Columns.Add("", 30, HorizontalAlignment.Left)
        lvListview.Columns.Add("MonthGrpIdx", 100, HorizontalAlignment.Left)
        lvListview.Columns.Add("Description", 300, HorizontalAlignment.Left)
        lvListview.Columns.Add("MonthGrpType", 60, HorizontalAlignment.Left)
        Call InitialEDIMain()

    End Sub
    Private Sub InitialEDIMain()
        Dim objRecordset As ADODB.Recordset
        objRecordset = g_objservice.DBConnection.Execute("Select MonthGrpIdx,Description,MonthGrpType from SysMonthGrp Order By MonthGrpIdx ")
        Dim i As Integer
        lvListview.Items.Clear()
        While Not objRecordset.EOF
            ' The first column is a running row number starting at 1, since i starts at 0, and is
            ' not the group index.
            Dim item As ListViewItem = lvListview.Items.Add(CStr(i + 1))
            item.SubItems.Add(g_objservice.SB_MyTrim(objRecordset.Fields("MonthGrpIdx").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(objRecordset.Fields("Description").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(objRecordset.Fields("MonthGrpType").Value))
            objRecordset.MoveNext()
            i = i + 1
        End While
        objRecordset.Close()
        If lvListview.Items.Count > 0 Then
            lvListview.Items(0).Selected = True
        End If
    End Sub

    Private Sub BtnScriptBef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScriptBef.Click
        Dim p As New frmEDICode
        If lvListview.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' Val gives 0 for text that is not numeric, so such rows stop at the check below, as do
        ' indexes below 1.
        lMonthGrpIdx = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lMonthGrpIdx < 1 Then
            Exit Sub
        End If
        Dim ScpTmp As New Fennoza.AWSysPrevlige.SysMonthGrp
        Call ScpTmp.SetService(g_objservice)
        If ScpTmp.LoadFromDB(lMonthGrpIdx) Then
            p.m_strScript = ScpTmp.MonthScript
            p.ShowDialog()
            If p.m_bOK Then
                ScpTmp.MonthScript = p.m_strScript
                ScpTmp.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
        ' This is reached whether or not the record loaded or the dialog was accepted.
        p.Dispose()
    End Sub
End Class
