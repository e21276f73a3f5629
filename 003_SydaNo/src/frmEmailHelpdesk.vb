Imports System.Net.Mail

Public Class frmEmailHelpdesk

    ''' <summary>
    ''' Public field with no initializer, so it stays Nothing until set.
    ''' </summary>
    Public Choice As String

End Class
