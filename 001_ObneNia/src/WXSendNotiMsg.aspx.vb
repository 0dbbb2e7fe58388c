Imports CalvoBex

Public Class WXSendNotiMsg
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Sends one template message to each key in the comma-separated m_strKeyNo, looking up its
    ''' OpenID in WXMTUser. Keys with no matching row are skipped without notice. A failed send or
    ''' an exception is only written to the debug log, so the loop always goes on to the next user.
    ''' </summary>
    Private Sub BtnSend_ServerClick(sender As Object, e As EventArgs) Handles BtnSend.ServerClick
        Dim oAWWXMain As New Fennoza.AWWeiXin.WXMain
        oAWWXMain.SetService(G_objService)
        Dim strAccessToken As String = oAWWXMain.WXSysAccessToken(1)


        Dim strTempletID As String = txtTempletID.Value
        Dim strLinkUrl As String = txtLinkUrl.Value
        '取参数内容
        Dim strMSGContent(5) As String
        strMSGContent(0) = txtMSG0.Value : strMSGContent(1) = txtMSG1.Value : strMSGContent(2) = txtMSG2.Value
        strMSGContent(3) = txtMSG3.Value : strMSGContent(4) = txtMSG4.Value : strMSGContent(5) = txtMSG5.Value
        Dim strMSGList() As String
        Dim lCnt As Integer = 0 : Dim i As Integer
        ' Only the leading run of non-empty fields is sent, because the count stops at the first
        ' empty one. For example, with MSG0="A", MSG1="B", MSG2="" and MSG3="C", lCnt is 2 and the
        ' list is {"A","B"}, so MSG3 is dropped.
        For i = 0 To 5
            If strMSGContent(i).Length = 0 Then Exit For
            lCnt += 1
        Next
        ' When txtMSG0 is empty, lCnt is 0 and ReDim to -1 gives a zero-length list.
        ReDim strMSGList(lCnt - 1)
        For i = 0 To lCnt - 1
            strMSGList(i) = strMSGContent(i)
        Next i

        Dim strUserList(100) As String
        ' Split replaces the 101-slot array with one slot per key, so there is no limit of 101
        ' users. A key that appears twice is sent to twice.
        strUserList = Split(m_strKeyNo, ",")
        Dim lSendCnt As Integer = strUserList.Length

        For i = 0 To lSendCnt - 1
            ' Doubling single quotes keeps a key from ending the SQL string literal early.
            Dim ADORs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select OpenID From WXMTUser Where WXUserID = '" & Replace(strUserList(i), "'", "''") & "'", False)
            If (Not ADORs.EOF) Then
                Dim strOpenID As String = G_objService.SB_MyTrim(ADORs.Fields("OpenID").Value)
                Try
                    G_objService.Sys_WriteDebug("WX Templet strOpenID", strOpenID)
                    If (Not oAWWXMain.WXSendTempletMsg(0, strTempletID, strOpenID, strLinkUrl, strMSGList)) Then
                        G_objService.Sys_WriteDebug("WX Templet Msg Error", oAWWXMain.ErrorMessage)
                    End If
                Catch ex As Exception
                    G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
                End Try
            End If
        Next
    End Sub
End Class
