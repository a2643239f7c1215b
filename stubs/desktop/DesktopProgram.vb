' Stand-in for the desktop remote-support program and its setup, which can't be had here.
' "/verysilent": installs itself as the setup would (install folder, language list, Uninstall entry in HKLM).
' Otherwise: prints the arguments it got, as the quick support starter hands them on.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Module DesktopProgram
    Function Main(args As String()) As Integer
        If args.Length = 1 AndAlso args(0) = "/verysilent" Then
            Dim installFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "UltraViewer")
            Dim version As String = Assembly.GetExecutingAssembly().GetName().Version.ToString(3)
            Directory.CreateDirectory(Path.Combine(installFolder, "Language"))
            File.Copy(Assembly.GetExecutingAssembly().Location, Path.Combine(installFolder, "UltraViewer_Desktop.exe"), True)
            File.WriteAllText(Path.Combine(installFolder, "Language", "LanguageList.ini"), "en=English" & vbLf & "vi=Vietnamese" & vbLf)
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\UltraViewer_is1")
                key.SetValue("DisplayName", "UltraViewer " & version)
                key.SetValue("InstallLocation", installFolder)
                key.SetValue("DisplayVersion", version)
            End Using
            Console.WriteLine("UltraViewer_Desktop " & version & " installed in " & installFolder)
        Else
            Console.WriteLine("UltraViewer_Desktop started with: " & String.Join(" ", args))
        End If
        Return 0
    End Function
End Module
