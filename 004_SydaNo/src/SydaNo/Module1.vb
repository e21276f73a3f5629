Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Printing

Namespace SydaNo
''' <summary>
''' Holds process-wide state that the forms share: the current job, its author and typist,
''' connection strings and folder paths. The query helpers do not return values; they write into
''' ReturnString or ReturnInteger. A caller resets the field, makes the call, then reads the field,
''' as LoadJobValues does.
''' </summary>
Module Module1

    ''' <summary>
    ''' ReturnSFTP takes a parameter with this same name, so inside that sub the parameter is used
    ''' and this field is left untouched.
    ''' </summary>
    Public FTPReturnFile As String
    Public FreeTextReturn As String

    ''' <summary>
    ''' ReturnSFTP joins this directly onto the key file name, so the path depends on BaseDirectory
    ''' ending in a directory separator.
    ''' </summary>
    Public appPath As String = System.AppContext.BaseDirectory

    Public LastPosOfSlash As Integer

    Public AttachFileName As String

    Public ReadOnly Property GradientActiveCaption As Color

    Public SendingEmail As Boolean = False

    Public DeptSwitch As Integer = 0
    Public AuthorSwitch As Integer = 0
    Public ReadOnly Property Attachments As Net.Mail.AttachmentCollection

    Public CheckJobs As String
    Public JobForChecking As Integer
    Public OriginalTypist As Integer
    Public OriginalTypistName As String
    Public OriginalTypistFName As String
    Public OriginalTypistSName As String
    Public JobDateJoblog As String
    Public JobTimeJobLog As String
    Public UpdateJLQuery As String
    Public JobLength As Integer
    Public URGENTFLAG As Integer

    Public SRDocFolder As String
    Public SRStatus As Integer
    Public IsSrJob As Boolean

    Public DueByTime As String
    Public ReturnString As String
    Public ReturnInteger As Integer
    Public CurrentAuthor As Integer
    Public CurrentJob As Integer
    Public AuthorId As Integer
    Public TypistId As Integer
    Public JobNumber As Integer
    Public JobNumberComplete As Integer
    Public JobNumberCheck As Integer
    Public DepartmentID As Integer
    Public TemplateName As String
    Public TemplateID As Integer
    Public TemplatePath As String
    Public AuthorFname As String
    Public AuthorSurname As String
    Public AuthorFullName As String
    Public AuthorWphone As String
    Public AuthorMobile As String
    Public AuthorInternalDept As String
    Public AuthorEmail As String
    Public AuthorCC As String
    Public DepartmentName As String
    Public DepartInstructions As String
    Public JobTypeID As Integer
    Public JobPriority As Integer
    Public UserField1 As String
    Public UserField2 As String
    Public UserField3 As String
    Public UserField4 As String
    Public UserField5 As String
    Public JobNotes As String
    Public DocumentNumber As String
    Public DepartmentGroup As String
    Public SubjectLine As String
    Public TypistFName As String
    Public typistSurname As String
    Public TypistFullName As String
    Public LoggedOnUser As String
    Public TypistEmail As String
    Public SQLServer As String
    Public SQLUser As String
    Public SQLPassword As String
    Public TemplateDir As String
    Public EmailOk As Boolean
    Public SignOffFileContents As String
    Public SignOffFilePath As String
    Public StartJobTime As String
    Public SendTime As String
    Public EmailBodyStr As String
    Public ReturnDoc As Boolean
    Public DefaultsChanged As Boolean
    Public DefaultsChangedBodyText As String
    Public mailSent As Boolean
    Public EncryptEmail As Integer
    Public BHInteropPath As String
    Public CrescendoPath As String
    Public DictationSystem As String
    Public DPSPath As String
    Public ADDPath As String
    Public WinscribePath As String
    Public BPMFolder As String
    Public LocalTempFolder As String
    Public LocalTempFile As String
    Public LocalUser As String
    Public FileCreatedDate As DateTime
    Public FileAccessedDate As DateTime
    Public FileModifiedDate As DateTime
    Public DictationJobRunning As Boolean
    Public NumOfAttachDocs As Integer
    ''' <summary>
    ''' These two connection strings feed every SQL helper below. LoadSettings fills them, and any
    ''' other public field, when appSettings has a key spelled exactly like the field.
    ''' </summary>
    Public WinscribeConnection As String
    Public DPInstructionsConnection As String
    Public Contrast As Boolean

    Public BHWorkFLowID As String
    Public BHEtag As String
    Public NotifyDeptUpdate As Boolean

    Public EmailPath As String
    Public EmailFormat As String
    Public EmailSubject As String
    Public EmailBody As String
    Public AttachmentListString As String

    'DDP database (ODBC)
    Public dsn As String
    Public UserID As String
    Public connectionString As String

    ''' <summary>
    ''' Reads the current job's values once, from its row in the Winscribe job table, and whether
    ''' it came back from checking (and from which typist) from CheckedJobs.
    ''' </summary>
    Public Sub LoadJobValues()
        ' The lambda clears ReturnString before each query, so a job with no matching row reads as
        ' "" instead of the previous column's value. JobNumber is converted to text and joined
        ' unquoted, so job 1234 runs "SELECT J_SUBJECT FROM job WHERE J_JNUMBER =1234".
        Dim JobText = Function(Column As String) As String
                          ReturnString = ""
                          SelectStrQuery(WinscribeConnection, "job", Column, "J_JNUMBER", JobNumber)
                          Return ReturnString
                      End Function
        ' The connection and table are arguments because the last two reads come from CheckedJobs
        ' on the DPInstructions database. ReturnInteger is reset to 0, so a missing row yields 0.
        Dim JobInteger = Function(Connection As String, Table As String, Column As String, SearchColumn As String) As Integer
                             ReturnInteger = 0
                             SelectIntQuery(Connection, Table, Column, SearchColumn, JobNumber)
                             Return ReturnInteger
                         End Function
        ' Each column is a separate query on its own connection: 15 text reads plus 8 integer
        ' reads make 23 round trips per load.
        AuthorEmail = JobText("J_AUTHOREMAIL")
        AuthorCC = JobText("J_AUTHORCC")
        SubjectLine = JobText("J_SUBJECT")
        AuthorFullName = JobText("J_AUTHORNAME")
        DepartmentName = JobText("J_DEPTNAME")
        DepartmentGroup = JobText("J_DEPTGROUP")
        DueByTime = JobText("J_DUEBY")
        StartJobTime = JobText("J_STARTTIME")
        UserField1 = JobText("J_USERFIELD1")
        UserField2 = JobText("J_USERFIELD2")
        UserField3 = JobText("J_USERFIELD3")
        UserField4 = JobText("J_USERFIELD4")
        UserField5 = JobText("J_USERFIELD5")
        BHWorkFLowID = JobText("J_BHWORKFLOWID")
        BHEtag = JobText("J_BHETAG")
        ' Clears the shared field so the last text value read does not linger for the next caller.
        ReturnString = ""
        JobTypeID = JobInteger(WinscribeConnection, "job", "J_JOBTYPE", "J_JNUMBER")
        JobPriority = JobInteger(WinscribeConnection, "job", "J_PRIORITY", "J_JNUMBER")
        URGENTFLAG = JobInteger(WinscribeConnection, "job", "J_URGENT", "J_JNUMBER")
        JobLength = JobInteger(WinscribeConnection, "job", "J_LENGTH", "J_JNUMBER")
        SRStatus = JobInteger(WinscribeConnection, "job", "J_SRSTATUS", "J_JNUMBER")
        EncryptEmail = JobInteger(WinscribeConnection, "job", "J_ENCRYPT", "J_JNUMBER")
        ' Selecting JobNumber from CheckedJobs yields the job's own number when a row exists and 0
        ' otherwise. A nonzero JobForChecking therefore means the job is listed there, and
        ' OriginalTypist is that row's TypistID.
        JobForChecking = JobInteger(DPInstructionsConnection, "CheckedJobs", "JobNumber", "JobNumber")
        OriginalTypist = JobInteger(DPInstructionsConnection, "CheckedJobs", "TypistID", "JobNumber")
        ReturnInteger = 0
    End Sub

    ''' <summary>
    ''' Settings load before the message loop starts, so the connection strings and paths are
    ''' already set when frmDictationJob's code runs. Application.Run blocks until that form closes.
    ''' </summary>
    Public Sub Main()
        LoadSettings()
        Application.Run(frmDictationJob)
    End Sub

    ''' <summary>
    ''' Fills the module values from the exe's appSettings, each key naming its variable.
    ''' </summary>
    Public Sub LoadSettings()
        ' GetField finds a public field whose name matches the key exactly; keys with no match are
        ' skipped. The two read-only properties are not fields, so no key can set them.
        ' Convert.ChangeType turns the text into the field's type: DeptSwitch = "1" gives Integer
        ' 1. A value such as "yes" for an Integer throws, which ends the loop and leaves the later
        ' keys unread.
        For Each key In ConfigurationManager.AppSettings.AllKeys
            Dim field = GetType(Module1).GetField(key)
            If field IsNot Nothing Then field.SetValue(Nothing, Convert.ChangeType(ConfigurationManager.AppSettings(key), field.FieldType))
        Next
    End Sub

    '*****************************************SQL Server Functions*****************************************

    Public Sub DeleteFromDPInstructions(Table As String, SearchIDColumn As String, QueryID As Integer)
        ' Always targets DPInstructionsConnection. ("CheckedJobs", "JobNumber", 1234) runs "DELETE
        ' FROM CheckedJobs  WHERE JobNumber = 1234". The reader returns no rows and is closed
        ' before the connection.
        Dim sqlConnect As New SqlConnection(DPInstructionsConnection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        cmd.CommandText = "DELETE FROM " & Table & "  WHERE " & SearchIDColumn & " = " & QueryID
        sqlConnect.Open()
        Dim sqlReader As SqlDataReader
        sqlReader = cmd.ExecuteReader()
        sqlReader.Close()
        sqlConnect.Close()
    End Sub
    ''' <summary>
    ''' The result goes into ReturnString. Every row is read, so the last row wins. A value that
    ''' fails conversion to String is swallowed by the empty Catch, which leaves the earlier value
    ''' in place, "" if it was the first row. QueryField is joined without quotes, so a text key
    ''' must arrive already quoted.
    ''' </summary>
    Public Sub SelectStrQuery(Conection As String, Table As String, ReturnColumnString As String, SelectColumnString As String, QueryField As String)
        Dim sqlConnect As New SqlConnection(Conection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        cmd.CommandText = "SELECT " & ReturnColumnString & " FROM " & Table & " WHERE " & SelectColumnString & " =" & QueryField
        sqlConnect.Open()
        Dim sqlReader As SqlDataReader
        sqlReader = cmd.ExecuteReader()
        ReturnString = ""
        While sqlReader.Read()
            Try
                ReturnString = sqlReader.GetValue(0)
            Catch ex As Exception
            End Try
        End While
        sqlReader.Close()
        sqlConnect.Close()
    End Sub
    ''' <summary>
    ''' Unlike the other helpers, the connection is the last argument. Only the two values are sent
    ''' as parameters, with Nothing turned into "". The table and column names go into the text as
    ''' given, and every row matching the search value is updated.
    ''' </summary>
    Public Sub UpdateDatabase(Table As String, ColumnToUpdate As String, TextToUpdate As String, ColumnToSearch As String, SearchString As String, Connection As String)
        Dim sqlConnect As New SqlConnection(Connection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        cmd.CommandText = "UPDATE " & Table & " SET " & ColumnToUpdate & "= @TextToUpdate" &
            " WHERE " & ColumnToSearch & "= @SearchString"
        cmd.Parameters.AddWithValue("@TextToUpdate", If(TextToUpdate, ""))
        cmd.Parameters.AddWithValue("@SearchString", If(SearchString, ""))
        sqlConnect.Open()
        Dim sqlReader As SqlDataReader
        sqlReader = cmd.ExecuteReader()
        sqlReader.Close()
        sqlConnect.Close()
    End Sub
    ''' <summary>
    ''' Sets J_CODATE in the job table over WinscribeConnection. The date travels as a typed
    ''' DateTime parameter, so it is not reformatted as text. The Using block closes the connection
    ''' even if the update throws.
    ''' </summary>
    Public Sub UpdateJobReturnDate(JobNumber As Integer, JobReturnDate As DateTime)
        Dim sqlStr As String = "UPDATE job SET J_CODATE = @JobReturnDate  WHERE J_JNUMBER = " & JobNumber
        Dim cmd As New SqlCommand(sqlStr)
        cmd.CommandType = CommandType.Text
        cmd.Parameters.Add("@JobReturnDate ", SqlDbType.DateTime).Value = JobReturnDate
        Using Con As New SqlConnection(WinscribeConnection)
            Con.Open()
            cmd.Connection = Con
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Integer counterpart of SelectStrQuery. ReturnInteger is reset to 0, the last row wins, and a
    ''' conversion failure keeps the previous value.
    ''' </summary>
    Public Sub SelectIntQuery(Conection As String, Table As String, ReturnColumnInteger As String, SelectColumnInteger As String, QueryField As String)
        Dim sqlConnect As New SqlConnection(Conection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        cmd.CommandText = "SELECT " & ReturnColumnInteger & " FROM " & Table & " WHERE " & SelectColumnInteger & "=" & QueryField
        sqlConnect.Open()
        Dim sqlReader As SqlDataReader
        sqlReader = cmd.ExecuteReader()
        ReturnInteger = 0
        While sqlReader.Read()
            Try
                ReturnInteger = sqlReader.GetValue(0)
            Catch ex As Exception
            End Try
        End While
        sqlReader.Close()
        sqlConnect.Close()
    End Sub

    ''' <summary>
    ''' Despite its name, this writes to ReturnInteger. It neither resets the field nor catches
    ''' errors, so with no rows ReturnInteger keeps whatever it held before, and a value that cannot
    ''' convert throws to the caller.
    ''' </summary>
    Public Sub SelectBoolQuery(Conection As String, Table As String, ReturnColumnInteger As String, SelectColumnInteger As String, QueryField As Integer)
        Dim sqlConnect As New SqlConnection(Conection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        cmd.CommandText = "SELECT " & ReturnColumnInteger & " FROM " & Table & " WHERE " & SelectColumnInteger & "=" & QueryField
        sqlConnect.Open()
        Dim sqlReader As SqlDataReader
        sqlReader = cmd.ExecuteReader()
        While sqlReader.Read()
            ReturnInteger = sqlReader.GetValue(0)
        End While
        sqlReader.Close()
        sqlConnect.Close()
    End Sub
    ''' <summary>
    ''' Inserts by position with no column list, so the table must have exactly two columns: the job
    ''' number, then a timestamp. Job 1234 gives VALUES (1234,'&lt;local time as yyyy-MM-dd
    ''' HH:mm:ss&gt;').
    ''' </summary>
    Public Sub InsertIntoOrphanQuery(Conection As String, Table As String, JobNumberColumn As Integer)
        Dim sqlConnect As New SqlConnection(Conection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        Dim sqlReader As SqlDataReader
        Dim strDatenow As String
        strDatenow = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        cmd.CommandText = "INSERT INTO " & Table & " VALUES (" & JobNumberColumn & ",'" & strDatenow & "')"
        sqlConnect.Open()
        sqlReader = cmd.ExecuteReader()
        sqlReader.Close()
        sqlConnect.Close()
    End Sub
    ''' <summary>
    ''' Values is placed verbatim inside the parentheses, so the caller supplies the commas, the
    ''' quotes around text and the table's column order.
    ''' </summary>
    Public Sub InsertIntoDB(Conection As String, Table As String, Values As String)
        Dim sqlConnect As New SqlConnection(Conection)
        Dim cmd As SqlCommand = sqlConnect.CreateCommand
        Dim sqlReader As SqlDataReader
        cmd.CommandText = "INSERT INTO " & Table & " VALUES (" & Values & ")"
        sqlConnect.Open()
        sqlReader = cmd.ExecuteReader()
        sqlReader.Close()
        sqlConnect.Close()
    End Sub

    ''' <summary>
    ''' Deletes the file once its last access is more than Duration days old: with Duration 30, 31.5
    ''' days deletes it and exactly 30 does not. The access time is also kept in the module field
    ''' FileAccessedDate. Any error appears in a message box and is not rethrown.
    ''' </summary>
    Public Sub PurgeOldFiles(Filename As String, Duration As Integer)
        Try
            ' Get the attributes of the file.
            FileAccessedDate = System.IO.File.GetLastAccessTime(Filename)
            If (DateTime.Now - FileAccessedDate).TotalDays > Duration Then
                Dim FInfo As New FileInfo(Filename)
                ' File.Delete refuses read-only files. Xor toggles the flag, and because it runs
                ' only when the flag is set, it clears it.
                If (FInfo.Attributes And FileAttributes.ReadOnly) > 0 Then FInfo.Attributes = FInfo.Attributes Xor FileAttributes.ReadOnly
                System.IO.File.Delete(Filename)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads a local file under a remote name built from UserField4, so LoadJobValues must have
    ''' run first. The steps run in a fixed order: unlock, load key, connect, authenticate,
    ''' initialize, open, upload, close. Any failure shows LastErrorText and stops the upload.
    ''' </summary>
    Public Sub ReturnSFTP(FTPReturnFile As String)

        ' A failed unlock is only written to Debug, so the upload still goes on to try the
        ' connection.
        LoadLicense()
        ' Connect to the SFTP server
        Dim sftp As New Chilkat.SFtp
        Dim key1 As New Chilkat.SshKey()
        Dim keyContent As String = key1.LoadText(appPath & "Private.ppk")
        Dim success As Boolean = key1.FromPuttyPrivateKey(keyContent)
        If (success = False) Then
            MessageBox.Show(key1.LastErrorText)
            Exit Sub
        End If
        Dim hostname As String = "sftp.transfer.example"
        Dim port As Integer = 22
        success = sftp.Connect(hostname, port)
        If (success = False) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If
        ' Authenticate using public key mode.
        success = sftp.AuthenticatePk("sftp_user", key1)
        If (success = False) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If

        ' After authenticating, the SFTP subsystem must be initialized:
        sftp.ConnectTimeoutMs = 5000
        sftp.IdleTimeoutMs = 10000
        ' The SFTP subsystem has to be initialized after authentication and before any file handle
        ' can be opened.
        success = sftp.InitializeSftp()
        If (success = False) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If
        Dim handle As String
        ' Left keeps at most 36 characters; a 40-character UserField4 becomes its first 36 plus
        ' ".docx". "createTruncate" overwrites any remote file of that name.
        handle = sftp.OpenFile(Left(UserField4, 36) & ".docx", "writeOnly", "createTruncate")
        ' OpenFile returns a handle string, not a Boolean, so success is read from
        ' LastMethodSuccess.
        If (sftp.LastMethodSuccess <> True) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If
        success = sftp.UploadFile(handle, FTPReturnFile)
        If (success = False) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If
        ' The upload counts as complete only once the handle is closed; a failed close is reported
        ' like every other step.
        success = sftp.CloseHandle(handle)
        If (success = False) Then
            MessageBox.Show(sftp.LastErrorText)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the Chilkat bundle for the whole process before any SFTP or SSH key object is used.
    ''' </summary>
    Private Sub LoadLicense()
        Dim glob As New Chilkat.Global
        Dim success As Boolean = glob.UnlockBundle("YOUR_CHILKAT_UNLOCK_CODE")
        If (success <> True) Then
            Debug.WriteLine(glob.LastErrorText)
            Exit Sub
        End If
    End Sub

End Module
End Namespace
