' Runs the server-side script attached to a form-list button: the InnerIdx is resolved to a
' FormListBtnID, the button is loaded through SysFormListBtn, and its ServerBody is run by
' SysScript with the caller's three parameters and a new SysBaseAjax component. Failures at each
' step are written through Sys_WriteDebug rather than raised.
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports Fennoza.SysScript

Module modScript
    ''' <summary>执行服务器端脚本</summary>
    Public Function SubExecScript(G_objService As SysServer, lInnerIdx As Integer, oPara1 As Object, oPara2 As Object, oPara3 As Object) As Boolean
        Dim lFormListBtnID, i As Integer
        Dim oBtns As SysFormListBtn
        Dim oRds As Recordset
        Dim strSQL As String
        Dim oComponents As SysBaseAjax
        '获取
        strSQL = ""
        strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lInnerIdx
        ' -1 marks not found; any ID below 1 ends the call with False before a button is loaded.
        lFormListBtnID = -1
        oRds = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not oRds.EOF Then
            lFormListBtnID = CInt(G_objService.SB_MyVal(oRds.Fields("FormListBtnID").Value))
        End If
        If lFormListBtnID < 1 Then
            Return False
        End If

        oBtns = New SysFormListBtn
        oBtns.SetService(G_objService)
        If oBtns.LoadFromDB(lFormListBtnID) Then
            If oBtns.ServerBody.Length > 0 Then
                ' The three caller objects are passed in order as the script's parameter array,
                ' alongside a one-element array holding the new SysBaseAjax.
                Dim oAjaxPara(2) As Object
                oAjaxPara(0) = oPara1
                oAjaxPara(1) = oPara2
                oAjaxPara(2) = oPara3
                Dim oAjaxArray() As Object

                oComponents = New SysBaseAjax
                ReDim oAjaxArray(0)
                oAjaxArray(0) = oComponents
                Dim oScript As New Global.Fennoza.SysScript.SysScript(True)
                oScript.SourceCode = oBtns.ServerBody
                If oBtns.ServerBody.Length > 0 Then
                    Try
                        ' System value 10140 is read as a comma-separated list of file names; each
                        ' is resolved against the application's bin folder and added as a script
                        ' reference before running.
                        If G_objService.DB_GetSystemValue(10140).Length > 0 Then
                            Dim AppPath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "bin\"
                            For i = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                                oScript.AddReference(AppPath & G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), i, ","))
                            Next
                        End If
                        ' True is returned only when Running finishes without throwing; an
                        ' exception, empty body or missing button is logged and the function ends
                        ' without a Return, yielding False, the Boolean default.
                        oScript.Running(G_objService, oAjaxPara, oAjaxArray)
                        Return True
                    Catch ex As Exception
                        G_objService.Sys_WriteDebug("SubExecScript", " ExecScript Error! --InnerIdx=" & lInnerIdx & "  " & ex.Message)
                    End Try
                End If
            Else
                G_objService.Sys_WriteDebug("SubExecScript", "服务器端代码为空! InnerIdx=" & lInnerIdx)
            End If
        Else
            G_objService.Sys_WriteDebug("SubExecScript", "未找到Ajax按钮设置InnerIdx=" & lInnerIdx)
        End If
    End Function

End Module
