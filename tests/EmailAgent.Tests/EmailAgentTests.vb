Imports Email_Agent
Imports MimeKit

' Runs the agent's own pass code against a stand-in mailbox made in a temporary folder.
Public Class EmailAgentTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder: the Guid in "N" format is 32 hex digits with no
    ''' hyphens. Dispose deletes the folder recursively, so no mailbox or source file carries over
    ''' to the next test.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "agent-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' xUnit builds a new class instance for every test, so each test gets a fresh poll form, and
    ''' Dispose disposes it.
    ''' </summary>
    Private ReadOnly form As New frmPollForEMail

    ''' <summary>
    ''' The shared constructor runs once, before the first instance and before its form field is
    ''' built, so the display is open when the first frmPollForEMail is created.
    ''' </summary>
    Shared Sub New()
        WaitForDisplay()
    End Sub

    Public Sub New()
        ' The environment variable is process-wide and is overwritten by every test. The Winscribe
        ' Pool folder below is where AddNotification drops its .eml files.
        Environment.SetEnvironmentVariable("OUTLOOK_MAILBOX", Path.Combine(root, "Mailbox"))
        Directory.CreateDirectory(Path.Combine(root, "Mailbox", "Inbox", "Winscribe Pool"))
        ' EmailSourceFolder is shared state, so every test points it at its own Source folder.
        ' ErrorText is emptied so the Contains checks see only this test's errors.
        EmailSourceFolder = Path.Combine(root, "Source")
        Directory.CreateDirectory(EmailSourceFolder)
        ErrorText = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(root, True)
    End Sub

    ''' <summary>
    ''' Writes one message named name.eml. minute sets the minutes of a fixed UTC send time, so each
    ''' message gets its own timestamp. When attachment is True, a four-byte dictation.mp3 is added.
    ''' </summary>
    Private Sub AddNotification(name As String, sender As String, body As String, attachment As Boolean, minute As Integer)
        Dim builder As New BodyBuilder With {.TextBody = body}
        If attachment Then builder.Attachments.Add("dictation.mp3", New Byte() {73, 68, 51, 4})
        Dim message As New MimeMessage With {.Subject = name, .Date = New DateTimeOffset(2026, 12, 15, 9, minute, 0, TimeSpan.Zero), .Body = builder.ToMessageBody()}
        ' Only the display name varies between messages; the address is the same for all of them.
        message.From.Add(New MailboxAddress(sender, "notify@winscribe.example"))
        message.WriteTo(Path.Combine(root, "Mailbox", "Inbox", "Winscribe Pool", name & ".eml"))
    End Sub

    <Fact>
    Public Sub ImportsNotificationsAndReportsBadOnes()
        ' The four messages are: a complete one; one from another sender; one with no Job Number
        ' line; one with no attachment. The assertions below check the result of each.
        AddNotification("1", "Notification Service", "Job Number: 402633" & vbCrLf & "Sender: Dr Author" & vbCrLf & "Receiver: Pool", True, 1)
        AddNotification("2", "Someone Else", "Job Number: 999", True, 2)
        AddNotification("3", "Notification Service", "No details here", True, 3)
        AddNotification("4", "Notification Service", "Job Number: 402634", False, 4)

        form.CheckForNewEmail()

        ' A Date of Kind Unspecified is taken as UTC by ToLocalTime, which matches the zero offset
        ' used in AddNotification. The expected first six lines are the job number, two empty
        ' lines, the sender, the receiver, and then the body's first line.
        Dim text = File.ReadAllLines(Path.Combine(EmailSourceFolder, "Winscribe - " & form.EmailText(New Date(2026, 12, 15, 9, 1, 0).ToLocalTime()) & ".txt"))
        Assert.Equal({"402633", "", "", "Dr Author", "Pool", "Job Number: 402633"}, text.Take(6))
        Assert.Equal(New Byte() {73, 68, 51, 4}, File.ReadAllBytes(Path.Combine(EmailSourceFolder, "402633.mp3")))
        Assert.False(File.Exists(Path.Combine(EmailSourceFolder, "999.mp3")))
        Assert.Contains("Deleting the attachment", File.ReadAllText(Path.Combine(EmailSourceFolder, "EmailAgent.log")))
        Assert.Contains("has no Job Number", ErrorText)
        Assert.Contains("Job number is not a valid file name", ErrorText)
        ' The message without an attachment ends the pass with the lookup's error.
        Assert.Contains("Index was out of range", ErrorText)
        ' The pass is expected to leave exactly three Winscribe text files for the four messages.
        Assert.Equal(3, Directory.GetFiles(EmailSourceFolder, "Winscribe - *.txt").Length)
    End Sub

    <Fact>
    Public Sub BreakApartMailBodyPutsJobNumberFirstOrReportsItsAbsence()
        Dim filePath = Path.Combine(EmailSourceFolder, "a.txt")
        Dim handedBack As String = Nothing
        ' The body uses bare vbLf line endings, so the parser must split on LF as well as CRLF.
        ' handedBack is filled by BreakApartMailBody and read back by GetFirstLineFrom.
        form.CreateTextFile(filePath, "Address: 1 Street" & vbLf & "Job Number: 77", "stamp")
        Assert.Contains("77", form.BreakApartMailBody(1, "Address: 1 Street" & vbLf & "Job Number: 77", "stamp", handedBack))
        form.GetFirstLineFrom(handedBack)
        Assert.Equal("77", JobNumber)

        ' The same file and the same handedBack are reused. When no Job Number line is present,
        ' JobNumber ends up as an empty string.
        form.CreateTextFile(filePath, "nothing", "stamp")
        Assert.Contains("no Job Number", form.BreakApartMailBody(1, "nothing", "stamp", handedBack))
        form.GetFirstLineFrom(handedBack)
        Assert.Equal("", JobNumber)
    End Sub

    <Fact>
    Public Sub SendsQueuedReturnEmailsAndKeepsFailedOnes()
        ' Both file names start with the job number. The queue file lists them separated by "¬".
        Dim doc1 = Path.Combine(root, "4026331_a.doc"), doc2 = Path.Combine(root, "4026331_b.doc")
        File.WriteAllText(doc1, "first")
        File.WriteAllText(doc2, "second")
        ' The queue file layout is To, CC, Subject, Attachments and Body. The Body runs past its
        ' own line, and "line two" is expected in the HTML body.
        File.WriteAllText(Path.Combine(EmailSourceFolder, "402633.txt"),
            "To: author@client.example" & vbCrLf & "CC: cc@client.example" & vbCrLf & "Subject: Typing complete" & vbCrLf &
            "Attachments: " & doc1 & "¬" & doc2 & vbCrLf & "Body: <html>line one" & vbCrLf & "line two</html>" & vbCrLf)
        ' This queue file lists a file that does not exist. It must stay in the folder, set
        ' EmailFailed and be reported in TextBox1.
        File.WriteAllText(Path.Combine(EmailSourceFolder, "402634.txt"),
            "To: author@client.example" & vbCrLf & "CC: " & vbCrLf & "Subject: Missing" & vbCrLf & "Attachments: " & Path.Combine(root, "gone.doc") & vbCrLf & "Body: x" & vbCrLf)
        ' The file has a "Winscribe - " name; the single Sent Items file shows it was not sent as
        ' a queued mail.
        File.WriteAllText(Path.Combine(EmailSourceFolder, "Winscribe - 1.txt"), "To: not queued mail")

        form.PollMailbox()

        Dim sent = Directory.GetFiles(Path.Combine(root, "Mailbox", "Sent Items"))
        Assert.Single(sent)
        Dim message = MimeMessage.Load(sent(0))
        Assert.Equal("author@client.example", message.To.Mailboxes.Single().Address)
        Assert.Equal("cc@client.example", message.Cc.Mailboxes.Single().Address)
        Assert.Equal("Typing complete", message.Subject)
        Assert.Contains("line two", message.HtmlBody)
        ' The attachments keep the order in which they are listed in the queue file.
        Assert.Equal({"4026331_a.doc", "4026331_b.doc"}, message.Attachments.Select(Function(a) a.ContentDisposition.FileName))
        Assert.False(File.Exists(Path.Combine(EmailSourceFolder, "402633.txt")))
        Assert.True(EmailFailed)
        Assert.True(File.Exists(Path.Combine(EmailSourceFolder, "402634.txt")))
        Assert.Contains("402634.txt not sent", form.TextBox1.Text)
    End Sub
End Class
