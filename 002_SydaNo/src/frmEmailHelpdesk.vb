Imports System.Net.Mail
Imports System.ComponentModel


Public Class frmEmailHelpdesk

    Public Choice As String

    ' Called back when an e-mail send operation ends.
    Public Shared Sub SendCompletedCallback(sender As Object, e As AsyncCompletedEventArgs)
        ' Get the unique identifier for this asynchronous operation.
        Dim token As String = CType(e.UserState, String)
    End Sub 'SendCompletedCallback

    Sub CheckEmail(EmailMessage As String, Subject As String)
        Dim Mailer As New MailMessage
        Dim SMTPClient As New SmtpClient

        Dim mailcheck As Boolean = False
        Try
            SMTPClient.Host = "mail.helpdesk.example"
            SMTPClient.Port = 25
            SMTPClient.EnableSsl = False
            SMTPClient.UseDefaultCredentials = False

            ' Set the method that is called back when the send operation ends.
            AddHandler SMTPClient.SendCompleted, AddressOf SendCompletedCallback

            Dim userState As Object = Mailer

            Mailer.To.Add("it@helpdesk.example")
            ' Gives no space after the tag, so Choice "Query" and Subject "Job 12" make
            ' "[Query]Job 12".
            Mailer.Subject = "[" & Choice & "]" & Subject
            Mailer.Body = EmailMessage

            'USE FILES FROM LISTBOX TO ATTACH TO THE EMAIL
            If lstFiles.Items.Count > 0 Then
                For Each item In lstFiles.Items
                    ' Each list item is taken as a file path; a missing file throws here and falls
                    ' through to the plain resend.
                    Mailer.Attachments.Add(New Attachment(item))
                Next
            End If

            Mailer.From = New MailAddress("helpdesk@helpdesk.example")
            SMTPClient.Send(Mailer)


            ' Set only after Send returns, so the handler can tell a failed send from a later
            ' failure.
            mailcheck = True

            ' Doubling single quotes keeps apostrophes inside the SQL string literals.
            EmailInfo.SaveDetails("INSERT INTO EMAIL_LOG " _
                                      & "  VALUES ('" & Replace(Choice, "'", "''") & "', '" & Replace(Subject, "'", "''") & "', '" & Replace(EmailMessage, "'", "''") & "', current_timestamp() )", QUERY)

            Main.lastHelpCall = Main.intTimer

        Catch ex As Exception
            ' The send failed, so it is retried once without attachments. A second failure escapes
            ' this method.
            If mailcheck = False Then

                Dim mail As New MailMessage
                mail.To.Add("it@helpdesk.example")
                mail.Subject = "[Helpdesk] " & Subject
                mail.Body = EmailMessage
                mail.From = New MailAddress("helpdesk@helpdesk.example")
                SMTPClient.Send(mail)
                mailcheck = True

            Else
                ' Reached only when the mail was sent but logging or the timer update failed.
                MsgBox("Could not contact ""it@helpdesk.example""." & vbNewLine _
                           & "Please call 0000 000 0000." & vbNewLine & vbNewLine _
                           & "This application will now close.", MsgBoxStyle.Critical, "Connection Error")

            End If
        End Try

    End Sub
End Class
