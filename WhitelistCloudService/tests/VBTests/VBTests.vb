Imports System.Collections.Concurrent
Imports System.Diagnostics
Imports System.IO
Imports WhitelistCloudService
Imports WhitelistCloudService.VBProcessWatcher
Imports Xunit

Namespace VBTests
''' <summary>
''' Each test gets a new instance, so each gets its own temp folder as the firewall directory.
''' </summary>
Public Class FirewallTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "VBTests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("WHITELISTCLOUD_FIREWALL_DIR", folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' FirewallMode is shared state, so it is reset to its default to keep one test's mode from
        ' leaking into the next.
        AgentSettings.FirewallMode = AgentSettings.FirewallModeOutbound
        Directory.Delete(folder, True)
    End Sub

    Private Function Rules() As String()
        Dim file As String = Path.Combine(folder, "firewall.txt")
        ' Skip(1) drops the first line, which holds the enabled state, leaving only rule lines.
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file).Skip(1).ToArray(), New String() {})
    End Function

    <Fact>
    Public Sub CheckAddFirewallRuleFollowsTheModeAndSkipsABareName()
        AgentSettings.FirewallMode = AgentSettings.FirewallModeBoth
        ' A bare file name is accepted and returns True, but no rule is written.
        Assert.True(Firewall.CheckAddFirewallRule("tool.exe"))
        Assert.Empty(Rules())

        Assert.True(Firewall.CheckAddFirewallRule("C:\Apps\tool.exe"))
        ' Both mode writes two rules, and their third tab field holds directions 1 and 2, the
        ' inbound and outbound codes.
        Assert.Equal({"1", "2"}, Rules().Select(Function(r) r.Split(ControlChars.Tab)(2)).OrderBy(Function(d) d).ToArray())

        Assert.True(Firewall.CheckRemoveFirewallRule("C:\Apps\tool.exe"))
        Assert.Empty(Rules())
    End Sub
End Class

Public Class ProcessWatcherTests
    <Fact>
    Public Sub ProcessCreatedReportsANewProcessCommandLine()
        ' The handler may run on another thread, so a BlockingCollection hands command lines to
        ' the test thread.
        Dim seen As New BlockingCollection(Of String)()
        Using watcher As New ProcessWatcher()
            AddHandler watcher.ProcessCreated, Sub(commandLine) seen.Add(commandLine)
            watcher.Start()
            ' The unusual "4.25" argument makes this process's command line easy to tell apart
            ' from others that start meanwhile.
            Using sleep As Process = Process.Start(New ProcessStartInfo("sleep", "4.25") With {.UseShellExecute = False})
                Dim commandLine As String = Nothing
                Do
                    ' Each take waits up to 5 seconds. The loop skips reports for other processes
                    ' until this one appears.
                    Assert.True(seen.TryTake(commandLine, 5000), "no new process reported")
                Loop Until commandLine.EndsWith("sleep 4.25")
                sleep.Kill()
            End Using
            watcher.Stop()
        End Using
    End Sub
End Class
End Namespace
