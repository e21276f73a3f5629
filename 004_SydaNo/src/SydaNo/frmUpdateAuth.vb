Namespace SydaNo
''' <summary>
''' Dialog for author details. Its text box and Cancel button are declared in the designer file.
''' </summary>
Public Class frmUpdateAuth

    ''' <summary>
    ''' Shows the update text that the instruction pop-up has just read into ReturnString.
    ''' </summary>
    Private Sub frmUpdateAuth_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtUpdateAuth.Text = ReturnString
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace
