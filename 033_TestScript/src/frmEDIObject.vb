' Windows form that adds a new SysEDIObject record from its text boxes. Loading fills default
' field values. Saving asks for confirmation, requires a rule index of at least 1 that is not
' already in the SysEDIObject table, then copies the fields into a SysEDIObject and writes it
' through SaveToDB.
Imports ADODB
Imports Fennoza.AWSysPrevlige
Public Class frmEDIObject

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        If MsgBox("确实要保存修改?", MsgBoxStyle.YesNo) = vbNo Then
            Return
        End If

        Dim lRuleIdx As Integer
        lRuleIdx = g_objService.SB_MyVal(txtEDIRuleIdx.Text)
        If lRuleIdx < 1 Then
            MsgBox("RuleIdx不能为空!", MsgBoxStyle.OkOnly)
            Return
        End If
        ' The duplicate check queries the database before any object is built, so an existing
        ' index stops the save with nothing written.
        If SubChkRuleIdxExist(True, lRuleIdx) Then
            MsgBox("RuleIdx已经存在，不可重复!")
            Return
        End If

        Dim objEDIObject As New SysEDIObject
        objEDIObject.SetService(g_objService)
        objEDIObject.EDIRuleIdx = g_objService.SB_MyVal(txtEDIRuleIdx.Text)
        objEDIObject.ValidFlag = g_objService.SB_MyVal(txtValidFlag.Text)
        objEDIObject.EDIDesc = g_objService.SB_MyTrim(txtEDIDesc.Text)
        objEDIObject.RowStart = g_objService.SB_MyVal(txtRowStart.Text)
        objEDIObject.SheetIdx = g_objService.SB_MyVal(txtSheetIdx.Text)
        objEDIObject.EDIType = g_objService.SB_MyVal(txtEDIType.Text)
        objEDIObject.ExcelType = g_objService.SB_MyVal(txtExcelType.Text)
        If objEDIObject.SaveToDB = True Then
            ' The new ID is shown only when SaveToDB returns True; otherwise the box keeps its
            ' previous text.
            txtEDIObjectID.Text = objEDIObject.EDIObjectID
            MsgBox("保存成功!", MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Function SubChkRuleIdxExist(ByVal bNew As Boolean, ByVal lRuleIdx As Integer) As Boolean
        ' Any row returned means the index is already taken.
        Dim strSQL As String = "Select EDIRuleIdx From SysEDIObject Where EDIRuleIdx=" & lRuleIdx
        Dim rsTmp As Recordset

        rsTmp = g_objService.DB_ExecSelectSQL(strSQL, False)
        ' The recordset is closed on both the found and not-found paths before returning.
        If rsTmp.EOF = False Then
            rsTmp.Close()
            Return True
        End If
        rsTmp.Close()
        Return False
    End Function

    Private Sub frmEDIObject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Valid flag and start row default to 1, while sheet index, EDI type and Excel type
        ' default to 0.
        txtValidFlag.Text = 1
        txtRowStart.Text = 1
        txtSheetIdx.Text = 0
        txtEDIType.Text = 0
        txtExcelType.Text = 0
    End Sub

End Class
