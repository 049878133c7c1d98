' Wraps one StackExchange.Redis connection for publish/subscribe messaging, logging each action to
' the console. The constructor connects once and keeps a database handle and a subscriber.
' Publishing, subscribing and unsubscribing all go through that one subscriber. CloseConnection
' ends the shared connection, and IsConnected reports its current state.
Imports StackExchange.Redis ' 需要安装NuGet 包：Install-Package StackExchange.Redis
Public Class RedisSubscriber
    Private ReadOnly connection As ConnectionMultiplexer
    Private ReadOnly db As IDatabase
    Private ReadOnly subscriber As ISubscriber

    ' 连接到Redis服务器
    Public Sub New(connectionString As String)
        ' 使用传入的连接字符串连接到 Redis 服务器
        connection = ConnectionMultiplexer.Connect(connectionString)
        db = connection.GetDatabase()
        subscriber = connection.GetSubscriber()
    End Sub

    ' 发布消息到指定的频道或队列
    Public Function PublishMessage(channelName As String, message As String) As Long
        ' Publish returns how many clients received the message, so 0 means nobody was subscribed
        ' to the channel at that moment.
        Dim receivers As Long = subscriber.Publish(channelName, message)
        Console.WriteLine($"已发布消息到 {channelName}: {message}, 被订阅者接收次数: {receivers}")
        Return receivers
    End Function

    ' 订阅特定的频道并传入回调函数以处理接收到的消息
    Public Sub SubscribeToChannel(channelName As String, messageHandler As Action(Of RedisChannel, RedisValue))
        ' The caller's handler runs inside this lambda for each incoming message, and the lambda
        ' then returns an already completed task.
        subscriber.Subscribe(channelName, Function(channel As RedisChannel, message As RedisValue)
                                              messageHandler(channel, message)
                                              Return Task.CompletedTask
                                          End Function)
        Console.WriteLine($"已订阅频道: {channelName}")
    End Sub

    ' 取消订阅频道
    Public Sub UnsubscribeFromChannel(channelName As String)
        subscriber.Unsubscribe(channelName)
        Console.WriteLine($"已取消订阅频道: {channelName}")
    End Sub

    ' 关闭连接
    Public Sub CloseConnection()
        ' Closes the multiplexer that the subscriber shares, so further publish or subscribe calls
        ' go through a closed connection.
        connection.Close()
    End Sub

    ' 获取连接状态
    Public Function IsConnected() As Boolean
        Return connection.IsConnected
    End Function
End Class
