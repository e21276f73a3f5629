Namespace SydaNo
''' <summary>
''' Wrong-document warning. Its labels, picture and button come from the designer file.
''' </summary>
Public Class frmWrongDoc

End Class
End Namespace
