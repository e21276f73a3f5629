' Runs when a typist opens the instruction pop-up: on load it finds the typist's current job and
' author, fills the author and department instruction labels, and shows each author or department
' update form once per typist, recording that it was shown. The query helpers return their results
' through the shared ReturnInteger and ReturnString, so each read is followed by a reset, and
' AuthorId and DepartmentID must be set before the queries that use them. When the form closes, a
' recognised-text document for the job may be opened.
Imports System.IO
Imports SydaNo.frmDictationJob

Namespace SydaNo
Public Class frmInstructionPopup

    ''' <summary>
    ''' Closing here raises the Closed handler below, which may open the job's document.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the whole file, opened read-only, as one string and writes it to the console.
    ''' </summary>
    Private Sub PopDoc(FilePathToDoc As String)

        Using filestream As FileStream = File.Open(FilePathToDoc, FileMode.Open, FileAccess.Read)

            Using sr As New StreamReader(filestream)
                Dim line As String = sr.ReadToEnd
                Console.WriteLine(line)
            End Using

        End Using

    End Sub

    Sub LaunchDocument(DocPath As String)

        ' Quoting keeps a path that contains spaces together as one argument.
        DocPath = ControlChars.Quote & DocPath & ControlChars.Quote

        Dim CommandShell = MyUtilities.RunCommandCom(DocPath, "/W", True)

        ' Blocks the calling UI thread for five seconds while the document opens.
        System.Threading.Thread.Sleep(5000)

        ' After a fixed five-second wait, the command shell started above is ended. A failed Kill
        ' is ignored.
        Try

            CommandShell.Kill()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmInstructionPopup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        SelectIntQuery(DPInstructionsConnection, "TypistJobMap", "CurrentJobID", "TypistID", TypistId)
        ' The value is copied out and ReturnInteger cleared, so the next query's result is not
        ' confused with this one's.
        JobNumber = ReturnInteger
        ReturnInteger = 0

        ' A job number of 0 is treated as no open job, and nothing else is loaded.
        If JobNumber = 0 Then
            MessageBox.Show("You do not have a job open in Winscribe Client.", "No job open")
        Else

            Try

                'Author Instructions
                SelectIntQuery(DPInstructionsConnection, "TypistJobMap", "CurrentAuthorID", "TypistID", TypistId)
                AuthorId = ReturnInteger
                ReturnInteger = 0
                SelectStrQuery(DPInstructionsConnection, "AuthorInstructions", "Instructions", "AuthorID", AuthorId)
                lblAuthorInstructions.Text = ReturnString
                ReturnString = ""

            Catch ex As Exception
                ' A failure here blanks only the author label; the department steps below still
                ' run.
                lblAuthorInstructions.Text = ""
            End Try

            Try

                ' The department is looked up on the other connection, from the job's own record.
                SelectIntQuery(WinscribeConnection, "job", "J_DEPT", "J_JNUMBER", JobNumber)
                DepartmentID = ReturnInteger

                ReturnInteger = 0
                SelectStrQuery(DPInstructionsConnection, "[AuthorUpdates]", "[UpdatedText]", "AuthorID", AuthorId)
                If ReturnString <> "" Then

                    ' Appending " AND TypistID = " to the value narrows the match to this author
                    ' and typist together.
                    SelectIntQuery(DPInstructionsConnection, "TypistNotifyAuthor", "TypistID", "[AuthorID]", AuthorId & " AND TypistID = " & TypistId)

                    ' The pop-up shows only when update text exists and no TypistNotifyAuthor row
                    ' is found for this author and typist. The insert then records the author and
                    ' typist, in that order.
                    If ReturnInteger = 0 Then

                        Dim ShowAuthUpdate As New frmUpdateAuth
                        ShowAuthUpdate.TopMost = True
                        ShowAuthUpdate.Show()

                        InsertIntoDB(DPInstructionsConnection, "[TypistNotifyAuthor]", AuthorId & "," & TypistId)

                    End If

                End If

                ReturnString = ""
                ReturnInteger = 0
                SelectStrQuery(DPInstructionsConnection, "[DepartmentUpdates]", "[UpdatedText]", "DepartmentID", DepartmentID)

                If ReturnString <> "" Then

                    SelectIntQuery(DPInstructionsConnection, "TypistNotifyDept", "TypistID", "[DepartmentID]", DepartmentID & " AND TypistID = " & TypistId)

                    If ReturnInteger = 0 Then

                        Dim ShowDeptUpdate As New frmUpdateDept
                        ShowDeptUpdate.TopMost = True
                        ShowDeptUpdate.Show()

                        InsertIntoDB(DPInstructionsConnection, "[TypistNotifyDept]", DepartmentID & "," & TypistId)

                    End If

                End If

                ReturnString = ""
                ReturnInteger = 0

                ' Department instructions are matched on the Department column, using the ID read
                ' from the job.
                SelectStrQuery(DPInstructionsConnection, "DepartmentInstructions", "Instructions", "Department", DepartmentID)
                DepartInstructions = ReturnString
                lblDepartmentInstructions.Text = DepartInstructions

                ReturnString = ""

            Catch ex As Exception
                ' Any failure in the department steps is reported, and labels set before it stay
                ' filled.
                MessageBox.Show(ex.Message)
            End Try

        End If

    End Sub

    Private Sub frmInstructionPopup_Close(sender As Object, e As EventArgs) Handles MyBase.Closed

        If SRStatus > 0 Then

            IsSrJob = True

            Try

                ' Types 62, 82 and 88 open a .docm file and every other type opens a .docx; for
                ' example, job 1234 of type 82 opens SRDocFolder & "1234.docm".
                Select Case JobTypeID

                    Case 62

                        LaunchDocument(SRDocFolder & JobNumber & ".docm")

                    Case 82

                        LaunchDocument(SRDocFolder & JobNumber & ".docm")

                    Case 88

                        LaunchDocument(SRDocFolder & JobNumber & ".docm")

                    Case Else

                        LaunchDocument(SRDocFolder & JobNumber & ".docx")

                End Select

            Catch ex As Exception

                ' Any exception while launching is reported as a missing document.
                MessageBox.Show("Sorry, could not locate the recognised text document.")

            End Try

        End If

    End Sub

End Class
End Namespace
