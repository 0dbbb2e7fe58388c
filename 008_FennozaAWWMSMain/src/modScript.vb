' Looks up a server-side button by its InnerIdx, loads its stored script body and runs it with up
' to three caller parameters. The button ID is found first by a direct query, then the button is
' loaded as an object; an empty body means nothing runs. References listed in system value 10140
' are added before the script runs. Script errors are written to the debug log rather than raised.
Option Strict Off
Option Explicit On

Imports CalvoBex
Module modScript

    '执行指定的按钮
    Public Function SubExecScript(ByVal G_objService As CalvoBex.SysServer, ByVal lInnerIdx As Integer, ByVal oPara1 As Object, ByVal oPara2 As Object, ByVal oPara3 As Object) As Boolean
        '------------------------------------------------------------------------------
        '功能描述：执行指定的按钮(服务器端)
        '参数说明：lInnerIdx 服务器端按钮唯一标识
        '   oPara1   AjaxButtonPrarmert合并处理
        '   oPara2
        '   oPara3
        '返回值：  函数操作失败返回False
        '------------------------------------------------------------------------------

        Dim strSQL As String = ""

        strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & CStr(lInnerIdx)

        Dim lFormListBtnID As Integer = -1

        Dim rsData As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF = False Then
            lFormListBtnID = G_objService.SB_MyVal(rsData.Fields("FormListBtnID").Value)
        End If

        ' IDs below 1, including the -1 default when no row matches, end the call with False.
        If lFormListBtnID < 1 Then
            SubExecScript = False
            Exit Function
        End If

        Dim objFormListBtn As New Fennoza.AWSysPrevlige.SysFormListBtn
        objFormListBtn.SetService(G_objService)

        If objFormListBtn.LoadFromDB(lFormListBtnID) Then
            If objFormListBtn.ServerBody.Length > 0 Then

                ' The three parameters are passed as one three-element array, and the script also
                ' receives a new ajax object as its single argument.
                Dim oPara(2) As Object  '参数
                oPara(0) = oPara1
                oPara(1) = oPara2
                oPara(2) = oPara3

                Dim ap As New Fennoza.SysScript.SysBaseAjax
                Dim args() As Object = {ap}

                Dim objScript As Fennoza.SysScript.SysScript = New Fennoza.SysScript.SysScript(True)
                objScript.SourceCode = objFormListBtn.ServerBody

                If objFormListBtn.ServerBody.Length > 0 Then
                    Try
                        Dim sFile As String = G_objService.DB_GetSystemValue(10140)

                        If sFile.Length > 0 Then
                            Dim sFolder As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "bin\"
                            Dim i As Integer
                            ' Each comma-separated item of system value 10140 is appended to the
                            ' application's bin folder path and added as a reference, so two items
                            ' give two references.
                            For i = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                                objScript.AddReference(sFolder & G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), i, ","))
                            Next
                        End If
                        ' The result is set to True only after Running returns. On an exception, a
                        ' missing button or an empty body, it keeps the Boolean default False.
                        objScript.Running(G_objService, oPara, args)
                        SubExecScript = True
                    Catch e2 As Exception
                        '记录出错
                        G_objService.Sys_WriteDebug("SubExecScript", " ExecScript Error! --InnerIdx=" & lInnerIdx & "  " & e2.Message)
                    End Try
                End If

            End If
        Else
            G_objService.Sys_WriteDebug("SubExecScript", "未找到Ajax按钮设置InnerIdx=" & lInnerIdx)
        End If


    End Function

End Module
