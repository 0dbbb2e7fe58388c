Partial Public Class MTMaintain

    ''' <summary>
    ''' 建立一级权限代码: a new group gets its own SysPrevilige row (as MTUserGroup does), and its
    ''' PreviligeID is appended to the column list and the value list of the insert.
    ''' </summary>
    Private Sub GetAttachUserGroup(ByRef strSQL As String, ByRef strValues As String)
        Dim objPrevilige As New Fennoza.AWSysPrevlige.SysPrevilige
        objPrevilige.SetService(G_objService)
        If objPrevilige.SaveToDB() Then
            strSQL = strSQL & "PreviligeID,"
            strValues = strValues & objPrevilige.PreviligeID & ","
        End If
    End Sub

End Class
