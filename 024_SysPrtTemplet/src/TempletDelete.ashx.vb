' Marks a print template as deleted by setting its SysPrtFile EditFlag to 10 instead of removing
' the row. ProcessRequest acts only for a positive SysPrtFileID. It asks IsCanDelete whether the
' template is editable, runs the update and reports the outcome through XMLSendResult. An ID of
' zero or less gets no response body.
Option Explicit On
Option Strict On
Imports System.Web
Imports System.Web.SessionState
Public Class TempletDelete
    Implements System.Web.IHttpHandler, IReadOnlySessionState

    ''' <summary>
    ''' Holds the message for the current request only, since IsReusable returning False makes
    ''' ASP.NET create a new handler for each request.
    ''' </summary>
    Private strErrorMSG As String = ""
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

        ':检查与返回数据库连接状态
        G_CheckConnect()

        lTempletID = CInt(G_objService.SB_MyVal(req.Item("SysPrtFileID")))

        'SessionKey作为标识，分开保护

        Dim strCurrUserNo, strCurrPwd, strCurrDepNo As String
        strCurrUserNo = G_objService.SB_MyTrim(req.Item("CurrUserNo"))
        strCurrPwd = G_objService.SB_MyTrim(req.Item("CurrPwd"))
        strCurrDepNo = G_objService.SB_MyTrim(req.Item("CurrDepNo"))


        '模版文件ID大于零才可进行操作      
        If lTempletID > 0 Then
            Dim objSysPrtFile As SysPrtFile
            If IsCanDelete(lTempletID) Then

                objSysPrtFile = New SysPrtFile
                objSysPrtFile.SetService(G_objService)

                If DeleteTempletSetStatus(lTempletID) = True Then
                    XMLSendResult(res, True, lTempletID, Me.strErrorMSG)
                Else
                    Me.strErrorMSG = G_objService.ErrorMessage
                    XMLSendResult(res, False, -1, objSysPrtFile.ErrorMessage)
                End If
            Else
                Me.strErrorMSG = "This Templet Can't Be Delete, It's Read Only!"
                XMLSendResult(res, False, -1, Me.strErrorMSG)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the row exists and its EditFlag is exactly 1; a missing row or any
    ''' other flag gives False. The Finally block closes the recordset on every return path.
    ''' </summary>
    Private Function IsCanDelete(ByVal lSysPrtFileID As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select EditFlag From SysPrtFile where SysPrtFileID=" & lSysPrtFileID.ToString)
        Try

        If rsTemp.EOF = False Then
            If G_objService.SB_MyVal(rsTemp.Fields("EditFlag").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        Finally
            rsTemp.Close()
        End Try
    End Function

    ''' <summary>
    ''' TempletList and TempPicList show only rows with EditFlag below 10, so writing 10 hides the
    ''' template from the list.
    ''' </summary>
    Private Function DeleteTempletSetStatus(ByVal lSysPrtFileID As Integer) As Boolean
        Dim strSQL As String = ""

        strSQL = "Update SysPrtFile Set EditFlag=10 Where SysPrtFileID=" & lSysPrtFileID

        Return G_objService.DB_ExecUpdateSQL(strSQL)

    End Function
End Class
