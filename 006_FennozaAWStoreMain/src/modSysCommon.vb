' Shares global service and array objects; G_objService starts as Nothing, so assign it before
' use.
Imports CalvoBex

Module modSysCommon
    '本模块用于存放应用中的共用函数
    '不同应用可不同

    Public G_objService As SysServer = Nothing
    Public G_Array As SysArray

    Public Sub G_WriteDebug(ByVal strCaption As String, ByVal strDebug As String)
    End Sub
End Module
