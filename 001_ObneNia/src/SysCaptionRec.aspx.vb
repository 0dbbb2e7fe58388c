' Edits the five caption columns of one SysCaption row, picked by the MainKey request value. On
' first load the row's captions fill the text fields, and the save button writes all five back
' with a single UPDATE. Button texts come from caption lookups on every request.
Imports CalvoBex
Imports CalvoBex.Utility
Imports CalvoBex.SysConst
Imports WelraVio.CustomControls
Imports AlleVel

Partial Public Class SysCaptionRec
    Inherits WelraVio.SysPageBase

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
    End Sub
    Dim captionIndex As Integer
    Dim strSQL As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        ' Read on every request, postbacks included, because the save handler needs it for its
        ' WHERE clause.
        captionIndex = CInt(G_objService.SB_MyVal(Request("MainKey")))
        If Not IsPostBack Then
            ' Only a positive base-page key loads captions; otherwise the fields stay empty.
            If m_lKeyID > 0 Then  '' Update
                strSQL = "SELECT * FROM SysCaption WHERE CaptionIndex=" & captionIndex
                Dim oRds As ADODB.Recordset
                oRds = G_objService.DB_ExecSelectSQL(strSQL, False)
                nmCaptionIndex.Value = captionIndex
                txtCaption0.Value = G_objService.SB_MyTrim(oRds.Fields("Caption0").Value)
                txtCaption1.Value = G_objService.SB_MyTrim(oRds.Fields("Caption1").Value)
                txtCaption2.Value = G_objService.SB_MyTrim(oRds.Fields("Caption2").Value)
                txtCaption3.Value = G_objService.SB_MyTrim(oRds.Fields("Caption3").Value)
                txtCaption4.Value = G_objService.SB_MyTrim(oRds.Fields("Caption4").Value)

            Else                  '' Add

            End If
        Else                  '' Postback

        End If   '' IsPostBack
        ' Button text and tooltip are set on every request, not only on first load.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' Single quotes in user text are doubled so they stay inside the SQL literals; for example
        ' O'Neil becomes O''Neil.
        strSQL = "Update SysCaption Set " & _
            "Caption0='" & Replace(txtCaption0.Value, "'", "''") & "'," & _
            "Caption1='" & Replace(txtCaption1.Value, "'", "''") & "'," & _
            "Caption2='" & Replace(txtCaption2.Value, "'", "''")
        ' The leading quote here closes the Caption2 literal opened in the previous part of the
        ' statement.
        strSQL = strSQL & _
            "',Caption3='" & Replace(txtCaption3.Value, "'", "''") & "'," & _
            "Caption4='" & Replace(txtCaption4.Value, "'", "''") & "'" & _
            " WHERE CaptionIndex=" & captionIndex
        G_objService.DB_ExecUpdateSQL(strSQL, False)
        ' This message is set after the update call returns, with no check of how many rows
        ' changed.
        m_strErrorMsg = "修改成功！"
    End Sub
End Class
