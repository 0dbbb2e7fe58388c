' A dialog for editing, test-compiling and saving a script kept in m_strScript. The caller sets
' m_strScript, shows the form, and after it closes reads m_strScript and m_bOK. On load, the
' references from a comma-separated list are added to one shared SysScript instance, which the
' Compile button then uses. Two template buttons replace the editor text with starter code that
' reads its inputs from oArrPara.
Imports System.Data
Imports Fennoza.SysScript

Public Class frmEDICode

    ''' <summary>
    ''' Holds the caller's input and is overwritten only when a save is confirmed.
    ''' </summary>
    Public m_strScript As String = ""
    Public m_bOK As Boolean = False
    ''' <summary>
    ''' Created once per form, so references added at load stay in effect for every compile.
    ''' </summary>
    Private oScript As SysScript = New SysScript(False)

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strScriptRef As String = SubGetScriptAddRef()
        ' For a list such as "a.dll,b.dll", the count is 2 and items 1 and 2 are added, because
        ' the loop runs from 1 to the count.
        If strScriptRef.Length > 0 Then
            Dim i As Integer
            For i = 1 To g_objservice.SB_SeperateGetCount(strScriptRef, ",")
                Me.oScript.AddReference(g_objservice.SB_SeperateGetItem(strScriptRef, i, ","))
            Next
        End If

        Me.txtServerBody.Text = Me.m_strScript
        ' Reset here so that closing the form without a confirmed save reports False.
        Me.m_bOK = False
    End Sub

    Private Function PrcText(ByVal strText As String) As String
        Return strText
    End Function

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Answering No returns before either field changes.
        If MsgBox("确实要保存修改?", vbYesNo) = vbNo Then Return

        Me.m_strScript = Me.txtServerBody.Text
        Me.m_bOK = True

        Me.Close()
    End Sub


    Private Sub BtnVBSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVBSingle.Click
        If MsgBox("确实要使用基础代码?", vbYesNo) = vbNo Then Return

        Dim strScriptSingle As String = ""
        ' The template reads the row and column from oArrPara(0) and (1), the source table from
        ' (3) and the target table from (4); it does not read index 2.
        strScriptSingle += "Dim lRow As Integer = g_objservice.SB_MyVal(oArrPara(0))" + vbCrLf
        strScriptSingle += "Dim lCol As Integer = g_objservice.SB_MyVal(oArrPara(1))" + vbCrLf
        strScriptSingle += "Dim oDataInit As System.Data.DataTable = oArrPara(3)" + vbCrLf
        strScriptSingle += "Dim oDataEnd As System.Data.DataTable = oArrPara(4)" + vbCrLf + vbCrLf
        strScriptSingle += "Dim strValue As String = g_objservice.SB_MyTrim(oDataInit.Rows(lRow).Item(lCol))" + vbCrLf
        strScriptSingle += "Dim lValue As Integer = 0" + vbCrLf
        ' For example, a trimmed cell value of "BB" writes 2 to the same cell of oDataEnd, and any
        ' value other than "AA" or "BB" writes 0.
        strScriptSingle += "Select Case strValue" + vbCrLf
        strScriptSingle += "    Case ""AA""" + vbCrLf
        strScriptSingle += "       lValue = 1" + vbCrLf
        strScriptSingle += "    Case ""BB""" + vbCrLf
        strScriptSingle += "       lValue = 2" + vbCrLf
        strScriptSingle += "End Select" + vbCrLf
        strScriptSingle += "oDataEnd.Rows(lRow).Item(lCol) = lValue" + vbCrLf
        Me.txtServerBody.Text = strScriptSingle
    End Sub

    Private Sub BtnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCompile.Click
        Dim strcode As String = Me.txtServerBody.Text
        ' Empty text is rejected before anything is given to the compiler.
        If strcode.Length = 0 Then
            MsgBox("当前代码不可执行!")
            Return
        End If

        Me.oScript.SourceCode = strcode
        Try
            If (Me.oScript.Compile()) Then
                Me.txtError.Text = "[" + System.DateTime.Now.ToString() + "] 编译成功通过!"
            End If
        Catch ex As Exception
            ' A compile exception's message replaces the status text.
            Me.txtError.Text = ex.Message
        End Try
    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged

    End Sub

    Private Sub BtnEDIObjectBef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEDIObjectBef.Click
        If MsgBox("确实要使用基础代码?", vbYesNo) = vbNo Then Return

        Dim strScriptSingle As String = ""
        ' This template reads a rule index, a DataTable and a string array from oArrPara(0) to (2)
        ' and passes them on to the import object.
        strScriptSingle += "Dim lEDIRuleIdx As Integer = g_objservice.SB_MyVal(oArrPara(0))" + vbCrLf
        strScriptSingle += "Dim m_oData As System.Data.DataTable = oArrPara(1)" + vbCrLf
        strScriptSingle += "Dim m_ArrPara() As String = oArrPara(2)" + vbCrLf + vbCrLf
        strScriptSingle += "Dim oObject As New Fennoza.SvcExcelImp.WMSExcelImp" + vbCrLf
        strScriptSingle += "oObject.SetService(g_objservice)" + vbCrLf
        strScriptSingle += "oObject.ExcelImpMTMaterial(lEDIRuleIdx, m_oData, m_ArrPara)"
        Me.txtServerBody.Text = strScriptSingle
    End Sub

End Class
