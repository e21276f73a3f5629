''' <summary>
''' Code half of the form; its label, cancel button and text box are declared in the designer part.
''' </summary>
Public Class frmUpdateDept

End Class
