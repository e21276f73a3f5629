Namespace SydaNo
''' <summary>
''' Dialog for department details. Its text box and Cancel button are declared in the designer file.
''' </summary>
Public Class frmUpdateDept

End Class
End Namespace
