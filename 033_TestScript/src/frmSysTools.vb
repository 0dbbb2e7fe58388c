' Developer tools form. One button rebuilds the per-type field counts and field lists in
' SysConstType from SysDBField rows. Another rewrites the script bodies of every SysFormListBtn
' record, swapping fixed literals for caption placeholders. Three more convert the text in txtFrom
' and put the result in txtTo. Both database buttons ask for Yes/No confirmation first, and all
' database work goes through the shared g_objService.
Imports System.Web

Public Class frmSysTools

    Private Sub BtnMakeConst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMakeConst.Click

        If MsgBox("确实要操作吗?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        Dim strSQL As String, strFields As String = ""
        Dim strUpdateSQL As String = ""

        ' Clears every type first, so types with no matching field rows end with SubCount 0 and an
        ' empty list; the batch built below only updates types that have rows.
        strSQL = "Update SysConstType Set SubCount=0,SubAllField=''"
        g_objService.DB_ExecUpdateSQL(strSQL, False)

        Dim oRsSysDBField As ADODB.Recordset
        Dim intIndexno As Integer = -1, intCount As Integer = 0

        ' Ordering by MstTypeIndex puts equal indexes next to each other, which the group-break
        ' loop depends on.
        strSQL = "Select * from SysDBField where DataType=0 and MstTypeIndex>1 Order By MstTypeIndex"
        oRsSysDBField = g_objService.DB_ExecSelectSQL(strSQL, False)
        While oRsSysDBField.EOF = False
            ' For rows indexed 2,2,3: the first row takes the Else and appends an update for
            ' ListIdx -1 with count 0 and an empty list (the starting state). Counting then
            ' reaches 2 with the list 'T.A  T.B  '. On the 3 it appends SubCount=2 for ListIdx 2,
            ' and the last group is written after the loop.
            If g_objService.SB_MyVal(oRsSysDBField.Fields("MstTypeIndex").Value) = intIndexno Then
                intCount = intCount + 1
            Else

                strUpdateSQL = strUpdateSQL & "Update SysConstType Set SubCount=" & CStr(intCount) & ",SubAllField='" & g_objService.SB_FormatSQLString(strFields) & "' Where ListIdx=" & CStr(intIndexno) & ";"
                intIndexno = g_objService.SB_MyVal(oRsSysDBField.Fields("MstTypeIndex").Value)
                intCount = 1
                strFields = ""
            End If
            ' Each field adds 'Table.Field' plus two spaces, so the stored list ends with a double
            ' space.
            strFields = strFields & g_objService.SB_MyTrim(oRsSysDBField.Fields("TableName").Value) & "." & g_objService.SB_MyTrim(oRsSysDBField.Fields("FieldName").Value) & "  "

            oRsSysDBField.MoveNext()
        End While
        oRsSysDBField.Close()
        ' Writes the last group, which the loop never closes; with no rows intIndexno stays -1 and
        ' nothing is added.
        If intIndexno <> -1 Then
            strUpdateSQL = strUpdateSQL & "Update SysConstType Set SubCount=" & CStr(intCount) & ",SubAllField='" & g_objService.SB_FormatSQLString(strFields) & "' Where ListIdx=" & CStr(intIndexno) & ";"
        End If
        ' All statements go to the database as one semicolon-separated batch.
        g_objService.DB_ExecUpdateSQL(strUpdateSQL, False)
        MsgBox(strUpdateSQL)
    End Sub

    Private Sub BtnUpdateBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdateBtn.Click
        If MsgBox("确定要升级?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' One object is reused for every ID; the result of LoadFromDB decides whether the three
        ' bodies are rewritten and saved.
        Dim oListBtn As New Fennoza.AWSysPrevlige.SysFormListBtn
        oListBtn.SetService(g_objService)

        Dim strSQL As String
        strSQL = "Select FormListBtnID From SysFormListBtn"
        Dim oRs As ADODB.Recordset

        oRs = g_objService.DB_ExecSelectSQL(strSQL, False)
        While oRs.EOF = False
            If oListBtn.LoadFromDB(CInt(oRs.Fields("FormListBtnID").Value)) Then

                oListBtn.FunctionBody = SubUpdateBtn(oListBtn.FunctionBody)
                oListBtn.ServerBody = SubUpdateBtn(oListBtn.ServerBody)
                oListBtn.VisibleBody = SubUpdateBtn(oListBtn.VisibleBody)
                oListBtn.SaveToDB()
            End If
            ' The title shows progress, and DoEvents lets the form repaint during the long loop.
            Me.Text = "当前按钮-" & CStr(oListBtn.FormListBtnID)
            Application.DoEvents()
            oRs.MoveNext()
        End While
        oRs.Close()

        MsgBox("OK!")
    End Sub

    ''' <summary>
    ''' Replaces each column-0 literal with its column-1 form, in order for pairs 0 through 8. No
    ''' replacement contains any original literal, so running it again on converted text changes
    ''' nothing.
    ''' </summary>
    Private Function SubUpdateBtn(ByVal strText As String) As String
        Dim objRep(9, 1) As String

        objRep(0, 0) = "Ext.Msg.confirm(""钛腾CargoWeb V8"",""确定要进行操作吗?"",function(btn){if(btn==""yes""){"
        objRep(0, 1) = "Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1100045)@"",function(btn){if(btn==""yes""){"

        objRep(1, 0) = "ExtMsgAlert(""钛腾CargoWeb V8"",""操作成功完成!"");"
        objRep(1, 1) = "ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7009034)@"");"

        objRep(2, 0) = "ExtMsgAlert(""钛腾CargoWeb V8"", objAjax.execGetError());"
        objRep(2, 1) = "ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());"

        objRep(3, 0) = "Ext.Msg.confirm(""钛腾CargoWeb V8"",""确定要删除数据?"",function(btn){if(btn==""yes""){"
        objRep(3, 1) = "Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1000402)@"",function(btn){if(btn==""yes""){"

        objRep(4, 0) = "ExtMsgAlert(""钛腾CargoWeb V8"",""删除成功完成!"");"
        objRep(4, 1) = "ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7030005)@"");"

        objRep(5, 0) = "数据错误, 请选择一条或者多条数据!"
        objRep(5, 1) = "@DBCap(1000401)@"

        objRep(6, 0) = "oRet.ErrorMessage = ""操作成功！"""
        objRep(6, 1) = "oRet.ErrorMessage = ""@DBCap(7009034)@"""

        ' Pairs 7 and 8 swap the disabled-attribute calls for linkbutton disable and enable calls.
        objRep(7, 0) = ".attr('disabled', true);"
        objRep(7, 1) = ".linkbutton('disable');"

        objRep(8, 0) = ".attr('disabled', false);"
        objRep(8, 1) = ".linkbutton('enable');"

        Dim ii As Integer

        For ii = 0 To 8
            strText = Replace(strText, objRep(ii, 0), objRep(ii, 1))
        Next
        Return strText
    End Function

    Private Sub BtnUrlEncode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUrlEncode.Click
        ' UrlEncode turns spaces into '+' and unsafe characters into %XX escapes; the decode
        ' button reverses both.
        txtTo.Text = HttpUtility.UrlEncode(txtFrom.Text)
    End Sub

    Private Sub BtnURLDeCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnURLDeCode.Click
        txtTo.Text = HttpUtility.UrlDecode(txtFrom.Text)
    End Sub

    Private Sub BtnDeCryPwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDeCryPwd.Click
        ' The source text is the third argument, and the returned string is shown unchanged.
        txtTo.Text = g_objService.Sys_GetSysPara(8889, 0, txtFrom.Text, "")
    End Sub
End Class
