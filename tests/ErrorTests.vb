' The checks that stop a conversion: each ends with its message, and nothing is written.
Public Class ErrorTests
    ''' <summary>
    ''' Runs a conversion that must stop early: the message list stays empty, and the message box
    ''' texts are returned for the caller to check.
    ''' </summary>
    Private Shared Function Stopped(input As String, marks As String) As List(Of String)
        Dim messages As List(Of String) = Nothing
        Using form = Convert(input, marks, messages)
            Assert.Empty(form.lstMessage.Items)
        End Using
        Return messages
    End Function

    <Fact>
    Public Sub EmptyOrMissingInputFileIsReported()
        Assert.Contains("入力ファイルが見つかりません。", Stopped("", "*"))
        ' A path in an existing folder whose file does not exist, checked after the empty path.
        Dim missing = Path.Combine(Path.GetDirectoryName(WriteInput()), "none.csv")
        Assert.Contains("入力ファイルが見つかりません。", Stopped(missing, "*"))
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(missing), "HL_WW10k.csv")))
    End Sub

    <Fact>
    Public Sub EmptyQslMarkIsReported()
        Dim input = WriteInput("")
        Assert.Equal({"QSL受領マークが空白です。"}, Stopped(input, ""))
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(input), "HL_WW10k.csv")))
    End Sub

    <Fact>
    Public Sub OutputHeldOpenElsewhereIsReportedAndKept()
        Dim input = WriteInput("")
        Dim output = Path.Combine(Path.GetDirectoryName(input), "HL_WW10k.csv")
        File.WriteAllText(output, "old")
        ' FileShare.None holds the output exclusively, so the conversion cannot open it while the
        ' stream is open.
        Using held As New FileStream(output, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Contains("出力ファイルが他のアプリで使われています。", Stopped(input, "*"))
        End Using
        Assert.Equal("old", File.ReadAllText(output))

        Dim form As New frmMain()
        ' Once the stream is closed the output counts as free, and a path that does not exist also
        ' counts as unlocked.
        Assert.False(form.IsFileLocked(output))
        Assert.False(form.IsFileLocked(input & ".none"))
    End Sub
End Class
