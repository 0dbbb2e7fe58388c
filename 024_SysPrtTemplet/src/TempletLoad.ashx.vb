' Returns the stored XML of one print template from SysPrtFile. GetTempletData reads the
' TempletData and EditFlag columns for the requested ID. When EditFlag is 0 it adds ReadOnly="1"
' to the TempletInfo tag. ProcessRequest writes the text as uncached XML only when it is
' non-empty, so a missing row, empty data or a logged error produces an empty response.
Imports System.Web
Imports System.Xml
Imports System.Web.SessionState
Imports ADODB
Public Class TempletLoad
    Implements System.Web.IHttpHandler, IReadOnlySessionState

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ':获取request对象，从中取得前台要传递的XML文件数据
        Dim req As HttpRequest = context.Request  '客户端request请求
        Dim res As HttpResponse = context.Response '请求后response应答

        Dim lTempletID As Integer

        Dim sTempletDta As String = ""

        ':检查与返回数据库连接状态
        G_CheckConnect()

        lTempletID = CInt(G_objService.SB_MyVal(req.Item("SysPrtFileID")))

        'SessionKey作为标识，分开保护

        Dim strCurrUserNo, strCurrPwd, strCurrDepNo As String
        strCurrUserNo = G_objService.SB_MyTrim(req.Item("CurrUserNo"))
        strCurrPwd = G_objService.SB_MyTrim(req.Item("CurrPwd"))
        strCurrDepNo = G_objService.SB_MyTrim(req.Item("CurrDepNo"))

        '读取模版数据，返回空串时不输出
        sTempletDta = GetTempletData(lTempletID)

        If sTempletDta.Length > 0 Then

            With context.Response
                .ContentType = "text/xml"
                .Expires = 0
                .Buffer = False
                .Write(sTempletDta)
                .End()
            End With
        End If

    End Sub

    Private Function GetTempletData(ByVal lTempletID As Integer) As String
        Dim rdPrtFile As Recordset = Nothing
        ' Assigning to the function name sets the return value on every exit, including after a
        ' caught exception.
        GetTempletData = ""


        Try
            rdPrtFile = G_objService.DB_ExecSelectSQL("Select TempletData,EditFlag From SysPrtFile Where SysPrtFileID = " & lTempletID.ToString)

            If rdPrtFile.EOF = False Then

                ' GetChunk with ActualSize reads the whole field in one call; a zero size skips
                ' the read and leaves the result empty.
                If rdPrtFile.Fields("TempletData").ActualSize > 0 Then
                    GetTempletData = G_objService.SB_MyTrim(rdPrtFile.Fields("TempletData").GetChunk(rdPrtFile.Fields("TempletData").ActualSize).ToString)

                    If GetTempletData.Length = 0 Then
                        G_objService.Sys_WriteDebug("TempletLoad LENGTH=0", "TempletID=" & lTempletID.ToString)
                    End If

                    If G_objService.SB_MyVal(rdPrtFile.Fields("EditFlag").Value) = 0 Then
                        ' For example, <TempletInfo Name="A"> becomes <TempletInfo ReadOnly="1"
                        ' Name="A">. A bare <TempletInfo> has no trailing space and stays
                        ' unchanged. Replace changes every matching occurrence.
                        GetTempletData = GetTempletData.Replace("<TempletInfo ", "<TempletInfo ReadOnly=" & Chr(34) & "1" & Chr(34) & " ")
                    End If
                End If

            End If

        Catch ex As Exception
            G_objService.Sys_WriteDebug("TempletLoad", ex.Message & " TempletID=" & lTempletID.ToString)
        Finally
            If rdPrtFile IsNot Nothing AndAlso rdPrtFile.State = ObjectStateEnum.adStateOpen Then rdPrtFile.Close()
        End Try

    End Function

End Class
