Option Explicit On

Imports System.Web.UI
Imports System.Web
Imports CalvoBex

Public Module modSysCommon
    Public Sub G_GetPageSvc(ByRef oPage As Page, ByRef oSvc As SysServer)
        '   2012/06/18，要升级多个版本，添加错误检查和时间检查服务
        Try
            ' Tries the WelraVio page base first, then falls back to this namespace's
            ' SysPageBase if that cast fails.
            oSvc = CType(oPage, WelraVio.SysPageBase).G_objService

        Catch ex As Exception
            oSvc = CType(oPage, SysPageBase).G_objService
        End Try
        '   如果错误的时间，清除服务对象实现方便时间超时检查
        If GetAWErrorValue(oSvc) = 20 Then oSvc = Nothing
    End Sub
    '   获得系统的时间设置 
    Public Function GetAWErrorValue(ByVal oSvc As SysServer) As Integer
        ' Returns 0 when the value is empty or any call fails, including with a Nothing service.
        Dim lRtn As Integer = 0
        Try
            Dim strVal As String
            strVal = oSvc.SB_Base64Decode(oSvc.DB_GetSystemValue(10013))
            If strVal.Length > 0 Then
                lRtn = Val(Microsoft.VisualBasic.Right(strVal, 2))
            End If
        Catch ex As Exception
        End Try
        Return lRtn
    End Function

End Module
