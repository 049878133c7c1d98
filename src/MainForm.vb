''' <summary>
''' Creates a run log that writes to LogBox and to a Log folder beside the program, then subscribes
''' to the configured Redis channel and logs each message as info to both places. On close, it
''' unsubscribes, closes the connection and ends the log thread.
''' </summary>
Public Class MainForm
    Private runLog As RuningLog
    Private redis As RedisSubscriber

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        runLog = New RuningLog(LogBox, My.Application.Info.DirectoryPath & "\Log")
        Try
            redis = New RedisSubscriber(My.Settings.RedisConnection)
            ' 收到的消息显示在窗口并写入日志文件
            redis.SubscribeToChannel(My.Settings.G_Subscribe,
                Sub(channel, message) runLog.AddLogNode(New LogNode(channel.ToString() & ": " & message.ToString(), RuningLog.LogType.e_info, RuningLog.LogMode.e_fileandRichTextBox)))
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
            runLog.AddLogNode(New LogNode(ex.Message, RuningLog.LogType.e_Error, RuningLog.LogMode.e_fileandRichTextBox))
            ' A failed subscribe leaves the form open with the error shown. Setting redis to
            ' Nothing makes the closing handler skip unsubscribing.
            If redis IsNot Nothing Then redis.CloseConnection()
            redis = Nothing
        End Try
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If redis IsNot Nothing Then
            redis.UnsubscribeFromChannel(My.Settings.G_Subscribe)
            redis.CloseConnection()
        End If
        runLog.CloseThread()
    End Sub
End Class
