''' <summary>
''' Code half of the form; its number labels, button and picture are declared in the designer part.
''' </summary>
Public Class frmWrongDoc

End Class
