''' <summary>
''' Tests Form1 through its controls: the window label, the Button1 click that writes a batch
''' script, and the rand name generator. ClickRefreshIcons runs the form in a real message loop from
''' a chosen working directory with SystemDrive set to Q:, and clicks Button1 once the form is
''' shown. A timer closes every other open form and records its title and private msgbox_text field.
''' The tests then inspect the files left in that folder and the recorded dialog texts.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub StartShowsTheWindowsVersionAndTheOperatingSystemBitness()
        Dim form As New Form1
        form.Show()
        Dim label = form.Controls("Label1").Text
        form.Close()

        ' The label must equal getWindows() and also end with the bitness suffix, so getWindows
        ' itself must include that suffix.
        Assert.Equal(form.getWindows(), label)
        Assert.EndsWith(If(Environment.Is64BitOperatingSystem, " x64", " x86"), label)
    End Sub

    Private Function ClickRefreshIcons(folder As String) As List(Of String)
        Dim oldFolder = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        ' A fixed drive letter lets the script text be matched against a known thumbcache path.
        Environment.SetEnvironmentVariable("SystemDrive", "Q:")
        Dim form As New Form1
        Dim dialogs As New List(Of String)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList copies the open forms first, so closing them does not
                                    ' change the collection while it is being enumerated.
                                    For Each open In Application.OpenForms.OfType(Of Form).Where(Function(f) f IsNot form).ToList()
                                        dialogs.Add(open.Text & ": " & open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(open))
                                        open.Close()
                                    Next
                                End Sub
        ' Clicking on Shown makes sure the form's handle and message loop exist before the click
        ' runs.
        AddHandler form.Shown, Sub() CType(form.Controls("Button1"), Button).PerformClick()
        closer.Start()
        Try
            Application.Run(form)
        Finally
            closer.Dispose()
            ' Restoring the working directory in Finally also covers the case where Run throws.
            Environment.CurrentDirectory = oldFolder
        End Try
        Return dialogs
    End Function

    <Fact>
    Public Sub RefreshIconsWritesTheScriptAndReportsTheRefusedStart()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim dialogs = ClickRefreshIcons(folder)
        Dim scripts = Directory.GetFiles(folder, "*.bat")
        Dim text = File.ReadAllText(scripts(0))
        Directory.Delete(folder, True)

        Assert.Single(scripts)
        ' Eight characters matches the length that rand is tested to produce.
        Assert.Equal(8, Path.GetFileNameWithoutExtension(scripts(0)).Length)
        Assert.Contains("set thumbcache=Q:\Users\%username%\", text)
        Assert.StartsWith(vbNewLine & "taskkill /f /im explorer.exe", text)
        Assert.EndsWith("DEL ""%~f0""", text)
        Assert.Equal({"Error: Administrator privilege denied."}, dialogs)

        ' A folder where the script cannot be written: the write error is shown instead.
        dialogs = ClickRefreshIcons("/proc")
        Assert.Single(dialogs)
        Assert.Matches("^Error: .*\.bat", dialogs(0))
    End Sub

    <Fact>
    Public Sub RandNamesAreEightLettersOrDigitsFromTheWholeAlphabet()
        Dim form As New Form1
        Dim names As New List(Of String)
        ' At least one name must be all digits and one must hold a letter after P, so a generator
        ' limited to part of the alphabet fails.
        For i = 1 To 300
            names.Add(form.rand())
        Next

        Assert.All(names, Sub(name) Assert.Matches("^[A-Z0-9]{8}$", name))
        Assert.Contains(names, Function(name) name.All(AddressOf Char.IsDigit))
        Assert.Contains(names, Function(name) name.Any(Function(c) c > "P"c AndAlso Char.IsLetter(c)))
    End Sub

End Class
