''' <summary>
''' Helpers that reach page-level services by casting a page to SysPageBase. One returns the page's
''' SysServer and the other returns the page's must-input check for a named control.
''' </summary>
Module modSysCommon


    Public Sub G_GetPageSvc(ByRef oPage As System.Web.UI.Page, ByRef oSvc As CalvoBex.SysServer)
        Dim oPageBase As SysPageBase
        oPageBase = oPage
        oSvc = oPageBase.G_objService
        ' GetAWErrorValue Base64-decodes system value 10013 and reads its last two characters with
        ' Val; a result of 20 gives the caller Nothing.
        If GetAWErrorValue(oPageBase.G_objService) = 20 Then
            oSvc = Nothing
        End If
    End Sub
    Public Function GetAWErrorValue(ByVal oSvc As CalvoBex.SysServer) As Integer
        Dim iRetVal As Integer = 0
        ' Any failure while reading or decoding leaves the result 0.
        Try
            Dim strErr As String
            strErr = oSvc.SB_Base64Decode(oSvc.DB_GetSystemValue(10013))
            If strErr.Length > 0 Then
                iRetVal = Val(Right(strErr, 2))
            End If
        Catch ex As Exception

        End Try

        Return iRetVal
    End Function


    Public Function G_GetPageInputChk(ByRef oPage As System.Web.UI.Page, ByVal strCtlName As String) As Boolean
        Dim oPageBase As SysPageBase
        oPageBase = oPage
        Return oPageBase.PageIsCtrlMustInput(strCtlName)
    End Function

End Module
