' Adds the PrvLockType property; its setter calls ChangeObjStatus only when the value changes, so
' assigning the same value again does nothing.
Partial Public Class SysFormTab

    Private lPrvLockType As Integer

    '页签的锁定方式（权限）
    Public Property PrvLockType() As Integer
        Get
            Return lPrvLockType
        End Get
        Set(ByVal Value As Integer)
            If lPrvLockType <> Value Then
                lPrvLockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

End Class
