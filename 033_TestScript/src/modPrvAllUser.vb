' 全体用户权限位设置 (frmPrvSetAllUser 调用)
Module modPrvAllUser
    ''' <summary>
    ''' Sets (bSet True) or clears the bit lBitIdx of item lValIdx in every SysPrevilige profile.
    ''' </summary>
    Public Sub SubSetAllUserPrv(ByVal lValIdx As Integer, ByVal lBitIdx As Integer, ByVal bSet As Boolean)
        Dim rs As ADODB.Recordset = g_objservice.DB_ExecSelectSQL("Select PreviligeID From SysPrevilige", False)
        Do While Not rs.EOF
            Dim objPrevilige As New Fennoza.AWSysPrevlige.SysPrevilige
            objPrevilige.SetService(g_objservice)
            If objPrevilige.LoadFromDB(CInt(g_objservice.SB_MyVal(rs.Fields("PreviligeID").Value))) Then
                objPrevilige.BitSetPrevilige(IIf(bSet, 1, 0), lValIdx, lBitIdx)
                objPrevilige.SaveToDB()
            End If
            rs.MoveNext()
        Loop
    End Sub
End Module
