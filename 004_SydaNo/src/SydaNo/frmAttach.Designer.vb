Namespace SydaNo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAttach
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As Label
    Friend WithEvents btnGoBack As Button
    Friend WithEvents btmProceed As Button
End Class
End Namespace
