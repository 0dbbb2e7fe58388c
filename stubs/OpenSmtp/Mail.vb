' Stand-in for OpenSmtp.Mail: Smtp, MailMessage, EmailAddress, AddressType and SmtpException as modEmail (015) calls them, handing on to System.Net.Mail.
Imports System.Net.Mail

Public Enum AddressType
    [To] = 0
    Cc = 1
    Bcc = 2
End Enum

Public Class EmailAddress
    Public Address As String
    Public Sub New(ByVal strAddress As String)
        Address = strAddress
    End Sub
End Class

Public Class SmtpException
    Inherits Exception
    Public Sub New(ByVal strMsg As String, ByVal exInner As Exception)
        MyBase.New(strMsg, exInner)
    End Sub
End Class

Public Class MailMessage
    Public From As EmailAddress
    Public Subject As String = ""
    Public Body As String = ""
    Public HtmlBody As String = ""
    Public Charset As String = ""
    Friend Recipients As New List(Of KeyValuePair(Of String, AddressType))
    Friend Attachments As New List(Of String)

    Public Sub AddRecipient(ByVal strAddress As String, ByVal lType As AddressType)
        Recipients.Add(New KeyValuePair(Of String, AddressType)(strAddress, lType))
    End Sub

    Public Sub AddAttachment(ByVal strFile As String)
        Attachments.Add(strFile)
    End Sub
End Class

Public Class Smtp
    Public Host As String = ""
    Public Port As Integer = 25
    Public Username As String = ""
    Public Password As String = ""

    Public Sub Reset()
    End Sub

    Public Sub SendMail(ByVal oMsg As MailMessage)
        Try
            Using oNet As New System.Net.Mail.MailMessage(), oClient As New SmtpClient(Host, Port)
                oNet.From = New MailAddress(oMsg.From.Address)
                For Each kv In oMsg.Recipients
                    Select Case kv.Value
                        Case AddressType.Cc : oNet.CC.Add(kv.Key)
                        Case AddressType.Bcc : oNet.Bcc.Add(kv.Key)
                        Case Else : oNet.To.Add(kv.Key)
                    End Select
                Next
                oNet.Subject = oMsg.Subject
                If oMsg.Charset.Length > 0 Then
                    oNet.SubjectEncoding = System.Text.Encoding.GetEncoding(oMsg.Charset)
                    oNet.BodyEncoding = oNet.SubjectEncoding
                End If
                If oMsg.Body.Length > 0 Then
                    oNet.Body = oMsg.Body
                Else
                    oNet.Body = oMsg.HtmlBody
                    oNet.IsBodyHtml = True
                End If
                For Each strFile In oMsg.Attachments
                    oNet.Attachments.Add(New Attachment(strFile))
                Next
                If Username.Length > 0 Then oClient.Credentials = New System.Net.NetworkCredential(Username, Password)
                oClient.Send(oNet)
            End Using
        Catch ex As Exception
            Throw New SmtpException(ex.Message, ex)
        End Try
    End Sub
End Class
