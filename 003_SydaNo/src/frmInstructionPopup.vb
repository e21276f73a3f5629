''' <summary>
''' Empty code half; its controls are declared in the designer partial.
''' </summary>
Public Class frmInstructionPopup

End Class
