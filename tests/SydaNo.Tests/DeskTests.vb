Imports Program = My.MyProject

' The typist's jobs, driven through the real forms against the stand-in databases.
<Collection("Desk")>
Public Class DeskTests

    ''' <summary>
    ''' xUnit creates a new instance per test, so Reset runs before every test. Tests in the "Desk"
    ''' collection run one at a time, which matters because the module fields and the databases are
    ''' shared.
    ''' </summary>
    Public Sub New()
        Desk.Reset()
    End Sub

    ''' <summary>
    ''' Opens the My.Forms default instance of frmDictationJob. Answering closes any message box
    ''' raised while it loads.
    ''' </summary>
    Private Function StartDesk() As frmDictationJob
        Dim main = Program.Forms.frmDictationJob
        Answering(Sub() main.Show())
        Return main
    End Function

    ''' <summary>
    ''' Returns the most recently opened return form, or Nothing if the click opened none.
    ''' </summary>
    Private Function OpenReturnForm(main As frmDictationJob) As RalteTia_Plus.frmReturnJob
        Answering(Sub() main.btnReturnJob.PerformClick())
        Return OpenForm(Of RalteTia_Plus.frmReturnJob)()
    End Function

    Private Function OpenHelpdesk() As frmEmailHelpdesk
        Dim main = StartDesk()
        Answering(Sub() main.btnEmailHD.PerformClick())
        Return OpenForm(Of frmEmailHelpdesk)()
    End Function

    <Fact>
    Public Sub StartLoadsTheTypistsCurrentJob()
        ' Another typist has already seen both updates; this typist still gets them.
        InsertIntoDB(DPInstructionsConnection, "TypistNotifyAuthor", "12, 3")
        ' Department 50 has been seen by typist 3 only. The typist under test is 7, as the count
        ' at the end shows.
        InsertIntoDB(DPInstructionsConnection, "TypistNotifyDept", "50, 3")
        Dim main = StartDesk()
        Assert.Equal("4026331", main.lblJobNumber.Text)
        Assert.Equal("AA", main.lblAuthor.Text)
        Assert.Equal("Example Law", main.lblDepartment.Text)
        Assert.Equal("author@client.example", main.txtEmail.Text)
        Assert.Equal("partner@client.example", AuthorCC)
        Assert.Equal("Use UK spelling. Sign letters as Alex Author.", OpenForm(Of frmInstructionPopup)().lblAuthorInstructions.Text)
        ' frmUpdateAuth_Load copies ReturnString into the box, so the box shows whatever was read
        ' just before the dialog loaded.
        Assert.Equal("Alex Author now dictates on the mobile app.", OpenForm(Of frmUpdateAuth)().txtUpdateAuth.Text)
        Assert.Equal("Example Law has a new address.", OpenForm(Of frmUpdateDept)().txtUpdateDept.Text)
        ' Scalar returns a boxed value and Assert.Equal compares the types too, so the L suffix is
        ' needed; a plain 1 would not equal a Long.
        Assert.Equal(1L, Scalar(DPInstructionsConnection, "SELECT COUNT(*) FROM TypistNotifyAuthor WHERE AuthorID = 12 AND TypistID = 7"))
    End Sub

    <Fact>
    Public Sub ClosingThePopUpOfAnSrJobOpensTheRecognisedDocument()
        StartDesk()
        ' These module values are set after the desk starts, so they only take effect when the
        ' pop-up closes.
        SRStatus = 1 : JobTypeID = 82 : SRDocFolder = "SRDocs\"
        Environment.SetEnvironmentVariable("CMD_LOG", Root & "cmd.log")
        ' Another command shell on the machine is left running.
        File.Copy("/bin/sleep", Root & "cmd")
        ' A process named cmd is left running for 30 seconds. Closing the pop-up must not end it,
        ' and the test kills it afterwards.
        Dim otherShell = Process.Start(Root & "cmd", "30")
        Answering(Sub() OpenForm(Of frmInstructionPopup)().btnNext.PerformClick())
        ' The quotes are optional, and the "." accepts either separator. For example, /K
        ' "SRDocs\4026331.docm" /W matches.
        Assert.Matches("^/K ""?SRDocs.4026331\.docm""? /W$", File.ReadAllText(Root & "cmd.log").Trim())
        Assert.False(otherShell.HasExited)
        otherShell.Kill()
    End Sub

    <Fact>
    Public Sub SendQueuesTheReturnEmailAndSignsTheJobOff()
        Dim main = StartDesk()
        For Each name In {"4026331_letter.docx", "4026331_annex.pdf"}
            File.WriteAllText(Root & name, "doc")
            main.lstFiles.Items.Add(Root & name)
        Next
        Dim returnForm = OpenReturnForm(main)
        Assert.False(main.btnStartJob.Enabled)
        ' The subject is "URGENT TYPING COMPLETE " followed by the job row's subject, which is the
        ' value checked in CurrentJobValuesComeFromTheJobRowAndCheckedJobs.
        Assert.Equal("URGENT TYPING COMPLETE Winscribe job 4026331 - letter to client", returnForm.txtSubject.Text)
        Assert.Equal("There are 2 attachments with this email.", returnForm.lblAttachCount.Text)
        Answering(Sub() returnForm.btnSend.PerformClick())

        ' The queue file has the same To, CC, Subject, Attachments and Body layout, with "¬"
        ' between attachments, that the email agent reads in
        ' SendsQueuedReturnEmailsAndKeepsFailedOnes.
        Dim mail = File.ReadAllLines(EmailPath & "4026331.txt")
        Assert.Equal("To: author@client.example", mail(0))
        Assert.Equal("CC: partner@client.example", mail(1))
        Assert.Equal("Subject: URGENT TYPING COMPLETE Winscribe job 4026331 - letter to client", mail(2))
        Assert.Equal("Attachments: " & Root & "4026331_letter.docx¬" & Root & "4026331_annex.pdf", mail(3))
        Assert.StartsWith("Body: <html>", mail(4))
        Assert.Equal(4026331L, Scalar(DPInstructionsConnection, "SELECT JobNumber FROM ReturnedJobs"))
        Assert.Contains("<UniqueId>DPS-4026331</UniqueId>", File.ReadAllText(DPSPath & "DPS-4026331.xml"))
        Assert.True(main.btnStartJob.Enabled)
    End Sub

    <Fact>
    Public Sub StartJobMakesTheDepartmentsOutgoingFolder()
        Dim main = StartDesk()
        ' On this platform a backslash is an ordinary character, so the relative path
        ' "A:\50\Outgoing" is one folder name under Root. The 50 is the department.
        Environment.CurrentDirectory = Root
        Answering(Sub() main.btnStartJob.PerformClick())
        Assert.True(Directory.Exists(Root & "A:\50\Outgoing"))
        Assert.True(main.Visible)
    End Sub

    <Fact>
    Public Sub StartJobStopsWhenTheTypistChoosesToEditAWrongAddress()
        Dim main = StartDesk()
        Environment.CurrentDirectory = Root
        ' Answering Yes chooses to edit the address, so the start stops before any folder is made.
        main.txtEmail.Text = "author at client"
        Answering(Sub() main.btnStartJob.PerformClick(), DialogResult.Yes)
        Assert.Contains(Messages, Function(m) m.StartsWith("Potential Incorrect Email Address Found"))
        Assert.False(Directory.Exists(Root & "A:\50\Outgoing"))
    End Sub

    <Fact>
    Public Sub AnotherJobsAttachmentOrMappingStopsTheSendBeforeTheSignOff()
        InsertIntoDB(DPInstructionsConnection, "CheckedJobs", "4026331 , 3")
        Dim main = StartDesk()
        ' An attachment whose name starts with another job number brings up frmWrongDoc.
        main.lstFiles.Items.Add(Root & "4026332_other.docx")
        Answering(Sub() OpenReturnForm(main).btnSend.PerformClick())
        Assert.NotNull(OpenForm(Of frmWrongDoc)())
        ' The typist's mapped job has moved on; the return has no attachments.
        UpdateDatabase("TypistJobMap", "CurrentJobID", "4026332", "TypistID", "7", DPInstructionsConnection)
        ' A joblog count of 1 means no sign-off entry was added; signing off raises it to 2, as
        ' SignWithoutReturnLogsTheJobAndClearsTheTypistsJob shows.
        Answering(Sub() OpenReturnForm(main).btnSend.PerformClick())
        Assert.False(File.Exists(EmailPath & "4026331.txt"))
        Assert.Equal(1L, Scalar(WinscribeConnection, "SELECT COUNT(*) FROM joblog WHERE JL_JOBNO = 4026331"))
    End Sub

    <Fact>
    Public Sub InCaseReturnStopsAtTheLicenceRefusalAndStillRecordsTheReturn()
        Dim main = StartDesk()
        DictationSystem = "In-Case"
        Answering(Sub() OpenReturnForm(main).btnSend.PerformClick())
        ' The licence refusal still leaves a ReturnedJobs row, so the return is recorded before
        ' the refusal.
        Assert.Contains(Messages, Function(m) m.Contains("not unlocked"))
        Assert.Equal(4026331L, Scalar(DPInstructionsConnection, "SELECT JobNumber FROM ReturnedJobs"))
    End Sub

    <Fact>
    Public Sub ClarifyAndCancelLeaveTheJobOpen()
        Dim main = StartDesk()
        Dim returnForm = OpenReturnForm(main)
        returnForm.btnClarify.PerformClick()
        Assert.StartsWith("I would be grateful", returnForm.txtBody.Text)
        returnForm.btnCancel.PerformClick()
        Assert.True(main.btnReturnJob.Enabled)
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT COUNT(*) FROM ReturnedJobs"))
    End Sub

    <Fact>
    Public Sub SignWithoutReturnLogsTheJobAndClearsTheTypistsJob()
        InsertIntoDB(DPInstructionsConnection, "CheckedJobs", "4026331 , 3")
        Dim main = StartDesk()
        Dim returnForm = OpenReturnForm(main)
        ' Signing without a return writes no queue file. It clears the typist's current job, sets
        ' status 11 and a return date, records the original typist 3 from CheckedJobs in J_TRANS,
        ' and empties CheckedJobs.
        returnForm.chkSignNoReturn.Checked = True
        Answering(Sub() returnForm.btnSend.PerformClick())
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT CurrentJobID FROM TypistJobMap WHERE TypistID = 7"))
        Assert.Equal(2L, Scalar(WinscribeConnection, "SELECT COUNT(*) FROM joblog WHERE JL_JOBNO = 4026331"))
        Assert.Equal(11L, Scalar(WinscribeConnection, "SELECT J_STATUS FROM job WHERE J_JNUMBER = 4026331"))
        Assert.NotNull(Scalar(WinscribeConnection, "SELECT J_CODATE FROM job WHERE J_JNUMBER = 4026331"))
        Assert.Equal(3L, Scalar(WinscribeConnection, "SELECT J_TRANS FROM job WHERE J_JNUMBER = 4026331"))
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT COUNT(*) FROM CheckedJobs"))
        Assert.False(File.Exists(EmailPath & "4026331.txt"))
    End Sub

    <Fact>
    Public Sub CheckingSendsTheJobToTheHelpdesk()
        Dim helpdesk = OpenHelpdesk()
        Answering(Sub() helpdesk.btnSend.PerformClick())
        Assert.Contains(Messages, Function(m) m.Contains("Please choose Query or Checking"))
        helpdesk.rdCheck.Checked = True
        ' The link handler is private, so it is called through reflection with a null sender and
        ' null event arguments.
        helpdesk.GetType().GetMethod("lnkUnclears_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(helpdesk, {Nothing, Nothing})
        Assert.EndsWith("Unclears", helpdesk.txtQuery.Text)
        File.WriteAllText(Root & "4026331_letter.docx", "checked letter")
        ' On this platform "Temp\4026331_letter.docx" is one file name in Root. The mail must
        ' carry the listed file's text, not this older copy.
        File.WriteAllText(Root & "Temp\4026331_letter.docx", "letter of an earlier send")
        helpdesk.lstFiles.Items.Add(Root & "4026331_letter.docx")
        Answering(Sub() helpdesk.btnSend.PerformClick())
        Assert.Equal(5L, Scalar(WinscribeConnection, "SELECT J_STATUS FROM job WHERE J_JNUMBER = 4026331"))
        Assert.Equal(145L, Scalar(WinscribeConnection, "SELECT J_TGROUP FROM job WHERE J_JNUMBER = 4026331"))
        Assert.Equal(7L, Scalar(DPInstructionsConnection, "SELECT TypistID FROM CheckedJobs WHERE JobNumber = 4026331"))
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT CurrentJobID FROM TypistJobMap WHERE TypistID = 7"))
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("checked letter")), WaitForMail("smtp", "Job Number: 4026331 Sent for checking"))
    End Sub

    <Fact>
    Public Sub CheckingWithAnotherJobsDocumentMarksNothing()
        Dim helpdesk = OpenHelpdesk()
        helpdesk.rdCheck.Checked = True
        File.WriteAllText(Root & "4026332_other.docx", "doc")
        helpdesk.lstFiles.Items.Add(Root & "4026332_other.docx")
        Answering(Sub() helpdesk.btnSend.PerformClick())
        Assert.NotNull(OpenForm(Of frmWrongDoc)())
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT COUNT(*) FROM CheckedJobs"))
        ' The job keeps status 3 and no CheckedJobs row is added.
        Assert.Equal(3L, Scalar(WinscribeConnection, "SELECT J_STATUS FROM job WHERE J_JNUMBER = 4026331"))
    End Sub

    <Fact>
    Public Sub AQueryReachesTheHelpdesk()
        Dim helpdesk = OpenHelpdesk()
        helpdesk.rdQuery.Checked = True
        helpdesk.txtQuery.Text = "Unclear name at 2:10"
        Answering(Sub() helpdesk.btnSend.PerformClick())
        Assert.Contains("Unclear name at 2:10", WaitForMail("smtp", "Sent for query"))
    End Sub

    <Fact>
    Public Sub ReturnNoticesGoThroughGraph()
        Dim main = StartDesk()
        ' The sign-off XML cannot be written to a folder that does not exist, so a failure notice
        ' with DirectoryNotFound goes out through Graph.
        DPSPath = Root & "missing/"
        Dim returnForm = OpenReturnForm(main)
        returnForm.txtTo.Text = "new.author@client.example"
        returnForm.chkSpire.Checked = True
        Answering(Sub() returnForm.btnSend.PerformClick())
        Assert.Contains("new.author@client.example", WaitForMail("graph", "DEFAULTS CHANGED"))
        Assert.Contains("Please return the audio for job 4026331", WaitForMail("graph", "Return Audio to Spire"))
        Assert.Contains("DirectoryNotFound", WaitForMail("graph", "EMAIL FAILED TO SEND - WS JOB: 4026331"))
    End Sub

    <Fact>
    Public Sub BigHandV2CallsTheMiddlewareWithTheJobsIds()
        Dim main = StartDesk()
        ' The ampersand in the department name must reach clientName unescaped, and the Etag keeps
        ' its quotes.
        DictationSystem = "BigHand V2" : DepartmentName = "Smith & Jones"
        Answering(Sub() OpenReturnForm(main).btnSend.PerformClick())
        Assert.Equal("itemId=bh-item-77" & vbLf & "option=Complete" & vbLf & "clientName=Smith & Jones" & vbLf & "Etag=""etag-77""" & vbLf, WaitForMail("bighand", "bh-item-77"))
    End Sub

    <Theory>
    <InlineData(917, 1, 1, 1, "URGENT S")>
    <InlineData(231, 0, 0, 0, "HIGH PRIORITY S")>
    <InlineData(50, 0, 0, 0, "TYPING COMPLETE S")>
    <InlineData(12, 1, 0, 1, "URGENT S")>
    <InlineData(12, 2, 0, 1, "S")>
    Public Sub SubjectFollowsDepartmentAndUrgency(department As Integer, jobType As Integer, priority As Integer, urgent As Integer, subject As String)
        ' The rows expect: department 917 gives URGENT; 231 gives HIGH PRIORITY; 50 gives TYPING
        ' COMPLETE. For department 12, job type 1 with the urgent flag gives URGENT, while job
        ' type 2 leaves the plain subject.
        DepartmentID = department : JobTypeID = jobType : JobPriority = priority : URGENTFLAG = urgent
        SubjectLine = "S" : AuthorCC = "" : CheckJobs = "N"
        ' A new instance is used, not the My.Forms default instance, and Using disposes it.
        Using returnForm As New RalteTia_Plus.frmReturnJob
            returnForm.Show()
            Assert.Equal(subject, returnForm.txtSubject.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("BigHand", "BH/4026331.doc", "BigHand Interop")>
    <InlineData("Advanced", "ADD/ADD-0123456789-abcdef-0123456789-abc.xml", "<UniqueId>ADD-0123456789-abcdef-0123456789-abc</UniqueId>")>
    <InlineData("Crescendo", "Cres/4026331.d00", "nJobNumber=4026331")>
    Public Sub SignOffFileFollowsTheDictationSystem(system As String, file As String, content As String)
        ' The dictation system picks the folder and format: a .doc for BigHand, an XML with a
        ' UniqueId for Advanced, and a .d00 for Crescendo.
        JobNumber = 4026331
        LoadJobValues()
        DictationSystem = system
        Using returnForm As New RalteTia_Plus.frmReturnJob
            returnForm.SaveSignOffFile()
        End Using
        Assert.Contains(content, IO.File.ReadAllText(Root & file))
    End Sub

    <Fact>
    Public Sub CurrentJobValuesComeFromTheJobRowAndCheckedJobs()
        InsertIntoDB(DPInstructionsConnection, "CheckedJobs", "4026331 , 3")
        JobNumber = 4026331
        LoadJobValues()
        Assert.Equal("Winscribe job 4026331 - letter to client", SubjectLine)
        Assert.Equal("Example Law", DepartmentName)
        Assert.Equal(125, JobLength)
        Assert.Equal("etag-77", BHEtag)
        Assert.Equal(4026331, JobForChecking)
        Assert.Equal(3, OriginalTypist)
    End Sub

    <Fact>
    Public Sub ModuleHelpersReadAndWriteTheDatabases()
        ' The apostrophe must survive both the update and the select.
        UpdateDatabase("job", "J_SUBJECT", "It's new", "J_JNUMBER", "4026331", WinscribeConnection)
        SelectStrQuery(WinscribeConnection, "job", "J_SUBJECT", "J_JNUMBER", "4026331")
        Assert.Equal("It's new", ReturnString)
        UpdateJobReturnDate(4026331, New Date(2026, 12, 15, 10, 30, 0))
        ' J_CODATE comes back as text with milliseconds.
        Assert.Equal("2026-12-15 10:30:00.000", Scalar(WinscribeConnection, "SELECT J_CODATE FROM job"))
        InsertIntoOrphanQuery(DPInstructionsConnection, "ReturnedJobs", 4026331)
        ' InsertIntoOrphanQuery stamps the current time, so the stored date falls within the last
        ' minute.
        Assert.InRange(CDate(Scalar(DPInstructionsConnection, "SELECT ReturnedDate FROM ReturnedJobs")), Now.AddMinutes(-1), Now)
        DeleteFromDPInstructions("ReturnedJobs", "JobNumber", 4026331)
        Assert.Equal(0L, Scalar(DPInstructionsConnection, "SELECT COUNT(*) FROM ReturnedJobs"))
        Assert.Throws(Of SqlException)(Sub() SelectIntQuery(WinscribeConnection, "nojob", "x", "y", "1"))
        SelectBoolQuery(WinscribeConnection, "job", "J_URGENT", "J_JNUMBER", 4026331)
        ' SelectBoolQuery leaves its result in ReturnInteger, here 1.
        Assert.Equal(1, ReturnInteger)
        ' A catalog without the job table: the update fails.
        WinscribeConnection = DPInstructionsConnection
        Assert.Throws(Of SqlException)(Sub() UpdateJobReturnDate(4026331, Now))
    End Sub

    <Fact>
    Public Sub DocumentQueriesTheDdpDatabaseThroughTheDsn()
        ' Builds "DSN=…;UID=…". ExecuteQuery then lets adapter.Fill open the connection and
        ' replaces TableResults. The query quotes its identifiers with double quotes.
        Dim doc = Document.DatabaseInstanceFromDSN(dsn, UserID)
        doc.ExecuteQuery("Select * from ""PUBLIC"".""AUTHOR"" WHERE ""INITIALS""='AA'")
        Assert.Equal("Alex Author", doc.TableResults.Rows(0)("FULL_NAME"))
    End Sub
End Class
