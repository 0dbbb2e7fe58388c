Partial Public Class SysPrevilige

    '----------------------------------------------------------
    ' 过程名称: BitSetPrevilige
    ' 功能描述: 设置权限位 (BitGetPrevilige 的反向): lValue 非0置位, 0清位
    '----------------------------------------------------------
    Public Sub BitSetPrevilige(ByVal lValue As Integer, ByVal lValIndex As Integer, ByVal lBitIndex As Integer)
        ' Same value range as BitGetPrevilige; a bit outside 0-31 has no place in an Integer.
        If lValIndex < 0 Or lValIndex >= conPrvCount - 1 Or lBitIndex < 0 Or lBitIndex > 31 Then
            G_objService.Sys_WriteDebug("BitSetPrevilige", "超出范围(" & conPrvCount & ") ValIndex=" & lValIndex & " BitIndex=" & lBitIndex)
            Exit Sub
        End If
        Dim lMask As Integer = 1 << lBitIndex
        If lValue <> 0 Then
            PrvValue(lValIndex) = PrvValue(lValIndex) Or lMask
        Else
            PrvValue(lValIndex) = PrvValue(lValIndex) And Not lMask
        End If
    End Sub

End Class
