<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmailHelpdesk
    Inherits System.Windows.Forms.Form

    Friend WithEvents rdQuery As RadioButton
    Friend WithEvents rdCheck As RadioButton
    Friend WithEvents lnkPoorAudio As LinkLabel
    Friend WithEvents lnkOther As LinkLabel
    Friend WithEvents lnkUnclears As LinkLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents lnkDDInstruction As LinkLabel
    Friend WithEvents lblAuthor As Label
    Friend WithEvents lblJobNumber As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtQuery As TextBox
    Friend WithEvents btnClose As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents FileSystemWatcher1 As IO.FileSystemWatcher
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents lstFiles As ListBox
    Friend WithEvents btnClear As Button
    Friend WithEvents btnRemoveFiles As Button
    Friend WithEvents btnAddFiles As Button
End Class
