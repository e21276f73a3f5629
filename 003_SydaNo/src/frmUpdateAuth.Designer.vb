<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateAuth
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtUpdateAuth As TextBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label1 As Label
End Class
