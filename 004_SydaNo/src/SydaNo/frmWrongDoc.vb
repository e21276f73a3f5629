' Form whose Button1 click handler closes it, with no other handled events.
Namespace SydaNo
Public Class frmWrongDoc

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
End Namespace
