' Test helper: a display that fails to open once fails WinForms for the whole test host, so the
' tests wait until it opens before their first form.
Public Module Display
    <Runtime.InteropServices.DllImport("libX11")>
    Private Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("libX11")>
    Private Function XCloseDisplay(handle As IntPtr) As Integer
    End Function

    Public Sub WaitForDisplay()
        For i = 1 To 50
            Dim handle = XOpenDisplay(IntPtr.Zero)
            If handle <> IntPtr.Zero Then
                XCloseDisplay(handle)
                Exit Sub
            End If
            Threading.Thread.Sleep(200)
        Next
    End Sub
End Module
