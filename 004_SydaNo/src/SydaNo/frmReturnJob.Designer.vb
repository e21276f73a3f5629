Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmReturnJob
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

    Friend WithEvents lblCheck As Label
    Friend WithEvents btnClarify As Button
    Friend WithEvents lblAttachCount As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents chkSignNoReturn As CheckBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents chkChangeEmail As CheckBox
    Friend WithEvents lblReturnNotification As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents txtBody As TextBox
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents txtCC As TextBox
    Friend WithEvents txtTo As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkSpire As CheckBox
End Class
End Namespace
