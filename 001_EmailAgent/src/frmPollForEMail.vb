Imports System.IO
Imports Microsoft.Office.Interop.Outlook
Partial Public Class frmPollForEMail
    ' Declare the Outlook objects
    ' Continuously monitor the specified target folder for new emails in the calling event procedure
    ' Set your email folder and text file path here
    Public Async Sub CheckForNewEmail()
        Dim OutlookInbox, OutlookEmailFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim OutlookSharedMailbox As Microsoft.Office.Interop.Outlook.Recipient
        Dim OutlookApp As Microsoft.Office.Interop.Outlook.Application
        Dim EmailFolderName As String = "Winscribe Pool"
        Dim SharedMailboxName As String = "5550100000"
        Dim FolderNames As Object
        Try
            ' Initialize Outlook
            OutlookApp = New Microsoft.Office.Interop.Outlook.Application

            ' Get the Inbox folder
            OutlookInbox = OutlookApp.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderInbox)
            ' The folder must sit directly under the default Inbox; if it is missing, the lookup
            ' throws and the Catch below records the message in ErrorText.
            OutlookEmailFolder = OutlookInbox.Folders(EmailFolderName)

            ' Get the Email folder
            OutlookSharedMailbox = OutlookApp.GetNamespace("MAPI").CreateRecipient(SharedMailboxName)


            ' Check all email folders and process new emails
            For count As Integer = 1 To OutlookEmailFolder.Items.Count
                Dim NewMail As Microsoft.Office.Interop.Outlook.MailItem = Nothing
                ' Outlook item indexes start at 1. An item that is not a MailItem, such as a
                ' meeting request, fails this cast and ends the whole pass in the Catch.
                NewMail = CType(OutlookEmailFolder.Items.Item(count), Microsoft.Office.Interop.Outlook.MailItem)
                If NewMail IsNot Nothing Then
                    ' Only messages whose sender display name matches this text exactly are
                    ' processed; all others jump to NextEmail untouched.
                    If NewMail.Sender.Name <> "Notification Service" Then GoTo NextEmail
                    Dim NewEmailAttachments As Microsoft.Office.Interop.Outlook.Attachment
                    Dim EmailDateTimeString As String
                    Dim fileName As String
                    Dim retval As Integer
                    Dim filePath As String
                    Dim LogText As String = ""

                    EmailDateTimeString = EmailText(NewMail.CreationTime)
                    ' Step 1: Discover all Winscribe incoming emails by identifying the originating sender

                    ' Step 3: Grab the Sender,Reciever and Date  - 
                    ErrorText = ErrorText + " - " + "Email" + NewMail.Subject + " - " + " Imported at " & EmailDateTimeString
                    LogText = LogText & Environment.NewLine & vbCrLf & "Email " + NewMail.Subject + " - " + " Imported at " & EmailDateTimeString
                    ' The timestamp is part of the file name, so two messages with the same
                    ' timestamp map to the same text file.
                    fileName = "Winscribe - " + EmailDateTimeString + ".txt"
                    filePath = Path.Combine(EmailSourceFolder, fileName)
                    retval = CreateTextFile(filePath, NewMail.Body, EmailDateTimeString)
                    ' Write a entry into the log file
                    LogText = LogText & " - Creating a text file with the origninal text: " + filePath
                    WriteToLogAsync(LogText, False)
                    ' Step 4 BreakApart the Email body and extact Job Number, Address, No of Clients , Sender and Reciever and write to  the  text file original, own it under the forename.
                    ErrorText = ErrorText + " - " & BreakApartMailBody(retval, NewMail.Body, EmailDateTimeString, Text)
                    ' NOTE the BreakApartMailBody will not return a valid return code if the email is not formatted correctly. 
                    GetFirstLineFrom(Text)
                    ' Attachment indexes start at 1. A message with no attachment throws here and
                    ' ends the pass.
                    NewEmailAttachments = NewMail.Attachments.Item(1)
                    ' JobNumber becomes the MP3 file name, so it is checked before any path is
                    ' built. An empty value or one with invalid file-name characters skips the
                    ' message without saving audio.
                    If String.IsNullOrEmpty(JobNumber) OrElse JobNumber.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                        ErrorText = ErrorText + " - " + "Email " + NewMail.Subject + " - " + "Job number is not a valid file name"
                        GoTo NextEmail
                    End If
                    ' File.Delete does nothing when the file is absent. This makes an existing MP3
                    ' for the same job number get replaced rather than block the save.
                    System.IO.File.Delete(EmailSourceFolder + "\" + JobNumber + ".mp3")
                    NewEmailAttachments.SaveAsFile(EmailSourceFolder + "\" + JobNumber + ".mp3")
                    WriteToLogAsync("Deleting the attachment from the source folder", False)
                Else
                    ' Throwing here leaves the loop, so later items in the folder are not read in
                    ' this pass.
                    Throw New System.Exception("No new email found in the folder " + EmailFolderName)
                End If

NextEmail:
            Next count
StopAgent:
        Catch ex As System.Exception
            ' Errors are collected here instead of being raised; nothing can await an Async Sub.
            ErrorText = ErrorText + " - " & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Send an email to the client and attach the MP3 file as a attachment
    ''' </summary>

    Public Async Function SendClientReturnEmail(ToAdd As Generic.List(Of String), CCAdd As Generic.List(Of String), Subject As String, body As String, AttachmentList As Generic.List(Of String)) As Task
        Dim OutlookApp As Microsoft.Office.Interop.Outlook.Application
        Dim v As Integer
        ' Each To address gets its own message with the same CC, body and attachments.
        For v = 0 To ToAdd.Count - 1
            Dim recip As Microsoft.Office.Interop.Outlook.Recipient
            Dim rc_to As Microsoft.Office.Interop.Outlook.Recipients
            Dim msg As MailItem
            Me.Text = "Creating new email"
            OutlookApp = CreateObject("Outlook.application")
            msg = OutlookApp.CreateItem(OlItemType.olMailItem)
            Me.Text = "Email created : attach recipiants"
            rc_to = msg.Recipients()
            recip = rc_to.Add(ToAdd(v))
            msg.Body = body
            ' CCAdd must hold at least one entry, and only the first is used.
            msg.CC = CCAdd(0)
            msg.Subject = Subject
            Me.Text = "attachments"
            For n = 0 To AttachmentList.Count - 1
                Dim attachmentPath As String
                attachmentPath = AttachmentList.Item(n)
                ' Add the attachment
                msg.Attachments.Add(attachmentPath, , , "EmailAttachment")
            Next n
            msg.BodyFormat = OlBodyFormat.olFormatHTML
            msg.Importance = OlImportance.olImportanceHigh
            Me.Text = "sending..."
            msg.Send()
            Me.Text = "Complete"
        Next v
    End Function
    ''' <summary>
    ''' Read the line from the text file
    ''' </summary>

    Function ReadLineWithNumberFrom(filePath As String, ByVal lineNumber As Integer) As String
        Dim line As String
        ' lineNumber is 1-based; 3 reads three lines and returns the third. Zero or less still
        ' returns the first line, and a shorter file returns Nothing.
        Dim currentLineNumber = 0
        Using file As New System.IO.StreamReader(filePath)
            Do
                line = file.ReadLine
                currentLineNumber += 1
            Loop While currentLineNumber < lineNumber AndAlso line IsNot Nothing
        End Using
        Return line
    End Function

    ''' <summary>
    ''' The message's creation time as a stamp fit for a file name.
    ''' </summary>
    Function EmailText(created As Date) As String
        Return created.ToString("yyyy-MM-dd HH-mm-ss")
    End Function

    ''' <summary>
    ''' Writes the body to the text file; returns 1 when written and 0 when not.
    ''' </summary>
    Function CreateTextFile(filePath As String, body As String, stamp As String) As Integer
        Try
            System.IO.File.WriteAllText(filePath, body)
            TextFileOriginal = filePath
            Return 1
        Catch ex As System.Exception
            WriteToLogAsync("Could not create " & filePath & ": " & ex.Message, True)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Puts the labelled values of the body, Job Number first, one to a line ahead of the original
    ''' text in TextFileOriginal, and hands that file's path back through text.
    ''' </summary>
    Function BreakApartMailBody(retval As Integer, body As String, stamp As String, ByRef text As String) As String
        If retval <> 1 Then Return "Email of " & stamp & " has no text file to break apart"
        Dim labels = {"Job Number", "Address", "No of Clients", "Sender", "Receiver"}
        Dim values(labels.Length - 1) As String
        For Each bodyLine In body.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            For i = 0 To labels.Length - 1
                If values(i) Is Nothing AndAlso bodyLine.TrimStart().StartsWith(labels(i) & ":", StringComparison.OrdinalIgnoreCase) Then
                    values(i) = bodyLine.Substring(bodyLine.IndexOf(":") + 1).Trim()
                End If
            Next
        Next
        System.IO.File.WriteAllText(TextFileOriginal, String.Join(Environment.NewLine, values) & Environment.NewLine & body)
        text = TextFileOriginal
        If String.IsNullOrEmpty(values(0)) Then Return "Email of " & stamp & " has no Job Number"
        Return "Job " & values(0) & " written to " & TextFileOriginal
    End Function

    Sub GetFirstLineFrom(filePath As String)
        JobNumber = ReadLineWithNumberFrom(filePath, 1)
    End Sub

    ''' <summary>
    ''' Appends a time-stamped line to the agent's log in EmailSourceFolder.
    ''' </summary>
    Sub WriteToLogAsync(logLine As String, isError As Boolean)
        System.IO.File.AppendAllText(Path.Combine(EmailSourceFolder, "EmailAgent.log"),
            Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & If(isError, " ERROR ", " ") & logLine & Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Sends each return e-mail that SydaNo queued as a text file in EmailSourceFolder (To, CC,
    ''' Subject, Attachments and Body lines) and removes the file once it is sent.
    ''' </summary>
    Public Sub SendQueuedEmails()
        For Each queued In Directory.GetFiles(EmailSourceFolder, "*.txt")
            If Path.GetFileName(queued).StartsWith("Winscribe - ") Then Continue For
            TextFileName = queued
            ToAddress = ReadLineWithNumberFrom(TextFileName, 1).Substring(4)
            CCAddress = ReadLineWithNumberFrom(TextFileName, 2).Substring(4)
            SubjectText = ReadLineWithNumberFrom(TextFileName, 3).Substring(9)
            AttachmentText = ReadLineWithNumberFrom(TextFileName, 4).Substring(13)
            Dim allText = System.IO.File.ReadAllText(TextFileName)
            BodyText = allText.Substring(allText.IndexOf("Body: ") + 6).TrimEnd()
            ToRecipientList = ToAddress.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            CCRecipientList = New List(Of String) From {CCAddress}
            Attachmentlist = AttachmentText.Split({"¬"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            Dim send = SendClientReturnEmail(ToRecipientList, CCRecipientList, SubjectText, BodyText, Attachmentlist)
            EmailFailed = send.IsFaulted
            If EmailFailed Then
                ErrorText = ErrorText + " - " + Path.GetFileName(TextFileName) + " not sent: " + send.Exception.InnerException.Message
            Else
                System.IO.File.Delete(TextFileName)
                WriteToLogAsync("Sent " & SubjectText & " to " & ToAddress, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' One pass: import the notifications, send the queued return e-mails, show ErrorText.
    ''' </summary>
    Public Sub PollMailbox()
        CheckForNewEmail()
        SendQueuedEmails()
        TextBox1.Text = ErrorText
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        PollMailbox()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        PollMailbox()
        Timer1.Start()
    End Sub
End Class
