Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' The built App.exe started as a user starts it, against the console stand-in, with HOME and HKLM in a temporary folder.
Public Class EndToEndTests
    Implements IDisposable

    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A new random folder for each test-class instance, and xUnit makes one instance per test. It
    ''' stands for HOME and for the registry, so every test starts with nothing installed, and
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly consoleLog As New Text.StringBuilder()
    Private ReadOnly consoleUrl As String
    Private ReadOnly server As Process

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(home, "registry", "LocalMachine", "software", "microsoft", "windows", "currentversion", "uninstall"))
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        consoleUrl = "http://127.0.0.1:" & port
        server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(folder, "ConsoleServer.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler server.OutputDataReceived, Sub(sender, e)
                                                  SyncLock consoleLog
                                                      consoleLog.AppendLine(e.Data)
                                                  End SyncLock
                                              End Sub
        ' Output is read asynchronously into consoleLog, so the handler has to be attached before
        ' this call.
        server.BeginOutputReadLine()
        ' Waits at most 100 × 100 ms, about 10 s, for the start line. If it never comes, the loop
        ' just ends and the test runs anyway.
        For i As Integer = 1 To 100
            If ConsoleRequests().Contains("listening") Then Exit For
            Thread.Sleep(100)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        Directory.Delete(home, True)
    End Sub

    Private Function ConsoleRequests() As String
        SyncLock consoleLog
            Return consoleLog.ToString()
        End SyncLock
    End Function

    Private Function SetupDownloads() As Integer
        ' Splitting on the line logged for each setup download gives one more piece than there are
        ' downloads. For example, two downloads give three pieces and a result of 2.
        Return Split(ConsoleRequests(), "GET /setup.exe").Length - 1
    End Function

    Private Function IniLines() As String()
        ' The app writes this file under HOME. The tests read the first line as the title and the
        ' last line as the language.
        Return File.ReadAllLines(Path.Combine(home, ".config", "UltraViewer", "UVQuickSupportSettings.ini"))
    End Function

    ' Runs the program to its end and gives what it and the desktop stand-in printed.
    Private Function RunApp(arguments As String, Optional appExe As String = Nothing) As String
        ' With no appExe given, the built App.exe in folder runs. A copy elsewhere lets a test put
        ' a settings file beside it.
        Dim info As New ProcessStartInfo("mono", """" & If(appExe, Path.Combine(folder, "App.exe")) & """ " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' HOME and MONO_REGISTRY_PATH point into home, so what one run installs is seen by the
        ' next run in the same test.
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "registry")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("QUICKSUPPORT_CONSOLE_URL") = consoleUrl
        Using app As Process = Process.Start(info)
            ' Reading starts before the wait so that a full output pipe cannot stall the app
            ' before it exits.
            Dim output As Tasks.Task(Of String) = app.StandardOutput.ReadToEndAsync()
            ' On timeout the app is killed, and the assert fails with the console log as its
            ' message.
            If Not app.WaitForExit(60000) Then app.Kill()
            Assert.True(app.HasExited AndAlso output.Wait(10000), "App.exe did not end: " & ConsoleRequests())
            Return output.Result
        End Using
    End Function

    <Fact>
    Public Sub IdInstallsThenStartsTheDesktopProgramAndUpgradesItWhenTooOld()
        Assert.Contains("UltraViewer_Desktop started with: -quicksupportini:", RunApp("-id:1"))
        Assert.Equal(1, SetupDownloads())
        ' The settings file keeps the profile's values one per line. VB strings have no escapes,
        ' so "\n" is a literal backslash and n.
        Assert.Equal({"Remote support", "Please wait.\nA technician will connect to you.",
                      "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8BQDwAEhQGAhKmMIQAAAABJRU5ErkJggg==",
                      "#FFFFFF", "#0078D7", "1", "6", "1", "1", "en"}, IniLines())

        ' Installed 6.4.0, profile 1 allows 6.3.0: started as it is.
        Assert.Contains("UltraViewer_Desktop started with: -quicksupportini:", RunApp("-id:1 -nomutex"))
        ' Still 1, so the second run downloaded nothing.
        Assert.Equal(1, SetupDownloads())

        ' Profile 2 asks for 6.5.0: the setup runs again.
        Assert.Contains("UltraViewer_Desktop started with: -quicksupportini:", RunApp("-id:2"))
        Assert.Equal(2, SetupDownloads())
        ' The language is now "vi", taken from profile 2.
        Assert.Equal("vi", IniLines().Last())
    End Sub

    <Fact>
    Public Sub SettingsFileBesideTheExeGivesIdAndSumCheck()
        Dim appFolder As String = Directory.CreateDirectory(Path.Combine(home, "app")).FullName
        File.Copy(Path.Combine(folder, "App.exe"), Path.Combine(appFolder, "App.exe"))
        ' The settings file beside the exe gives the ID and the sum check, and the run passes no
        ' arguments.
        File.WriteAllText(Path.Combine(appFolder, "QuickSupportDefaultSettings.ini"), "QSID=2" & vbCrLf & "SumCheck=5f3a" & vbCrLf)
        Assert.Contains("UltraViewer_Desktop started with: -quicksupportini:", RunApp("", Path.Combine(appFolder, "App.exe")))
        ' Both values from the file reach the console request's query.
        Assert.Contains("POST /quicksupport/api/getquicksupport-json.aspx?qsver=3&id=2&sumcheck=5f3a", ConsoleRequests())
        Assert.Equal("Hỗ trợ từ xa", IniLines()(0))
    End Sub

    <Fact>
    Public Sub LanguageArgumentOverridesTheProfiles()
        ' Profile 1 gives "en", as the first test shows, so "vi" here can only come from the
        ' argument.
        RunApp("-id:1 -language:vi")
        Assert.Equal("vi", IniLines().Last())
    End Sub
End Class
