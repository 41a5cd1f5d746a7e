Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits Form

    ''' <summary>
    ''' Fire-and-forget entry to the same refresh the clicks use; as an Async Sub it cannot be
    ''' awaited, and RefreshAsync catches cleanup errors itself.
    ''' </summary>
    Private Async Sub StartBackgroundRefresh()
        Await RefreshAsync()
    End Sub

    Private Async Sub RefreshOnMouseClick(sender As Object, e As MouseEventArgs) Handles LabelUpdateLastChecked.MouseClick
        Await RefreshAsync()
    End Sub

    Private Async Sub ToggleFirewallButton_Click(sender As Object, e As EventArgs) Handles ButtonOptions2OK.Click
        Try
            ' The caption acts as a re-entry guard: the check compares against the very text the
            ' next line writes, so repeated clicks return at once until the caption is changed
            ' elsewhere.
            If ButtonOptions2OK.Text = "" Then Exit Sub
            ButtonOptions2OK.Text = ""

            ' Firewall rules for the current item's path change only when this setting is on; the
            ' status shown in LabelOptions2Title picks adding or removing.
            If WCSettings.BooleanItem("") Then
                If LabelOptions2Title.Text = "" Then
                    serviceClient.CheckAddFirewallRule(currentWhitelistItem.FilePath)
                ElseIf LabelOptions2Title.Text = "" Then
                    serviceClient.CheckRemoveFirewallRule(currentWhitelistItem.FilePath)
                End If
            End If

            ' BackgroundWork saves the item off the UI thread and reshows its details through
            ' Invoke; UpdateAfterBackgroundWork must come after it, sending the details panel back
            ' and refilling the current view.
            Await Task.Run(AddressOf BackgroundWork)

            UpdateAfterBackgroundWork()
        Catch ex As Exception
            DeveloperLog.LogError("" & ex.Message & "" & ex.StackTrace)
        End Try
    End Sub

    Private Async Sub RefreshOnClick(sender As Object, e As EventArgs) Handles ButtonOptions2Close.Click
        Await RefreshAsync()
    End Sub

    ''' <summary>
    ''' Lets the service tidy the whitelist off the UI thread, then shows the current view anew.
    ''' </summary>
    Private Async Function RefreshAsync() As Task
        Try
            Await Helper.RunAsync(AddressOf serviceClient.CleanupWhitelist)
        Catch ex As Exception
            DeveloperLog.LogError("" & ex.Message & "" & ex.StackTrace)
        End Try
        UpdateFirewallStatus()
        UpdateAfterBackgroundWork()
    End Function

    Private Sub ShowOptions() Handles ToolStripStartup.Click
        ShowMainWindow()
        ChangeView4()
    End Sub

    Private Sub AutoScan_Tick(sender As Object, e As EventArgs) Handles TimerDebug.Tick
        ' Timer scans are quick scans (1); the handler skips them while a scan or import runs, and
        ' IsStartScanNow stays False, so the grid is not refilled when they end.
        BackgroundWorkerServiceScanHandler(1)
    End Sub

    Private Sub CheckForUpdates(sender As Object, e As MouseEventArgs) Handles LabelUpdateUpdateStatus.MouseClick
        ' RunWorkerAsync throws on a busy worker, so a second click while a download runs is
        ' ignored.
        If Not CheckDependencies.IsBusy Then CheckDependencies.RunWorkerAsync()
    End Sub

    Private Sub DownloadUpdate(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CheckDependencies.DoWork
        Using downloader As New UpdateDownloader
            ' Runs on the worker's thread; the setup path, or Nothing, travels to
            ' DownloadUpdateFinished through e.Result.
            e.Result = downloader.Download()
        End Using
    End Sub

    ''' <summary>
    ''' Runs the downloaded setup and leaves the program for it; a failed download is logged by UpdateDownloader.
    ''' </summary>
    Private Sub DownloadUpdateFinished(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CheckDependencies.RunWorkerCompleted
        ' Error is tested first because reading Result after a failed DoWork throws; AndAlso keeps
        ' that read from happening.
        If e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            Process.Start(CStr(e.Result))
            CloseWhitelistmanager()
        End If
    End Sub

End Class

''' <summary>
''' A Structure is laid out sequentially by default, so the four Integers sit in Left, Top, Right,
''' Bottom order, the layout of the Win32 RECT.
''' </summary>
Public Structure RECT
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
End Structure
End Namespace
