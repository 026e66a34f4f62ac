' Stand-in for the Chilkat mail component (Chilkat.MailMan, Chilkat.Email), which cannot be had
' here. Only the members that 023 Notifier calls; the mail is handed on to System.Net.Mail.
' UnlockComponent grants nothing (it returns False): the stand-in has no licence to give.

Public Class Email
    Public Property Subject As String = ""
    Public Property Body As String = ""
    Public Property FromAddress As String = ""
    Public Property FromName As String = ""
    Public Property LastErrorText As String = ""
    Friend ReadOnly ToList As New List(Of MailAddress)
    Friend ReadOnly Attachments As New List(Of Attachment)

    Public Function AddTo(friendlyName As String, emailAddress As String) As Boolean
        Try
            ToList.Add(New MailAddress(emailAddress, friendlyName))
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function

    Public Function AddFileAttachment2(path As String, contentType As String) As Boolean
        Try
            Attachments.Add(New Attachment(path, contentType))
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function
End Class

Public Class MailMan
    Public Property SmtpHost As String = ""
    Public Property SmtpPort As Integer = 25
    ''' <summary>Seconds; 0 keeps the System.Net.Mail default.</summary>
    Public Property ConnectTimeout As Integer
    Public Property SmtpUsername As String = ""
    Public Property SmtpPassword As String = ""
    Public Property SmtpSsl As Boolean
    Public Property StartTLS As Boolean
    Public Property SmtpAuthMethod As String = ""
    Public Property LastErrorText As String = ""

    Public Function UnlockComponent(unlockCode As String) As Boolean
        LastErrorText = "UnlockComponent: this stand-in grants no unlock."
        Return False
    End Function

    Public Function SendEmail(email As Email) As Boolean
        If email.ToList.Count = 0 Then
            LastErrorText = "SendEmail: the email has no recipients. " & email.LastErrorText
            Return False
        End If
        Try
            Using msg As New MailMessage()
                msg.From = New MailAddress(email.FromAddress, email.FromName)
                For Each a As MailAddress In email.ToList
                    msg.To.Add(a)
                Next
                msg.Subject = email.Subject
                msg.Body = email.Body
                For Each att As Attachment In email.Attachments
                    msg.Attachments.Add(att)
                Next
                Using client As New SmtpClient(SmtpHost, SmtpPort)
                    If ConnectTimeout > 0 Then client.Timeout = ConnectTimeout * 1000
                    client.EnableSsl = SmtpSsl OrElse StartTLS
                    If SmtpUsername <> "" Then client.Credentials = New NetworkCredential(SmtpUsername, SmtpPassword)
                    client.Send(msg)
                End Using
            End Using
            Return True
        Catch ex As Exception
            LastErrorText = ex.ToString
            Return False
        End Try
    End Function
End Class
