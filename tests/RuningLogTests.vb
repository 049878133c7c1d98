''' <summary>
''' Drives the run log against a RichTextBox on a shown form and a temp folder. It checks routing by
''' mode, level filtering and colour in the box, console output, survival of write failures, and
''' that concurrent adds are not lost. Nodes are written on the log's own thread, so the tests poll
''' with Wait.Until, which pumps messages on the thread that owns the box. Dispose ends the log
''' thread after each test.
''' </summary>
Public Class RuningLogTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly form As New Form()
    Private ReadOnly box As New RichTextBox()
    Private ReadOnly log As RuningLog

    Public Sub New()
        form.Controls.Add(box)
        form.Show()
        log = New RuningLog(box, dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        log.CloseThread()
        form.Close()
    End Sub

    Private Function FileText() As String
        Dim name = Path.Combine(dir, Now.ToString("yyyy-MM-dd") & ".log")
        Return If(File.Exists(name), File.ReadAllText(name), "")
    End Function

    <Fact>
    Public Sub SendsEachNodeWhereItsModeSays()
        log.AddLogNode(New LogNode("to file", RuningLog.LogType.e_info, RuningLog.LogMode.e_file))
        log.AddLogNode(New LogNode("to box", RuningLog.LogType.e_Error, RuningLog.LogMode.e_RichTextBox))
        log.AddLogNode(New LogNode("to both", RuningLog.LogType.e_warning, RuningLog.LogMode.e_fileandRichTextBox))

        Assert.True(Wait.Until(Function() box.Text.Contains("to both")))
        ' The file gets only the file modes, one timestamped line each ending in CRLF, with the
        ' type written as [Info] or [Warning].
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d:\d{3} \[Info\] to file\r\n\S+ \S+ \[Warning\] to both\r\n$", FileText())
        Assert.Matches("^\S+ \S+ \[Error\] to box\r?\n\S+ \S+ \[Warning\] to both\r?\n$", box.Text)

        log.CloseThread()
        Assert.True(log.LogThread.Join(5000))
    End Sub

    <Fact>
    Public Sub BoxDropsNodesBelowTheLevelAndColoursTheRest()
        ' With the level at Error, the info node still reaches the file but not the box, so the
        ' level filter applies only to the box.
        log.LogLevel = RuningLog.LogType.e_Error
        log.AddLogNode(New LogNode("info", RuningLog.LogType.e_info, RuningLog.LogMode.e_fileandRichTextBox))
        Dim node As New LogNode("plain", RuningLog.LogType.e_Error, RuningLog.LogMode.e_RichTextBox)
        ' Without time and type prefixes the box shows the bare text, so its first five characters
        ' are the node's own and carry its red colour.
        node.SetShowTime(False)
        node.SetShowType(False)
        node.SetLogColor(Color.Red)
        log.AddLogNode(node)

        Assert.True(Wait.Until(Function() box.Text <> ""))
        Assert.Equal("plain", box.Text.TrimEnd())
        Assert.Contains("[Info] info", FileText())
        box.Select(0, 5)
        Assert.Equal(Color.Red.ToArgb(), box.SelectionColor.ToArgb())
    End Sub

    <Fact>
    Public Sub WritesConsoleModesAndDropsAnUnknownMode()
        Dim console As New StringWriter()
        Dim before = System.Console.Out
        System.Console.SetOut(console)
        Try
            ' 99 matches no LogMode value, so the node goes nowhere, and the nodes after it are
            ' still handled.
            log.AddLogNode(New LogNode("lost", RuningLog.LogType.e_info, 99))
            log.AddLogNode(New LogNode("both", RuningLog.LogType.e_info, RuningLog.LogMode.e_fileandconsole))
            log.AddLogNode(New LogNode("all", RuningLog.LogType.e_info, RuningLog.LogMode.e_both))
            Assert.True(Wait.Until(Function() box.Text <> ""))
        Finally
            System.Console.SetOut(before)
        End Try
        ' Console output is the bare text, one line per node, and e_both also reaches the box.
        Assert.Equal({"both", "all"}, console.ToString().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        Assert.DoesNotContain("lost", FileText())
        Assert.Contains("[Info] all", box.Text)
    End Sub

    <Fact>
    Public Sub DropsWhatCannotBeWrittenAndGoesOn()
        ' A file sitting at the folder's path makes the file write fail, yet the box entry still
        ' appears.
        File.WriteAllText(dir, "")
        log.AddLogNode(New LogNode("no folder", RuningLog.LogType.e_info, RuningLog.LogMode.e_fileandRichTextBox))
        Assert.True(Wait.Until(Function() box.Text.Contains("no folder")))
        File.Delete(dir)
        Directory.CreateDirectory(dir)
        ' An exclusive lock on today's file makes the next write fail the same way.
        Using locked As New FileStream(Path.Combine(dir, Now.ToString("yyyy-MM-dd") & ".log"), FileMode.Create, FileAccess.Write, FileShare.None)
            log.AddLogNode(New LogNode("locked", RuningLog.LogType.e_info, RuningLog.LogMode.e_fileandRichTextBox))
            Assert.True(Wait.Until(Function() box.Text.Contains("locked")))
        End Using
        Assert.True(log.LogThread.IsAlive)
        ' Neither failed write left text in the file, and the log thread kept running.
        Assert.Equal("", FileText())
    End Sub

    <Fact>
    Public Sub KeepsEveryNodeAddedFromManyThreads()
        ' With the thread stopped, nothing drains the queue, so its count shows every add.
        log.CloseThread()
        Assert.True(log.LogThread.Join(5000))
        Dim node As New LogNode("n", RuningLog.LogType.e_info, RuningLog.LogMode.e_console)
        Threading.Tasks.Parallel.For(0, 4, Sub(i)
                                               For n = 1 To 100000
                                                   log.AddLogNode(node)
                                               Next
                                           End Sub)
        ' Four threads each adding 100000 times must leave exactly 400000 entries, with the same
        ' node queued every time.
        Assert.Equal(400000, log.logQueue.Count)
    End Sub
End Class
