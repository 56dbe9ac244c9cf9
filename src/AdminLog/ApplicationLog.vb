' Appends timestamped, typed text lines to one log file per day. The file is named from
' LogDirPath, LogFilePrefix and the current date. All writes go through WriteLog(String, String),
' and a single shared lock serializes them within the process. Write errors go to the console and
' are not thrown.
Imports System.IO
Imports System.Text
Namespace AdminLog
Public NotInheritable Class ApplicationLog

    '日志文件目录
    Private Shared _logPath As String = My.Application.Info.DirectoryPath
    '日志文件前缀
    Private Shared _logFilePrefix As String = "Log"
    
    '日志文件所在的路径，如果需要修改默认日志的路径，赋值LogDirPath
    Private Shared _logFilePath As String = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath,
                                                              Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now)

    Private Shared ReadOnly LogLock As New Object

    Public Shared Property LogDirPath As String
        Get
            ' Only an empty string falls back to the application directory; any other value is
            ' used exactly as assigned.
            If Equals(_logPath, String.Empty) Then
                _logPath = My.Application.Info.DirectoryPath
            End If
            Return _logPath
        End Get
        Set(value As String)
            _logPath = value
            _logFilePath = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath, Path.DirectorySeparatorChar,
                                         LogFilePrefix, DateTime.Now)
        End Set
    End Property

    Public Shared Property LogFilePrefix As String
        Get
            Return _logFilePrefix
        End Get
        Set(value As String)
            _logFilePrefix = value
            _logFilePath = String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath,
                                         Path.DirectorySeparatorChar,
                                         LogFilePrefix, DateTime.Now)
        End Set
    End Property

    Public Shared ReadOnly Property LogFilePath As String
        Get
            Return _logFilePath
        End Get

    End Property


    Public Shared Sub WriteErrorLog(ByVal ex As Exception)
        Dim stringBuilder As New StringBuilder()
        ' Each field ends with CRLF and WriteLine adds one more, so every exception entry is
        ' followed by a blank line in the file.
        stringBuilder.Append(String.Format("ErrorMessage:{0}{1}", ex.Message, vbCrLf))
        stringBuilder.Append(String.Format("ErrorTime:{0}{1}", Now, vbCrLf))
        stringBuilder.Append(String.Format("ErrorSource:{0}{1}", ex.Source, vbCrLf))
        stringBuilder.Append(String.Format("ErrorType:{0}{1}", ex.GetType, vbCrLf))
        stringBuilder.Append(String.Format("ErrorTargetSite:{0}{1}", ex.TargetSite, vbCrLf))
        stringBuilder.Append(String.Format("ErrorStackTrace:{0}{1}", ex.StackTrace, vbCrLf))
        WriteLog(LogType.Error, stringBuilder.ToString())
    End Sub

    Public Shared Sub WriteErrorLog(ByVal msg As String)
        WriteLog(LogType.Error, msg.ToString)
    End Sub

    Public Shared Sub WriteTraceLog(ByVal msg As String)
        WriteLog(LogType.Trace, msg.ToString)
    End Sub

    Public Shared Sub WriteWarningLog(ByVal msg As String)
        WriteLog(LogType.Warning, msg.ToString)
    End Sub

    Public Shared Sub WriteDatabaseLog(ByVal msg As String)
        WriteLog(LogType.Database, msg.ToString)
    End Sub

    Public Shared Sub WriteLog(ByVal logType As String, ByVal msg As String)
        SyncLock LogLock
            Try
                Dim stringBuilder As New StringBuilder()
                ' A written line looks like [yyyy-MM-dd HH:mm:ss:fff ][Trace   ]text. The type is
                ' padded to 8 characters, but a longer type is not cut.
                stringBuilder.Append(String.Format("[{0}]", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss:fff ")))

                stringBuilder.Append(String.Format("[{0}]", logType.PadRight(8)))
                stringBuilder.Append(msg)

                ' AppendText creates the file if it is missing but not its directory. Because the
                ' date is taken per call, writes move to a new file when the day changes.
                Using sw As StreamWriter = File.AppendText(String.Format("{0}{1}{2}_{3:yyyyMMdd}.Log", LogDirPath,
                                                      Path.DirectorySeparatorChar, LogFilePrefix, DateTime.Now))
                    sw.WriteLine(stringBuilder.ToString)

                End Using
            Catch ex As Exception

                ' Failures such as a missing directory or a locked file drop this message and
                ' report only to the console.
                Console.WriteLine(String.Format("Uts WriteLog Error:{0}", ex.Message))
            End Try
        End SyncLock

    End Sub

    Public Shared Sub WriteLog(ByVal type As LogType, ByVal msg As String)
        WriteLog(type.ToString, msg)
    End Sub

    ''' <summary>
    ''' WriteLog(LogType, String) writes these names through ToString, so renaming a member changes
    ''' the text in the log; Database exactly fills the 8-character column.
    ''' </summary>
    Public Enum LogType
        Trace
        Warning
        [Error]
        Database
    End Enum

End Class
End Namespace
