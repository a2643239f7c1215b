Imports System.IO
Imports System.Net
Imports System.Collections.Specialized
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class QuickSupportForm
#Region "Declare variables and constants"
    Public Const StartupFlag As Integer = 1
    ''' <summary>
    ''' The environment variable QUICKSUPPORT_CONSOLE_URL overrides the console base address when it
    ''' is set. The two-argument If returns the variable unless it is Nothing, and falls back to the
    ''' built-in address only in that case.
    ''' </summary>
    Public Shared ReadOnly ConsoleUrl As String = If(Environment.GetEnvironmentVariable("QUICKSUPPORT_CONSOLE_URL"), "https://console.remote-desk.example")

    Public QuickSupportTitle As String
    Public QuickSupportDescription As String
    Public LogoPath As String
    Public LanguageCode As String
    Public SumCheckValue As String

    ''' <summary>
    ''' Manual-reset event that DownloadCompleteHandler signals. EnsureDesktopInstalled blocks the
    ''' worker thread on it until the setup download ends. Nothing resets it, so once it is set, any
    ''' later wait returns at once.
    ''' </summary>
    Public DownloadCompleted As New ManualResetEvent(False)
    ''' <summary>
    ''' Written by DownloadCompleteHandler before it signals DownloadCompleted, so the worker sees
    ''' the final value after its wait returns.
    ''' </summary>
    Public DownloadFailed As Boolean
    ''' <summary>
    ''' One WebClient serves both the metadata POST and the setup download. DownloadQuickSupportInfo
    ''' reads its ResponseHeaders right after UploadValues, so those headers belong to that request.
    ''' </summary>
    Public Downloader As New WebClient

    ''' <summary>
    ''' Minimum desktop version accepted without upgrading. DownloadQuickSupportInfo replaces it
    ''' with the server's VersionAllowQuickSupport field when that field is present.
    ''' </summary>
    Public AllowedVersion As String = "6.3.0"

    ''' <summary>
    ''' Six slots, indexes 0 to 5, but SetMessages fills only 0 to 3. Slot 0 is the manual-install
    ''' fallback, 2 is the upgrade prompt and 3 is the installing status text.
    ''' </summary>
    Public StatusMessages(5) As String
    ''' <summary>
    ''' Load waits on this event, and only EnsureDesktopInstalled sets it, when an install or
    ''' upgrade is needed. If no install is needed, the worker ends the process with End while the
    ''' form is still hidden.
    ''' </summary>
    Public FormShown As New ManualResetEvent(False)

    Public Shared SingleInstanceMutex As Mutex


#End Region

    Public Sub New()
        InitializeComponent()

    End Sub

#Region "Form events"
    ''' <summary>
    ''' The order matters here. The mutex check comes first, then the form is hidden, and the worker
    ''' starts before the blocking wait so that something can release that wait.
    ''' </summary>
    Private Sub QuickSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EnableTls()
        ' Passing -nomutex anywhere on the command line skips the single-instance check. With the
        ' check, the mutex is kept for the life of the process.
        If InStr(Command(), "-nomutex") = 0 Then
            EnsureSingleInstance("UltraViewerQuickSupportStarter", True)
        End If
        Me.Visible = False
        MainWorker.RunWorkerAsync()
        ' WaitOne with no timeout blocks the UI thread until the worker calls FormShown.Set. The
        ' worker's Invoke calls come only after that Set, so they can run once the UI thread is
        ' free again.
        If FormShown.WaitOne() Then

            Show()

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Each protocol flag is ORed into ServicePointManager.SecurityProtocol one at a time. A flag
    ''' the runtime rejects throws, the Try swallows it, and the flags already added stay set.
    ''' </summary>
    Sub EnableTls()

        ' Bounds 0 to 4 give five slots, one for each protocol value below.
        Dim protocols(4) As Integer

        protocols(0) = SecurityProtocolType.Tls
        protocols(1) = SecurityProtocolType.Tls11
        protocols(2) = SecurityProtocolType.Tls12
        protocols(3) = SecurityProtocolType.Tls13

        protocols(4) = SecurityProtocolType.Ssl3
        For Each protocol As Integer In protocols

            Try
                ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or protocol

            Catch ex As Exception

            End Try
        Next
    End Sub


    ''' <summary>
    ''' Asks for initial ownership of a named system mutex. If createNew comes back False, another
    ''' process already holds that name, and this process exits. It returns False for the first
    ''' instance. With keepMutex True, the mutex stays owned in the shared field. Otherwise it is
    ''' released and closed at once.
    ''' </summary>
    Public Shared Function EnsureSingleInstance(mutexName As String, Optional ByVal keepMutex As Boolean = False) As Boolean
        Dim createNew As Boolean
        SingleInstanceMutex = New Mutex(True, mutexName, createNew)

        If Not createNew Then

            Application.ExitThread()
            End
            Return True
        Else
            If Not keepMutex Then
                SingleInstanceMutex.ReleaseMutex()
                SingleInstanceMutex.Close()
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the per-user roaming application data subfolder, with a trailing backslash, and
    ''' creates it on first use.
    ''' </summary>
    Function GetDataFolder() As String
        Dim app_data_folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "UltraViewer\")
        If Not Directory.Exists(app_data_folder) Then
            Directory.CreateDirectory(app_data_folder)
        End If

        Return app_data_folder
    End Function

    ''' <summary>
    ''' Only the exact, case-sensitive codes "vi" and "en" fill the messages. Any other code,
    ''' including an empty one, leaves the slots as they were, which is Nothing on first use.
    ''' </summary>
    Sub SetMessages(language As String)
        Select Case language

            Case "vi"
                StatusMessages(0) = "Không thể cài đặt UltraViewer tự động, xin tải và cài đặt UltraViewer thủ công tại website https://remote-desk.example/"
                StatusMessages(1) = "Không thể mở UltraViewerQS vào lúc này, xin kiểm tra lại mạng internet của bạn hoặc thử mở trực tiếp phần mềm UltraViewer." + vbCrLf + "Lỗi: %1"
                StatusMessages(2) = "Bạn đang sử dung phiên bản cũ của UltraViewer, bạn cần nâng cấp để tiếp tục. Bấm nút OK dưới đây để bắt đầu nâng cấp."
                StatusMessages(3) = "Xin vui lòng chờ trong giây lát." & vbCrLf & "Đang cài UltraViewer, phần mềm hỗ trợ từ xa..."


            Case "en"
                StatusMessages(0) = "Unable to install UltraViewer automatically, please download and install UltraViewer manually at https://remote-desk.example/"
                StatusMessages(1) = "Cannot open UltraViewerQS at this time, please check your internet or try to open UltraViewer software directly. " + vbCrLf + "Error: %1"
                StatusMessages(2) = "You are using an old version of UltraViewer, you need to upgrade to continue. Click the OK button below to start the upgrade."
                StatusMessages(3) = "Please wait a moment." & vbCrLf & "Installing UltraViewer, remote PC support software ..."


        End Select
    End Sub

    ''' <summary>
    ''' Kills every process with the desktop executable's name and waits for each to exit before the
    ''' installer runs.
    ''' </summary>
    Friend Sub KillDesktopProcesses()
        For Each p As Process In Process.GetProcessesByName("UltraViewer_Desktop")
            p.Kill()
            p.WaitForExit()
            p.Close()
            p.Dispose()
        Next
    End Sub
    Friend Function IsDesktopRunning(Optional processName As String = "UltraViewer_Desktop") As Boolean
        Dim processes() As Process
        processes = Process.GetProcessesByName(processName)
        If processes.Length > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Runs on the background thread. It resolves the support ID from the -id argument, or from the
    ''' settings file next to the executable. It then fetches the support settings into an ini file,
    ''' makes sure a current desktop install exists and launches it with that ini. Every path ends
    ''' the process with End.
    ''' </summary>
    Private Sub MainWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles MainWorker.DoWork
        Dim currentPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        Dim qsID As Integer = 0
        Dim sumCheck As String = ""
        ' This is a substring test on the whole command line, so any occurrence of -id selects the
        ' argument path.
        If Command().Contains("-id") Then
            Try
                ' CInt throws on a missing or non-numeric value. The Catch then shows an error and
                ' exits.
                qsID = CInt(SupportUtilities.getValueOfParam(Command(), "-id", Nothing))
            Catch ex As Exception
                MsgBox("Cannot get Quick Support ID. Invalid Agrument.", MsgBoxStyle.Critical, "UltraViewerQS")
                End
            End Try
        Else
            Dim fileSettings = Path.Combine(currentPath, "QuickSupportDefaultSettings.ini")
            If File.Exists(fileSettings) Then
                ' A missing QSID or SumCheck key throws on lookup, and so does a QSID that will
                ' not convert to Integer. Both cases land in the Catch below.
                Dim settings As Dictionary(Of String, String) = SupportUtilities.ReadMultilineStringSetting(fileSettings)
                Try
                    qsID = settings("QSID")
                    sumCheck = settings("SumCheck")
                Catch ex As Exception
                    MsgBox("Incorrect setting specified in file QuickSupportDefaultSettings.ini", MsgBoxStyle.Critical)
                    End
                End Try

            Else
                MsgBox("The file 'QuickSupportDefaultSettings.ini' does not exist. Please ensure that you have correctly included it within the software or have already extracted the zip file.", MsgBoxStyle.Critical)
                End
            End If
        End If

        ' An empty language is sent on to DownloadQuickSupportInfo, which then takes the server's
        ' language instead.
        Dim language As String = ""

        Try
            If InStr(Command(), "-language") > 0 Then
                language = SupportUtilities.getValueOfParam(Command(), "-language", Nothing)
            End If

        Catch ex As Exception

        End Try


        Try
            ' The settings ini lives in the per-user data folder. Its path is later passed to the
            ' desktop executable.
            Dim iniFileUV As String = Path.Combine(GetDataFolder(), "UVQuickSupportSettings.ini")

            Dim setupUrl As String = ""
            ' Fills setupUrl and may fill language, both ByRef. It must also run first because it
            ' calls SetMessages, and StatusMessages(0) below depends on that.
            DownloadQuickSupportInfo(qsID, iniFileUV, setupUrl, language, sumCheck)

            Dim installPath As String = ""
            Dim uvExeFile As String = ""
            Dim ret As Boolean = EnsureDesktopInstalled(uvExeFile, setupUrl, installPath)
            ' Fails when the install step reports failure, and also when it reports success
            ' without an install path, because uvExePath is built from that path.
            If ret = False OrElse Len(installPath) = 0 Then
                MsgBox(StatusMessages(0), MsgBoxStyle.Critical, "UltraViewerQS")
                End
            End If
            Dim uvExePath As String = Path.Combine(installPath, "UltraViewer_Desktop.exe")

            ' In the argument, every ":\" becomes ";\". For example, C:\Users\a\x.ini is passed as
            ' C;\Users\a\x.ini.
            SupportUtilities.StartAppAndWait(uvExePath, "-quicksupportini:" + iniFileUV.Replace(":\", ";\"))
            End
        Catch ex As Exception
            MsgBox("An error occured:" & SupportUtilities.GetMsgWithoutSystemUICulture(ex), MsgBoxStyle.Critical, "UltraViewer")
            End
        End Try


    End Sub


    ''' <summary>
    ''' POSTs an empty form to the console, with the ID and sum check in the query string. Response
    ''' headers decide whether the body is a message to show. Otherwise the JSON body is written to
    ''' iniFile as ten lines in a fixed order: title, description, logo, text color, background
    ''' color, password type, password length, the ID twice, and language.
    ''' </summary>
    Public Sub DownloadQuickSupportInfo(qsID As Integer, iniFile As String, ByRef setupUrl As String, ByRef language As String, Optional sumCheck As String = "")

        Dim postData As NameValueCollection = New NameValueCollection()

        Dim bytes As Byte() = Nothing
        Try
            bytes = Downloader.UploadValues(ConsoleUrl & "/quicksupport/api/getquicksupport-json.aspx?qsver=3&id=" & qsID & "&sumcheck=" & sumCheck, "POST", postData)

        Catch exw As Net.WebException
            MsgBox(Replace(exw.Message, "%1", exw.Message), MsgBoxStyle.Information, "UltraViewerQS")
            End
            If exw.Status = Net.WebExceptionStatus.ProtocolError Then
                Dim myHttpWebResponse As HttpWebResponse = DirectCast(exw.Response, HttpWebResponse)
                If myHttpWebResponse.StatusCode = HttpStatusCode.InternalServerError Then
                    MsgBox("StatusCode:" & CInt(myHttpWebResponse.StatusCode))
                    Using strreader = New StreamReader(myHttpWebResponse.GetResponseStream())
                        Dim sBody As String = strreader.ReadToEnd()

                    End Using

                End If
            End If
            Exit Sub

        End Try


        ' The response bytes are decoded as UTF-8 before the header checks, because the message
        ' boxes show the body text.
        Dim texts As String = Encoding.UTF8.GetString(bytes)

        Dim headersCollection As WebHeaderCollection = Downloader.ResponseHeaders

        ' When the error header is "1", the body is shown as an error and the process exits. Any
        ' other error value shows the body as information only if showmsg is "1", and then parsing
        ' continues. With no error header, parsing goes on silently.
        If Not headersCollection.Get("error") Is Nothing Then
            If headersCollection.Get("error") = "1" Then
                MsgBox(texts, MsgBoxStyle.Critical)
                End
            Else
                If headersCollection.Get("showmsg") = "1" Then
                    MsgBox(texts, MsgBoxStyle.Information)
                End If

            End If

        End If
        ' The parsed document is used late-bound, with each field read by key name.
        Dim Doc As Object = JsonParser.JsonDeserialize(texts)

        Dim iniText = New StringBuilder()
        iniText.AppendLine(Doc("title").ToString())
        Dim description As String = Doc("description").ToString()
        ' CRLF is replaced before lone LF and CR, so each Windows line break becomes a single
        ' literal \n. For example, a CR LF b ends up as a\nb, which keeps the description on one
        ' ini line.
        description = Replace(description, vbCrLf, "\n")
        description = Replace(description, vbLf, "\n")
        description = Replace(description, vbCr, "\n")
        iniText.AppendLine(Replace(description, vbLf, "\n"))
        ' The logo is passed through FixBase64ForImage and stored as a single ini line.
        Dim LogoStr As String = SupportUtilities.FixBase64ForImage(Doc("logo").ToString())

        iniText.AppendLine(LogoStr)
        iniText.AppendLine(Doc("text_color").ToString)
        iniText.AppendLine(Doc("bg_color").ToString)
        iniText.AppendLine(Doc("password_type").ToString)
        iniText.AppendLine(Doc("password_length").ToString)
        ' The ID fills both the eighth and ninth lines, with the setup URL read in between and
        ' kept out of the ini.
        iniText.AppendLine(qsID)
        setupUrl = Doc("LatestVersionDownloadUrl").ToString()
        iniText.AppendLine(qsID)
        ' The server language is used only when the caller supplied none. Because language is
        ' ByRef, the caller's variable also receives it.
        If Len(language) = 0 Then
            language = Doc("language").ToString()
        End If
        SetMessages(language)
        iniText.AppendLine(language)

        ' If VersionAllowQuickSupport is missing or unreadable, AllowedVersion keeps its previous
        ' value.
        Try
            AllowedVersion = Doc("VersionAllowQuickSupport").ToString()
        Catch ex As Exception

        End Try
        ' Overwrites any ini left from an earlier run.
        File.WriteAllText(iniFile, iniText.ToString())


    End Sub


    ''' <summary>
    ''' Returns True straight away when an install at or above AllowedVersion is found and its
    ''' executable exists. Otherwise it shows the form, downloads the setup to a temp .exe, runs it
    ''' silently and re-reads the install location. An outdated install that is running prompts
    ''' first: Cancel exits, and OK kills the running processes.
    ''' </summary>
    Public Function EnsureDesktopInstalled(ByRef uvExeFile As String, setupUrl As String, Optional ByRef installPath As String = "") As Boolean
        Dim uvCurVersion As String = ""
        Dim uvCheckExists As Boolean = FindInstallLocation("UltraViewer version", installPath, uvCurVersion)
        If uvCheckExists AndAlso Len(uvCurVersion) <> 0 Then

            ' True means AllowedVersion is at or below the installed version. For example, allowed
            ' 6.3.0 against installed 6.2.5 gives False, which leads to the upgrade path.
            Dim cmpResult As Boolean = SupportUtilities.VersionAIsLessThanOrEqualVersionB(AllowedVersion, uvCurVersion)
            If Not cmpResult Then
                If IsDesktopRunning() Then
                    If MsgBox(StatusMessages(2), MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "UltraViewerQS") = MsgBoxResult.Cancel Then
                        End
                    Else
                        KillDesktopProcesses()
                    End If
                End If

            Else
                uvExeFile = Path.Combine(installPath, "UltraViewer_Desktop.exe")
                If File.Exists(uvExeFile) Then
                    Return True
                End If
            End If
        End If

        ' Releases the wait in Load so the form appears before the Invoke calls below need the UI
        ' thread.
        FormShown.Set()
        ' GetTempFileName creates a file such as tmpAB12.tmp. The same name with .exe,
        ' tmpAB12.exe, in the temp folder becomes the download target.
        Dim newFileTemp As String = Path.GetTempFileName()
        newFileTemp = Path.Combine(Path.GetDirectoryName(newFileTemp), Path.GetFileNameWithoutExtension(newFileTemp)) & ".exe"

        Application.OpenForms.Item("Form1").Invoke(Sub()
                                                       Me.StatusLabel.Text = StatusMessages(3)
                                                   End Sub)


        ' Handlers are attached to the shared Downloader before the asynchronous download starts,
        ' so every progress and completion event reaches them.
        AddHandler Downloader.DownloadProgressChanged, AddressOf DownloadProgressChangedHandler

        AddHandler Downloader.DownloadFileCompleted, AddressOf DownloadCompleteHandler
        Downloader.DownloadFileAsync(New Uri(setupUrl), newFileTemp)

        ' The worker blocks here while the progress events update the bar on the UI thread.
        DownloadCompleted.WaitOne()
        If DownloadFailed Then
            Return False
        End If
        ' Resets the bar and removes the close box. It then starts InstallTimer, which advances
        ' the bar while the silent installer runs.
        Application.OpenForms.Item("Form1").Invoke(Sub()
                                                       Me.ProgressIndicator.Value = 0
                                                       Me.ControlBox = False
                                                       Me.InstallTimer.Enabled = True
                                                   End Sub)
        ' The downloaded setup runs with /verysilent, without the shell, and the worker waits for
        ' it to exit.
        Dim proc As Process = Process.Start(New ProcessStartInfo() With {.FileName = newFileTemp, .Arguments = "/verysilent", .UseShellExecute = False})
        proc.WaitForExit()
        ' An exit code of 0 counts as success. The install location is then looked up again so the
        ' caller gets installPath. True is returned even if that lookup finds nothing, and the
        ' caller's empty-path check covers that case.
        If proc.ExitCode = 0 Then
            FindInstallLocation("UltraViewer version", installPath, uvCurVersion)
            Return True
        Else
            Return False


        End If


    End Function

#Region "Setup download"

    ''' <summary>
    ''' Raised off the UI thread, so the bar update is marshalled through Invoke.
    ''' </summary>
    Private Sub DownloadProgressChangedHandler(sender As Object, e As DownloadProgressChangedEventArgs)


        Application.OpenForms.Item("Form1").Invoke(Sub()
                                                       Me.ProgressIndicator.Value = e.ProgressPercentage
                                                   End Sub)

    End Sub


    Private Sub DownloadCompleteHandler(sender As WebClient, e As AsyncCompletedEventArgs)
        DownloadFailed = e.Cancelled OrElse e.Error IsNot Nothing
        DownloadCompleted.Set()

    End Sub

#End Region

    Private Function GetTrueVersion(path As String) As String
        Dim uv_version = FileVersionInfo.GetVersionInfo(path).FileVersion
        Dim version_array() As String = Split(uv_version, ".")
        If UBound(version_array) < 3 Then
            uv_version = uv_version & ".0"
        End If
        version_array = Split(uv_version, ".")
        Return CInt(version_array(0)) & "." & CInt(version_array(1)) & "." & CInt(version_array(2))
    End Function
    ''' <summary>
    ''' Checks three sources in order: the per-user InstallLocation value, the fixed Program Files
    ''' (x86) folder, and the machine uninstall entries. A location counts only when both the
    ''' desktop executable and Language\LanguageList.ini exist there.
    ''' </summary>
    Public Function FindInstallLocation(prName As String, ByRef uvDir As String, ByRef version As String) As Boolean
        ' CreateSubKey makes sure the key exists, so the writable OpenSubKey below returns a key.
        ' SetValue needs that key to be writable.
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\UltraViewer").Close()
        Using key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\UltraViewer", True)
            uvDir = key.GetValue("InstallLocation", "")
            If Len(uvDir) > 0 Then

                Dim uvexeFile = Path.Combine(uvDir, "UltraViewer_Desktop.exe")
                If File.Exists(uvexeFile) Then
                    Dim languagePack = Path.Combine(uvDir, "Language\LanguageList.ini")
                    ' If the executable is present but the language list is missing, the method
                    ' returns False without trying the other sources.
                    If Not File.Exists(languagePack) Then
                        Return False
                    End If
                    version = GetTrueVersion(uvexeFile)
                    Return True
                End If

            End If

            ' In this branch the version is read before the language-file check, so version is set
            ' even when False is returned.
            If File.Exists("C:\Program Files (x86)\UltraViewer\UltraViewer_Desktop.exe") Then
                uvDir = "C:\Program Files (x86)\UltraViewer\"
                version = GetTrueVersion("C:\Program Files (x86)\UltraViewer\UltraViewer_Desktop.exe")
                Dim languagePack = Path.Combine(uvDir, "Language\LanguageList.ini")
                If Not File.Exists(languagePack) Then
                    Return False
                Else
                    Return True
                End If

            End If

            ' Scans the uninstall entries for a display name that starts with this prefix and
            ' writes the match's location and version into uvDir and version.
            GetProgramInfo("UltraViewer ", uvDir, version)

            If Len(uvDir) > 0 Then
                ' Stores the location found in the uninstall entries under the per-user key, so
                ' the next call finds it in the first step.
                key.SetValue("InstallLocation", uvDir)
                Dim uvexeFile = Path.Combine(uvDir, "UltraViewer_Desktop.exe")
                If File.Exists(uvexeFile) Then
                    Dim languagePack = Path.Combine(uvDir, "Language\LanguageList.ini")
                    If Not File.Exists(languagePack) Then
                        Return False
                    End If
                    version = GetTrueVersion(uvexeFile)
                    Return True
                End If

            End If

        End Using
        Return False

    End Function
    ''' <summary>
    ''' Enumerates the machine uninstall subkeys read-only. At the first one whose DisplayName
    ''' starts with prName, ignoring case, it copies InstallLocation and DisplayVersion and returns
    ''' True.
    ''' </summary>
    Private Function GetProgramInfo(prName As String, ByRef uvDir As String, ByRef version As String) As Boolean
        Dim registry_key As String
        registry_key = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(registry_key)
            For Each subkey_name As String In key.GetSubKeyNames()
                Using subkey As RegistryKey = key.OpenSubKey(subkey_name)
                    If subkey.GetValue("DisplayName") IsNot Nothing AndAlso subkey.GetValue("DisplayName").ToString().StartsWith(prName, StringComparison.CurrentCultureIgnoreCase) Then
                        uvDir = subkey.GetValue("InstallLocation")
                        version = subkey.GetValue("DisplayVersion")
                        Return True
                    End If
                End Using
            Next
        End Using
        Return False
    End Function
#Region "Timer for estimate install progress"
    ''' <summary>
    ''' Hàm thực hiện hiển thị số liệu phần trăm download ước lượng, không có giá trị thực tế, chạy theo thời gian.
    ''' Tính năng này thực hiện vì giả sử quá trình theo dõi download ảo trên thực tế quá lâu thì phải giả lập một đoạn để cải thiện trải nghiệm người dùng.
    ''' </summary>
    Private Sub InstallTimer_Tick(sender As Object, e As EventArgs) Handles InstallTimer.Tick
        ' Each tick adds one point, capped at 99, so the bar never shows complete while the
        ' installer is still running.
        Dim value As Integer = ProgressIndicator.Value + 1
        If value > 99 Then
            value = 99
        End If
        ProgressIndicator.Value = value


    End Sub
#End Region

    ''' <summary>
    ''' The process ends whenever the worker finishes, including when an exception escapes DoWork.
    ''' </summary>
    Private Sub MainWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles MainWorker.RunWorkerCompleted
        End
    End Sub
End Class
