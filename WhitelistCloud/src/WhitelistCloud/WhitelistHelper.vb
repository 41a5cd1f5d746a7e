Imports System.Threading

Namespace WhitelistCloud
''' <summary>
''' Runs the window's whitelist work off the UI thread and tells whether any of it is still running.
''' </summary>
Public Class WhitelistHelper
    Private _running As Integer

    Public Function IsBusy() As Boolean
        Return Volatile.Read(_running) > 0
    End Function

    Public Async Function RunAsync(work As Action) As Task
        Interlocked.Increment(_running)
        Try
            Await Task.Run(work)
        Finally
            Interlocked.Decrement(_running)
        End Try
    End Function
End Class
End Namespace
