Module Module1

    ' Working directory used as a File Date/Time stamp - When all files are copied to this folder
    ' and checked out as being correct, the files will be zipped into a zip file with the date/time
    Public startupPath As String
    Public SQLServer As String   ' config name - SQLServer
    Public SQLUser As String ' config name - SQLUser
    Public SQLPassword As String ' config name - SQLPassword
    Public WinscribeConnection As String   ' config name - WinscribeConnection# The email folders with mp3 files from Winscribe
    Public DPInstructionsConnection As String   ' config name - DPInstructionsConnection

    ''' <summary>
    ''' Holds both the saved text files and the job-number MP3s.
    ''' </summary>
    Public EmailSourceFolder As String   ' config name - EmailSourceFolder
    Public TextFileName As String
    Public TextFileOriginal As String
    Public ToAddress As String   ' config name : ToAddress
    Public CCAddress As String  ' config name : CCAddress
    Public SubjectText As String
    Public BodyText As String
    Public AttachmentText As String
    ''' <summary>
    ''' Used by CheckForNewEmail as the MP3 base name after each message is parsed.
    ''' </summary>
    Public JobNumber As String
    Public ToRecipientList As List(Of String)
    Public CCRecipientList As List(Of String)
    Public Attachmentlist As List(Of String)
    Public EmailFailed As Boolean
    ''' <summary>
    ''' The shown code only appends to this, with " - " between entries from every message.
    ''' </summary>
    Public ErrorText As String

    Public Sub Main()
        LoadSettings()
        Application.Run(New frmPollForEMail)
    End Sub

    ''' <summary>
    ''' Fills the module values from the exe's appSettings, each key naming its variable.
    ''' </summary>
    Public Sub LoadSettings()
        For Each key In ConfigurationManager.AppSettings.AllKeys
            Dim field = GetType(Module1).GetField(key)
            If field IsNot Nothing Then field.SetValue(Nothing, ConfigurationManager.AppSettings(key))
        Next
    End Sub
End Module
