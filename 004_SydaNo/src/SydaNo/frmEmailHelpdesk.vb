' Lets a typist send the current dictation job to the helpdesk, either as a plain query or for
' checking with the job's documents attached. Send picks the path from the two radio buttons. The
' query path builds a new SMTP client per call. The checking path reuses the form's client, copies
' each listed file into a temp folder and attaches the copy, then updates the job records. Both
' send asynchronously, and SendCompletedCallback clears the shared SendingEmail flag and sets
' mailSent when the send finishes.
Imports System.ComponentModel
Imports System.IO
Imports Chilkat
Imports System.Net.Mail
Imports System.Net
Imports System.Runtime.CompilerServices
Imports GraphAPIEmailer
Imports GraphAPIEmailer.GraphAPIEmailer

Namespace SydaNo
Public Class frmEmailHelpdesk

    Private client As New SmtpClient("smtp.office365.com")
    Public Choice As String
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' One of the two modes must be chosen; otherwise nothing is sent and the form stays open.
        If rdCheck.Checked = False AndAlso rdQuery.Checked = False Then
            MessageBox.Show("Please choose Query or Checking")
            Exit Sub
        End If
        If rdQuery.Checked = True Then
            Choice = "query"
            SendHelpdeskEmail(txtQuery.Text, "Job Number: " & JobNumber & " Sent for " & Choice & "  by - " & TypistFullName)
        End If
        If rdCheck.Checked = True Then
            Choice = "checking"
            ' CheckEmail resets and closes the form itself, including when it stops early on a
            ' wrong document.
            CheckEmail(txtQuery.Text, "Job Number: " & JobNumber & " Sent for " & Choice & "  by - " & TypistFullName)


        End If
        frmDictationJob.ResetForm()
        DefaultsChanged = False
        EncryptEmail = 0
        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmEmailHelpdesk_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblJobNumber.Text = JobNumber
        lblAuthor.Text = AuthorFullName
        txtQuery.Text = "Author:     " & AuthorFullName & vbCrLf & "Firm:         " & DepartmentName & vbCrLf & "Due By:     " & DueByTime & vbCrLf

    End Sub




    ''' <summary>
    ''' Shared so both send paths can register it. It runs for every finished send, whether it
    ''' succeeded, failed or was cancelled, so mailSent ends True in all three cases.
    ''' </summary>
    Public Shared Sub SendCompletedCallback(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        ' Get the unique identifier for this asynchronous operation.
        Dim token As String = CType(e.UserState, String)

        If e.Cancelled Then
            MessageBox.Show("Send canceled.", token)
        End If
        If e.Error IsNot Nothing Then
            JobNumberComplete = 37707 'This number will be used to tell the dictationjob to stop
            MessageBox.Show(e.[Error].ToString())
            SendingEmail = False
        Else

        End If
        mailSent = True
        SendingEmail = False
    End Sub

    ''' <summary>
    ''' Errors thrown while building or starting the send are shown here. Failures during delivery
    ''' only reach SendCompletedCallback, because SendAsync returns before the mail goes out.
    ''' </summary>
    Private Sub SendHelpdeskEmail(EmailMessage As String, Subject As String)
        Try

            Dim client As New SmtpClient("smtp.office365.com")

            client.Port = 587
            client.EnableSsl = True
            Dim cred As New NetworkCredential("emailprocessor@typingservice.example", "<SMTP_PASSWORD>")
            client.Credentials = cred

            Dim message As New MailMessage()
            message.From = New MailAddress("Helpdesk@typingservice.example", "Typing Service")
            message.To.Add("helpdesk@typingservice.example")

            message.Subject = Subject
            message.IsBodyHtml = False
            ' The typist's address heads the body so the helpdesk can see who raised the query.
            message.Body = TypistEmail & vbCrLf & vbCrLf & EmailMessage

            ' Add a handler that is invoked when the e-mail message is sent.
            AddHandler client.SendCompleted, AddressOf SendCompletedCallback

            ' Create a user state object for the asynchronous operation.
            Dim userState As String = "Message State"

            ' Send the e-mail message ( in asynchronous mode).

            client.SendAsync(message, userState)


        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Sends the job for checking with every file in lstFiles attached. The job records are updated
    ''' only if each file passes its job-number check and its attachment can be built.
    ''' </summary>
    Sub CheckEmail(EmailMessage As String, Subject As String)
        ' Send email
        Dim cred As New NetworkCredential("emailprocessor@typingservice.example", "<SMTP_PASSWORD>")
        client.Credentials = cred
        Dim from As New MailAddress("helpdesk@typingservice.example", "Typing Service Helpdesk")
        Dim [to] As New MailAddress("helpdesk@typingservice.example")
        Dim message As New MailMessage(from, [to])
        ' Raised before the send starts; SendCompletedCallback or the wrong-document path lowers
        ' it again.
        SendingEmail = True
        client.Port = 587
        client.EnableSsl = True
        message.Subject = Subject
        message.Body = TypistEmail & vbCrLf & vbCrLf & EmailMessage

        For Each ItemInList In lstFiles.Items
            Try
                Dim element = ItemInList.ToString
                ' InStrRev gives the position of the last separator, or 0 if there is none. Adding
                ' 1 starts Mid just after it, so a path with no separator is kept whole.
                LastPosOfSlash = InStrRev(element, Path.DirectorySeparatorChar) + 1
                LocalTempFile = Mid$(element, LastPosOfSlash)
                Try
                    ' A file of this name left in the Temp folder by an earlier send is replaced.
                    File.Copy(element, LocalTempFolder + "Temp\" + LocalTempFile, True) 'Copy the file into specific location
                Catch ex As Exception

                End Try
                Dim LV_Attachment As New Attachment(LocalTempFolder & "Temp\" & LocalTempFile, Net.Mime.MediaTypeNames.Application.Octet)
                ' The first seven characters of the file name must equal the job number, e.g.
                ' "1234567_letter.docx" gives "1234567".
                DocumentNumber = Mid(LocalTempFile, 1, 7)
                If JobNumber = DocumentNumber Then


                Else

                    Dim frm = New frmWrongDoc  'show wrong doc form
                    frm.Show()
                    Me.Close()
                    SendingEmail = False
                    frmDictationJob.ResetForm()
                    DefaultsChanged = False
                    EncryptEmail = 0
                    ' Leaves before any attachment is sent or any record is updated, so the job
                    ' keeps its state.
                    Exit Sub
                End If

                message.Attachments.Add(LV_Attachment)
            Catch ex As Exception
                MessageBox.Show("You have the document open, please close it before attaching it to the email", "Document Open")
                ' Leaves without sending or touching the database, so the typist can close the
                ' document and press Send again.
                Exit Sub
            End Try
        Next


        AddHandler client.SendCompleted, AddressOf SendCompletedCallback

        ' Create a user state object for the asynchronous operation.
        Dim userState As String = "User State"

        ' Send the e-mail message ( in asynchronous mode).
        Try
            ' Any exception from starting the send is swallowed, so the database updates below
            ' still run.
            client.SendAsync(message, userState)
        Catch ex As Exception

        End Try
        ' The job is marked as sent for checking only once its documents are attached.
        UpdateDatabase("job", "J_STATUS", "5", "J_JNUMBER", JobNumber, WinscribeConnection)
        UpdateDatabase("job", "J_TGROUP", "145", "J_JNUMBER", JobNumber, WinscribeConnection)
        ' Records the job and typist as one comma-separated value string.
        InsertIntoDB(DPInstructionsConnection, "CheckedJobs", JobNumber & " , " & TypistId)
        SubjectLine = ""
        ' Zeroing both map columns clears the typist's current job and author.
        UpdateDatabase("TypistJobMap", "CurrentJobId", "0", "TypistID", TypistId, DPInstructionsConnection)
        UpdateDatabase("TypistJobMap", "CurrentAuthorId", "0", "TypistID", TypistId, DPInstructionsConnection)
        frmDictationJob.ResetForm()
        DefaultsChanged = False
        EncryptEmail = 0
        Me.Close()
    End Sub

    Private Sub lnkDDInstruction_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDDInstruction.LinkClicked
        txtQuery.Text = txtQuery.Text & vbCrLf & "DD+ Instruction"
    End Sub

    Private Sub lnkUnclears_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkUnclears.LinkClicked
        txtQuery.Text = txtQuery.Text & vbCrLf & "Unclears"
    End Sub

    Private Sub lnkPoorAudio_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkPoorAudio.LinkClicked
        txtQuery.Text = txtQuery.Text & vbCrLf & "Poor Quality Recording"
    End Sub

    Private Sub lnkOther_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkOther.LinkClicked
        txtQuery.Text = txtQuery.Text & vbCrLf & "Other"
    End Sub

    ''' <summary>
    ''' Only checking sends attachments, so the file buttons appear just while that mode is
    ''' selected.
    ''' </summary>
    Private Sub rdCheck_CheckedChanged(sender As Object, e As EventArgs) Handles rdCheck.CheckedChanged
        If rdCheck.Checked Then
            btnAddFiles.Visible = True
            btnRemoveFiles.Visible = True
            btnClear.Visible = True
        End If
        If rdCheck.Checked = False Then
            btnAddFiles.Visible = False
            btnRemoveFiles.Visible = False
            btnClear.Visible = False
        End If

    End Sub

    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        Dim result As DialogResult = OpenFileDialog1.ShowDialog()
        Dim FileStartPos As Integer
        If result = DialogResult.OK Then
            For Each FileToAdd In OpenFileDialog1.FileNames
                Try
                    ' Mid is 1-based, so the directory length plus 2 points to the first character
                    ' after the separator: for "C:\Jobs\1234567.doc" the directory "C:\Jobs" has
                    ' length 7, giving 9, the "1". All files come from one dialog folder, so this
                    ' offset fits every selected name.
                    FileStartPos = Len(Path.GetDirectoryName(OpenFileDialog1.FileName)) + 2
                    DocumentNumber = Mid$(FileToAdd, FileStartPos, 7)
                    If JobNumber = DocumentNumber Then
                        lstFiles.Items.Add(FileToAdd)
                    Else
                        Dim frm = New frmWrongDoc
                        frm.Show()
                        ' Files already added in this loop stay in the list, and the remaining
                        ' selections are skipped.
                        Exit Sub
                    End If
                Catch ex As Exception
                    MessageBox.Show("Not a valid document")
                End Try
            Next
        End If
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        lstFiles.Items.Clear()

    End Sub

    Private Sub btnRemoveFiles_Click(sender As Object, e As EventArgs) Handles btnRemoveFiles.Click
        Try
            ' With nothing selected SelectedIndex is -1, so RemoveAt throws and the prompt below
            ' is shown.
            lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
        Catch ex As Exception
            MessageBox.Show("Please select a file to remove.")
        End Try

    End Sub
End Class
End Namespace
