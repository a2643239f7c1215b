Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class SupportUtilities
    ''' <summary>
    ''' The value of -name:value on the command line, or defaultValue when the parameter is absent.
    ''' </summary>
    Public Shared Function getValueOfParam(commandLine As String, name As String, defaultValue As String) As String
        For Each part As String In Split(commandLine, " ")
            If part.StartsWith(name & ":", StringComparison.OrdinalIgnoreCase) Then
                Return part.Substring(name.Length + 1)
            End If
        Next
        Return defaultValue
    End Function

    ''' <summary>
    ''' The Key=Value lines of a settings file.
    ''' </summary>
    Public Shared Function ReadMultilineStringSetting(path As String) As Dictionary(Of String, String)
        Dim settings As New Dictionary(Of String, String)
        For Each line As String In File.ReadAllLines(path)
            Dim pos As Integer = line.IndexOf("="c)
            If pos > 0 Then
                settings(line.Substring(0, pos).Trim()) = line.Substring(pos + 1).Trim()
            End If
        Next
        Return settings
    End Function

    Public Shared Sub StartAppAndWait(exePath As String, arguments As String)
        Using proc As Process = Process.Start(exePath, arguments)
            proc.WaitForExit()
        End Using
    End Sub

    Public Shared Function GetMsgWithoutSystemUICulture(ex As Exception) As String
        Dim uiCulture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            Thread.CurrentThread.CurrentUICulture = CultureInfo.InvariantCulture
            Return ex.Message
        Finally
            Thread.CurrentThread.CurrentUICulture = uiCulture
        End Try
    End Function

    ''' <summary>
    ''' The logo's base64 on one line, without a data: prefix, padded to a multiple of four.
    ''' </summary>
    Public Shared Function FixBase64ForImage(text As String) As String
        Dim base64 As String = Regex.Replace(Regex.Replace(text, "^\s*data:[^,]*,", ""), "\s", "")
        Return base64.PadRight(((base64.Length + 3) \ 4) * 4, "="c)
    End Function

    ''' <summary>
    ''' True when version a is less than or equal to version b, dotted parts compared as numbers, a missing part as 0.
    ''' </summary>
    Public Shared Function VersionAIsLessThanOrEqualVersionB(a As String, b As String) As Boolean
        Dim partsA() As String = Split(a, ".")
        Dim partsB() As String = Split(b, ".")
        For i As Integer = 0 To Math.Max(partsA.Length, partsB.Length) - 1
            Dim numberA As Long = If(i < partsA.Length, CLng(partsA(i)), 0)
            Dim numberB As Long = If(i < partsB.Length, CLng(partsB(i)), 0)
            If numberA <> numberB Then
                Return numberA < numberB
            End If
        Next
        Return True
    End Function
End Class
