Namespace SydaNo
Partial Public Class frmAttach

End Class
End Namespace
