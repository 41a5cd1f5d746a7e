' Watches WMI for newly created Win32_Process instances, polled every second, then queries each
' one again by process ID and raises ProcessCreated with its command line. Events arrive only
' after the inherited Start is called.
Imports System.Management

Namespace WhitelistCloudService.VBProcessWatcher
''' <summary>
''' 进程动态监控
''' </summary>
Public Class ProcessWatcher
    Inherits ManagementEventWatcher
    ''' <summary>
    ''' ProcessPath receives the full command line, not just the executable path.
    ''' </summary>
    Public Event ProcessCreated(ByVal ProcessPath As String)

    Private Shared ReadOnly ProcessQuery As String = "SELECT * FROM __InstanceCreationEvent WITHIN 1 WHERE TargetInstance ISA 'Win32_Process'"

    Public Sub New()
        Query.QueryLanguage = "WQL"
        Query.QueryString = String.Format(ProcessQuery)
        AddHandler Me.EventArrived, AddressOf _EventArrive
    End Sub

    ''' <summary>
    ''' 事件处理
    ''' </summary>
    Private Sub _EventArrive(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs)
        ' Only the new process's ID is read here; a second query fetches its live details.
        Dim pid As Integer = CInt(CType(e.NewEvent.Properties("TargetInstance").Value, ManagementBaseObject).Properties("ProcessID").Value)

        Using searcher As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE ProcessId =" & CStr(pid))
            Using mo As ManagementObject = searcher.[Get]().Cast(Of ManagementObject)().FirstOrDefault()
                ' A process that already exited, or has no command line, raises no event.
                If mo Is Nothing OrElse mo("CommandLine") Is Nothing Then
                    Return
                End If
                RaiseEvent ProcessCreated(mo("CommandLine").ToString())
            End Using
        End Using
    End Sub
End Class
End Namespace
