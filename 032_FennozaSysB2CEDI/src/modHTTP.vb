' Posts EDI text to a remote URL as a form field and hands back the response body through a ByRef
' argument, with a Boolean reporting success. Also holds two MD5 helpers over the UTF-8 bytes of a
' string. One encodes the digest as uppercase hex, the other as Base64, so callers pick the form
' the remote side expects.
Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Module modHTTP
    '传输失败时返回空字符串
    Public Function SubHTTPPostData(ByVal G_objService As CalvoBex.SysServer, ByVal strURL As String, ByVal strEDI As String, ByRef strRet As String) As Boolean
        Dim strPostURL As String
        strPostURL = ""
        ' A URL that already carries a query such as ?a=1 gets &uid=... appended; otherwise
        ' ?uid=... starts the query.
        If InStr(strURL, "?") > 0 Then
            strPostURL = strURL & "&uid=YOUR_UID"
        Else
            strPostURL = strURL & "?uid=YOUR_UID"
        End If
        G_objService.Sys_WriteDebug("URL", strPostURL)
        Try
            Dim req As HttpWebRequest
            Dim myUri As Uri = New Uri(strPostURL)
            req = HttpWebRequest.Create(myUri)
            ' The timeout is in milliseconds, so the request waits 60 seconds.
            req.Timeout = 60000
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            ' The body is data_content= followed by the URL-encoded EDI. ContentLength is set from
            ' the UTF-8 byte count, not the character count, because Chinese text takes several
            ' bytes per character.
            Dim data As Byte() = Encoding.UTF8.GetBytes("data_content=" & WebUtility.UrlEncode(strEDI))
            req.ContentLength = data.Length
            Using outstream As Stream = req.GetRequestStream()
                outstream.Write(data, 0, data.Length)
            End Using
            ' GetResponse throws on error status codes, so a server error also falls into the
            ' Catch below.
            Using reponse As HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                Using instream As New StreamReader(reponse.GetResponseStream(), Encoding.GetEncoding("UTF-8"))
                    strRet = instream.ReadToEnd()
                End Using
            End Using
            SubHTTPPostData = True
        Catch e As Exception
            ' Any failure, such as a bad URI, a timeout or an error status, is logged with the
            ' original URL and payload, and returns False with strRet cleared.
            G_objService.Sys_WriteDebug("SubHTTPPostData错误", "URL=" & strURL & "---" & e.Message & "  " & strEDI)
            strRet = ""
            SubHTTPPostData = False
        End Try
    End Function


    Public Function SubSysMD5Frank(ByVal Sourcein As String) As String
        Dim i As Integer
        Dim bytesIn As Byte()
        Dim bytesOut As Byte()
        Dim sbResult As StringBuilder
        Dim md5Provider As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

        bytesIn = System.Text.Encoding.UTF8.GetBytes(Sourcein)
        bytesOut = md5Provider.ComputeHash(bytesIn)

        sbResult = New StringBuilder()
        ' Each of the 16 digest bytes becomes two hex digits and is then uppercased, giving a
        ' 32-character string.
        For i = 0 To bytesOut.Length - 1
            sbResult.Append(bytesOut(i).ToString("x2"))
        Next i
        Return sbResult.ToString.ToUpper
    End Function

    Public Function SubSysMD5DXT(ByVal Sourcein As String) As String
        'signature=md5(api+datas+secret) 使用utf-8编码 拼接双方密钥api+datas+secret
        Dim bytesIn As Byte()
        Dim bytesOut As Byte()
        Dim md5Provider As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

        bytesIn = System.Text.Encoding.UTF8.GetBytes(Sourcein)
        bytesOut = md5Provider.ComputeHash(bytesIn)
        ' The same MD5 digest is returned as Base64, which is 24 characters including padding,
        ' instead of hex.
        Return Convert.ToBase64String(bytesOut)
    End Function
End Module
