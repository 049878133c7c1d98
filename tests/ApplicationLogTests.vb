''' <summary>
''' Checks the static application log. Each writer appends one line per call to a file in the chosen
''' folder, named from the prefix and today's date. Each line starts with a millisecond timestamp
''' and a tag padded to eight characters. Exception reports carry the message, type and stack trace.
''' Because LogDirPath is shared static state, both tests point it at their own temp folder first.
''' </summary>
Public Class ApplicationLogTests
    ''' <summary>
    ''' Each test gets a new instance, so this GUID folder keeps files from other tests out of the
    ''' line count.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub WritesTaggedLinesIntoTheDailyFile()
        Directory.CreateDirectory(dir)
        ApplicationLog.LogDirPath = dir
        ApplicationLog.LogFilePrefix = "Tel"
        Assert.Equal(Path.Combine(dir, "Tel_" & Now.ToString("yyyyMMdd") & ".Log"), ApplicationLog.LogFilePath)

        ApplicationLog.WriteTraceLog("t")
        ApplicationLog.WriteWarningLog("w")
        ApplicationLog.WriteErrorLog("e")
        ApplicationLog.WriteDatabaseLog("d")
        ApplicationLog.WriteLog("LongerThan8", "x")

        Dim lines = File.ReadAllLines(ApplicationLog.LogFilePath)
        ' Tags shorter than eight characters are padded with spaces, while a longer tag, as in the
        ' last entry, is kept whole.
        Dim expected = {"[Trace   ]t", "[Warning ]w", "[Error   ]e", "[Database]d", "[LongerThan8]x"}
        Assert.Equal(expected.Length, lines.Length)
        For i = 0 To lines.Length - 1
            Assert.Matches("^\[\d{4}-\d\d-\d\d \d\d:\d\d:\d\d:\d{3} \]" & Regex.Escape(expected(i)) & "$", lines(i))
        Next
    End Sub

    <Fact>
    Public Sub ReportsAnExceptionAndFallsBackToTheProgramFolder()
        Directory.CreateDirectory(dir)
        ApplicationLog.LogDirPath = dir
        Try
            Throw New InvalidOperationException("boom")
        Catch ex As Exception
            ApplicationLog.WriteErrorLog(ex)
        End Try
        Dim report = File.ReadAllText(ApplicationLog.LogFilePath)
        Assert.Contains("[Error   ]ErrorMessage:boom", report)
        Assert.Contains("ErrorType:System.InvalidOperationException", report)
        Assert.Contains("ErrorStackTrace:", report)

        ' An empty folder falls back to the program's own directory, and LogFilePath follows it.
        ApplicationLog.LogDirPath = ""
        Assert.Equal(Telephone.My.MyProject.Application.Info.DirectoryPath, ApplicationLog.LogDirPath)
        Assert.Equal(ApplicationLog.LogDirPath, Path.GetDirectoryName(ApplicationLog.LogFilePath))
    End Sub
End Class
