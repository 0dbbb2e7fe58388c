' Deletes one SysPrvAllDetail row by ID, using the object's own lPrvAllDetailID when no key is
' given. A negative key, no database connection or a failed DELETE returns False with a message in
' strErrorMsg, and only a successful delete clears the object.
Partial Public Class SysPrvAllDetail

    ''' <summary>
    ''' 删除权限联合明细 lKey（无键时用当前 ID）；成功后清空本物件。
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPrvAllDetailID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        If Not G_objService.DB_IsConnect() Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        If Not G_objService.DB_ExecUpdateSQL("Delete From SysPrvAllDetail Where PrvAllDetailID=" & lKey) Then
            strErrorMsg = "删除数据错误!"
            Return False
        End If
        Call ClearData()
        Return True
    End Function

End Class
