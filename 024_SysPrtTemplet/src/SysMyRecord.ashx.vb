' Runs a SELECT statement taken from the SQLString request item and writes the resulting ADO
' recordset to the response, saved as XML. The statement is Base64-decoded first when the Base64
' item is positive. The XML is URL-encoded unless URLEnCode equals 100. A runtime error raised
' before On Error GoTo 0 jumps to ErrorHandle, which writes "Error:" followed by the error text.
Imports System
Imports System.IO
Imports System.Web
Imports ADODB
Imports CalvoBex

Public Class SysMyRecord
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim request As HttpRequest = context.Request
        Dim response As HttpResponse = context.Response
        Dim strSQL As String
        Dim lBase64 As Integer
        Dim lURLEnCode As Integer
        On Error GoTo ErrorHandle
        Call G_CheckConnect(False)
        strSQL = G_objService.SB_MyTrim(request.Item("SQLString"))
        lBase64 = G_objService.SB_MyVal(request.Item("Base64"))
        lURLEnCode = G_objService.SB_MyVal(request.Item("URLEnCode"))
        If strSQL.Length > 0 Then
            Call G_CheckConnect(False)
            Dim adoStream As New ADODB.Stream
            If lBase64 > 0 Then
                strSQL = G_objService.SB_Base64Decode(strSQL)
            End If
            Dim adoRst As Recordset
            adoRst = G_objService.DB_ExecSelectSQL(strSQL, False)
            adoRst.Save(adoStream, PersistFormatEnum.adPersistXML)

            If lURLEnCode = 100 Then
                response.Write(adoStream.ReadText(-1))
            Else
                response.Write(HttpUtility.UrlEncode(adoStream.ReadText(-1)))
            End If
            adoRst.Close()
            On Error GoTo 0     'the abort of response.End no longer runs ErrorHandle
            response.End()
        End If
        ' Reached when SQLString is empty after trimming, so no query runs.
        response.End()
ErrorHandle:
        response.Write("Error:" & Err.Description)
        response.End()
    End Sub

    ''' <summary>
    ''' False means ASP.NET does not reuse one handler instance across requests.
    ''' </summary>
    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
