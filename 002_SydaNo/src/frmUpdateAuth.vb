Namespace SydaNo
''' <summary>
''' Dialog for author details. Its text box and Cancel button are declared in the designer file.
''' </summary>
Public Class frmUpdateAuth

End Class
End Namespace
