' Stand-in for the maker's console server, which can't be reached here. Usage: ConsoleServer.exe PORT
' Answers the quick support profile requests on 127.0.0.1 from profiles.json beside it, and serves
' the desktop stand-in beside it as the setup that LatestVersionDownloadUrl points at.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Module ConsoleServer
    Sub Main(args As String())
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim prefix As String = "http://127.0.0.1:" & args(0) & "/"
        Dim serializer As New JavaScriptSerializer()
        Dim profiles = serializer.Deserialize(Of Dictionary(Of String, Dictionary(Of String, Object)))(File.ReadAllText(Path.Combine(folder, "profiles.json")))
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Console stand-in listening on " & prefix)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim request As HttpListenerRequest = context.Request
            Dim response As HttpListenerResponse = context.Response
            Console.WriteLine(request.HttpMethod & " " & request.Url.PathAndQuery)
            Dim body As Byte() = {}
            Dim profile As Dictionary(Of String, Object) = Nothing
            If request.Url.AbsolutePath = "/setup.exe" Then
                body = File.ReadAllBytes(Path.Combine(folder, "UltraViewer_Desktop.exe"))
            ElseIf request.Url.AbsolutePath <> "/quicksupport/api/getquicksupport-json.aspx" Then
                response.StatusCode = 404
            ElseIf profiles.TryGetValue(If(request.QueryString("id"), ""), profile) Then
                Dim answer As New Dictionary(Of String, Object)(profile)
                response.Headers.Add("error", "0")
                If answer.Remove("showmsg") Then response.Headers.Add("showmsg", "1")
                answer("LatestVersionDownloadUrl") = prefix & "setup.exe"
                body = Encoding.UTF8.GetBytes(serializer.Serialize(answer))
            Else
                response.Headers.Add("error", "1")
                body = Encoding.UTF8.GetBytes("Quick support ID " & request.QueryString("id") & " does not exist.")
            End If
            response.OutputStream.Write(body, 0, body.Length)
            response.Close()
        Loop
    End Sub
End Module
