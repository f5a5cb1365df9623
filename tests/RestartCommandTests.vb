Imports netDumbster.smtp

' The restart command as MT4 runs it: the built exe in a process of its own, with the stand-ins
' in stubs/ for Windows and the terminal, and netDumbster as the mail server in settings.xml.
Public Class RestartCommandTests
    Implements IDisposable

    ''' <summary>
    ''' The base directory is the test build folder, where Restart expects to find RestartMT4.exe.
    ''' </summary>
    Private Shared ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The stubs folder sits four levels above the build folder.
    ''' </summary>
    Private Shared ReadOnly Stubs As String = IO.Path.GetFullPath(Here & "/../../../../stubs")
    Private Shared ReadOnly StartedLog As String = Stubs & "/started.log"
    ''' <summary>
    ''' Field initialisers run before the constructor, so the server's port is ready when the
    ''' settings are written.
    ''' </summary>
    Private ReadOnly Smtp As SimpleSmtpServer = SimpleSmtpServer.Start()
    Private ReadOnly Processes As New List(Of Process)

    Public Sub New()
        ' Removing the log makes the terminal counts in each test start at zero.
        If IO.File.Exists(StartedLog) Then IO.File.Delete(StartedLog)
        WriteMailSettings(Smtp.Configuration.Port)
    End Sub

    ' ends every process that a test started, the terminals that the exe started included
    Public Sub Dispose() Implements IDisposable.Dispose
        Smtp.Stop()
        If IO.File.Exists(StartedLog) Then
            For Each Line As String In IO.File.ReadAllLines(StartedLog)
                Try
                    ' Split breaks the line on spaces, and the first field, the process id,
                    ' converts implicitly to Integer. GetProcessById throws ArgumentException when
                    ' no process has that id.
                    Processes.Add(Process.GetProcessById(Split(Line)(0)))
                Catch ex As ArgumentException
                    ' ended already
                End Try
            Next
        End If
        For Each P As Process In Processes
            If Not P.HasExited Then P.Kill()
        Next
    End Sub

    Private Sub WriteMailSettings(ByVal Port As Integer)
        WriteSettings(New clsEmailSettings With {.SMTPServer = "127.0.0.1", .SMTPPort = Port, .FromAddress = "mt4@example.com", .ToAddresses = "admin@example.com"})
    End Sub

    Private Function Start(ByVal Info As ProcessStartInfo) As Process
        ' Custom environment variables and redirected output both need UseShellExecute set to
        ' False.
        Info.UseShellExecute = False
        Dim P As Process = Process.Start(Info)
        Processes.Add(P)
        Return P
    End Function

    Private Function StartTerminal() As Process
        Dim P As Process = Start(New ProcessStartInfo(Stubs & "/terminal.exe", "/first"))
        ' This waits until the started terminal has written its line.
        Assert.True(WaitFor(Function() Terminals().Length = 1))
        Return P
    End Function

    Private Function Restart(ByVal Handle As Integer, ByVal Folder As String) As Process
        ' The arguments are the handle, account 12345 (the "a/c 12345" in every subject), 0, the
        ' folder holding terminal.exe, and /portable, which the restarted terminal must receive.
        Dim Info As New ProcessStartInfo("mono", """" & Here & "/RestartMT4.exe"" " & Handle & " 12345 0 """ & Folder & """ /portable")
        ' MONO_IOMAP set to all lets Mono accept backslashes and wrong case in paths, such as
        ' those in SettingsFile.
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Native libraries that the exe loads are looked up in stubs first.
        Info.EnvironmentVariables("LD_LIBRARY_PATH") = Stubs
        Return Start(Info)
    End Function

    ' the lines of the terminals started so far: process id and options
    Private Shared Function Terminals() As String()
        Return If(IO.File.Exists(StartedLog), IO.File.ReadAllLines(StartedLog), New String() {})
    End Function

    Private Function Subject() As String
        Assert.True(WaitFor(Function() Smtp.ReceivedEmailCount = 1))
        Return Smtp.ReceivedEmail.Single().Subject
    End Function

    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        ' The loop polls 300 times at 100 ms, about 30 seconds.
        For i As Integer = 1 To 300
            If Condition() Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub Done_ClosesTheTerminalAndStartsItAgain()
        Dim Terminal As Process = StartTerminal()
        ' WaitForExit returns False if the exe is still running after 60 seconds.
        Assert.True(Restart(Terminal.Id, Stubs).WaitForExit(60000))
        Assert.True(Terminal.HasExited)
        Assert.True(WaitFor(Function() Terminals().Length = 2))
        Assert.EndsWith(" /portable", Terminals()(1))
        Assert.Equal("MT4 instance restarted: a/c 12345", Subject())
    End Sub

    <Fact>
    Public Sub CantGetWindowOrProcess_ClosesNothing()
        Dim Terminal As Process = StartTerminal()
        ' No process has the id Integer.MaxValue, so the exe cannot find a terminal.
        Assert.True(Restart(Integer.MaxValue, Stubs).WaitForExit(60000))
        Assert.Equal("Unable to restart MT4 instance: a/c 12345", Subject())
        Assert.False(Terminal.HasExited)
        Assert.Equal(1, Terminals().Length)
    End Sub

    <Fact>
    Public Sub FailedToRestart_ClosesTheTerminalWithoutTerminalExe()
        Dim Terminal As Process = StartTerminal()
        ' The test build folder is passed instead of stubs, so the terminal closes but no new one
        ' starts.
        Assert.True(Restart(Terminal.Id, Here).WaitForExit(60000))
        Assert.True(Terminal.HasExited)
        Assert.Equal("CRITICAL: MT4 instance a/c 12345 CLOSED BUT NOT RESTARTED", Subject())
    End Sub

    ' the failure cannot be emailed, so frmMessage shows it; xwininfo lists the names of the
    ' open windows, the message window's caption and its text among them
    <Fact>
    Public Sub MessageWindow_ShowsAFailureThatCannotBeEmailed()
        ' Port 1 makes the email fail, so the failure goes to the message window.
        WriteMailSettings(1)
        Dim Exe As Process = Restart(Integer.MaxValue, Stubs)
        Dim Windows As String = ""
        Assert.True(WaitFor(Function()
                                ' Launching through Start means each xwininfo process is also
                                ' killed in Dispose.
                                Windows = Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
                                Return Windows.Contains("""Unable to restart MT4 instance: a/c 12345""")
                            End Function))
        Assert.Contains("The MT4 instance has not been terminated and should STILL BE RUNNING.", Windows)
        ' The exe stays running while its message window is open, so Dispose has to end it.
        Assert.False(Exe.HasExited)
    End Sub

End Class
