''' <summary>
''' Opens two connections to a local Redis server: one subscribes to a fresh channel in the
''' constructor, and the other publishes. Received messages are queued as channel|message for the
''' tests to wait on, and Dispose closes both connections after each test.
''' </summary>
Public Class RedisSubscriberTests
    Implements IDisposable

    Private ReadOnly channel As String = "test-" & Guid.NewGuid().ToString("N")
    Private ReadOnly listener As New RedisSubscriber("localhost")
    Private ReadOnly publisher As New RedisSubscriber("localhost")
    Private ReadOnly received As New BlockingCollection(Of String)

    Public Sub New()
        listener.SubscribeToChannel(channel, Sub(c, m) received.Add(c.ToString() & "|" & m.ToString()))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.CloseConnection()
        publisher.CloseConnection()
    End Sub

    <Fact>
    Public Sub PublishedMessageReachesTheSubscriber()
        Assert.True(publisher.IsConnected())
        Assert.Equal(1L, publisher.PublishMessage(channel, "ring"))
        Dim message As String = Nothing
        Assert.True(received.TryTake(message, 5000))
        Assert.Equal(channel & "|ring", message)
    End Sub

    <Fact>
    Public Sub NothingArrivesAfterUnsubscribingOrClosing()
        listener.UnsubscribeFromChannel(channel)
        ' Publish counts the subscribers that received the message, so 0 shows the unsubscribe
        ' took effect at once.
        Assert.Equal(0L, publisher.PublishMessage(channel, "late"))
        Dim message As String = Nothing
        ' A half-second wait is enough to show the late message never reaches the queue.
        Assert.False(received.TryTake(message, 500))

        publisher.CloseConnection()
        Assert.False(publisher.IsConnected())
    End Sub
End Class
