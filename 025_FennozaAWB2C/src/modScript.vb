' Looks up a form-list button by its inner index, loads it, and runs its server-side script text
' with three values from the caller. The script runtime receives the service, an array of the
' three values, and a one-element array holding a new SysBaseAjax. Before the run, each assembly
' listed in system value 10140 is added as a reference from the application's bin folder.
Imports CalvoBex
Imports Fennoza.SysScript

Module modScript

    ''' <summary>
    ''' Returns True only after Running completes without an exception. A missing button returns
    ''' False without a log entry, and every path that only logs leaves the Boolean result at its
    ''' default of False.
    ''' </summary>
    Public Function SubExecScript(ByVal G_objService As SysServer, ByVal lInnerIdx As Integer, ByVal oPara1 As Object, ByVal oPara2 As Object, ByVal oPara3 As Object) As Boolean

        Dim i As Integer
        Dim strSQL As String
        Dim intFLBtnID As Integer
        Dim objFLB As Fennoza.AWSysPrevlige.SysFormListBtn
        Dim objRs As ADODB.Recordset

        strSQL = ""
        strSQL = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lInnerIdx

        ' -1 stays when no row is found. The check below also treats a stored ID of zero or below
        ' as not found.
        intFLBtnID = -1
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = False Then
            intFLBtnID = G_objService.SB_MyVal(objRs.Fields("FormListBtnID").Value)
        End If
        objRs.Close()

        If intFLBtnID < 1 Then
            SubExecScript = False
            Exit Function
        End If

        objFLB = New Fennoza.AWSysPrevlige.SysFormListBtn
        objFLB.SetService(G_objService)
        If objFLB.LoadFromDB(intFLBtnID) = True Then

            If objFLB.ServerBody.Length > 0 Then

                Dim objParas(2) As Object
                objParas(0) = oPara1
                objParas(1) = oPara2
                objParas(2) = oPara3

                Dim objMyPrg As Fennoza.SysScript.SysBaseAjax = New Fennoza.SysScript.SysBaseAjax()

                Dim objMyService(0) As Object
                objMyService(0) = objMyPrg

                Dim clsSysScriptRuntime As Fennoza.SysScript.SysScript = New Fennoza.SysScript.SysScript(True)

                clsSysScriptRuntime.SourceCode = objFLB.ServerBody

                If objFLB.ServerBody.Length > 0 Then

                    Try

                        If G_objService.DB_GetSystemValue(10140).Length > 0 Then
                            Dim strBinPath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString + "bin\"
                            ' Entries are indexed from 1 up to the count returned for the ","
                            ' separator. Each entry is appended to the bin path, so "A.dll,B.dll"
                            ' adds bin\A.dll and bin\B.dll.
                            For i = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                                clsSysScriptRuntime.AddReference(strBinPath + G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), i, ","))
                            Next
                        End If

                        ' An exception from adding a reference or from the script is caught and
                        ' logged with its message.
                        clsSysScriptRuntime.Running(G_objService, objParas, objMyService)
                        SubExecScript = True
                    Catch ex As Exception
                        G_objService.Sys_WriteDebug("SubExecScript", " ExecScript Error! --" & ex.Message)
                    End Try

                End If
            Else
                G_objService.Sys_WriteDebug("SubExecScript", "服务器端代码为空! FormListBtnID=" & intFLBtnID)
            End If

        Else
            G_objService.Sys_WriteDebug("SubExecScript", "未找到Ajax按钮设置FormListBtnID=" & intFLBtnID)
        End If

        Exit Function

    End Function

End Module
