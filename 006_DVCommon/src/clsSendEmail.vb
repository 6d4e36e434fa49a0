Imports System.Net
Imports System.Net.Mail

Public Class clsSendEmail

    ''' <summary>
    ''' Sends one HTML mail through the given SMTP server. The address lists may hold several
    ''' addresses separated by "," or ";". Returns "" when the server took the mail, else the
    ''' error text.
    ''' </summary>
    Public Shared Function SendEmail(ByVal strTo As String, ByVal strBcc As String, ByVal strCc As String, ByVal strFrom As String, ByVal strSubject As String, ByVal strBody As String, ByVal strAttachment As String, ByVal strHost As String, ByVal strPort As String, ByVal strUserName As String, ByVal strPassword As String, ByVal blnSSL As Boolean, ByVal strSenderName As String) As String
        Try
            Using mail As New MailMessage
                mail.From = New MailAddress(strFrom, strSenderName)
                AddAddresses(mail.To, strTo)
                AddAddresses(mail.CC, strCc)
                AddAddresses(mail.Bcc, strBcc)
                mail.Subject = strSubject
                mail.Body = strBody
                mail.IsBodyHtml = True
                If strAttachment <> "" Then
                    mail.Attachments.Add(New Attachment(strAttachment))
                End If
                Using client As New SmtpClient(strHost, CInt(strPort))
                    client.EnableSsl = blnSSL
                    If strUserName <> "" Then
                        client.Credentials = New NetworkCredential(strUserName, strPassword)
                    End If
                    client.Send(mail)
                End Using
            End Using
            Return ""
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ex.InnerException IsNot Nothing Then
                Return ex.Message & " " & ex.InnerException.Message
            End If
            Return ex.Message
        End Try
    End Function

    Private Shared Sub AddAddresses(ByVal list As MailAddressCollection, ByVal addresses As String)
        If addresses = "" Then Return
        For Each address As String In addresses.Split(New Char() {","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            If address.Trim <> "" Then list.Add(address.Trim)
        Next
    End Sub
End Class
