' Sends one e-mail through an SMTP server with the OpenSmtp library. It supports authentication,
' semicolon-separated To, Cc and Bcc lists, a plain or HTML body and up to three file attachments.
' Failures are logged through G_WriteDebug and reported as False instead of being thrown.
Imports OpenSmtp.Mail
Imports System.Web
Module modEmail

    Public Function FC_EMailSendMail(ByVal strHost As String, ByVal strUID As String, ByVal strPWD As String, ByVal strFrom As String, ByVal strTo As String, ByVal strBCC As String, ByVal strCC As String, ByVal strSubject As String, ByVal strBody As String, Optional ByVal strHTMLBody As String = "", Optional ByVal strCharSet As String = "GB2312", Optional ByVal strAttFile1 As String = "", Optional ByVal strAttFile2 As String = "", Optional ByVal strAttFile3 As String = "") As Boolean
        Dim i As Integer
        Dim oSmtp As Smtp
        Dim oMsg As MailMessage
        Try
            oSmtp = New Smtp
            oMsg = New MailMessage
            oSmtp.Reset()
            ' The result starts as False and becomes True only after SendMail returns.
            FC_EMailSendMail = False
            oMsg.From = New EmailAddress(strFrom)
            ' Len treats Nothing as zero, so an empty or missing list adds no recipients. Items
            ' are taken one by one from the ';'-separated list, counting from 1; a list with two
            ' items separated by ';' gives two To recipients.
            If Len(strTo) > 0 Then
                For i = 1 To FC_SeperateGetCount(strTo, ";")
                    oMsg.AddRecipient(FC_SeperateGetItem(strTo, i, ";"), AddressType.To)
                Next
            End If
            If Len(strBCC) > 0 Then
                For i = 1 To FC_SeperateGetCount(strBCC, ";")
                    oMsg.AddRecipient(FC_SeperateGetItem(strBCC, i, ";"), AddressType.Bcc)
                Next
            End If
            If Len(strCC) > 0 Then
                For i = 1 To FC_SeperateGetCount(strCC, ";")
                    oMsg.AddRecipient(FC_SeperateGetItem(strCC, i, ";"), AddressType.Cc)
                Next
            End If
            oMsg.Subject = strSubject
            ' A non-empty plain body takes priority and the HTML body is then ignored.
            ' strBody.Length throws on Nothing, and the outer Catch turns that into False.
            If strBody.Length > 0 Then
                oMsg.Body = strBody
            Else
                oMsg.HtmlBody = strHTMLBody
            End If
            oSmtp.Host = strHost
            oSmtp.Username = strUID
            oSmtp.Password = strPWD
            oMsg.Charset = strCharSet
            If Len(strAttFile1) > 0 Then
                oMsg.AddAttachment(strAttFile1)
            End If
            If Len(strAttFile2) > 0 Then
                oMsg.AddAttachment(strAttFile2)
            End If
            If Len(strAttFile3) > 0 Then
                oMsg.AddAttachment(strAttFile3)
            End If
            ' An SMTP failure gets its own log entry and returns False before the reset below
            ' runs. Any other exception reaches the outer Catch, whose log entry adds a hint about
            ' the OpenSmtp DLL.
            Try
                oSmtp.SendMail(oMsg)
            Catch exSmtp As SmtpException
                G_WriteDebug("Send EMail Error", exSmtp.Message)
                Return False
            End Try
            oSmtp.Reset()
            oSmtp = Nothing
            FC_EMailSendMail = True
        Catch ex As Exception
            G_WriteDebug("FC_EMailSendMail", ex.Message & " (Or Pls Check OpenSmtp.DLL!)")
            FC_EMailSendMail = False
        End Try
    End Function

End Module
