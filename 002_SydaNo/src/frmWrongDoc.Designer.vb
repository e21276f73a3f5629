Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmWrongDoc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblRightNumber As Label
    Friend WithEvents lblWrongNumber As Label
    Friend WithEvents lblError2 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents lblErrorMessage As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
End Namespace
