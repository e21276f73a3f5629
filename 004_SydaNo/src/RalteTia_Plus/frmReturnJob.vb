' Returns a finished dictation job. The load handler fills the To, CC and subject boxes from
' shared module values and department rules. The send handler routes the job by the CheckJobs
' flag, the dictation system and the sign-off box. The usual route, NewEmail, checks that the
' typist's current job in the database and every listed attachment carry the same job number,
' builds the body with SetEmailBody and writes the e-mail as a text file under EmailPath. When
' CheckJobs is "N", it also logs the return and writes a sign-off file. All state is shared
' through module-level variables such as JobNumber, EmailBodyStr and DefaultsChanged, and most
' routes end by resetting them, calling frmDictationJob.ResetForm and closing the form, whose
' Closing handler re-enables the job form's buttons.
Imports System.Net.Http
Imports System.Web
Imports System.IO
Imports System.Text.RegularExpressions
Imports SydaNo.Module1


Namespace RalteTia_Plus
Public Class frmReturnJob


    ''' <summary>
    ''' Closing triggers the Closing handler below, which re-enables the job form's buttons and
    ''' zeroes NumOfAttachDocs.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs on every close, whether from Cancel, after sending or from a wrong-document check, and
    ''' hands control back to frmDictationJob by re-enabling its buttons; NumOfAttachDocs goes back
    ''' to 0 so the count shown by the next load starts from nothing.
    ''' </summary>
    Private Sub frmReturnJob_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        frmDictationJob.btnStartJob.Enabled = True
        frmDictationJob.btnReturnJob.Enabled = True
        frmDictationJob.btnWithdraw.Enabled = True
        frmDictationJob.btnAddFiles.Enabled = True
        frmDictationJob.btnView.Enabled = True
        frmDictationJob.btnClear.Enabled = True
        frmDictationJob.btnRemoveFiles.Enabled = True
        NumOfAttachDocs = 0
    End Sub

    ''' <summary>
    ''' Pre-fills the To, CC and subject boxes from the shared AuthorEmail, AuthorCC and SubjectLine
    ''' and shows the attachment count; the sign-off box starts unchecked and mailSent false on each
    ''' load.
    ''' </summary>
    Private Sub frmReturnJob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkSignNoReturn.Checked = False
        mailSent = False
        ' A checking job goes to a fixed helpdesk recipient with an empty CC, and the prefix is
        ' written into the shared SubjectLine itself, not just the text box, so it stays on
        ' SubjectLine until something clears it, as NewEmail does at its end.
        If CheckJobs = "Y" Then
            lblCheck.Visible = True
            AuthorEmail = "helpdesk@raltetia.example"
            AuthorCC = ""
            SubjectLine = "FOR CHECKING - " & SubjectLine
            txtTo.Text = AuthorEmail
            txtCC.Text = AuthorCC
            txtSubject.Text = SubjectLine
        Else


            ' The box asking for an extra audio-return e-mail is only offered to department group
            ' 1002; NewEmail reads its Checked state.
            If DepartmentGroup = 1002 Then
                chkSpire.Visible = True
            End If
            txtTo.Text = AuthorEmail
            ' Spaces are stripped from the shared AuthorCC before it is shown, so a list written
            ' with spaces after its commas becomes one without them; NewEmail compares AuthorCC
            ' with txtCC.Text to detect a changed CC, and this keeps an untouched box equal to it.
            AuthorCC = AuthorCC.Replace(" ", "")
            txtCC.Text = AuthorCC
            txtSubject.Text = SubjectLine
            ' Department-specific tweaks; each prefix is added to the box text, so prefixes stack
            ' in the order applied. For department 50 with URGENTFLAG 1 and JobTypeID 1, the
            ' subject ends up as "URGENT TYPING COMPLETE " plus the original subject.
            Select Case DepartmentID
                Case 257 'Create job from template
                    txtBody.Text = "Please acknowledge receipt of the transcript" & vbCrLf
                Case 917
                    If JobTypeID = 1 Then
                        txtSubject.Text = "URGENT " & txtSubject.Text
                    End If
                Case 231
                    If JobPriority = 0 Then
                        txtSubject.Text = "HIGH PRIORITY " & txtSubject.Text
                    End If
                Case 50
                    txtSubject.Text = "TYPING COMPLETE " & txtSubject.Text
                ' Only departments not listed above get the body box cleared here; the listed ones
                ' keep what the box held, apart from 257, whose box is set to its acknowledgement
                ' line.
                Case Else
                    txtBody.Text = ""
            End Select

            ' Department 917 is skipped because its case above already adds URGENT for JobTypeID 1
            ' regardless of URGENTFLAG; testing it again would give "URGENT URGENT ".
            If URGENTFLAG = 1 Then
                If DepartmentID = 917 Then

                Else
                    If JobTypeID = 1 Then
                        txtSubject.Text = "URGENT " & txtSubject.Text
                    End If
                End If
            End If
        End If

        ' 0 gives the no-attachment sentence, 1 the singular one, and any other value, such as 3,
        ' is put into the plural sentence.
        If NumOfAttachDocs = 0 Then
            lblAttachCount.Text = "There are no attachments with this email."
        ElseIf NumOfAttachDocs = 1 Then
            lblAttachCount.Text = "There is 1 attachment with this email."

        Else
            lblAttachCount.Text = "There are " & NumOfAttachDocs & " attachments with this email."

        End If
    End Sub

    ''' <summary>
    ''' Reads CurrentJobID from this typist's TypistJobMap row through SelectIntQuery, whose result
    ''' arrives in the shared ReturnInteger, and compares it with JobNumber. On a mismatch it shows
    ''' frmWrongDoc, closes this form and resets the job form and flags. It returns nothing, so
    ''' callers must compare JobNumberCheck with JobNumber themselves to stop, as NewEmail does.
    ''' </summary>
    Public Sub VarifyCorrectJob()

        SelectIntQuery(DPInstructionsConnection, "TypistJobMap", "CurrentJobID", "TypistID", TypistId)
        JobNumberCheck = ReturnInteger


        ' JobNumberComplete keeps the number read from the database; NewEmail later logs that
        ' value in ReturnedJobs.
        JobNumberComplete = JobNumberCheck
        ' The shared ReturnInteger is cleared once its value has been copied out.
        ReturnInteger = 0
        If Not JobNumberCheck = JobNumber Then
            Dim WrongDocDialog As New frmWrongDoc
            WrongDocDialog.Show()
            Me.Close()
            SendingEmail = False
            frmDictationJob.ResetForm()
            DefaultsChanged = False
            EncryptEmail = 0
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Asks each running process whose main window title contains the job-notes caption to close
    ''' that window. CloseMainWindow only sends a close request, so a window can stay open if its
    ''' process declines; processes without a main window have an empty title and so never match.
    ''' </summary>
    Sub CloseNotes()
        ' Iterate through the running processes
        Dim processes As Process() = Process.GetProcesses()
        For Each proc As Process In processes
            ' Check if the window title contains "These are the Job Notes For this job."
            If proc.MainWindowTitle.Contains("These are the Job Notes For this job.") Then
                ' Close the process
                proc.CloseMainWindow()
            End If
        Next
    End Sub

#Disable Warning CA2252 '' To opt in, set the LangVersion property of the project file to 'Preview'.

    ''' <summary>
    ''' Closes any open job-notes window first, then picks a route. A checking job is queued for the
    ''' helpdesk and then also goes through NewEmail. One dictation system returns the file by SFTP
    ''' with no e-mail. A ticked sign-off box signs the job off without any e-mail. Everything else
    ''' builds and queues the return e-mail.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click

        CloseNotes()

        If CheckJobs = "Y" Then

            SendJobToHelpdesk()
        Else

            ' For this dictation system, the file is uploaded through ReturnSFTP and the job is
            ' logged in ReturnedJobs; the form is reset and closed here, and the e-mail step below
            ' is not reached.
            If DictationSystem = "In-Case" Then
                ReturnSFTP(FTPReturnFile)
                InsertIntoOrphanQuery(DPInstructionsConnection, "ReturnedJobs", JobNumber)
                DefaultsChanged = False
                EncryptEmail = 0
                frmDictationJob.ResetForm()
                Me.Close()
                Exit Sub
            End If

            ' Sign-off without return: the job is logged as returned, the sign-off file is written
            ' and the job is booked to the original typist. The typist's current job and author in
            ' TypistJobMap are then set to 0.
            If chkSignNoReturn.Checked = True Then
                InsertIntoOrphanQuery(DPInstructionsConnection, "ReturnedJobs", JobNumber)
                SaveSignOffFile()
                SignOffJobAsOriginalTypist()

                UpdateDatabase("TypistJobMap", "CurrentJobId", "0", "TypistID", TypistId, DPInstructionsConnection)
                UpdateDatabase("TypistJobMap", "CurrentAuthorId", "0", "TypistID", TypistId, DPInstructionsConnection)

                frmDictationJob.ResetForm()
                DefaultsChanged = False
                EncryptEmail = 0

                Me.Close()
                Exit Sub
            End If
        End If

        ' NewEmail is declared Async but contains no Await, so it runs to its end, including its
        ' own Me.Close, before control comes back here.
        NewEmail()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes a completion file whose content, folder and name depend on DictationSystem; a value
    ''' matching no case writes nothing. Any exception is reported by error e-mail and message box
    ''' and not rethrown, so callers carry on with their next step.
    ''' </summary>
    Sub SaveSignOffFile()
        Try
            Select Case DictationSystem


                ' A fixed marker line is written to a .doc file named by the job number inside
                ' BHInteropPath.
                Case "BigHand"
                    SignOffFileContents = "This is a BigHand Interop File"
                    SignOffFilePath = BHInteropPath & JobNumber & ".doc"
                    SaveFile(SignOffFilePath, SignOffFileContents)

                ' XML completion record keyed by UserField2, which also names the file; the
                ' subject box text becomes the document name, and Date.Now is turned into text in
                ' the current culture's default date format.
                Case "Winscribe"
                    SignOffFileContents = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" + vbCrLf + "<VoicepathReturnFile>" + vbCrLf + "<JobID>" & UserField2 & "</JobID>" + vbCrLf + "<Author></Author>" + vbCrLf + "<Completed>" & Date.Now & "</Completed>" + vbCrLf + "<SecretaryNote></SecretaryNote>" + vbCrLf + "<VoicepathDocumentName>" & txtSubject.Text & "</VoicepathDocumentName>" + vbCrLf + "</VoicepathReturnFile>"
                    SignOffFilePath = WinscribePath & UserField2 & ".xml"
                    SaveFile(SignOffFilePath, SignOffFileContents)

                ' The same shape of XML, keyed by UserField3 instead; departments 409 and 534 get
                ' their own subfolder appended to DPSPath before the file name is built.
                Case "DPS"
                    SignOffFileContents = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" + vbCrLf + "<DPSReturnXmlFile>" + vbCrLf + "<UniqueId>" & UserField3 & "</UniqueId>" + vbCrLf + "<Status>Completed</Status>" + vbCrLf + "<DateTime>" & Date.Now & "</DateTime>" + vbCrLf + "<TemplateFileName></TemplateFileName>" + vbCrLf + "<Comments></Comments>" + vbCrLf + "</DPSReturnXmlFile>"
                    Select Case DepartmentID

                        Case 409
                            DPSPath = DPSPath & "EvtaTix\DPSReturnFolder\"
                        Case 534
                            DPSPath = DPSPath & "Adept\DPSReturnFolder\"
                    End Select
                    SignOffFilePath = DPSPath & UserField3 & ".xml"
                    SaveFile(SignOffFilePath, SignOffFileContents)

                ' The id is the first 36 characters of UserField5 (Mid returns all of a shorter
                ' value). An existing file with that name is deleted first because SaveFile
                ' appends, so without the delete the new record would be written after the old one
                ' in the same file.
                Case "Advanced"
                    SignOffFileContents = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" + vbCrLf + "<ADDReturnXml>" + vbCrLf + "<UniqueId>" & Mid(UserField5, 1, 36) & "</UniqueId>" + vbCrLf + "<Status>Completed</Status>" + vbCrLf + "<DateTime>" & Date.Now & "</DateTime>" + vbCrLf + "<TemplateFileName></TemplateFileName>" + vbCrLf + "</ADDReturnXml>"
                    Select Case DepartmentID
                        Case 624
                            ADDPath = ADDPath & "TALLEFEN\Status_Updates\"

                    End Select
                    If (File.Exists(ADDPath & Mid(UserField5, 1, 36) & ".xml")) Then
                        File.Delete(ADDPath & Mid(UserField5, 1, 36) & ".xml")
                    End If


                    SignOffFilePath = ADDPath & Mid(UserField5, 1, 36) & ".xml"
                    SaveFile(SignOffFilePath, SignOffFileContents)

                ' Fields in nJobNumber come from UserField2, dtTranStart from StartJobTime and
                ' dtTranEnd from the current time; cTranID, nStatus and cStatusChar are written as
                ' fixed values.
                Case "Crescendo"
                    'nJobNumber=402633
                    'cTranID=777
                    'dtTranStart=05/10/2018 15:57:05
                    'dtTranEnd=05/10/2018 15:59:09
                    'nStatus=8
                    'cStatusChar=F
                    Select Case DepartmentID
                        Case 913
                            CrescendoPath = CrescendoPath & "Normerex Gray\Documents\"


                    End Select

                    SignOffFileContents = "nJobNumber=" & UserField2 & vbCrLf + "cTranID=777" + vbCrLf + "dtTranStart=" & StartJobTime & vbCrLf + "dtTranEnd=" & Date.Now & vbCrLf + "nStatus=8" + vbCrLf + "cStatusChar=F"
                    ' The file is only written when UserField2 is numeric, because it names the
                    ' .d00 file; otherwise nothing is saved and no error is raised.
                    If IsNumeric(UserField2) Then
                        SignOffFilePath = CrescendoPath & UserField2 & ".d00"
                        SaveFile(SignOffFilePath, SignOffFileContents)
                    End If

            End Select
        Catch ex As Exception
            ' Exceptions from any case end here; the error e-mail is started without waiting,
            ' since SendErrorEmail is an Async Sub.
            SendErrorEmail(ex.ToString, "EMAIL FAILED TO SEND - WS JOB: " & JobNumber.ToString)
            MessageBox.Show(ex.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' OpenTextFileWriter with True appends to the file, creating it if absent, and WriteLine adds
    ''' a line break after the body.
    ''' </summary>
    Public Shared Sub SaveFile(path As String, body As String)
        Dim writer = My.Computer.FileSystem.OpenTextFileWriter(path, True)
        writer.WriteLine(body)
        writer.Close()

    End Sub

    ''' <summary>
    ''' Books the job as completed under the original typist. It adds a 'C' row to joblog, sets the
    ''' job's transcriber, status, return date and completion time, and then removes a CheckedJobs
    ''' row. Setting TypistFullName first makes the signature that SetEmailBody builds afterwards
    ''' carry the original typist's name; SetEmailBody restores LoggedOnUser at its end.
    ''' </summary>
    Sub SignOffJobAsOriginalTypist()

        TypistFullName = OriginalTypistName

        ' Month name, two-digit day and four-digit year.
        JobDateJoblog = Date.Now.ToString("MMMM dd, yyyy")
        SelectStrQuery(WinscribeConnection, "joblog", "JL_TIME", "JL_JOBNO", JobNumber)
        ReturnString = ""
        SendTime = Date.Now
        JobTimeJobLog = If(StartJobTime?.ToString(), "")

        ' Takes the eight characters from position 12 of StartJobTime's text; for a value written
        ' as a ten-character date, a space and hh:mm:ss, that is the time of day. This replaces
        ' the value set on the line above.
        JobTimeJobLog = Mid(StartJobTime, 12, 8)
        ' The insert uses its own connection, opened just for this command and closed right after.
        ' The job number, date, time, author, department, typist and length go in through named
        ' parameters, while the other columns take the fixed values in the query text.
        Dim UpdateJobLogDBConnection As New SqlClient.SqlConnection(WinscribeConnection)
        Dim UpdateJLCommand As SqlClient.SqlCommand = UpdateJobLogDBConnection.CreateCommand
        Dim ActivityDateParameter As SqlClient.SqlParameter = UpdateJLCommand.Parameters.Add("@activityDate ", SqlDbType.DateTime)
        ActivityDateParameter.Value = Date.Now
        UpdateJLQuery = "INSERT INTO joblog VALUES(@jobNumber,'C',@jobDate,@jobTime,@authorId,@departmentId, 4, 145 ,@typistId, 1 , 364000 , 364000 , 364000 ,0,0,0,@jobLength,0,1,0)"
        UpdateJLCommand.Parameters.AddWithValue("@jobNumber", JobNumber)
        UpdateJLCommand.Parameters.AddWithValue("@jobDate", JobDateJoblog)
        UpdateJLCommand.Parameters.AddWithValue("@jobTime", JobTimeJobLog)
        UpdateJLCommand.Parameters.AddWithValue("@authorId", AuthorId)
        UpdateJLCommand.Parameters.AddWithValue("@departmentId", DepartmentID)
        UpdateJLCommand.Parameters.AddWithValue("@typistId", TypistId)
        UpdateJLCommand.Parameters.AddWithValue("@jobLength", CStr(JobLength))
        UpdateJLCommand.CommandText = UpdateJLQuery
        UpdateJobLogDBConnection.Open()
        ' ExecuteReader runs the INSERT; the reader returns no rows and is closed at once, before
        ' the connection is closed.
        Dim JobLogReader As SqlClient.SqlDataReader = UpdateJLCommand.ExecuteReader()
        JobLogReader.Close()
        UpdateJobLogDBConnection.Close()

        ' The job-table updates go through the shared UpdateDatabase helper, each matched on
        ' J_JNUMBER.
        UpdateDatabase("job", "J_TRANS", OriginalTypist, "J_JNUMBER", JobNumber, WinscribeConnection)
        UpdateDatabase("job", "J_STATUS", "11", "J_JNUMBER", JobNumber, WinscribeConnection)


        UpdateJobReturnDate(JobNumber, Date.Now)
        UpdateDatabase("job", "J_COTIME", JobTimeJobLog, "J_JNUMBER", JobNumber, WinscribeConnection)
        ' The CheckedJobs row removed is the one whose JobNumber equals JobForChecking, not
        ' JobNumber.
        DeleteFromDPInstructions("CheckedJobs", "JobNumber", JobForChecking)
    End Sub

    ''' <summary>
    ''' Builds the HTML body into EmailBodyStr from txtBody and TypistFullName, with a layout chosen
    ''' by DepartmentID. For a checked job, it first signs the job off as the original typist; this
    ''' must come before the body is built so the signature takes that typist's name.
    ''' </summary>
    Sub SetEmailBody()

        If JobForChecking > 0 Then
            SignOffJobAsOriginalTypist()
        End If

        Select Case DepartmentID

            ' Departments 816 and 917 share the same fixed layout: completion line, contact
            ' paragraph, the typist's text, signature, address block and disclaimer.
            Case 816
                EmailBodyStr = ""
                EmailBodyStr = EmailBodyStr & "<html>"
                EmailBodyStr = EmailBodyStr & "<body><span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'>Your dictation has been completed. </span> "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"


                EmailBodyStr = EmailBodyStr & "<pre><span style='font-size: 9.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(77,77,77)'>If you have any queries about this work please contact documentproduction@torsadex.example between 8:00 am and 5:30 pm Monday - Friday. Outside of these hours please contact helpdesk@raltetia.example or +44 (0) 1632 960 000"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & txtBody.Text
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "With kindest regards, "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b>" & TypistFullName & "</b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "RalteTia, 1 Example Street, Exampletown, AB1 2CD"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "http://www.raltetia.example"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<i><span style='font-size: 8.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(157,158,163)'>This e-mail (including any attachments) is intended only for the recipient(s) named above. It may contain confidential or privileged information and should not be read, copied or otherwise used or disseminated by any unauthorised person. If you are not the named recipient, please contact the sender and delete the e-mail from your system. "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "Although the sender believes this e-mail and any attachments to be free of any virus or other defect, which may affect your computer, it is the responsibility of the recipient to ensure that it is virus free and the sender does not accept any responsibility for any loss or damage arising in any way from its use. "
                EmailBodyStr = EmailBodyStr & "</font></i></span><b><span style="" color:black"">"
                EmailBodyStr = EmailBodyStr & "               </span>"
                EmailBodyStr = EmailBodyStr & "          </body>"
                EmailBodyStr = EmailBodyStr & "      </html>"
            Case 917
                EmailBodyStr = ""
                EmailBodyStr = EmailBodyStr & "<html>"
                EmailBodyStr = EmailBodyStr & "<body><span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'>Your dictation has been completed. </span> "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"


                EmailBodyStr = EmailBodyStr & "<pre><span style='font-size: 9.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(77,77,77)'>If you have any queries about this work please contact documentproduction@torsadex.example between 8:00 am and 5:30 pm Monday - Friday. Outside of these hours please contact helpdesk@raltetia.example or +44 (0) 1632 960 000"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & txtBody.Text
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "With kindest regards, "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b>" & TypistFullName & "</b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "RalteTia, 1 Example Street, Exampletown, AB1 2CD"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "http://www.raltetia.example"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<i><span style='font-size: 8.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(157,158,163)'>This e-mail (including any attachments) is intended only for the recipient(s) named above. It may contain confidential or privileged information and should not be read, copied or otherwise used or disseminated by any unauthorised person. If you are not the named recipient, please contact the sender and delete the e-mail from your system. "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "Although the sender believes this e-mail and any attachments to be free of any virus or other defect, which may affect your computer, it is the responsibility of the recipient to ensure that it is virus free and the sender does not accept any responsibility for any loss or damage arising in any way from its use. "
                EmailBodyStr = EmailBodyStr & "</font></i></span><b><span style="" color:black"">"
                EmailBodyStr = EmailBodyStr & "               </span>"
                EmailBodyStr = EmailBodyStr & "          </body>"
                EmailBodyStr = EmailBodyStr & "      </html>"
            Case Else

                'This Code will be Generic Mailout to all clients other than those above

                If DefaultsChanged = True Then

                    ' When defaults were changed, the notice text is put at the top of the body
                    ' box itself, ahead of the typist's comments, with two line breaks between
                    ' them.
                    txtBody.Text = DefaultsChangedBodyText & vbCr & vbCr & txtBody.Text
                End If
                EmailBodyStr = ""
                EmailBodyStr = "<html>"
                EmailBodyStr = EmailBodyStr & "<body><span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'>Your dictation has been completed.</span> "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'><u>     ANY TYPIST'S COMMENTS ARE BELOW:</u></span>"


                ' The typist's comments sit inside a pre block, so the line breaks typed in
                ' txtBody are kept in the HTML.
                EmailBodyStr = EmailBodyStr & "<pre><span style='font-size: 10.0pt; font-family: ""Calibri"",""sans-serif""; color: rgb(77,77,77)'>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & txtBody.Text
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "If you have any queries about this work please contact: <a href="" mailto:helpdesk@raltetia.example "" _top"">helpdesk@raltetia.example</a>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "If you would need a more urgent response, please call:<span style="" color:red""> +44 1632 960 000 </span>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b><span style="" color:red"">We are available to support you 24/7 with our around-the-clock service."
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "If your internal dictation system is causing issues, or cannot be used remotely, we have a dedicated smartphone dictation app which you can download at no extra cost.</span></b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<span style="" color:black"">For further information on this, please email: <a href="" mailto:info@raltetia.example "" _top"">info@raltetia.example</a></span>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "With kindest regards,"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b>" & TypistFullName & "</b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b><font size="" 2"">RalteTia Limited"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "Typing, transcription and document production</font></b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "1 Example Street, Exampletown, AB1 2CD"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<a href="" http://www.raltetia.example/"">http://www.raltetia.example/</a>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<b>Helpdesk: </b><span style="" color:rgb(1,91,153)""><b>+44 1632 960 000</b></color><b>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "<i><span style='font-size: 8.0pt; font-family: ""Calibri"",""sans-serif""; color: rgb(157,158,163)'>This e-mail (including any attachments) is intended only for the recipient(s) named above. It may contain confidential or privileged information and should not be read, copied or otherwise used or disseminated by any unauthorised person. If you are not the named recipient, please contact the sender and delete the e-mail from your system."
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "Although the sender believes this e-mail and any attachments to be free of any virus or other defect, which may affect your computer, it is the responsibility of the recipient to ensure that it is virus free and the sender does not accept any responsibility for any loss or damage arising in any way from its use. "
                EmailBodyStr = EmailBodyStr & "<br>"
                EmailBodyStr = EmailBodyStr & "</font></i></span><b><span style="" color:black"">"
                EmailBodyStr = EmailBodyStr & "</span>"
                EmailBodyStr = EmailBodyStr & "</body>"
                EmailBodyStr = EmailBodyStr & "</html>"
        End Select

        ' A free-text return throws the HTML away and sends the body box unchanged; NewEmail sets
        ' the format to plain text for the same flag.
        If FreeTextReturn = "Y" Then
            EmailBodyStr = txtBody.Text
        End If
        ' Restores the signature name to the logged-on user after SignOffJobAsOriginalTypist may
        ' have changed it.
        TypistFullName = LoggedOnUser
    End Sub

    ''' <summary>
    ''' Prepends a fixed clarification request followed by a blank line; each click adds another
    ''' copy above the existing text.
    ''' </summary>
    Private Sub btnClarify_Click(sender As Object, e As EventArgs) Handles btnClarify.Click
        txtBody.Text = "I would be grateful if you could please check the section(s) which have been highlighted for clarification. Many thanks." & vbCrLf & vbCrLf & txtBody.Text
    End Sub

    ''' <summary>
    ''' Any change of the box, ticking or unticking, leaves the To and CC boxes enabled for editing.
    ''' </summary>
    Private Sub chkChangeEmail_CheckedChanged(sender As Object, e As EventArgs) Handles chkChangeEmail.CheckedChanged
        txtTo.Enabled = True
        txtCC.Enabled = True
    End Sub

    ''' <summary>
    ''' Hands a checking job to the helpdesk group. The job's status becomes 5 and its group 145 in
    ''' both the job and joblog tables, and a CheckedJobs row is added holding the job number and
    ''' typist id as a comma-separated value list.
    ''' </summary>
    Private Sub SendJobToHelpdesk()

        UpdateDatabase("job", "J_STATUS", "5", "J_JNUMBER", JobNumber, WinscribeConnection)
        UpdateDatabase("job", "J_TGROUP", "145", "J_JNUMBER", JobNumber, WinscribeConnection)
        UpdateDatabase("joblog", "JL_TRANGRP", "145", "JL_JOBNO", JobNumber, WinscribeConnection)
        InsertIntoDB(DPInstructionsConnection, "CheckedJobs", JobNumber & " , " & TypistId)

    End Sub


    Function IsValidEmail(ByVal email As String) As Boolean
        Dim pattern As String = "^[^@\s]+@[^@\s]+\.[^@\s]+$"
        Dim emailRegex As New Regex(pattern)
        Return emailRegex.IsMatch(email)
    End Function

    ''' <summary>
    ''' Checks the job and every attachment, builds the return e-mail, and queues the e-mail as a
    ''' text file. It then reports address changes, signs the job off, and resets the shared state.
    ''' </summary>
    Private Async Sub NewEmail()

        Try
            ' Plain-text format pairs with SetEmailBody, which returns the raw body box for the
            ' same flag.
            If FreeTextReturn = "Y" Then
                EmailFormat = "Plain Text"
            Else
                EmailFormat = "HTML"

            End If

            ' SendingEmail stays true while the e-mail is built and is cleared once the file is
            ' written or an error is caught.
            SendingEmail = True
            EmailSubject = txtSubject.Text

            'Check this job is the right job
            VarifyCorrectJob()
            ' VarifyCorrectJob has already shown the warning and reset the form, so this only
            ' stops the method; Exit Sub leaves the whole method, skipping the clean-up at its
            ' end.
            If Not JobNumberCheck = JobNumber Then Exit Sub

            ' Gather attachment Details
            For Each strFilename In frmDictationJob.lstFiles.Items


                Try
                    Dim file_name As String = strFilename.ToString

                    ''Remove path from name

                    LastPosOfSlash = InStrRev(file_name, Path.DirectorySeparatorChar) + 1
                    ' InStrRev gives the last separator's position, or 0 when there is none, so
                    ' one past it is where the bare name starts. For C:\Jobs\1234567_a.doc the
                    ' separator is at 8 and "1234567_a.doc" starts at 9; with no separator, Mid
                    ' from 1 keeps the whole string.
                    LocalTempFile = Mid(file_name, LastPosOfSlash)

                    ' The first seven characters must be the job number; in the example, "1234567"
                    ' is compared as a number with JobNumber. A name whose first seven characters
                    ' are not numeric makes CDbl throw, and the Catch below turns that into a
                    ' message and an exit.
                    DocumentNumber = Mid(LocalTempFile, 1, 7)
                    If Not JobNumber = CDbl(DocumentNumber) Then
                        Dim WrongDocDialog As New frmWrongDoc
                        WrongDocDialog.Show()
                        Me.Close()
                        SendingEmail = False
                        frmDictationJob.ResetForm()
                        DefaultsChanged = False
                        EncryptEmail = 0
                        Exit Sub
                    End If

                    ' Var JobNumberCheck set by VarifyCorrectJob Function
                    If Not JobNumberCheck = CDbl(DocumentNumber) Then
                        Dim WrongDocDialog As New frmWrongDoc
                        WrongDocDialog.Show()
                        Me.Close()
                        SendingEmail = False
                        frmDictationJob.ResetForm()
                        DefaultsChanged = False
                        EncryptEmail = 0
                        Exit Sub
                    End If
                    'Append attachment name into Attachment List
                    AttachmentListString = AttachmentListString & "¬" & strFilename


                Catch ex As Exception
                    ' Any failure while checking an attachment stops the whole send with this
                    ' message; the form stays open and the reset at the end of the method is
                    ' skipped.
                    MessageBox.Show("There has been a problem creating the email, please close and try again. If the problem persists please contact IT", "Document Open")
                    Exit Sub

                End Try
            Next

            ' The body is built only after every attachment has passed; for a checked job, this
            ' step also signs the job off.
            SetEmailBody()


            EmailBody = EmailBodyStr

            ' Each attachment was added with a leading ¬, so dropping the first character leaves a
            ' ¬-separated list: "¬a.doc¬b.doc" becomes "a.doc¬b.doc".
            Dim AttachmentLessTilda = Mid(AttachmentListString, 2)


            Try
                ' The audio-return request goes through an Async Sub, so it is started here but
                ' not waited for before the file below is written.
                If chkSpire.Checked = True Then
                    SendSpireEmail("Please return the audio for job " & JobNumber, " Return Audio to Spire")
                End If


                'Write the email to a file to send the file to the server.
                Using writer As New StreamWriter(EmailPath & JobNumber & ".txt")
                    ' The queued e-mail is one text file named by the job number under EmailPath,
                    ' with labelled lines for recipients, subject, attachments and body.
                    ' StreamWriter with only a path replaces any existing file of that name.
                    writer.WriteLine("To: " & txtTo.Text)
                    writer.WriteLine("CC: " & txtCC.Text)
                    writer.WriteLine("Subject: " & EmailSubject)
                    writer.WriteLine("Attachments: " & AttachmentLessTilda)
                    writer.WriteLine("Body: " & EmailBodyStr)

                End Using

                ' Shared fields are cleared once the file is written, so the next job does not
                ' inherit this job's subject, attachment list or body.
                EmailSubject = ""
                AttachmentListString = ""
                EmailBodyStr = ""
                SendingEmail = False

                'Change return address after send
                If Not AuthorEmail = txtTo.Text Then

                    ' A To address that differs from the author's default marks the defaults as
                    ' changed, unless EncryptEmail is 1, which cancels the flag; the notice text
                    ' is set in either case.
                    DefaultsChanged = True


                    'Check if encryption is set for Author
                    If EncryptEmail = 1 Then
                        DefaultsChanged = False


                    End If

                    DefaultsChangedBodyText = "The Default Address: " & AuthorEmail & vbCrLf & vbCrLf & " Has been changed to: " & txtTo.Text
                End If
                If Not AuthorCC = txtCC.Text Then

                    ' A changed CC always sets the flag, even when EncryptEmail is 1, and its
                    ' notice is appended after any existing notice text.
                    DefaultsChanged = True


                    DefaultsChangedBodyText = DefaultsChangedBodyText & vbCrLf & vbCrLf & "The Default CC Address: " & AuthorCC & vbCrLf & vbCrLf & " Has been changed to: " & txtCC.Text
                End If


                If DefaultsChanged = True Then

                    ' The audit notice is sent only for jobs that are not being checked, and
                    ' without waiting for it to finish.
                    If JobForChecking < 1 Then
                        SendDefaultsChangedEmail(DefaultsChangedBodyText, "DEFAULTS CHANGED")

                    End If
                End If

                ' This dictation system gets a completion callback over HTTP; the department name
                ' is URL-encoded, so a space becomes +, and BHEtag is wrapped in %22, the encoded
                ' double quote.
                If DictationSystem = "BigHand V2" Then

                    Try

                        ' Create an instance of HttpClient
                        Dim client As New HttpClient()

                        ' Define the URL you want to send the request to
                        Dim DeptName = DepartmentName
                        ' One department name is swapped for a fixed name before encoding.
                        If DepartmentName = "DD Testing" Then
                            DeptName = "raltetia_test"
                        End If
                        Dim encodedName As String = HttpUtility.UrlEncode(DeptName)

                        ' The URL carries BHWorkFLowID, the Complete option, the encoded name and
                        ' the Etag as query values. Reading .Result on each task blocks until the
                        ' response arrives; any exception from it is caught below and shown in
                        ' full, and the return continues.
                        Dim address As String = "http://middleware.example:8080/DorroLinBigHandMiddleware/callback/?itemId=" & BHWorkFLowID & "&option=Complete&clientName=" & encodedName & "&Etag=%22" & BHEtag & "%22"

                        ' Send an asynchronous GET request and await the response
                        Dim response As HttpResponseMessage = client.GetAsync(address).Result

                        ' Read the response content as a string
                        Dim responseBody As String = response.Content.ReadAsStringAsync().Result


                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try

                End If

                ' Only a normal return, where CheckJobs is "N", logs the job in ReturnedJobs under
                ' the number read from the database and writes the sign-off file; a checking job
                ' skips both.
                If CheckJobs = "N" Then

                    InsertIntoOrphanQuery(DPInstructionsConnection, "ReturnedJobs", JobNumberComplete)

                    SaveSignOffFile()

                End If
            Catch ex As Exception
                ' Failures after the checks are reported by error e-mail and message box, and
                ' SendingEmail is cleared; the code after the outer Try still runs, so the form is
                ' reset and closed.
                SendErrorEmail(ex.ToString, "EMAIL FAILED TO SEND - WS JOB: " & JobNumber.ToString)
                MessageBox.Show("An error has occuerd sending the email. Please contact Helpdesk for assistance" & vbCrLf & vbCrLf & "Error Detail:  " & ex.ToString)
                SendingEmail = False
            End Try


        Catch ex As Exception
            ' Failures in the early steps are reported the same way, and flow also continues to
            ' the reset below.
            SendErrorEmail(ex.ToString, "EMAIL FAILED TO SEND - WS JOB: " & JobNumber.ToString)
            MessageBox.Show("Some other exception" & vbCrLf & vbCrLf & "Error Detail:  " & ex.ToString)
        End Try
        ' Checking jobs and checked jobs both leave the typist with no current job or author in
        ' TypistJobMap.
        If CheckJobs = "Y" Then
            UpdateDatabase("TypistJobMap", "CurrentJobId", "0", "TypistID", TypistId, DPInstructionsConnection)
            UpdateDatabase("TypistJobMap", "CurrentAuthorId", "0", "TypistID", TypistId, DPInstructionsConnection)

        End If
        If JobForChecking > 0 Then

            UpdateDatabase("TypistJobMap", "CurrentJobId", "0", "TypistID", TypistId, DPInstructionsConnection)
            UpdateDatabase("TypistJobMap", "CurrentAuthorId", "0", "TypistID", TypistId, DPInstructionsConnection)

        End If

        ' Final reset of shared state: SubjectLine is cleared, the job form is reset, the flags go
        ' back to their defaults and the form closes, which re-enables the job form's buttons.
        SubjectLine = ""
        frmDictationJob.ResetForm()
        DefaultsChanged = False
        EncryptEmail = 0
        Me.Close()


    End Sub

    ''' <summary>
    ''' Sends an HTML audit notice of the changed addresses to a fixed notifications recipient,
    ''' listing job, typist, client, author, the addresses now in the boxes and the text passed in
    ''' ErrorDetail. As an Async Sub, it returns to its caller at the Await and finishes later.
    ''' </summary>
    Private Async Sub SendDefaultsChangedEmail(ErrorDetail As String, Subject As String)

        Dim Recipients As New List(Of String)

        Try
            Recipients.Add("notifications@raltetia.example")


            Dim ReturnString As String
            ReturnString = ""
            ReturnString = ReturnString & "<html>"
            ReturnString = ReturnString & "<body><span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'>The Default Address(s) for this job have been changed."
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "This is a notification for audit purposes only The Job details are as follows: </span> "
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Winscribe Job Number: " & JobNumber.ToString() & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Typist: " & TypistFullName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Client: " & DepartmentName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Author: " & AuthorFullName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Email Address: " & txtTo.Text & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "CC Email Address " & txtCC.Text & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Error Details:"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & ErrorDetail
            ReturnString = ReturnString & "               </span>"
            ReturnString = ReturnString & "          </body>"
            ReturnString = ReturnString & "      </html>"

            Dim ReturnCode As Integer
            ReturnCode = Await GraphAPIEmailer.GraphAPIEmailer.SendMail("DEFAULTS CHANGED", "HTML", ReturnString, "helpdesk@raltetia.example", Recipients, Nothing, Nothing, True)
            ' A negative code from SendMail means the send failed; the library's log messages are
            ' shown joined by commas, and SendingEmail is cleared.
            If ReturnCode < 0 Then
                Dim lstLogMessages As List(Of String) = GraphAPIEmailer.GraphAPIEmailer.LogMessages
                MessageBox.Show(String.Join(",", lstLogMessages))

                SendingEmail = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sends EmailMessage under Subject to the helpdesk in the shared EmailFormat, which NewEmail
    ''' sets before calling it; failures are shown the same way as in the other senders.
    ''' </summary>
    Private Async Sub SendSpireEmail(EmailMessage As String, Subject As String)

        Dim Recipients As New List(Of String)

        Try
            Recipients.Add("helpdesk@raltetia.example")

            Dim ReturnCode As Integer
            ReturnCode = Await GraphAPIEmailer.GraphAPIEmailer.SendMail(Subject, EmailFormat, EmailMessage, "helpdesk@raltetia.example", Recipients, Nothing, Nothing, True)
            If ReturnCode < 0 Then
                Dim lstLogMessages As List(Of String) = GraphAPIEmailer.GraphAPIEmailer.LogMessages
                MessageBox.Show(String.Join(",", lstLogMessages))

                SendingEmail = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Reports a failed send by HTML e-mail to the notifications recipient, with job, typist,
    ''' client, author, the addresses in the boxes and ErrorDetail, which callers here fill with the
    ''' exception text. Its own errors are caught and shown in a message box.
    ''' </summary>
    Private Async Sub SendErrorEmail(ErrorDetail As String, Subject As String)

        Dim Recipients As New List(Of String)

        Try
            Recipients.Add("notifications@raltetia.example")


            Dim ReturnString As String
            ReturnString = ""
            ReturnString = ReturnString & "<html>"
            ReturnString = ReturnString & "<body><span style='font-size: 11.0pt; font-family: ""Helvetica"",""sans-serif""; color: rgb(0,84,128)'>An error has been generated when trying to send an email. Please review and resolve. The Job details are as follows: </span> "
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Winscribe Job Number: " & JobNumber.ToString() & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Typist: " & TypistFullName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Client: " & DepartmentName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Author: " & AuthorFullName & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Email Address: " & txtTo.Text & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "CC Email Address " & txtCC.Text & ""
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "Error Details:"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & "<br>"
            ReturnString = ReturnString & ErrorDetail
            ReturnString = ReturnString & "               </span>"
            ReturnString = ReturnString & "          </body>"
            ReturnString = ReturnString & "      </html>"

            Dim ReturnCode As Integer
            ' The Subject argument becomes the e-mail subject, and the format is fixed to HTML.
            ReturnCode = Await GraphAPIEmailer.GraphAPIEmailer.SendMail(Subject, "HTML", ReturnString, "helpdesk@raltetia.example", Recipients, Nothing, Nothing, True)
            If ReturnCode < 0 Then
                Dim lstLogMessages As List(Of String) = GraphAPIEmailer.GraphAPIEmailer.LogMessages
                MessageBox.Show(String.Join(",", lstLogMessages))

                SendingEmail = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


End Class
End Namespace
