''' <summary>
''' Code half of the form; its text box, label and cancel button are declared in the designer part.
''' </summary>
Public Class frmUpdateAuth

End Class
