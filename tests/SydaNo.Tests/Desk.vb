' Test helper: resets the stand-in databases to the sample data, points SydaNo's folders at a
' temporary folder, and answers the program's message boxes so that no test hangs.
Public Module Desk
    Public Root As String
    Public Messages As New List(Of String)
    Private Settings As Specialized.NameValueCollection

    Public Sub Reset()
        If Settings Is Nothing Then
            WaitForDisplay()
            ' Mono's first HttpClient in the test host reloads the configuration without the
            ' test's appSettings, so they are kept from the first start and given again.
            Settings = New Specialized.NameValueCollection(Configuration.ConfigurationManager.AppSettings)
            Module1.LoadSettings()
            Dim signIn = GraphAPIEmailer.GraphAPIEmailer.LogMessages
        End If
        For Each key In Settings.AllKeys
            Dim field = GetType(Module1).GetField(key)
            If field IsNot Nothing Then field.SetValue(Nothing, Convert.ChangeType(Settings(key), field.FieldType))
        Next
        ' The test host's application base has no trailing separator, so the program's
        ' BaseDirectory & "config.ddp" names a file beside the test folder.
        Dim appBase = AppDomain.CurrentDomain.BaseDirectory
        If Not appBase.EndsWith("/") Then
            File.Copy(Path.Combine(appBase, "config.ddp"), appBase & "config.ddp", True)
            File.Copy(Path.Combine(appBase, "Private.ppk"), appBase & "Private.ppk", True)
        End If
        For Each catalog In {"Winscribe", "DPInstructions"}
            Using cnt As New SqlConnection(If(catalog = "Winscribe", WinscribeConnection, DPInstructionsConnection)),
                  cmd As New SqlCommand(File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("SAMPLE_DATA"), "sample-" & catalog & ".sql")), cnt)
                cnt.Open()
                cmd.ExecuteNonQuery()
            End Using
        Next
        Root = Path.Combine(Path.GetTempPath(), "sydano-" & Guid.NewGuid().ToString("N")) & "/"
        EmailPath = Root & "Email/"
        LocalTempFolder = Root
        DPSPath = Root & "DPS/" : BHInteropPath = Root & "BH/" : ADDPath = Root & "ADD/" : CrescendoPath = Root & "Cres/"
        For Each folder In {EmailPath, DPSPath, BHInteropPath, ADDPath, CrescendoPath}
            Directory.CreateDirectory(folder)
        Next
        Messages.Clear()
        For Each form In Application.OpenForms.Cast(Of Form).ToList()
            form.Close()
        Next
    End Sub

    ''' <summary>
    ''' Runs the action with a timer that closes each message box it opens, keeping its text, or
    ''' gives the answer when one is named.
    ''' </summary>
    Public Sub Answering(action As Action, Optional answer As DialogResult = DialogResult.None)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           Messages.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(box)))
                                           If answer = DialogResult.None Then box.Close() Else box.DialogResult = answer
                                       Next
                                   End Sub
            timer.Start()
            action()
            For i = 1 To 10
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
        End Using
    End Sub

    Public Function Scalar(connection As String, sql As String) As Object
        Using cnt As New SqlConnection(connection), cmd As New SqlCommand(sql, cnt)
            cnt.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Waits for the mail stand-in to write a mail of this kind (smtp, graph, bighand) holding
    ''' the text, and returns its content.
    ''' </summary>
    Public Function WaitForMail(kind As String, text As String) As String
        For i = 1 To 200
            Application.DoEvents()
            Dim found = Directory.GetFiles(Environment.GetEnvironmentVariable("MAIL_OUT"), "*-" & kind & ".*").Select(Function(f) File.ReadAllText(f)).FirstOrDefault(Function(m) m.Contains(text))
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("No " & kind & " mail with " & text & ": " & String.Join(" | ", Messages))
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function
End Module
