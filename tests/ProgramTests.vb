''' <summary>
''' Copies the built program into a temp folder under a config that names a fresh channel and starts
''' it under mono. It then checks that a published message lands in that folder's log file while the
''' process keeps running.
''' </summary>
Public Class ProgramTests

    <Fact>
    Public Sub StartsAndSubscribesToTheChannelOfItsConfigFile()
        Dim built = AppDomain.CurrentDomain.BaseDirectory
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name In Directory.GetFiles(built, "*.dll").Append(Path.Combine(built, "Telephone.exe"))
            File.Copy(name, Path.Combine(dir, Path.GetFileName(name)))
        Next
        Dim channel = "test-" & Guid.NewGuid().ToString("N")
        Dim config = File.ReadAllText(Path.Combine(built, "Telephone.exe.config"))
        ' The regex fills the empty value element of the G_Subscribe setting, so the channel can
        ' reach the program only through its config file.
        File.WriteAllText(Path.Combine(dir, "Telephone.exe.config"),
                          Regex.Replace(config, "(name=""G_Subscribe""[^>]*>\s*)<value />", "$1<value>" & channel & "</value>"))

        Dim program = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(dir, "Telephone.exe") & """") With {.UseShellExecute = False})
        Dim publisher As New RedisSubscriber("localhost")
        Try
            ' Publishing is retried until one subscriber receives it, because the process needs
            ' time to start and subscribe; earlier messages reach no one.
            Assert.True(Wait.Until(Function() publisher.PublishMessage(channel, "hello") = 1))
            Dim logFile = Path.Combine(dir, "Log", Now.ToString("yyyy-MM-dd") & ".log")
            Assert.True(Wait.Until(Function() File.Exists(logFile) AndAlso File.ReadAllText(logFile).Contains(channel & ": hello")))
            Assert.False(program.HasExited)
        Finally
            ' The program has no other way to stop here, so it is killed even when an assertion
            ' failed.
            program.Kill()
            publisher.CloseConnection()
        End Try
    End Sub
End Class
