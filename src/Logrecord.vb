' Callers build a LogNode and pass it to AddLogNode, which enqueues it under the queue lock. The
' constructor starts a background thread that polls the queue, takes one node at a time and sends
' it by its LogMode to a daily log file, the console, the RichTextBox or a mix of them.
' RichTextBox output is run on the control's own thread through Invoke and applies the node's
' color and font. Both the file and RichTextBox outputs prefix the type tag first and then the
' timestamp, so a line reads as timestamp, tag, text.
Imports System.IO
Imports System.Threading

Public Class RuningLog
    ''' <summary>
    ''' Only WriteRichTextBox checks this, against the numeric LogType: 0 shows every type, while 2
    ''' shows e_Error (2) and e_warning (3) but hides e_info (1) and e_none (0). File and console
    ''' output ignore it.
    ''' </summary>
    Public LogLevel As Integer = 0
    Public logQueue As New Queue(Of LogNode)
    Public RichTextBox As RichTextBox
    Public LogDirPath As String
    Public LogThread As Threading.Thread
    Public Sub New(ric As RichTextBox, logDir As String)
        LogDirPath = logDir
        RichTextBox = ric
        logQueue = New Queue(Of LogNode)
        ' The thread starts here, so nodes added right after construction are already handled.
        LogThread = New Thread(AddressOf LogThreadFunc)
        LogThread.Start()
    End Sub
    Public Sub LogThreadFunc()
        ' Each pass handles at most one node and then sleeps 10 ms, so a backlog drains at about
        ' 100 nodes per second.
        While (True)
            If (logQueue.Count > 0)
                Dim node As LogNode
                ' AddLogNode is called from other threads, so the queue is only changed under its lock.
                SyncLock logQueue
                    node = logQueue.Dequeue()
                End SyncLock
                ' A LogMode value outside the enum matches no case, and the node is dropped.
                Select Case node.LogMode
                    Case LogMode.e_file
                        WriteLog(node)
                    Case LogMode.e_console
                        Console.WriteLine(node.LogText)
                    Case LogMode.e_RichTextBox
                        WriteRichTextBox(node)
                    Case LogMode.e_fileandconsole
                        WriteLog(node)
                        Console.WriteLine(node.LogText)
                    Case LogMode.e_fileandRichTextBox
                        WriteLog(node)
                        WriteRichTextBox(node)
                    Case LogMode.e_consoleandRichTextBox
                        Console.WriteLine(node.LogText)
                        WriteRichTextBox(node)
                    Case LogMode.e_both
                        WriteLog(node)
                        Console.WriteLine(node.LogText)
                        WriteRichTextBox(node)
                End Select
            End If
            Threading.Thread.Sleep(10)
        End While
    End Sub
    Public Sub AddLogNode(node As LogNode)
        SyncLock logQueue
            logQueue.Enqueue(node)
        End SyncLock
    End Sub
    Public Sub CloseThread()
        If (Not IsNothing(LogThread) And LogThread.IsAlive)
            LogThread.Abort()
        End If
    End Sub
    Public Enum LogMode
        e_file
        e_console
        e_RichTextBox
        e_fileandconsole
        e_fileandRichTextBox
        e_consoleandRichTextBox
        e_both
    End Enum
    Public Enum LogType
        e_none
        e_info
        e_Error
        e_warning
    End Enum
    Public Delegate Sub dWriteRichTextBox(node As LogNode)
    Public Sub WriteRichTextBox(node As LogNode)
        If (IsNothing(RichTextBox)) Then
            Exit Sub
        End If
        ' Invoke blocks the log thread until the UI thread has run this same method, where
        ' InvokeRequired is False and the else branch does the work.
        If (RichTextBox.InvokeRequired) Then
            RichTextBox.Invoke(New dWriteRichTextBox(AddressOf WriteRichTextBox), node)
        Else
            If (LogLevel <= node.LogType) Then
                ' The start position is taken before appending, so the selection covers exactly
                ' the new text and the color and font apply only to it. Setting SelectionLength to
                ' 0 then leaves an empty selection at the start of that text.
                Dim pos = RichTextBox.Text.Length
                ' The line break is added before the prefixes here, while WriteLog adds it only
                ' when it writes.
                Dim text As String = node.LogText & vbCrLf
                If (node.ShowType) Then
                    text = AddLogType(text, node.LogType)
                End If
                If (node.ShowTime) Then
                    text = AddTimeStamps(text)
                End If
                RichTextBox.AppendText(text)
                RichTextBox.Select(pos, text.Length)
                RichTextBox.SelectionColor = node.LogColor
                RichTextBox.SelectionFont = node.LogFont
                RichTextBox.SelectionLength = 0
            End If
        End If
    End Sub
    Public Sub WriteLog(node As LogNode)
        If (Not (Directory.Exists(LogDirPath))) Then
            ' A folder or file that can't be made or written (a lock held by another process) drops
            ' the message, and the log thread goes on.
            Try
                Directory.CreateDirectory(LogDirPath)
            Catch ex As Exception
                Exit Sub
            End Try
        End If
        ' There is one file per local calendar day, named like yyyy-MM-dd.log inside LogDirPath.
        Dim fileName As String = Now.ToString("yyyy-MM-dd") & ".log"
        If (Not (File.Exists(LogDirPath & "\" & fileName))) Then
            Try
                ' Dispose frees the handle from File.Create before AppendAllText opens the file.
                File.Create(LogDirPath & "\" & fileName).Dispose()
            Catch ex As Exception
                Exit Sub
            End Try
        End If
        Dim text As String = node.LogText
        If (node.ShowType) Then
            text = AddLogType(text, node.LogType)
        End If
        If (node.ShowTime) Then
            text = AddTimeStamps(text)
        End If
        Try
            File.AppendAllText(LogDirPath & "\" & fileName, text & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Milliseconds follow the seconds after a colon, as in HH:mm:ss:fff.
    ''' </summary>
    Public Shared Function AddTimeStamps(str As String) As String
        Return Now.ToString("yyyy-MM-dd HH:mm:ss:fff") & " " & str
    End Function
    ''' <summary>
    ''' Any value not listed, including e_none and numbers outside the enum, returns the text
    ''' unchanged.
    ''' </summary>
    Public Shared Function AddLogType(str As String, typeOfLog As LogType) As String
        Select Case typeOfLog
            Case LogType.e_info
                Return "[Info] " & str
            Case LogType.e_Error
                Return "[Error] " & str
            Case LogType.e_warning
                Return "[Warning] " & str
            Case Else
                Return str
        End Select
    End Function
End Class
Public Class LogNode
    Public LogType As RuningLog.LogType
    Public LogText As String
    Public LogTime As DateTime
    Public LogMode As RuningLog.LogMode
    ''' <summary>
    ''' The color and font are used only by the RichTextBox output.
    ''' </summary>
    Public LogColor As Color
    Public LogFont As Font
    Public ShowTime As Boolean = True
    Public ShowType As Boolean = True
    ''' <summary>
    ''' The integers are cast to the enums without a range check, so an out-of-range type gets no
    ''' tag and an out-of-range mode is never written.
    ''' </summary>
    Public Sub New(logtxt As String, nLogType As Integer, nLogMode As Integer)
        LogText = logtxt
        LogType = CType(nLogType, RuningLog.LogType)
        LogMode = CType(nLogMode, RuningLog.LogMode)
        LogFont = New Font("宋体", 9)
        LogColor = Color.Black
        ShowTime = True
        ShowType = True
    End Sub
    Public Sub SetLogColor(color As Color)
        LogColor = color
    End Sub
    Public Sub SetLogFont(font As Font)
        LogFont = font
    End Sub
    Public Sub SetShowTime(bShowTime As Boolean)
        ShowTime = bShowTime
    End Sub
    Public Sub SetShowType(bShowType As Boolean)
        ShowType = bShowType
    End Sub
End Class
