Partial Public Class frmAttach

End Class
