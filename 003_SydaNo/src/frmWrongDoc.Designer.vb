<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWrongDoc
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblRightNumber As Label
    Friend WithEvents lblWrongNumber As Label
    Friend WithEvents lblError2 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents lblErrorMessage As Label
    Friend WithEvents PictureBox1 As PictureBox
End Class
