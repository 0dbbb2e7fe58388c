' Provides a form for editing, compiling, running and saving a server-side script. When the caller
' sets a positive list index before the form loads, that SysFormList row's script fills the
' editor, and Save writes the editor text back to the same row. Compile and Run both hand the
' editor text to one shared SysScript instance. Run passes the global service, a parameter array
' and a return array whose first slot holds a SysBaseAjax. A template button replaces the editor
' text with a sample loop.
Imports Fennoza.SysScript
Imports Fennoza.SysData
Imports ADODB

Public Class frmEditGridScript
    Dim oScript As New SysScript(False)
    ''' <summary>
    ''' This stays -1 unless the caller sets it before Load, and any value of 0 or less turns off
    ''' both loading and saving.
    ''' </summary>
    Public lFormListIndex As Integer = -1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' 若传入lFormListIndex, 则自动显示列表中保存的脚本
        If lFormListIndex > 0 Then
            Dim oRs As Recordset
            oRs = FennozaServerScript.g_objservice.DB_ExecSelectSQL("Select FormScript From SysFormList Where FormListIndex=" & lFormListIndex, False)
            ' When no row matches, the editor keeps whatever text it already had.
            If oRs.EOF = False Then
                txtServerBody.Text = FennozaServerScript.g_objservice.SB_MyTrim(oRs.Fields("FormScript").Value)
            End If
            oRs.Close()

        End If

    End Sub

    Private Sub BtnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCompile.Click
        Dim strServerBody As String = GetCurrCode()
        Dim bRet As Boolean
        If strServerBody.Length = 0 Then
            MsgBox("当前代码不可执行!")
            Exit Sub
        End If
        ' Compile and Run reuse the same oScript, so each click overwrites its source with the
        ' current editor text.
        oScript.SourceCode = strServerBody
        Try
            bRet = oScript.Compile()
            ' A True result writes the success timestamp; a False return without an exception
            ' writes a failure timestamp.
            If bRet = True Then
                txtError.Text = "[" & Now.ToString & "] 编译成功通过!"
            Else
                txtError.Text = "[" & Now.ToString & "] 编译失败!"
            End If
        Catch ex As Exception
            txtError.Text = ex.Message
        End Try
    End Sub

    Private Sub BtnRunning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRunning.Click
        Dim strServerBody As String = GetCurrCode()
        Dim bRet As Boolean
        If strServerBody.Length = 0 Then
            MsgBox("当前代码不可执行!")
            Exit Sub
        End If
        oScript.SourceCode = strServerBody
        ' This declares three slots (indices 0 to 2), all left as Nothing.
        Dim oPara(2) As Object
        Dim oRet(1) As Object
        Dim g_objBaseAjax As New SysBaseAjax
        ' The script may fill this object, but its XML is shown only when Running returns True.
        oRet(0) = g_objBaseAjax
        Try
            bRet = oScript.Running(FennozaServerScript.g_objservice, oPara, oRet)
            If bRet = True Then
                MsgBox(g_objBaseAjax.MakeRetXML())

            End If
        Catch ex As Exception
            txtError.Text = ex.Message
        End Try
    End Sub

    Private Function PrcText(ByVal strText As String) As String
        Dim strTemp As String
        strTemp = strText
        Return strTemp
    End Function
    ' 获取当前脚本
    Private Function GetCurrCode() As String
        Return txtServerBody.Text
    End Function

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        If MsgBox("确实要保存修改?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ' 若传入lFormListIndex, 则将脚本保存到列表中
        If lFormListIndex > 0 Then
            Dim strSQL As String = "Update SysFormList Set FormScript='" & FennozaServerScript.g_objservice.SB_FormatSQLString(txtServerBody.Text) & "' Where FormListIndex=" & lFormListIndex
            ' Only success is reported, so a False return shows no message.
            If FennozaServerScript.g_objservice.DB_ExecUpdateSQL(strSQL, False) = True Then
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    Private Sub BtnVBSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVBSingle.Click
        If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        Dim strComm As String
        strComm = ""
        ' 定义其它变量
        strComm += "Dim i As Integer" & vbCrLf
        ' The template expects parameter 0 to be a DataTable and parameter 1 to be a form list
        ' index.
        strComm += "Dim oTable As System.Data.DataTable = oArrPara(0)" & vbCrLf
        strComm += "Dim lFormListIndex As Integer = g_objservice.SB_MyVal(oArrPara(1))" & vbCrLf
        strComm += vbCrLf


        ' 遍历每一外部传入的数据行
        strComm += "For i = 0 To oTable.Rows.Count - 1" & vbCrLf
        ' For example, a row with InPreItemQty 350 gets RowLock 1, while exactly 300 is left
        ' unchanged.
        strComm += "    If g_objservice.SB_MyVal(oTable.Rows(i).Item(""InPreItemQty"")) > 300 Then" & vbCrLf
        strComm += "       oTable.Rows(i).Item(""RowLock"") = 1" & vbCrLf
        strComm += "    End If" & vbCrLf
        strComm += "Next" & vbCrLf

        ' The template replaces any existing editor text rather than appending to it.
        txtServerBody.Text = strComm
    End Sub
End Class
