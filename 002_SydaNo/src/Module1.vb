Imports System.Security.Cryptography
Imports System.Net.Mail
''' <summary>
''' Module members are shared across the whole process. Every form reads and writes the same job,
''' author and typist values, so one job's values remain until they are overwritten.
''' </summary>
Module Module1
    Public appPath As String
    Public LastPosOfSlash As Integer
    Public AttachFileName, DueByTime, ReturnString As String
    Public FTPReturnFile As String
    Public ReturnInteger As Integer
    ''' <summary>
    ''' Integer fields start at 0, Booleans at False and Strings at Nothing until assigned.
    ''' </summary>
    Public CurrentAuthor, CurrentJob As Integer
    Public AuthorId, TypistId As Integer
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
    ''' <summary>
    ''' AuthorEmail reaches the To box only when IsValidEmail accepts it.
    ''' </summary>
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
    ''' <summary>
    ''' SetEmailBody copies this into the subject box, and VarifyCorrectJob matches it against
    ''' "*Winscribe*".
    ''' </summary>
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
    Public SendingEmail As Boolean
    Public EmailOk As Boolean
    Public EmailBodyStr As String
    Public ReturnDoc As Boolean
    Public EncryptEmail As Integer
    Public DictationSystem As String
    Public mailSent As Boolean
    Public BHInteropPath As String
    Public CrescendoPath As String
    Public DPSPath As String
    Public ADDPath As String
    Public WinscribePath As String
    Public SignOffFileContents As String
    Public SignOffFilePath As String
    Public StartJobTime As String
    Public SendTime As String
    Public DefaultsChanged As Boolean
    Public DefaultsChangedBodyText As String
    Public BPMFolder As String
    Public LocalTempFolder, LocalTempFile As String
    Public LocalUser As String
    ''' <summary>
    ''' These hold Date.MinValue until assigned.
    ''' </summary>
    Public FileCreatedDate, FileAccessedDate, FileModifiedDate As Date
    Public DictationJobRunning As Boolean
    Public NumOfAttachDocs As Integer
    Public WinscribeConnection, DPInstructionsConnection As String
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
    'Crescendo parameters
    Public SRDocFolder As String
    Public SRStatus As Integer
    Public IsSrJob As Boolean

    'BH Parameters
    Public BHWorkFLowID As String
    Public BHEtag As String
    Public NotifyDeptUpdate As Boolean

    'Email Parameters
    Public EmailPath As String
    Public EmailFormat As String
    Public EmailSubject As String
    Public EmailBody As String
    Public AttachmentListString As String
    ''' <summary>
    ''' Neither property has an initializer here, so GradientActiveCaption reads as Color.Empty and
    ''' Attachments as Nothing.
    ''' </summary>
    Public ReadOnly Property GradientActiveCaption As Color

    Public ReadOnly Property Attachments As System.Net.Mail.AttachmentCollection
End Module
