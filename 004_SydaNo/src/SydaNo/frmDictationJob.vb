' Shows a typist's current dictation job and prepares to start it. On load it reads the contact
' email from the config.ddp file beside the program, looks up the job number for TypistId through
' SelectIntQuery, fills the job, author and department labels from the typing queue, and opens the
' instruction popup. Those label values then feed every later query, so the load order matters.
' Starting a job re-reads the user profile, the typing queue row and the template extract for the
' job, works out a network path prefix from the machine name, and makes sure the department's
' outgoing folder exists. Other buttons manage the list of files to attach, open helper forms and
' hand off to the return form.
Imports System.IO
Imports System.Net.Dns
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Threading.Thread
Imports System.Net.Mail
Imports System.Data.Common

Namespace SydaNo

Public Class frmDictationJob

    Public ReadOnly Property Application As System.Windows.Forms.Application

    ''' <summary>
    ''' Loads the typist's current job from TypistJobMap, shows it and its instructions.
    ''' </summary>
    Private Sub frmDictationJob_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs first because a config failure disposes the form.
        GetConfigDetails()
        SelectIntQuery(DPInstructionsConnection, "TypistJobMap", "CurrentJobID", "TypistID", TypistId)
        ' SelectIntQuery leaves its result in ReturnInteger; it is copied to JobNumber and then
        ' zeroed so a later read does not see this job's value.
        JobNumber = ReturnInteger
        ReturnInteger = 0
        LoadJobValues()
        ' GetJobInfo reads the job number back from this label, so the label must be set before
        ' that call.
        lblJobNumber.Text = JobNumber
        ' A job with no matching row makes Rows(0) throw in GetJobInfo or GetAuthorInformation;
        ' the form then only clears its grid and file list.
        Try
            GetJobInfo()
        Catch ex As Exception
            ResetForm()
        End Try
        frmInstructionPopup.Show()
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        frmInstructionPopup.Show()
    End Sub

    Private Sub btnEmailHD_Click(sender As Object, e As EventArgs) Handles btnEmailHD.Click
        frmEmailHelpdesk.Show()
    End Sub

    ''' <summary>
    ''' The return form enables these buttons again when it closes.
    ''' </summary>
    Private Sub btnReturnJob_Click(sender As Object, e As EventArgs) Handles btnReturnJob.Click
        ' Stores the attachment count in the shared NumOfAttachDocs before the return form opens.
        NumOfAttachDocs = lstFiles.Items.Count
        For Each btn In {btnStartJob, btnReturnJob, btnWithdraw, btnAddFiles, btnView, btnClear, btnRemoveFiles}
            btn.Enabled = False
        Next
        Dim ReturnForm As New RalteTia_Plus.frmReturnJob
        ReturnForm.Show()
    End Sub

    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' AddRange appends each chosen path as it is, so a path already in the list is added
            ' again.
            lstFiles.Items.AddRange(OpenFileDialog1.FileNames)
        End If
    End Sub

    Private Sub btnRemoveFiles_Click(sender As Object, e As EventArgs) Handles btnRemoveFiles.Click
        ' SelectedIndex is -1 when nothing is selected, and the guard stops RemoveAt from throwing
        ' on that value.
        If lstFiles.SelectedIndex >= 0 Then lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        lstFiles.Items.Clear()
    End Sub

    Public Sub GetConfigDetails()
        ' Get email from config
        Dim AssmVersion As String : AssmVersion = Application.ProductVersion
        Dim TextVersion As String : TextVersion = "DDP Ver " + AssmVersion

        Try
            Dim FilePath As String : FilePath = AppDomain.CurrentDomain.BaseDirectory & "config.ddp"

            Dim ConfigInfo As String()
            ConfigInfo = File.ReadAllLines(FilePath)
            ' ConfigInfo(3) is the fourth line, read as key=value. Split breaks at every "=", so
            ' "key=value" yields "value", and a value containing another "=" keeps only the text
            ' before it. A file of fewer than four lines, or a line with no "=", throws into the
            ' Catch.
            Dim EmailField As String : EmailField = ConfigInfo(3)
            Dim EmailArray As String()
            EmailArray = EmailField.Split("=")
            Dim ClientEmail As String : ClientEmail = EmailArray(1)
            txtEmail.Text = ClientEmail
            txtEmail.Text = ClientEmail
        Catch ex As Exception
            MessageBox.Show("Error getting your SydaNo details. Please contact our Support Team", "Contact Support", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Disposing closes the form from inside its own load.
            Me.Dispose()
            Exit Sub
        End Try
    End Sub
    Public Sub GetJobInfo()
        ' Show Job number and author details
        Dim StrJob As String : StrJob = Me.lblJobNumber.Text

        Dim dbDoc As Document = Document.DatabaseInstanceFromDSN(dsn, UserID)
        ' Single quotes in the job number are doubled so they stay inside the SQL string literal;
        ' for example, O'K becomes O''K.
        Dim commandQuery As String = "Select * from ""PUBLIC"".""TYPING_QUEUE"" WHERE ""JOB_NUMBER""='" + StrJob.Replace("'", "''") + "'"

        'Create the data adapter mit EXECUTE_QUERY
        dbDoc.ExecuteQuery(commandQuery)
        Dim dataTable As DataTable = dbDoc.TableResults
        ' Rows(0) throws IndexOutOfRangeException when no queue row matches, and the Load handler
        ' catches it.
        Dim dataRow As DataRow = dataTable.Rows(0)
        ' Assigning a field to a String converts the Object value, so a DBNull field throws
        ' InvalidCastException.
        Dim MyJobNumber As String : MyJobNumber = dataRow("JOB_NUMBER")
        Dim MyAuthor As String : MyAuthor = dataRow("FIRST_NAME")
        Dim MyDepartment As String : MyDepartment = dataRow("DEPARTMENT")
        lblJobNumber.Text = MyJobNumber
        lblAuthor.Text = MyAuthor
        lblDepartment.Text = MyDepartment
        ' Runs last because its query uses lblAuthor.Text, which is set just above.
        GetAuthorInformation()

    End Sub

    Public Sub GetAuthorInformation()
        Dim dbDoc As Document = Document.DatabaseInstanceFromDSN(dsn, UserID)
        Dim commandQuery As String = "Select * from ""PUBLIC"".""AUTHOR"" WHERE ""INITIALS""='" + lblAuthor.Text.Replace("'", "''") + "'"

        dbDoc.ExecuteQuery(commandQuery)
        Dim dataTable As DataTable = dbDoc.TableResults
        ' As in GetJobInfo, this throws when no AUTHOR row matches the label's text, and the error
        ' reaches the caller.
        Dim dataRow As DataRow = dataTable.Rows(0)

    End Sub
    ''' <summary>
    ''' Validates the text box's current text. Returns True when that text is valid or when the user
    ''' answers No to carry on, and False only when the user answers Yes to stop and edit.
    ''' </summary>
    Public Function validateEmailAddresses(emailAddress As String) As Boolean
        Dim email As New EmailAddressAttribute

        If Not email.IsValid(txtEmail.Text) Then
            Return MessageBox.Show("The Author's email address appears to be incorrect. Do you want to stop the process and edit the email address (Yes) or continue without notification (No)", "Potential Incorrect Email Address Found", MessageBoxButtons.YesNo) <> DialogResult.Yes
        End If
        Return True
    End Function

    Public Sub btnStartJob_Click(sender As Object, e As EventArgs) Handles btnStartJob.Click
        If Not validateEmailAddresses(txtEmail.Text) Then Exit Sub

        Dim TypistID As String
        Dim cnt As New OdbcConnection(connectionString)
        ' Get User information from My User Profile transaction table
        Dim strsql As String = "SELECT * FROM ""PUBLIC"".""DDPMY_USER_PROFILE"" WHERE ""INITIALS""=?"
        Dim sqcmd As New OdbcCommand(strsql, cnt)
        sqcmd.Parameters.AddWithValue("@INITIALS", lblAuthor.Text)
        Dim drreader As OdbcDataReader
        Try
            cnt.Open()
            drreader = sqcmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Each row overwrites TypistID, so when several profiles match, the last one read
            ' wins.
            While drreader.Read()
                TypistID = drreader("TYPISTUSERNAME")
            End While
        Catch ex As Exception
            ' A failure here only resets the lists; the queue lookup still runs, and TypistID
            ' falls back below.
            ResetForm()
        Finally
            cnt.Close()
        End Try

        Dim AuthorEmail As String = "Development"
        Dim DepartmentID As String
        ' Falls back to "Development" when no profile row was read or the read failed.
        If TypistID Is Nothing Then TypistID = "Development"
        Dim Department As String
        Dim AuthorName As String
        ' Get Job Information from Typing Queue
        strsql = "SELECT * FROM ""PUBLIC"".""TYPING_QUEUE"" where JOB_NUMBER = ?"
        Dim cnt1 As New OdbcConnection(connectionString)
        Dim sqcmd1 As New OdbcCommand(strsql, cnt1)
        sqcmd1.Parameters.AddWithValue("@JOB_NUMBER", lblJobNumber.Text)
        Try
            cnt1.Open()
            drreader = sqcmd1.ExecuteReader(CommandBehavior.CloseConnection)
            While drreader.Read()
                AuthorName = drreader("FIRST_NAME")
                AuthorEmail = drreader("EMAIL_ADDRESS")
                DepartmentID = drreader("DEPARTMENT_ID")
                Department = drreader("DEPARTMENT")
                ' TYPED_BY from the queue row replaces the profile value whenever a row is found.
                ' A null field throws on conversion, and the Catch then ends the click.
                TypistID = drreader("TYPED_BY")
            End While
        Catch ex As Exception
            ResetForm()
            Exit Sub
        Finally
            cnt1.Close()
        End Try

        Dim StrFileList As String : StrFileList = Nothing
        Dim UNCPathPrefix As String

        ' workout UNC Path
        Dim oPC As String = Strings.Left(Environment.MachineName, 6)
        ' oPC holds the first six characters of the machine name, or the whole name if it is
        ' shorter. A name starting with DDSDRV is used in full. Otherwise the prefix is rebuilt:
        ' ABCDEF01XY gives \\ABCDEFdrv01, and PC1 gives \\PC1drv because Mid past the end returns
        ' an empty string.
        If oPC = "DDSDRV" Then
            UNCPathPrefix = "\\" + "" + Environment.MachineName + ""
        Else
            UNCPathPrefix = "\\" + oPC + "drv" + Mid(Environment.MachineName, 7, 2)
        End If

        ' An eight-digit year, month and day stamp; the time uses the current culture's short time
        ' format.
        Dim FinishDate As String : FinishDate = System.DateTime.Now.ToString("yyyyMMdd")
        Dim FinishTime As String : FinishTime = System.DateTime.Now.ToShortTimeString
        Dim strSQL2 As String = Nothing

        ' Get the old name of the document from the DDP template extracts transaction table
        Dim StrJob As String = Me.lblJobNumber.Text
        ' Reuses the first connection, which the earlier Finally closed, so it can be opened
        ' again.
        strsql = "SELECT * FROM ""PUBLIC"".""DDPTEMPLATEEXTRACTS"" WHERE ""JOBNUMBER""=?"
        sqcmd = New OdbcCommand(strsql, cnt)
        sqcmd.Parameters.AddWithValue("@JOBNUMBER", StrJob)

        Dim AuthorFilePath As String
        Dim TextBase As String
        Dim DestinationPath As String
        Dim DemoPath As String
        Dim DDPTitle As String
        Dim ChaSize As Integer
        Dim DDPTitle2 As String
        Try
            cnt.Open()
            drreader = sqcmd.ExecuteReader(CommandBehavior.CloseConnection)
            While drreader.Read()
                AuthorFilePath = drreader("AUTHORFILEPATH")
                TextBase = drreader("TEXTBASE")
                DestinationPath = drreader("DESTINATION")
                DemoPath = drreader("DEMO")
            End While

            ' With no matching extract row, TextBase is still Nothing, so ToString throws and the
            ' Catch resets the lists; the method then continues to the folder step.
            DDPTitle = TextBase.ToString
            ' TEXTBASE is treated as a file path. A 10-line file gives ChaSize 8, and the fifth
            ' line (index 4) becomes DDPTitle2; a file of under five lines throws into the same
            ' Catch.
            Dim Mycount As Integer = File.ReadAllLines(DDPTitle).Length
            ChaSize = Mycount - 2
            DDPTitle2 = File.ReadAllLines(DDPTitle)(4)

        Catch ex As Exception
            ResetForm()
        Finally
            cnt.Close()
        End Try

        ' Create the file in the right place

        Dim aDestination As String = "A:\" & DepartmentID & "\Outgoing"
        ' If no queue row set DepartmentID, Nothing concatenates as an empty string, giving
        ' A:\\Outgoing. CreateDirectory also makes any missing parent folders, and the attribute
        ' reset runs only for a newly created folder.
        If Not System.IO.Directory.Exists(aDestination) Then
            System.IO.Directory.CreateDirectory(aDestination)
            File.SetAttributes(aDestination, IO.FileAttributes.Normal)
        End If

Check2:
        Debug.WriteLine("Done Check 2")

    End Sub

    Public Sub LaunchTemplate()

    End Sub

    Public Sub LaunchDocument(DocPath As String)
        ' Get Update Information from SydaNo config file
        Debug.WriteLine($"This is the Document Path {DocPath}")
        ' The config file is read as fixed lines: index 1, 4, 5, 6 and 7 each hold key=value, and
        ' only the text between the first and second "=" is kept. A missing line or a line without
        ' "=" throws, and nothing here catches it.
        Dim FilePath As String : FilePath = AppDomain.CurrentDomain.BaseDirectory & "config.ddp"

        Dim HDIPath As String = "C:\Windows\WinSxS\amd64_microsoft-windows-notepad_31bf3856ad364e35_10.0.22621.521_none_9a310284f3db3eac\notepad.exe"
        Dim StrPath As String
        Dim PrePaths As String()
        Dim ContrastPath As String
        Dim VideoPath As String
        Dim EMAILHDPath As String

        Dim ConfigInfo As String()
        ConfigInfo = File.ReadAllLines(FilePath)
        Dim PrePath As String
        Dim PreArray As String()
        PrePaths = File.ReadAllLines(FilePath)
        PrePath = ConfigInfo(1)
        PreArray = PrePath.Split("=")
        StrPath = PreArray(1)

        ' The path set in the declaration is replaced here by the value from line index 4.
        HDIPath = ConfigInfo(4)
        PreArray = HDIPath.Split("=")
        HDIPath = PreArray(1)

        ContrastPath = ConfigInfo(5)
        PreArray = ContrastPath.Split("=")
        ContrastPath = PreArray(1)

        VideoPath = ConfigInfo(6)
        PreArray = VideoPath.Split("=")
        VideoPath = PreArray(1)

        EMAILHDPath = ConfigInfo(7)
        PreArray = EMAILHDPath.Split("=")
        EMAILHDPath = PreArray(1)
        Debug.WriteLine($"This is the Contrast Path {ContrastPath}")

        VideoPath = EMAILHDPath
    End Sub

    ''' <summary>
    ''' lineNumber is zero-based: for 2, the first two lines are read and dropped and the third is
    ''' returned. Zero or a negative number returns the first line.
    ''' </summary>
    Public Function ReadLineWithNumberFrom(filePath As String, lineNumber As Integer) As String

        Using sr = New StreamReader(filePath)
            For i = 0 To lineNumber - 1
                If Not sr.EndOfStream Then
                    sr.ReadLine()
                Else
                    ' The file ran out before the wanted line.
                    Return String.Empty
                End If
            Next

            Debug.WriteLine("here")
            ' ReadLine gives Nothing when the file has exactly lineNumber lines, so callers can
            ' get Nothing as well as an empty string.
            Return sr.ReadLine()
        End Using
    End Function

    Public Sub lblAuthorInstructions_Click(sender As Object, e As EventArgs) Handles lblAuthorInstructions.Click

    End Sub

    Public Sub lblDepartmentInstructions_Click(sender As Object, e As EventArgs) Handles lblDepartmentInstructions.Click

    End Sub

    ''' <summary>
    ''' Most database steps call this on failure and then carry on, so it only clears the grid and
    ''' the file list.
    ''' </summary>
    Public Sub ResetForm()
        ' Reset Files grid
        DataGridView2.Rows.Clear()
        lstFiles.Items.Clear()
    End Sub

    ''' <summary>
    ''' Nested in the form but shares none of its state; the helper is Shared and needs no instance.
    ''' </summary>
    Public Class MyUtilities

        ''' <summary>
        ''' Runs the command in the command shell, which stays open (/K) when permanent, else
        ''' closes when the command ends (/C), and hands back the shell's process.
        ''' </summary>
        Public Shared Function RunCommandCom(command As String, arguments As String, permanent As Boolean) As Process
            ' The command and arguments are joined with one space and no quoting, so cmd parses
            ' them as written; for example, command dir, arguments C:\ and permanent False start
            ' cmd.exe /C dir C:\.
            Dim p As New ProcessStartInfo("cmd.exe", If(permanent, "/K ", "/C ") & command & " " & arguments)
            ' With UseShellExecute off, cmd.exe is started directly as a process rather than
            ' through the shell.
            p.UseShellExecute = False
            Return Process.Start(p)
        End Function

    End Class

End Class
End Namespace
