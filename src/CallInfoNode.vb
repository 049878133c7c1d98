''' <summary>
''' Data for one call; strings default to Nothing and times to 0.
''' </summary>
Public Class CallInfoNode

    ''' <summary>
    ''' 电话号码
    ''' </summary>
    Public Property PhoneNumber As String

    ''' <summary>
    ''' 呼叫者姓名
    ''' </summary>
    Public Property CallerName As String
    ''' <summary>
    ''' 内容或者备注
    ''' </summary>
    Public Property Content As String
    ''' <summary>
    ''' 第一个操作时间
    ''' </summary>
    Public Property StartingPoint As Int64
    ''' <summary>
    ''' 超最后一个操作时间
    ''' </summary>
    Public Property DeadLine As Int64
    ''' <summary>
    ''' 呼入还是呼出
    ''' </summary>
    Public Property Type As String

End Class
