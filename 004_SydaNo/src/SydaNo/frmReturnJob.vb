Imports System.Net.Mail

Namespace SydaNo
Public Class frmReturnJob

    'Sub for varifying correct job needs to go ahead
    Public Sub VarifyCorrectJob()
        'check if Doc, docx or winscribe
        'continue verifying client might just want to know its been adjusted 
        If SubjectLine Like "*Winscribe*" Then
            'nothing here
        Else
            'nothing here
        End If
    End Sub

    'Sub to close any open notes and remove temp files created.
    ''' <summary>
    ''' Closes any open notes and removes temp files created.
    ''' </summary>
    Public Sub CloseNotes()
    End Sub

    'Sub to save template with Sign Off and Client Requests to convert and return.  Is done with sfEmail.vb
    ''' <summary>
    ''' Saves TheDocument Template with Sign Off and Client Requests to convert and return. Is done with SfEmail.vb
    ''' </summary>
    Public Sub SaveSignOffFile()
        'Old Template save removed 9-3-2025

    End Sub
    ''' <summary>
    ''' Passing False replaces any existing file at path rather than appending. WriteLine adds a
    ''' line break after body.
    ''' </summary>
    Public Shared Sub SaveFile(ByVal path As String, ByVal body As String)
        Dim sw As IO.StreamWriter
        ' Creating a sw object 
        sw = New IO.StreamWriter(path, False)
        ' Write and close 
        sw.WriteLine(body)
        sw.Close()
    End Sub

    'Sub to Tell Jobtracker Job is completed by Original Typist.
    Public Sub SignOffJobAsOriginalTypist()
        'Not required now. 25-11-2024
    End Sub

    ''' <summary>
    ''' Fills the To, CC, subject and body boxes from the Module1 job values, then opens a new
    ''' Outlook message window without waiting for it to close. Any exception is swallowed, so the
    ''' boxes keep whatever had been filled before the failure.
    ''' </summary>
    Public Sub SetEmailBody()
        Dim objOutlook = CreateObject("Outlook.Application")
        Dim olitem As Outlook.MailItem
        olitem = objOutlook.CreateItem(Outlook.OlItemType.olMailItem)

        Dim oEmail As Outlook.Application = Nothing
        Dim oMail As Outlook._MailItem = Nothing

        Try
            'Start Outlook
            oEmail = New Outlook.Application()
            'Create new mail item
            oMail = oEmail.CreateItem(Outlook.OlItemType.olMailItem)


            If txtSubject.Text Is Nothing Then
                txtSubject.Text = ""
            Else
                txtSubject.Text = SubjectLine
            End If
            If txtTo.Text Is Nothing Then
                'nothing
            Else
                Dim addr As String = AuthorEmail
                ' The To box keeps its current text when AuthorEmail fails IsValidEmail.
                If Not IsValidEmail(addr) Then
                    'nothing
                Else
                    txtTo.Text = AuthorEmail
                End If
            End If
            If txtCC.Text Is Nothing Then
                'Nothing
            Else
                ' AuthorCC is copied as it stands, with no address check.
                txtCC.Text = AuthorCC
            End If

            If txtBody.Text Is Nothing Then
                txtBody.Text = ""
            Else
                txtBody.Text = txtBody.Text
            End If

            'Show new message window
            oMail.Display(False)
        Catch ex As System.Exception
            'Error
        End Try
    End Sub

    Public Function IsValidEmail(ByVal email As String) As Boolean
        If String.IsNullOrEmpty(email) OrElse email.Trim().EndsWith(".") Then
            Return False
        End If

        Try
            ' The constructor throws on input it cannot parse. The Catch turns any exception into
            ' False.
            Dim addr As New System.Net.Mail.MailAddress(email)

            Return True
        Catch
            Return False
        End Try

    End Function
End Class
End Namespace
