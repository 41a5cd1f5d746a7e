Imports System.ComponentModel
Imports System.Data.SqlClient

Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits Form

    Private Cli As WhitelistCloudService.WhitelistCloudClient
    ''' <summary>
    ''' Shared state for what runs: 0 idle, 1 a scan, 2 an import; the two finish routines reset it
    ''' to 0, while scan starts, menu buttons, row clicks and UpdateAfterBackgroundWork all check
    ''' it.
    ''' </summary>
    Private LastScannedProgress As Integer
    ''' <summary>
    ''' Set by the stop label; ImportFiles checks it before each file, and both finish routines
    ''' clear it.
    ''' </summary>
    Private ScanCancelPending As Boolean
    ''' <summary>
    ''' When set, the next scan finish closes the program if the window is hidden; it is cleared
    ''' before that close.
    ''' </summary>
    Private QuitAfterFinish As Boolean
    ''' <summary>
    ''' True while the grid holds scan results rather than the whole whitelist;
    ''' UpdateAfterBackgroundWork uses it to decide what to redraw.
    ''' </summary>
    Private ShowScanResults As Boolean
    ''' <summary>
    ''' Marks a scan started from the scan buttons, whose results are shown when it ends; timer
    ''' scans leave it False.
    ''' </summary>
    Private IsStartScanNow As Boolean
    ''' <summary>
    ''' First-column width without the grid's vertical scrollbar; the next field is the width used
    ''' above 11 rows, when the scrollbar appears.
    ''' </summary>
    Private DatagridviewColumnWidth As Integer
    Private DatagridviewColumnWidthScrollbar As Integer
    ''' <summary>
    ''' View number 1 to 4, set by the view methods; SetSearchBoxText and UpdateAfterBackgroundWork
    ''' branch on it.
    ''' </summary>
    Private ActualView As Integer
    Private Helper As New WhitelistHelper
    ''' <summary>
    ''' Started in DoWork and stopped in SetControlIFBackgroundworkerFinished, which stores the
    ''' elapsed seconds.
    ''' </summary>
    Private WatchWScanDuration As Stopwatch

    ''' <summary>
    ''' Looks up a file in the cloud SQL database by hash and size; the reader's 21 columns are read
    ''' by ordinal, so their order must match the WhitelistItem constructor's parameters.
    ''' </summary>
    Private Function ReadSingleDataByScan(checksum As String, filesize As Long) As WhitelistItem
        Try
            Using conlite = New SqlConnection(DatabaseConnectionString)
                Using com = New SqlCommand(
                    "" & WhitelistTableName & "",
                    conlite)
                    com.Connection = conlite
                    conlite.Open()
                    ' Parameters are added in the order the command text uses them: hash first,
                    ' then size as a signed 64-bit value.
                    com.Parameters.AddWithValue("", checksum)
                    com.Parameters.AddWithValue("", filesize)

                    Using reader = com.ExecuteReader
                        If reader.HasRows Then
                            While reader.Read
                                ' Only the first matching row is used: the Return leaves the loop
                                ' and disposes the reader, command and connection.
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

    ''' <summary>
    ''' Writes the user's verdict for the row matching hash and size.
    ''' </summary>
    Private Sub UserFPLogger(wi As WhitelistItem)
        Try
            Using conlite = New SqlConnection(DatabaseConnectionString)
                Using cmd = New SqlCommand(
                    "" & WhitelistTableName & "" & wi.UserFalsePositive & "")
                    cmd.Connection = conlite
                    conlite.Open()
                    cmd.Parameters.AddWithValue("", wi.FileHash)
                    ' Convert.ToInt64 turns the unsigned size into the signed type the parameter
                    ' carries.
                    cmd.Parameters.AddWithValue("", Convert.ToInt64(wi.FileSize))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As SqlException
            DeveloperLog.LogError("UserFPLogger(Update):" & ex.Message & vbNewLine & "    " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The stop label: ScanCancelPending ends an import before its next file, and CancelAsync only
    ''' asks the scan worker to stop.
    ''' </summary>
    Private Sub BtnControlClose_Click(sender As Object, e As EventArgs) Handles LabelConnectionUsername.Click
        LabelConnectionUsername.Enabled = False
        LabelConnectionUsername.Text = ""
        ScanCancelPending = True
        If SearchingWorker.IsBusy Then
            SearchingWorker.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Prepares the window for a scan: drag-and-drop is turned off so no import starts meanwhile,
    ''' and the grid is emptied for the results.
    ''' </summary>
    Private Sub SetControlIFBackgroundworkerBusy()
        LabelWarningText.Text = ""
        If Not WCSettings.BooleanItem("") Then
            LabelConnectionUsername.Visible = True
        End If
        DisableDragDrop()
        ProgressBar1.Visible = True
        DataGridViewSearch.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Common end of a scan: shows the start time and duration, resets progress and cancel state,
    ''' and turns drag-and-drop back on.
    ''' </summary>
    Private Sub SetControlIFBackgroundworkerFinished(showScanMessage As Boolean, updateView As Boolean)
        If WatchWScanDuration.IsRunning Then
            WatchWScanDuration.Stop()
        End If
        LabelUpdateLatestVersionTitle.Text = "" & WCSettings.DateTimeItem("")
        ' Duration in seconds rounded to two places, e.g. 12.3456 s is stored as 12.35, then read
        ' back for the label.
        WCSettings.DoubleItem("") = Math.Round(WatchWScanDuration.Elapsed.TotalSeconds, 2)
        LabelUpdateProductVersionTitle.Text = "" & WCSettings.DoubleItem("") & ""
        If WCSettings.IntegerItem("") = 0 Then
            LabelConnectionUsername.Visible = False
            LabelWarningText.Text = ""
        Else
            PanelConnectionTop.SendToBack()
        End If
        LabelConnectionUsername.Enabled = True
        LabelConnectionUsername.Text = ""
        ScanCancelPending = False
        ' Scan finishes pass False here because the caller fills the grid itself.
        If updateView Then
            ShowUpdatedView(showScanMessage)
        End If
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        LastScannedProgress = 0
        EnableDragDrop()
        ' Cleared before closing so a later finish does not close again; a visible window stays
        ' open.
        If QuitAfterFinish Then
            QuitAfterFinish = False
            If Not Visible Then
                CloseWhitelistmanager()
            End If
        End If
        ' When this setting is on, the menu and connection controls are restored and the setting
        ' is switched off, so this block runs once per setting.
        If WCSettings.BooleanItem("") Then
            SetMenueDefaultStatus()
            ButtonOptionsInstallService.Enabled = True
            LabelOptionsUninsallProgress.Enabled = True
            ButtonInstallService.Enabled = True
            LabelOptionsServiceStatus.Enabled = True
            PanelConnectionTop.SendToBack()
            ButtonConnectionClose.Visible = True
            LabelConnectionUsername.Visible = True
            ButtonOpenConnectionFolder.Visible = False
            LabelConnectionLocalPort.Visible = False
            LabelConnectionRemotePort.Visible = False
            ToolStripExit.Enabled = True
            WCSettings.BooleanItem("") = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the grid's rows: the message panel when there are none, the details of a single one, else the list.
    ''' </summary>
    Private Sub ShowUpdatedView(showScanMessage As Boolean)
        ' Chooses a view by row count: 0 rows gives the message panel, 1 row its details, 2 or
        ' more the sorted list.
        If DataGridViewSearch.Rows.Count = 0 Then
            If showScanMessage Then
                LabelStop.Text = ""
            ElseIf LabelStop.Text <> "" & Math.Round(MaxFileSize / 1048576, 0) & "" Then
                LabelStop.Text = ""
            End If
            ' Centres the label vertically, e.g. a 300-pixel panel and a 40-pixel label put its
            ' top at (300 - 40) / 2 = 130.
            LabelStop.Top = CInt((PanelStop.Height - LabelStop.Height) / 2)
            PanelStop.BringToFront()
        ElseIf DataGridViewSearch.Rows.Count = 1 Then
            ShowSingleItemView()
        Else
            ShowScanResultView()
            SortWhitelistGrid()
        End If
    End Sub

    ''' <summary>
    ''' The same controls whose DragEnter and DragDrop handlers import dropped files;
    ''' DisableDragDrop turns them off while work runs.
    ''' </summary>
    Private Sub EnableDragDrop()
        PanelOptions3.AllowDrop = True
        PanelOptions3.AllowDrop = True
        PanelWarning.AllowDrop = True
        DataGridViewSearch.AllowDrop = True
        PanelOptions2.AllowDrop = True
        PanelShowConnection3.AllowDrop = True
        PanelStop.AllowDrop = True
    End Sub

    Private Sub DisableDragDrop()
        PanelOptions3.AllowDrop = False
        PanelOptions3.AllowDrop = False
        PanelWarning.AllowDrop = False
        DataGridViewSearch.AllowDrop = False
        PanelOptions2.AllowDrop = False
        PanelShowConnection3.AllowDrop = False
        PanelStop.AllowDrop = False
    End Sub

    'Try wrapper function to SearchingWorker.RunWorkerAsync(ScanType)
    Public Sub BackgroundWorkerServiceScanHandler(ScanType As Integer)
        ' One job at a time: a busy worker, or any scan or import still marked in
        ' LastScannedProgress, returns without starting.
        If SearchingWorker.IsBusy Or LastScannedProgress <> 0 Then
            Return
        End If

        ' Set before the worker starts so any request made in the meantime is refused.
        LastScannedProgress = 1
        SetControlIFBackgroundworkerBusy()
        SearchingWorker.RunWorkerAsync(ScanType)
    End Sub

    ''' <summary>
    ''' The handling view's scan buttons: a quick scan (1) or a full one (2), whose results the grid then shows.
    ''' </summary>
    Private Sub BtnStartScan_Click(sender As Object, e As EventArgs) Handles ButtonWarningNo.Click, ButtonWarningYes.Click
        ' Marks this scan so its finish fills the grid and shows the handling view; the Yes button
        ' starts a full scan (2), the other a quick one (1).
        IsStartScanNow = True
        PanelConnectionTop.BringToFront()
        BackgroundWorkerServiceScanHandler(If(sender Is ButtonWarningYes, 2, 1))
    End Sub

    ''' <summary>
    ''' Runs on the worker's thread: records the start time, starts the stopwatch, then blocks in
    ''' serviceClient.Scan until the service is done.
    ''' </summary>
    Private Sub BackgroundWorkerServiceScanStart(sender As Object, e As DoWorkEventArgs) Handles SearchingWorker.DoWork
        WCSettings.DateTimeItem("") = DateTime.Now

        WatchWScanDuration = Stopwatch.StartNew

        Dim selectedScanOption As Integer = 0
        ' A missing or non-Integer argument falls back to 0.
        If Not e.Argument Is Nothing AndAlso TypeOf e.Argument Is Integer Then
            selectedScanOption = e.Argument
        End If

        serviceClient.Scan(selectedScanOption)
    End Sub

    Private Sub BackgroundWorkerServiceScanFinished(sender As Object, e As RunWorkerCompletedEventArgs) Handles SearchingWorker.RunWorkerCompleted
        ' CancelAsync on a finished worker only sets its flag; the results are handled below
        ' either way.
        SearchingWorker.CancelAsync()
        If IsStartScanNow Then
            ' With the minimize option checked only scan results are listed, otherwise the whole
            ' whitelist.
            If CheckBoxOptionsMinimize.Checked Then
                FillWhitelistGrid(True)
            Else
                FillWhitelistGrid(False)
            End If
            ShowScanResults = True
            IsStartScanNow = False
            ChangeView2()
            ' An empty result keeps the progress panel in front.
            If DataGridViewSearch.RowCount = 0 Then
                PanelConnectionTop.BringToFront()
            End If
        End If

        ' updateView is False because the grid was already filled above when the scan came from
        ' the buttons.
        SetControlIFBackgroundworkerFinished(True, False)
        SetMenueDefaultStatus()

        ' A hidden run at boot with a positive count shows the scan results, then closes unless
        ' the helper is still busy.
        If Not Visible AndAlso CheckBoxOptionsRunAtBoot.Checked AndAlso WCSettings.IntegerItem("") > 0 Then
            ShowQuitScanResultView()
            If Not Helper.IsBusy() Then
                CloseWhitelistmanager()
            End If
        End If
    End Sub

    Private Sub BtnSettingsManagerAll_Click(sender As Object, e As EventArgs) Handles ButtonOptionsInstallService.Click
        ' Menu switches are refused during an import (2); during a scan (1) they still change
        ' views.
        If LastScannedProgress <> 2 Then
            SetMenueDefaultStatus()
            ChangeView1()
        End If
    End Sub

    Private Sub BtnScanDescriptionHandling_Click(sender As Object, e As EventArgs) Handles LabelOptionsUninsallProgress.Click
        If LastScannedProgress <> 2 Then
            ChangeView2()
        End If
    End Sub

    Private Sub BtnScanDescriptionWhiteList_Click(sender As Object, e As EventArgs) Handles ButtonInstallService.Click
        If LastScannedProgress <> 2 Then
            ChangeView3()
        End If
    End Sub

    Private Sub BtnScanDescriptionCleaning_Click(sender As Object, e As EventArgs) Handles LabelOptionsServiceStatus.Click
        If LastScannedProgress <> 2 Then
            ChangeView4()
        End If
    End Sub

    ''' <summary>
    ''' Each view method sets ActualView first, because SetSearchBoxText and
    ''' UpdateAfterBackgroundWork read it.
    ''' </summary>
    Private Sub ChangeView1()
        ActualView = 1
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        PanelOptions3.BringToFront()
        PanelOptions3.Focus()
    End Sub

    Private Sub ChangeView2()
        ActualView = 2
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        ' While a scan or import runs, the progress panel shows instead of the scan choice.
        If LastScannedProgress > 0 Then
            PanelStart.Visible = False
            PanelStart.BringToFront()
            PanelStart.Visible = True
            PanelConnectionTop.Focus()
            Return
        End If
        PanelWarning.BringToFront()
        PanelWarning.Focus()
    End Sub

    ''' <summary>
    ''' Shows a list made by an import; ShowScanResults is cleared so later refreshes do not treat
    ''' the grid as scan results.
    ''' </summary>
    Private Sub ShowScanResultView()
        ActualView = 2
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        PanelStart.BringToFront()
        DataGridViewSearch.Focus()
        ShowScanResults = False
    End Sub

    ''' <summary>
    ''' Used when a hidden boot scan ends: fills the grid with scan results only and keeps
    ''' ShowScanResults set.
    ''' </summary>
    Private Sub ShowQuitScanResultView()
        ActualView = 2
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        FillWhitelistGrid(True)
        PanelStart.BringToFront()
        DataGridViewSearch.Focus()
        ShowScanResults = True
    End Sub

    Private Sub ChangeView3()
        ActualView = 3
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        SetSearchBoxText("")
        FillWhitelistGrid(False)
        PanelStart.BringToFront()
        DataGridViewSearch.Focus()
    End Sub

    Private Sub ChangeView4()
        ActualView = 4
        ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsUninsallProgress.ForeColor = ColorTranslator.FromHtml("")
        ButtonInstallService.ForeColor = ColorTranslator.FromHtml("")
        LabelOptionsServiceStatus.ForeColor = ColorTranslator.FromHtml("")
        PanelShowConnection3.BringToFront()
        PanelShowConnection3.Focus()
    End Sub

    ''' <summary>
    ''' Only views 2 and 3 change the search box: in 2 it is a disabled centred caption, in 3 an
    ''' editable left-aligned field; other views leave it as it is.
    ''' </summary>
    Private Sub SetSearchBoxText(text As String)
        If ActualView = 2 Then
            TextBoxNotes.Enabled = False
            TextBoxNotes.Text = text
            TextBoxNotes.ForeColor = ColorTranslator.FromHtml("")
            TextBoxNotes.TextAlign = HorizontalAlignment.Center
        ElseIf ActualView = 3 Then
            TextBoxNotes.Enabled = True
            TextBoxNotes.Text = text
            TextBoxNotes.ForeColor = Color.Silver
            TextBoxNotes.TextAlign = HorizontalAlignment.Left
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the local whitelist, filtered by each item's status text; ToList
    ''' takes a snapshot of the items before rows are added.
    ''' </summary>
    Private Sub FillWhitelistGrid(onlyScanResults As Boolean)
        Dim status As String
        Dim addRow As Boolean
        DataGridViewSearch.Rows.Clear()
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
                AddGridRow(item, status)
            End If
        Next
        ' Above 11 rows the grid shows a scrollbar, so the first column narrows: 12 rows use the
        ' scrollbar width, 11 the normal one.
        If DataGridViewSearch.Rows.Count > 11 Then
            DataGridViewSearch.Columns(0).Width = DatagridviewColumnWidthScrollbar
        Else
            DataGridViewSearch.Columns(0).Width = DatagridviewColumnWidth
        End If
        SortWhitelistGrid()
        DataGridViewSearch.Focus()
        DataGridViewSearch.ClearSelection()
    End Sub

    ''' <summary>
    ''' Column 4 holds the size in MB for display, column 5 the raw byte count that sorting and
    ''' ShowRowDetails read.
    ''' </summary>
    Private Sub AddGridRow(item As WhitelistItem, status As String)
        DataGridViewSearch.Rows.Add(item.FileName, item.FilePath, item.FileHash, item.FilePublisher,
                                        Math.Round(item.FileSize / 1048576, 2).ToString("") & "",
                                        item.FileSize, status)
    End Sub

    ''' <summary>
    ''' The search box: the grid shows the whitelist's entries whose file name holds its text.
    ''' </summary>
    Private Sub TextBoxNotes_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBoxNotes.KeyUp
        ' Every key press rebuilds the list; the match ignores case, so typing "Setup" finds
        ' "setup.exe", and an empty box lists every item.
        DataGridViewSearch.Rows.Clear()
        For Each item As WhitelistItem In WhitelistDatabase.GetAllWhitelistItems().ToList()
            If item.FileName.ToLower().Contains(TextBoxNotes.Text.ToLower()) Then
                AddGridRow(item, GetWhitelistItemStatus(item))
            End If
        Next
        SortWhitelistGrid()
    End Sub

    ''' <summary>
    ''' Clicking the size column's header orders the rows by the file size in bytes that the hidden column 5 holds.
    ''' </summary>
    Private Sub DataGridViewSearch_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles DataGridViewSearch.SortCompare
        ' Column 4's text would sort as text, placing 10 MB before 9 MB; comparing the byte counts
        ' in column 5 gives numeric order.
        If e.Column.Index = 4 Then
            e.SortResult = CLng(DataGridViewSearch.Rows(e.RowIndex1).Cells(5).Value).CompareTo(CLng(DataGridViewSearch.Rows(e.RowIndex2).Cells(5).Value))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes the view colours by restoring the four menu items' default fore colours.
    ''' </summary>
    Private Sub SetMenueDefaultStatus()
        ButtonOptionsInstallService.ResetForeColor()
        LabelOptionsUninsallProgress.ResetForeColor()
        ButtonInstallService.ResetForeColor()
        LabelOptionsServiceStatus.ResetForeColor()
    End Sub

    ''' <summary>
    ''' Two outcomes, Tx(7) or Tx(8): an invalid file gets Tx(7) at once; otherwise untrusted or
    ''' unsafe gives Tx(7), and the user's verdict overrides, 1 giving Tx(8) and -1 giving Tx(7).
    ''' E.g. ValidFile 1, TrustedFile 0, UserFalsePositive 1 ends as Tx(8).
    ''' </summary>
    Private Function GetWhitelistItemStatus(item As WhitelistItem) As String
        If item.ValidFile = 0 Then
            Return Tx(7)
        End If
        Dim status As String = Tx(8)
        If item.TrustedFile = 0 Or item.SafeFile = 0 Then
            status = Tx(7)
        End If
        If item.UserFalsePositive = 1 Then
            status = Tx(8)
        ElseIf item.UserFalsePositive = -1 Then
            status = Tx(7)
        End If
        Return status
    End Function

    ''' <summary>
    ''' Shows the only row of the grid in the details panel.
    ''' </summary>
    Private Sub ShowSingleItemView()
        If DataGridViewSearch.RowCount > 0 Then
            ShowRowDetails(DataGridViewSearch.Rows(0))
        End If
        PanelConnectionTop.SendToBack()
    End Sub

    ''' <summary>
    ''' A click on a row of the grid (not while a scan or an import runs) shows that row's item in the details panel.
    ''' </summary>
    Private Sub DataGridViewSearch_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewSearch.CellMouseDown
        ' A negative row index is a header click; clicks are ignored while a scan or import runs.
        If e.RowIndex >= 0 AndAlso LastScannedProgress = 0 Then
            ShowRowDetails(DataGridViewSearch.Rows(e.RowIndex))
        End If
    End Sub

    Private Sub ShowRowDetails(row As DataGridViewRow)
        ' Rebuilds an item from the grid row: the status text becomes UserFalsePositive -1 or 1,
        ' which GetWhitelistItemStatus turns back into the same status, so the details match the
        ' grid.
        Dim userFalsePositive As Integer = If(CStr(row.Cells(6).Value) = Tx(7), -1, 1)
        ListView_SelectedIndexChanged(New WhitelistItem(DateTime.Now, 1, 0, If(userFalsePositive = -1, 0, 1), CStr(row.Cells(0).Value), CStr(row.Cells(1).Value),
                                                        CStr(row.Cells(2).Value), CStr(row.Cells(3).Value), CULng(row.Cells(5).Value), -1, -1, -1, -1, -1,
                                                        WCSettings.StringItem(AppGlobals.ea), userFalsePositive, userFalsePositive, 0, 0, Nothing, Nothing))
    End Sub

    ''' <summary>
    ''' Shows an item's details in the details panel; the toggle button appears when the item is in the whitelist.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(item As WhitelistItem)
        ' BackgroundWork calls this from a pool thread; Invoke reruns it on the UI thread and
        ' waits for it.
        If InvokeRequired Then
            Invoke(New Action(Of WhitelistItem)(AddressOf ListView_SelectedIndexChanged), item)
            Return
        End If
        ' currentWhitelistItem is what the firewall toggle and BackgroundWork act on.
        currentWhitelistItem = item
        CheckboxOptionsLaunchApplication.Text = item.FileName
        LabelOptionsID.Text = item.FilePath
        LabelOptionsUsername.Text = item.FileHash
        TextBoxOptionsPassword.Text = Math.Round(item.FileSize / 1048576, 2).ToString("") & ""
        LabelOptionsMAC.Text = item.FilePublisher
        LabelOptions2Title.Text = GetWhitelistItemStatus(item)
        ' The toggle is offered only for items the local whitelist holds under this hash and size.
        ButtonOptions2OK.Visible = WhitelistDatabase.DoesWhitelistItemExists(item.FileHash, CLng(item.FileSize))
        TextBoxOptionsUsername.Visible = False
        PanelOptions2.BringToFront()
        PanelOptions2.Focus()
    End Sub

    ''' <summary>
    ''' Leaves the details panel for the view that was shown before, with the whitelist as it is now.
    ''' </summary>
    Private Sub UpdateAfterBackgroundWork()
        PanelOptions2.SendToBack()
        TextBoxOptionsUsername.Visible = False
        ' While a scan or import runs, its own finish routine redraws the view.
        If LastScannedProgress > 0 Then
            Return
        End If
        If ActualView = 2 Then
            ' In view 2, scan results are redrawn if unsafe items remain; otherwise the scan
            ' choice is shown when results were shown or the grid has fewer than 2 rows.
            If ShowScanResults AndAlso WhitelistDatabase.GetNotSafeItemsCount() > 0 Then
                FillWhitelistGrid(True)
            ElseIf ShowScanResults OrElse DataGridViewSearch.RowCount < 2 Then
                PanelWarning.BringToFront()
            End If
        ElseIf ActualView = 3 Then
            FillWhitelistGrid(False)
        End If
    End Sub
End Class
End Namespace
