''' <summary>
''' Module members are shared for the whole process and reachable unqualified from every form, so
''' any form can overwrite a value another relies on. Until assigned, strings hold Nothing, numbers
''' 0 and flags False.
''' </summary>
Module Module1

    'Every variable declared inside here will be available to all forms
    Public appPath As String 'Path of the application.
    Public LastPosOfSlash As Integer 'Last "\" in the path.
    Public AttachFileName As String 'The name of the latest attached file.
    Public DueByTime As String
    Public ReturnString As String
    Public FTPReturnFile As String ' Path of file to be sent.
    Public ReturnInteger As Integer
    ''' <summary>
    ''' Separate from AuthorId; assigning one leaves the other unchanged.
    ''' </summary>
    Public CurrentAuthor As Integer 'ID of currently selected author in frmReturnJob.
    Public CurrentJob As Integer 'ID of currently selected job.
    Public AuthorId As Integer 'ID of currently selected author.
    Public TypistId As Integer
    ''' <summary>
    ''' JobNumber, JobNumberComplete and JobNumberCheck are independent fields; nothing here keeps
    ''' them in step.
    ''' </summary>
    Public JobNumber As Integer 'ID number of the job in Bighand.
    Public JobNumberComplete As Integer
    Public JobNumberCheck As Integer
    Public DepartmentID As Integer 'Used for extracting Department Name and Instructions from DB.
    Public TemplateName As String
    Public TemplateID As Integer 'ID of template associated with Job
    Public TemplatePath As String 'The path of Template that user opens when executing a job.

    Public AuthorFname As String
    Public AuthorSurname As String

    ''' <summary>
    ''' Not built from AuthorFname and AuthorSurname; each must be assigned on its own.
    ''' </summary>
    Public AuthorFullName As String 'Full Name of Author, used to find the ID number from DB.
    Public AuthorWphone As String 'Work phone number.
    Public AuthorMobile As String 'Author mobile number.
    Public AuthorInternalDept As String 'Author Department, e.g. Neurology
    Public AuthorEmail As String 'Email address of author.
    Public AuthorCC As String 'Optional CC email address.

    Public DepartmentName As String 'Name of the Department, used in conjunction with AuthorFullName to extract ID number from DB.
    Public DepartInstructions As String 'Department-specific instructions.


    Public JobTypeID As Integer 'Letter, non-urgent letter, urgent letter, minutes lett.. etc.
    Public JobPriority As Integer
    ''' <summary>
    ''' The five fields are fixed members rather than an array, so a sixth needs a new member.
    ''' </summary>
    Public UserField1 As String 'Used to save user notes relevant to job. Have 5 available per job.
    Public UserField2 As String
    Public UserField3 As String
    Public UserField4 As String
    Public UserField5 As String

    Public JobNotes As String 'These are the notes that the users writes
    Public DocumentNumber As String ' Our ID number for Job - e.g. 213-23
    Public DepartmentGroup As String 'The department group

    Public SubjectLine As String
    Public TypistFName As String
    Public typistSurname As String
    Public TypistFullName As String
    Public LoggedOnUser As String 'This is the Full Name of Typist as stored in the Bighand Database.
    Public TypistEmail As String 'Typist email address used when SendingEmail is true.
    Public SQLServer As String 'Server name where the db resides
    Public SQLUser As String 'The user name to the server
    Public SQLPassword As String 'Server password
    Public TemplateDir As String 'Path of Template directory.
    Public SendingEmail As Boolean 'Whether an email should be sent, 'True' is 'yes'.
    Public EmailOk As Boolean
    Public EmailBodyStr As String 'The email body.
    Public ReturnDoc As Boolean
    ''' <summary>
    ''' Held as an Integer, unlike the Boolean flags, so values other than 0 and 1 can be stored.
    ''' </summary>
    Public EncryptEmail As Integer 'Whether or not the email should be encrypted. 1 = yes, 0 = no
    Public DictationSystem As String 'BH, Win Scribe, Crescendo.. etc.
    Public mailSent As Boolean
    Public BHInteropPath As String
    Public CrescendoPath As String
    Public DPSPath As String
    Public ADDPath As String
    Public WinscribePath As String
    Public SignOffFileContents As String 'Stores the HTML part of the Sign-Off text file.
    Public SignOffFilePath As String 'Path of the Sign Off File used.

    ''' <summary>
    ''' Times are kept as text, so their format depends entirely on whoever assigns them.
    ''' </summary>
    Public StartJobTime As String
    Public SendTime As String 'The time at which the email is sent.
    Public DefaultsChanged As Boolean
    Public DefaultsChangedBodyText As String

    Public BPMFolder As String
    Public LocalTempFolder As String 'Temp folder created when needed
    Public LocalTempFile As String 'Temp file copy of the BPM file
    Public LocalUser As String
    ''' <summary>
    ''' These default to Date.MinValue until a file's dates are read.
    ''' </summary>
    Public FileCreatedDate As Date
    Public FileAccessedDate As Date
    Public FileModifiedDate As Date
    Public DictationJobRunning As Boolean
    ''' <summary>
    ''' Not derived from AttachmentListString; the count and the list are set separately.
    ''' </summary>
    Public NumOfAttachDocs As Integer
    Public WinscribeConnection As String
    Public DPInstructionsConnection As String
    Public FreeTextReturn As String
    Public Contrast As Boolean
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
    Public DeptSwitch As Integer
    Public AuthorSwitch As Integer

    Public URGENTFLAG As Integer
    Public SRDocFolder As String
    Public SRStatus As Integer
    Public IsSrJob As Boolean
    Public BHWorkFLowID As String
    Public BHEtag As String
    Public NotifyDeptUpdate As Boolean

    ''' <summary>
    ''' Separate from EmailBodyStr and SubjectLine; assigning these does not change those.
    ''' </summary>
    Public EmailPath As String
    Public EmailFormat As String
    Public EmailSubject As String
    Public EmailBody As String

    Public AttachmentListString As String

End Module
