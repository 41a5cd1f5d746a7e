Imports System.IO

Namespace WhitelistCloudService
''' <summary>
''' The program's developer log: one line an entry, appended to DeveloperLog.txt beside the running program.
''' </summary>
Public Class DeveloperLog
    ''' <summary>
    ''' One shared lock serializes appends from every thread in this process, so entries do not
    ''' interleave.
    ''' </summary>
    Private Shared ReadOnly LogLock As New Object()

    ''' <summary>
    ''' The path is fixed once from the application's base directory, not from the current
    ''' directory.
    ''' </summary>
    Public Shared ReadOnly Property LogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DeveloperLog.txt")

    Public Shared Sub LogError(ByVal message As String)
        Write("ERROR", message)
    End Sub

    Public Shared Sub LogInfo(ByVal message As String)
        Write("INFO", message)
    End Sub

    ''' <summary>
    ''' String.Format runs before Write, so a bad format or too few arguments throws here and
    ''' nothing is logged.
    ''' </summary>
    Public Shared Sub LogDebug(ByVal format As String, ByVal ParamArray args() As Object)
        Write("DEBUG", String.Format(format, args))
    End Sub

    Private Shared Sub Write(ByVal level As String, ByVal message As String)
        SyncLock LogLock
            Try
                ' Each entry is one line: a millisecond timestamp, the level, then the message. A
                ' message that contains newlines spans several lines.
                File.AppendAllText(LogFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & level & " " & message & Environment.NewLine)
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        End SyncLock
    End Sub
End Class
End Namespace
