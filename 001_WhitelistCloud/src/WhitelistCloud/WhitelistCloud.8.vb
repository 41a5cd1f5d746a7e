Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits Form

    Private Async Sub StartBackgroundRefresh()
        Await RefreshAsync()
    End Sub

    Private Async Sub RefreshOnMouseClick(sender As Object, e As MouseEventArgs)
        Await RefreshAsync()
    End Sub

    Private Async Sub ToggleFirewallButton_Click(sender As Object, e As EventArgs)
        Try
            If ButtonOptions2OK.Text = "" Then Exit Sub
            ButtonOptions2OK.Text = ""

            If WCSettings.BooleanItem("") Then
                If LabelOptions2Title.Text = "" Then
                    serviceClient.CheckAddFirewallRule(currentWhitelistItem.FilePath)
                ElseIf LabelOptions2Title.Text = "" Then
                    serviceClient.CheckRemoveFirewallRule(currentWhitelistItem.FilePath)
                End If
            End If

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

End Class

Public Structure RECT
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
End Structure
End Namespace
