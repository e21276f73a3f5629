<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstructionPopup
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDepartmentInstructions As TextBox
    Friend WithEvents lblAuthorInstructions As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnNext As Button
End Class
