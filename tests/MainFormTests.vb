''' <summary>
''' Runs the real form against the Redis server named in the settings. A message published on a
''' fresh channel must show in LogBox and in today's log file. An empty channel name must show an
''' error while the form stays visible. Each test writes G_Subscribe on the shared settings object
''' before the form loads.
''' </summary>
Public Class MainFormTests
    Private ReadOnly settings As Telephone.My.MySettings = Telephone.My.MySettings.Default
    Private ReadOnly logFile As String = Path.Combine(Telephone.My.MyProject.Application.Info.DirectoryPath, "Log", Now.ToString("yyyy-MM-dd") & ".log")

    <Fact>
    Public Sub ShowsAndLogsAMessagePublishedOnTheSubscribeChannel()
        settings.G_Subscribe = "test-" & Guid.NewGuid().ToString("N")
        Dim form As New MainForm()
        form.Show()
        Dim publisher As New RedisSubscriber(settings.RedisConnection)
        Try
            ' Publishing returns how many subscribers received the message, so 1 means the form
            ' was subscribed by the time Show returned.
            Assert.Equal(1L, publisher.PublishMessage(settings.G_Subscribe, "hello"))
            Assert.True(Wait.Until(Function() form.LogBox.Text.Contains("[Info] " & settings.G_Subscribe & ": hello")))
            Assert.True(Wait.Until(Function() File.ReadAllText(logFile).Contains(settings.G_Subscribe & ": hello")))
        Finally
            form.Close()
        End Try
        ' Closing the form must have unsubscribed it, so nobody receives this message.
        Assert.Equal(0L, publisher.PublishMessage(settings.G_Subscribe, "after close"))
        publisher.CloseConnection()
    End Sub

    <Fact>
    Public Sub ShowsASubscribeFailureAndStaysOpen()
        settings.G_Subscribe = ""
        Dim form As New MainForm()
        form.Show()
        Try
            Assert.True(Wait.Until(Function() form.LogBox.Text.Contains("[Error] ")))
            Assert.True(form.Visible)
        Finally
            form.Close()
        End Try
    End Sub
End Class
