' Holds a pallet's container type number and marks the object as changed through ChangeObjStatus
' only when a new value differs from the stored one.
Partial Public Class MTPallet

    Private strContainerTypeNo As String

    '/////////////////////////////////////////////////////////////////////////
    '属性名称:ContainerTypeNo
    '功能概要:获取/设置"容器类型编号"值（托盘所属的容器类型 MTContainerType）
    '备    注:当对象值发生改变时, 对象状态自动改变
    '/////////////////////////////////////////////////////////////////////////
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get

        Set(ByVal Value As String)
            ' In VB string comparison Nothing equals an empty string, so setting "" on a fresh
            ' object leaves its status unchanged.
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

End Class
