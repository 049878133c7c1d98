' Appends timestamped, type-tagged lines to a per-day log file whose directory and prefix are set
' through shared properties. Every convenience writer ends in WriteLog(String, String), which
' formats the entry, takes a shared lock, then opens, appends to and closes the file. The file
' name is rebuilt from LogDirPath, LogFilePrefix and the current date on every write, so output
' moves to a new file each day, while the cached LogFilePath changes only when a setter runs.
Imports System.IO
Imports System.Text

Namespace AdminLog
Public NotInheritable Class ApplicationLog
#Region "变量/属性/索引"

    ''' <summary>
    ''' Log文件存放路径
    ''' </summary>
    Private Shared _logDirPath As String = My.Application.Info.DirectoryPath

    ''' <summary>
    ''' 获取或设置Log文件存放路径
    ''' </summary>
    Public Shared Property LogDirPath() As String
        Get
            ' Only an exact empty string falls back to the application directory, because
            ' Object.Equals does not treat Nothing as equal to String.Empty.
            If Object.Equals(_logDirPath, String.Empty) Then
                _logDirPath = My.Application.Info.DirectoryPath
            End If
            Return _logDirPath
        End Get
        Set(ByVal value As String)
            _logDirPath = value
            ' The path is built through the LogDirPath getter, so setting an empty string still
            ' gives a path in the application directory; with prefix "Log" that is
            ' "<appdir>\Log_yyyyMMdd.Log".
            _logFilePath = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath, Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now)
        End Set
    End Property

    ''' <summary>
    ''' Log文件前辍名称
    ''' </summary>
    Private Shared _logFilePrefix As String = "Log"

    ''' <summary>
    ''' 获取或设置Log文件前辍名称
    ''' </summary>
    Public Shared Property LogFilePrefix() As String
        Get
            Return _logFilePrefix
        End Get
        Set(ByVal value As String)
            _logFilePrefix = value
            _logFilePath = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath, Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now)
        End Set
    End Property

    ''' <summary>
    ''' Log文件全路径
    ''' </summary>
    Private Shared _logFilePath As String = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath, Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now)

    ''' <summary>
    ''' 获取Log文件全路径
    ''' </summary>
    Public Shared ReadOnly Property LogFilePath() As String
        Get
            ' This keeps the date from the last setter call or from class start-up, so after
            ' midnight it can still name the previous day's file while writes already go to the
            ' new one.
            Return _logFilePath
        End Get
    End Property

    ''' <summary>
    ''' Log文件同步锁
    ''' </summary>
    Private Shared ReadOnly LogLock As New Object()

    ''' <summary>
    ''' 日志类型
    ''' </summary>
    Enum LogType
        ''' <summary>
        ''' WriteLog(LogType, String) turns these names into the type column with ToString, so
        ''' renaming a member changes the log text.
        ''' </summary>
        Trace
        Warning
        [Error]
        Database
    End Enum

#End Region

#Region "函数/事件"

    ''' <summary>
    ''' 写入错误日志
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal ex As Exception)
        Dim sbException As New StringBuilder
        sbException.Append(String.Format("ErrorMessage:{0}{1}", ex.Message, vbCrLf))
        sbException.Append(String.Format("ErrorTime:{0}{1}", Now, vbCrLf))
        sbException.Append(String.Format("ErrorSource:{0}{1}", ex.Source, vbCrLf))
        sbException.Append(String.Format("ErrorType:{0}{1}", ex.GetType(), vbCrLf))
        sbException.Append(String.Format("ErrorTargetSite:{0}{1}", ex.TargetSite, vbCrLf))
        sbException.Append(String.Format("ErrorStackTrace:{0}{1}", ex.StackTrace, vbCrLf))
        ' Each field ends in CRLF and WriteLine adds another, so a blank line follows the block,
        ' and the first field shares its line with the timestamp and type header.
        WriteLog(LogType.Error, sbException.ToString())
    End Sub

    ''' <summary>
    ''' 写入错误日志
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal msg As String)
        WriteLog(LogType.Error, msg.ToString())
    End Sub

    ''' <summary>
    ''' 写入跟踪日志
    ''' </summary>
    Public Shared Sub WriteTraceLog(ByVal msg As String)
        WriteLog(LogType.Trace, msg.ToString())
    End Sub

    ''' <summary>
    ''' 写入警告日志
    ''' </summary>
    Public Shared Sub WriteWarningLog(ByVal msg As String)
        WriteLog(LogType.Warning, msg.ToString())
    End Sub

    ''' <summary>
    ''' 写入数据库日志
    ''' </summary>
    Public Shared Sub WriteDatabaseLog(ByVal msg As String)
        WriteLog(LogType.Database, msg.ToString())
    End Sub

    ''' <summary>
    ''' 写入日志文件
    ''' </summary>
    Public Shared Sub WriteLog(ByVal logType As String, ByVal msg As String)
        ' Serialises writers within this process, so lines from concurrent threads do not
        ' interleave.
        SyncLock LogLock
            Try
                Dim sbEntry As New StringBuilder
                sbEntry.Append(String.Format("[{0}]", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss:fff ")))
                ' PadRight(8) aligns the column, so "Trace" becomes "Trace   " and "Database"
                ' fills it exactly. Longer text is not cut.
                sbEntry.Append(String.Format("[{0}]", logType.PadRight(8)))
                sbEntry.Append(msg)
                Using sw As StreamWriter = File.AppendText(String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath, Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now))
                    sw.WriteLine(sbEntry.ToString())
                End Using
            Catch ex As Exception
                ' Failures are only echoed to the console, so a logging error never reaches the
                ' caller.
                Console.WriteLine(String.Format("Uts WriteLog Error:{0}", ex.Message))
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' 写入日志文件
    ''' </summary>
    Public Shared Sub WriteLog(ByVal type As LogType, ByVal msg As String)
        WriteLog(type.ToString(), msg)
    End Sub

#End Region

End Class
End Namespace
