Imports System.ComponentModel
Imports System.Data.SqlClient

Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits Form

    Private Cli As WhitelistCloudService.WhitelistCloudClient
    Private LastScannedProgress As Integer
    Private ScanCancelPending As Boolean
    Private QuitAfterFinish As Boolean
    Private ShowScanResults As Boolean
    Private IsStartScanNow As Boolean
    Private DatagridviewColumnWidth As Integer
    Private DatagridviewColumnWidthScrollbar As Integer
    Private ActualView As Integer
    Private Helper As WhitelistHelper
    Private WatchWScanDuration As Stopwatch

    Private Function ReadSingleDataByScan(checksum As String, filesize As Long) As WhitelistItem
        Try
            Using conlite = New SqlConnection(DatabaseConnectionString)
                Using com = New SqlCommand(
                    "" & WhitelistTableName & "",
                    conlite)
                    com.Connection = conlite
                    conlite.Open()
                    com.Parameters.AddWithValue("", checksum)
                    com.Parameters.AddWithValue("", filesize)

                    Using reader = com.ExecuteReader
                        If reader.HasRows Then
                            While reader.Read
                                Return New WhitelistItem(reader.GetDateTime(0), reader.GetInt32(1), reader.GetInt32(2),
                                                         reader.GetInt32(3), reader.GetString(4), reader.GetString(5),
                                                         reader.GetString(6), reader.GetString(7), CULng(reader.GetInt64(8)),
                                                         reader.GetInt32(9), reader.GetDouble(10), reader.GetDouble(11),
                                                         reader.GetDouble(12), reader.GetDouble(13), reader.GetString(14),
                                                         reader.GetInt32(15), reader.GetInt32(16), reader.GetInt32(17),
                                                         reader.GetInt32(18), reader.GetDateTime(19), reader.GetString(20))
                            End While
                        Else
                            Return Nothing
                        End If
                    End Using
                End Using
            End Using

            Return Nothing
        Catch ex As SqlException
            DeveloperLog.LogError("UserFPLogger(ReadSingleDataByScan(5)):" & ex.Message & vbNewLine & "    " & ex.StackTrace)
            Return Nothing
        End Try
    End Function

    Private Sub UserFPLogger(wi As WhitelistItem)
        Try
            Using conlite = New SqlConnection(DatabaseConnectionString)
                Using cmd = New SqlCommand(
                    "" & WhitelistTableName & "" & wi.UserFalsePositive & "")
                    cmd.Connection = conlite
                    conlite.Open()
                    cmd.Parameters.AddWithValue("", wi.FileHash)
                    cmd.Parameters.AddWithValue("", Convert.ToInt64(wi.FileSize))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SqlException
            DeveloperLog.LogError("UserFPLogger(Update):" & ex.Message & vbNewLine & "    " & ex.StackTrace)
        End Try
    End Sub

    Private Sub BtnControlClose_Click(sender As Object, e As EventArgs)
        BtnControlClose.Enabled = False
        BtnControlClose.Text = ""
        ScanCancelPending = True
        If BackgroundWorkerServiceScan.IsBusy Then
            BackgroundWorkerServiceScan.CancelAsync()
        End If
    End Sub

    Private Sub SetControlIFBackgroundworkerBusy()
        ToolStripStatusLabel2.Text = ""
        If Not WCSettings.BooleanItem("") Then
            BtnControlClose.Visible = True
        End If
        DisableDragDrop()
        ProgressBarScan.Visible = True
        DataGridView_Whitelist.Rows.Clear()
    End Sub

    Private Sub SetControlIFBackgroundworkerFinished(showScanMessage As Boolean, updateView As Boolean)
        If WatchWScanDuration.IsRunning Then
            WatchWScanDuration.Stop()
        End If
        LabelLastScan.Text = "" & WCSettings.DateTimeItem("")
        WCSettings.DoubleItem("") = Math.Round(WatchWScanDuration.Elapsed.TotalSeconds, 2)
        LabelScanDuration.Text = "" & WCSettings.DoubleItem("") & ""
        If WCSettings.IntegerItem("") = 0 Then
            BtnControlClose.Visible = False
            ToolStripStatusLabel2.Text = ""
        Else
            PnLevel4.SendToBack()
        End If
        BtnControlClose.Enabled = True
        BtnControlClose.Text = ""
        ScanCancelPending = False
        If updateView Then
            If DataGridView_Whitelist.Rows.Count = 0 Then
                If showScanMessage Then
                    LabelNoEntries.Text = ""
                ElseIf LabelNoEntries.Text <> "" & Math.Round(MaxFileSize / 1048576, 0) & "" Then
                    LabelNoEntries.Text = ""
                End If
                LabelNoEntries.Top = CInt((PanelNoEntries.Height - LabelNoEntries.Height) / 2)
                PanelNoEntries.BringToFront()
            ElseIf DataGridView_Whitelist.Rows.Count = 1 Then
                ShowSingleItemView()
            Else
                ShowScanResultView()
                RefreshDatagridviewIcons()
            End If
        End If
        ProgressBarScan.Visible = False
        ProgressBarScan.Value = 0
        LastScannedProgress = 0
        EnableDragDrop()
        If QuitAfterFinish Then
            QuitAfterFinish = False
            If Not Visible Then
                CloseWhitelistmanager()
            End If
        End If
        If WCSettings.BooleanItem("") Then
            SetMenueDefaultStatus()
            BtnSettingsManagerAll.Enabled = True
            BtnScanDescriptionHandling.Enabled = True
            BtnScanDescriptionWhiteList.Enabled = True
            BtnScanDescriptionCleaning.Enabled = True
            PnLevel4.SendToBack()
            PnScanResult.Visible = True
            BtnControlClose.Visible = True
            PictureBoxScanning.Visible = False
            LabelScanning.Visible = False
            LabelScanFile.Visible = False
            BtnStartScan.Enabled = True
            WCSettings.BooleanItem("") = False
        End If
    End Sub

    Private Sub EnableDragDrop()
        PnOverview.AllowDrop = True
        PnOverview.AllowDrop = True
        PnHandling.AllowDrop = True
        DataGridView_Whitelist.AllowDrop = True
        PnWhiteList.AllowDrop = True
        PnCleaning.AllowDrop = True
        PanelNoEntries.AllowDrop = True
    End Sub

    Private Sub DisableDragDrop()
        PnOverview.AllowDrop = False
        PnOverview.AllowDrop = False
        PnHandling.AllowDrop = False
        DataGridView_Whitelist.AllowDrop = False
        PnWhiteList.AllowDrop = False
        PnCleaning.AllowDrop = False
        PanelNoEntries.AllowDrop = False
    End Sub

    'Try wrapper function to BackgroundWorkerServiceScan.RunWorkerAsync(ScanType)
    Public Sub BackgroundWorkerServiceScanHandler(ScanType As Integer)
        If BackgroundWorkerServiceScan.IsBusy Or LastScannedProgress <> 0 Then
            Return
        End If

        LastScannedProgress = 1
        SetControlIFBackgroundworkerBusy()
        BackgroundWorkerServiceScan.RunWorkerAsync(ScanType)
    End Sub

    Private Sub BackgroundWorkerServiceScanStart(sender As Object, e As DoWorkEventArgs)
        WCSettings.DateTimeItem("") = DateTime.Now

        WatchWScanDuration = Stopwatch.StartNew

        Dim selectedScanOption As Integer = 0
        If Not e.Argument Is Nothing AndAlso TypeOf e.Argument Is Integer Then
            selectedScanOption = e.Argument
        End If

        Cli.Scan(selectedScanOption)
    End Sub

    Private Sub BackgroundWorkerServiceScanFinished(sender As Object, e As RunWorkerCompletedEventArgs)
        BackgroundWorkerServiceScan.CancelAsync()
        If IsStartScanNow Then
            If TSMenueItemMenue5ClearLogAfterDeletion.Checked Then
                FillWhitelistGrid(True)
            Else
                FillWhitelistGrid(False)
            End If
            ShowScanResults = True
            IsStartScanNow = False
            ChangeView2()
            If DataGridView_Whitelist.RowCount = 0 Then
                PnLevel4.BringToFront()
            End If
        End If

        SetControlIFBackgroundworkerFinished(True, False)
        SetMenueDefaultStatus()

        If Not Visible AndAlso CheckBoxQuitAfterScan.Checked AndAlso WCSettings.IntegerItem("") > 0 Then
            ShowQuitScanResultView()
            If Not Helper.IsBusy() Then
                CloseWhitelistmanager()
            End If
        End If
    End Sub

    Private Sub BtnSettingsManagerAll_Click(sender As Object, e As EventArgs)
        If LastScannedProgress <> 2 Then
            SetMenueDefaultStatus()
            ChangeView1()
        End If
    End Sub

    Private Sub BtnScanDescriptionHandling_Click(sender As Object, e As EventArgs)
        If LastScannedProgress <> 2 Then
            ChangeView2()
        End If
    End Sub

    Private Sub BtnScanDescriptionWhiteList_Click(sender As Object, e As EventArgs)
        If LastScannedProgress <> 2 Then
            ChangeView3()
        End If
    End Sub

    Private Sub BtnScanDescriptionCleaning_Click(sender As Object, e As EventArgs)
        If LastScannedProgress <> 2 Then
            ChangeView4()
        End If
    End Sub

    Private Sub ChangeView1()
        ActualView = 1
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        PnOverview.BringToFront()
        PnOverview.Focus()
    End Sub

    Private Sub ChangeView2()
        ActualView = 2
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        If LastScannedProgress > 0 Then
            PnWhitelistGrid.Visible = False
            PnWhitelistGrid.BringToFront()
            PnWhitelistGrid.Visible = True
            PnLevel4.Focus()
            Return
        End If
        PnHandling.BringToFront()
        PnHandling.Focus()
    End Sub

    Private Sub ShowScanResultView()
        ActualView = 2
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        PnWhitelistGrid.BringToFront()
        DataGridView_Whitelist.Focus()
        ShowScanResults = False
    End Sub

    Private Sub ShowQuitScanResultView()
        ActualView = 2
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        FillWhitelistGrid(True)
        PnWhitelistGrid.BringToFront()
        DataGridView_Whitelist.Focus()
        ShowScanResults = True
    End Sub

    Private Sub ChangeView3()
        ActualView = 3
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        FillWhitelistGrid(False)
        PnWhitelistGrid.BringToFront()
        DataGridView_Whitelist.Focus()
    End Sub

    Private Sub ChangeView4()
        ActualView = 4
        BtnSettingsManagerAll.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionHandling.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionWhiteList.ForeColor = ColorTranslator.FromHtml("")
        BtnScanDescriptionCleaning.ForeColor = ColorTranslator.FromHtml("")
        PnCleaning.BringToFront()
        PnCleaning.Focus()
    End Sub

    Private Sub SetSearchBoxText(text As String)
        If ActualView = 2 Then
            TextBoxSearch.Enabled = False
            TextBoxSearch.Text = text
            TextBoxSearch.ForeColor = ColorTranslator.FromHtml("")
            TextBoxSearch.TextAlign = HorizontalAlignment.Center
        ElseIf ActualView = 3 Then
            TextBoxSearch.Enabled = True
            TextBoxSearch.Text = text
            TextBoxSearch.ForeColor = Color.Silver
            TextBoxSearch.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    Private Sub FillWhitelistGrid(onlyScanResults As Boolean)
        Dim status As String
        Dim addRow As Boolean
        DataGridView_Whitelist.Rows.Clear()
        For Each item As WhitelistItem In WhitelistDatabase.GetAllWhitelistItems().ToList()
            status = GetWhitelistItemStatus(item)
            addRow = False
            If onlyScanResults Then
                If status = "" Then
                    addRow = True
                End If
            ElseIf status = "" Or status = "" Or status = "" Then
                addRow = True
            End If
            If addRow Then
                DataGridView_Whitelist.Rows.Add(item.FileName, item.FilePath, item.FileHash, item.FilePublisher,
                                                Math.Round(item.FileSize / 1048576, 2).ToString("") & "",
                                                item.FileSize, status)
            End If
        Next
        If DataGridView_Whitelist.Rows.Count > 11 Then
            DataGridView_Whitelist.Columns(0).Width = DatagridviewColumnWidthScrollbar
        Else
            DataGridView_Whitelist.Columns(0).Width = DatagridviewColumnWidth
        End If
        RefreshDatagridviewIcons()
        DataGridView_Whitelist.Focus()
        DataGridView_Whitelist.ClearSelection()
    End Sub
End Class
End Namespace
