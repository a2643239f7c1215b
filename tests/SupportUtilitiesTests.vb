''' <summary>
''' Checks the SupportUtilities helpers with fixed inputs and the form's choice of messages by
''' language. No test needs the server, and the settings-file test creates and deletes its own
''' temporary file.
''' </summary>
Public Class SupportUtilitiesTests
    <Fact>
    Public Sub VersionsCompareAsNumbersWithMissingPartsAsZero()
        Assert.True(SupportUtilities.VersionAIsLessThanOrEqualVersionB("6.3.0", "6.4.0"))
        Assert.True(SupportUtilities.VersionAIsLessThanOrEqualVersionB("6.4", "6.4.0"))
        ' Parts compare as numbers, so at the second part 10 beats 9.
        Assert.False(SupportUtilities.VersionAIsLessThanOrEqualVersionB("6.10.0", "6.9.0"))
        ' The first two parts are equal, the missing third counts as 0 against 0, and the fourth
        ' is 1 against 0.
        Assert.False(SupportUtilities.VersionAIsLessThanOrEqualVersionB("6.4.0.1", "6.4"))
    End Sub

    <Fact>
    Public Sub ParameterValueComesFromItsNameOrTheDefault()
        ' The name is given with its dash and is matched with the colon, ignoring case.
        Assert.Equal("vi", SupportUtilities.getValueOfParam("-id:12 -language:vi -nomutex", "-language", Nothing))
        Assert.Equal("12", SupportUtilities.getValueOfParam("-id:12 -language:vi", "-id", Nothing))
        Assert.Equal("en", SupportUtilities.getValueOfParam("-id:12 -nomutex", "-language", "en"))
    End Sub

    <Fact>
    Public Sub SettingsFileGivesItsKeyValueLines()
        Dim file As String = Path.GetTempFileName()
        ' The section line has no "=" and is skipped. Spaces around "=" are trimmed. Only the
        ' first "=" splits the line, so "ab+c==" stays whole.
        IO.File.WriteAllText(file, "[QuickSupport]" & vbCrLf & "QSID = 12" & vbCrLf & "SumCheck=ab+c==" & vbCrLf)
        Dim settings As Dictionary(Of String, String) = SupportUtilities.ReadMultilineStringSetting(file)
        IO.File.Delete(file)
        Assert.Equal("12", settings("QSID"))
        Assert.Equal("ab+c==", settings("SumCheck"))
        Assert.Equal(2, settings.Count)
    End Sub

    <Fact>
    Public Sub LogoBase64LosesPrefixAndLineBreaksAndIsPadded()
        ' With the prefix and CR LF removed, 7 characters remain, so one "=" pads the value to 8.
        Assert.Equal("iVBORw0=", SupportUtilities.FixBase64ForImage("data:image/png;base64,iVBO" & vbCrLf & "Rw0"))
        ' 6 characters round up to (6 + 3) \ 4 × 4 = 8, so two "=" are added.
        Assert.Equal("iVBORw==", SupportUtilities.FixBase64ForImage("iVBORw"))
    End Sub

    <Fact>
    Public Sub FormPicksItsMessagesByLanguage()
        Using form As New QuickSupportForm()
            form.SetMessages("vi")
            Assert.StartsWith("Xin vui lòng chờ", form.StatusMessages(3))
            ' Calling SetMessages again replaces the list, so switching back to "en" changes entry
            ' 3.
            form.SetMessages("en")
            Assert.StartsWith("Please wait", form.StatusMessages(3))
        End Using
    End Sub
End Class
