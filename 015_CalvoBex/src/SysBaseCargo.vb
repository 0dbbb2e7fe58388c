''' <summary>
''' 业务对象基类: 保存对象使用的服务(G_objService)
''' </summary>
Public Class SysBaseCargo
    Public G_objService As SysServer = Nothing

    ''' <summary>
    ''' 设置对象的Service: 只接受已连接的Service
    ''' </summary>
    Public Function G_SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc Is Nothing OrElse Not objSvc.DB_IsConnect() Then Return False
        G_objService = objSvc
        Return True
    End Function
End Class
