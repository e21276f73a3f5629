Public Class frmInstructionPopup
    Public Sub LaunchDocument(ByVal DocPath As String)
        ' UseShellExecute lets documents open in their associated application.
        Process.Start(New ProcessStartInfo(DocPath) With {.UseShellExecute = True})
    End Sub

End Class
