' A Windows Forms tool that shows the OS name and bitness and, on a button press, clears the
' Explorer icon and thumbnail caches. A background worker writes a batch script that stops
' Explorer, takes ownership of the cache databases, deletes them and then deletes itself. When the
' worker completes, the script is launched elevated and hidden and waited on, then Explorer is
' restarted and the app exits. The script name is picked in Form1_Load and shared by the writer
' and the launcher, so load must happen before the button is used.
Imports System.IO

Public Class Form1
    Dim winDir As String = System.Environment.GetEnvironmentVariable("windir")
    Dim SystemDrive As String = System.Environment.GetEnvironmentVariable("SystemDrive")
    ''' <summary>
    ''' Set in Form1_Load to a random eight-character name plus ".bat", and resolved against the
    ''' current directory when it is both written and run.
    ''' </summary>
    Dim batfile As String = Nothing

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = getWindows()
        batfile = rand() & ".bat"

        Try
            ' If icon extraction fails, the form keeps its default icon.
            Me.Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        Catch ex As Exception
        End Try

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    Function getWindows()
        Dim v As Integer = Environment.OSVersion.Version.Major
        Dim m As Integer = Environment.OSVersion.Version.Minor
        Dim pv As String = Nothing
        Dim bitness As String

        ' Only versions 6.1 to 6.4 and 10.0 are named; any other version leaves pv Nothing, so the
        ' result is just the bitness, such as " x64".
        If (v = 6 And m = 1) Then
            pv = "Windows 7"
        ElseIf (v = 6 And m = 2) Then
            pv = "Windows 8"
        ElseIf (v = 6 And m = 3) Then
            pv = "Windows 8.1"
        ElseIf (v = 6 And m = 4) Then
            pv = "Windows 10"
        ElseIf (v = 10 And m = 0) Then
            pv = "Windows 10"
        End If

        If (Environment.Is64BitOperatingSystem) Then
            bitness = " x64"
        Else
            bitness = " x86"
        End If

        Return pv & bitness
    End Function
    Function rand() As String
        Dim rnd As New Random
        Dim str As New System.Text.StringBuilder
        ' Next(1, 11) returns 1 to 10, and values 1 to 6 choose digits, so about six names in ten
        ' are digits only.
        Dim digitsOnly As Boolean = rnd.Next(1, 11) < 7

        If digitsOnly Then
            Dim n As String
            ' A number from 1 to 999999 is zero-padded to six characters, so 42 becomes "000042".
            ' Eight characters are then sampled from it with repetition, which means only digits
            ' present in that number can appear.
            n = rnd.Next(1, 1000000).ToString("000000")
            For i = 1 To 8
                Dim g As Integer = rnd.Next(0, n.Length)
                str.Append(n.Substring(g, 1))
            Next
        Else
            Dim n As String
            n = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
            For i = 1 To 8
                Dim g As Integer = rnd.Next(0, n.Length)
                str.Append(n.Substring(g, 1))
            Next
        End If

        Return str.ToString
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        BackgroundWorker1.RunWorkerAsync()
        ' Keeping the button disabled prevents a second RunWorkerAsync call while the worker is
        ' still busy.
        Button1.Enabled = False
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim writer As StreamWriter
        writer = New StreamWriter(My.Computer.FileSystem.CurrentDirectory & "\" & batfile)

        writer.Write(vbNewLine)
        ' Explorer is killed first so that it releases its open handles on the cache files.
        writer.Write("taskkill /f /im explorer.exe")
        writer.Write(vbNewLine)
        writer.Write(vbNewLine)

        writer.Write("set iconcache=%localappdata%\IconCache.db")
        writer.Write(vbNewLine)
        ' Taking ownership and granting full control lets the following del remove the file even
        ' when its permissions would block deletion.
        writer.Write("TAKEOWN /f ""%iconcache%"" && ICACLS ""%iconcache%"" /grant:r ""%username%"":F /T && ICACLS ""%iconcache%"" /grant:r ""administrators"":F /T")
        writer.Write(vbNewLine)
        writer.Write("del ""%iconcache%""/A")
        writer.Write(vbNewLine)

        writer.Write("cd %userprofile%\AppData\Local\Microsoft\Windows\Explorer")
        writer.Write(vbNewLine)
        ' The cache files are hidden, and a plain del skips hidden files.
        writer.Write("attrib -H iconcache_*.db")
        writer.Write(vbNewLine)
        writer.Write("del iconcache_*.db")
        writer.Write(vbNewLine)

        writer.Write("cd %userprofile%\AppData\Local\Microsoft\Windows\Explorer")
        writer.Write(vbNewLine)
        writer.Write("attrib -H thumbcache_*.db")
        writer.Write(vbNewLine)
        writer.Write("del thumbcache_*.db")
        writer.Write(vbNewLine)

        ' SystemDrive is filled in now, while %username% is expanded by cmd when the script runs.
        writer.Write("set thumbcache=" & SystemDrive & "\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db*")
        writer.Write(vbNewLine)
        writer.Write("TAKEOWN /f """ & SystemDrive & "\Users\%username%\AppData\Local\Microsoft\Windows\Explorer"" /r /d y && ICACLS """ & SystemDrive & "\Users\%username%\AppData\Local\Microsoft\Windows\Explorer"" /grant:r ""%username%"":F /T && ICACLS """ & SystemDrive & "\Users\%username%\AppData\Local\Microsoft\Windows\Explorer"" /grant:r ""administrators"":F /T")
        writer.Write(vbNewLine)
        writer.Write("del ""%thumbcache%""/A")
        writer.Write(vbNewLine)
        writer.Write("del /F /Q ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
        writer.Write(vbNewLine)
        writer.Write("del /F /Q /A:H ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
        writer.Write(vbNewLine)
        writer.Write("del /F /Q /A:R ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
        writer.Write(vbNewLine)

        writer.Write("del /F /S /Q /A ""%LocalAppData%\Microsoft\Windows\Explorer\*.db""")
        writer.Write(vbNewLine)
        writer.Write("DEL /F /S /Q /A %LocalAppData%\Microsoft\Windows\Explorer\thumbcache_*.db")
        writer.Write(vbNewLine)
        writer.Write("DEL /F /S /Q /A %LocalAppData%\Microsoft\Windows\Explorer\iconcache_*.db")
        writer.Write(vbNewLine)
        writer.Write(vbNewLine)

        ' %~f0 expands to the script's own full path, so the script deletes itself as its last
        ' step.
        writer.Write("DEL ""%~f0""")
        writer.Close()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' An exception thrown in DoWork, such as a failure to create the script, arrives here and
        ' ends the app before anything is launched.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim Info As New ProcessStartInfo
        Info.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
        ' The runas verb asks the shell to run the script elevated.
        Info.Verb = "runas"
        Info.FileName = batfile
        Info.WindowStyle = ProcessWindowStyle.Hidden

        Dim WinForever As New Process
        WinForever.StartInfo = Info

        Try
            WinForever.Start()
            ' Waiting for the script to exit ensures Explorer restarts only after the caches have
            ' been deleted.
            WinForever.WaitForExit()
            Process.Start(winDir & "\explorer.exe")
        Catch ex As Exception
            ' Any exception from the three calls above, including a declined elevation prompt,
            ' ends up at this message.
            MessageBox.Show("Administrator privilege denied.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Application.Exit()
    End Sub

End Class
