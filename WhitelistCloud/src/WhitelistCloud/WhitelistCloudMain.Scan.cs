/*
 * Runs the scan lifecycle and switches the main form between its views. StartScan sets
 * scanProgress to 1, prepares the UI and starts SyncWorker with a mode. The worker records the
 * start time and calls cloudClient.Scan. On completion, the grid is optionally rebuilt and
 * UpdateStatus stops the stopwatch, stores the scan length, resets scanProgress to 0 and
 * re-enables drops. The view methods record viewMode (1 to 4), which SetSearchHint and ShowWindow
 * read later. The remaining handlers forward file drops and move the borderless form, saving its
 * position through ConfigStore.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
namespace WhitelistCloud
{
	public partial class WhitelistCloudMain : Form
	{
		private void SaveRecord(FileEntry record)
		{
			try
			{
				using (var connection = new System.Data.SqlClient.SqlConnection(ScanContext.bt))
				{
					using (var command = new System.Data.SqlClient.SqlCommand("UPDATE " + ScanContext.bu + " SET UserFalsePositive=@entryId WHERE FileHash=@id AND FileSize=@viren"))
					{
						command.Connection = connection;
						connection.Open();
						command.Parameters.AddWithValue("@entryId", record.UserFalsePositive());
						command.Parameters.AddWithValue("@id", record.FileHash());
						// The unsigned size is converted to a signed 64-bit value for the query. A
						// value above long.MaxValue throws OverflowException, which this handler
						// does not catch, since it catches only SqlException.
						command.Parameters.AddWithValue("@viren", Convert.ToInt64(record.FileSize()));
						command.ExecuteNonQuery();
					}
				}
			}
			catch (System.Data.SqlClient.SqlException exception)
			{
				DeveloperLog.LogError("SQL: " + exception.Message + " StackTrace: " + exception.StackTrace);
			}
		}

		/// <summary>
		/// Sets the flag that the file-loading loops check and asks the worker to cancel.
		/// CancelAsync only raises CancellationPending; the worker stops early only if its work
		/// observes that flag.
		/// </summary>
		private void OnCancelClick(object sender, EventArgs e)
		{
			this.HelpButton.Enabled = false;
			this.HelpButton.Text = "Aborting...";
			this.scanCancelPending = true;
			if (this.SyncWorker.IsBusy)
				this.SyncWorker.CancelAsync();
		}

		private void ResetScanButton()
		{
			this.scanCancelPending = false;
			this.HelpButton.Text = "Cancel";
			this.HelpButton.Enabled = false;
		}

		/// <summary>
		/// The help button is shown only when the AutoStart setting read through ConfigStore is
		/// false. Drops are disabled so that no file load can start while the scan is running.
		/// </summary>
		private void PrepareScan()
		{
			this.TitleLabel.Text = "Loading results";
			if (!ConfigStore.jn("AutoStart"))
				this.HelpButton.Visible = true;
			this.DisableDrops();
			this.SyncProgressBar.Visible = true;
			this.WhitelistGrid.Rows.Clear();
		}

		/// <summary>
		/// Called after a scan to finalise the UI. It stores the elapsed seconds rounded to two
		/// decimals (12.3456 s becomes 12.35) and then reads that value back for the label.
		/// Resetting scanProgress to 0 near the end is what allows StartScan and the navigation
		/// handlers to act again.
		/// </summary>
		private void UpdateStatus(bool showAll, bool showResults)
		{
			if (this.scanStopwatch.IsRunning)
				this.scanStopwatch.Stop();
			this.EntryCountLabel.Text = "Scantime: " + ConfigStore.jo("EndTime").ToString();
			ConfigStore.jk("ScanLength", Math.Round(this.scanStopwatch.Elapsed.TotalSeconds, 2));
			this.ListCountLabel.Text = "Elapsed time: " + ConfigStore.jp("ScanLength").ToString() + " seconds";
			if (ConfigStore.jm("ThreatsCount") == 0)
			{
				this.HelpButton.Visible = false;
				this.TitleLabel.Text = "Finished" + Environment.NewLine + Environment.NewLine + "Threats";
			}
			else
				this.ProgressPanel.SendToBack();
			this.HelpButton.Enabled = true;
			this.HelpButton.Text = "Rescan";
			this.scanCancelPending = false;
			// Only this branch looks at the grid: no rows shows a message, one row opens its
			// details, and more rows switch to the results view sorted.
			if (showResults)
			{
				if (this.WhitelistGrid.Rows.Count == 0)
				{
					if (showAll)
						this.ServiceStatusLabel.Text = "No suspicious software found!" ;
					else if (!showAll && this.ServiceStatusLabel.Text != "Filesize limit is " + Math.Round(ScanContext.bq / 1.048576e+06, 0).ToString() + " MB")
						this.ServiceStatusLabel.Text = "No results found!" + Environment.NewLine + "No threats were found.";
					this.ServiceStatusLabel.Top = (int)Math.Round(((this.HeaderPanel.Height - this.ServiceStatusLabel.Height) / 2.0));
					this.HeaderPanel.BringToFront();
				}
				else if (this.WhitelistGrid.Rows.Count == 1)
					this.ShowFirstRowDetails();
				else
				{
					this.ShowResultsState();
					this.SortGridByColumn();
				}
			}
			this.SyncProgressBar.Visible = false;
			this.SyncProgressBar.Value = 0;
			this.scanProgress = 0;
			this.EnableDrops();
			// showAfterScan is a one-shot request: it is cleared before the hidden window is
			// shown.
			if (this.showAfterScan)
			{
				this.showAfterScan = false;
				if (!this.Visible)
					this.ShowWindow();
			}

			// This block runs once. It re-enables the labels and menu item and then clears the
			// InstallStarted flag so later scans skip it.
			if (ConfigStore.jn("InstallStarted"))
			{
				this.pa();
				this.ConnectionLabel.Enabled = true;
				this.LastSyncLabel.Enabled = true;
				this.LastUpdateLabel.Enabled = true;
				this.NextSyncLabel.Enabled = true;
				this.ProgressPanel.SendToBack();
				this.DetailsButton.Visible = true;
				this.HelpButton.Visible = true;
				this.ItemsLabel.Visible = false;
				this.ModifiedLabel.Visible = false;
				this.SizeLabel.Visible = false;
				this.DisableFirewallMenuItem.Enabled = true;
				ConfigStore.jk("InstallStarted", false);
			}
		}

		/// <summary>
		/// Turned back on at the end of UpdateStatus, pairing with DisableDrops in PrepareScan.
		/// </summary>
		private void EnableDrops()
		{
			this.OverviewPanel.AllowDrop = true;
			this.OverviewPanel.AllowDrop = true;
			this.FooterPanel.AllowDrop = true;
			this.WhitelistGrid.AllowDrop = true;
			this.DetailsPanel.AllowDrop = true;
			this.IntervalPanel.AllowDrop = true;
			this.HeaderPanel.AllowDrop = true;
		}

		private void DisableDrops()
		{
			this.OverviewPanel.AllowDrop = false;
			this.OverviewPanel.AllowDrop = false;
			this.FooterPanel.AllowDrop = false;
			this.WhitelistGrid.AllowDrop = false;
			this.DetailsPanel.AllowDrop = false;
			this.IntervalPanel.AllowDrop = false;
			this.HeaderPanel.AllowDrop = false;
		}
		/// <summary>
		/// The non-short-circuit | evaluates both conditions. A busy worker or any nonzero
		/// scanProgress (a running scan or a file load) ignores the request.
		/// </summary>
		internal void StartScan(int mode)
		{
			if (this.SyncWorker.IsBusy | this.scanProgress != 0)
				return;
			this.scanProgress = 1;
			this.PrepareScan();
			this.SyncWorker.RunWorkerAsync(mode);
		}

		/// <summary>
		/// Runs on the worker thread. An argument that is not a boxed int falls back to mode 0, and
		/// the start time is stored before the stopwatch starts.
		/// </summary>
		private void ScanWorkerDoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
		{
			ConfigStore.jk("StartTime", System.DateTime.Now);
			this.scanStopwatch = Stopwatch.StartNew();
			int mode = 0;
			if (e.Argument != null && e.Argument is int)
				mode = Convert.ToInt32(e.Argument);

			this.cloudClient.Scan(mode);
		}

		/// <summary>
		/// isRefreshing is set by the filter and recent handlers. When it is set, the grid is
		/// rebuilt, showing only malware when NotifyCheckBox is checked and all threat verdicts
		/// otherwise. UpdateStatus is then called with showResults false, so its grid-message
		/// branch is skipped.
		/// </summary>
		private void ScanWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
		{
			this.SyncWorker.CancelAsync();
			if (this.isRefreshing)
			{
				if (this.NotifyCheckBox.Checked)
					this.LoadGrid(true);
				else
					this.LoadGrid(false);
				this.autoLoad = true;
				this.isRefreshing = false;
				this.ShowListState();
				if (this.WhitelistGrid.RowCount == 0)
					this.ProgressPanel.BringToFront();
			}
			this.UpdateStatus(true, false);
			this.pa();
			// A hidden window is reopened in the auto view only when LogCheckBox is checked,
			// threats were found and the settingsCache check for the current screen returns false.
			if (!this.Visible && this.LogCheckBox.Checked && ConfigStore.jm("ThreatsCount") > 0)
			{
				this.ShowAutoState();
				if (!this.settingsCache.cd(Screen.FromControl(this)))
					this.ShowWindow();
			}
		}

		private void OnStartClick(object sender, EventArgs e)
		{
			// Navigation is ignored only during file loading (value 2); it stays available while a
			// scan runs (value 1).
			if (this.scanProgress == 2)
				return;
			this.pa();
			this.ShowStartState();
		}

		private void OnListClick(object sender, EventArgs e)
		{
			if (this.scanProgress == 2)
				return;
			this.ShowListState();
		}

		private void OnResultsClick(object sender, EventArgs e)
		{
			if (this.scanProgress == 2)
				return;
			this.ShowEmptyState();
		}

		private void OnImportClick(object sender, EventArgs e)
		{
			if (this.scanProgress == 2)
				return;
			this.ShowImportState();
		}

		private void ShowStartState()
		{
			this.viewMode = 1;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#8A0808");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#585858");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.OverviewPanel.BringToFront();
			this.OverviewPanel.Focus();
		}

		/// <summary>
		/// During a scan, LoginPanel is hidden, moved to the front and shown again, and focus goes
		/// to ProgressPanel. Otherwise the footer panel is shown.
		/// </summary>
		private void ShowListState()
		{
			this.viewMode = 2;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF");
			this.SetSearchHint("Scan");
			if (this.scanProgress > 0)
			{
				this.LoginPanel.Visible = false;
				this.LoginPanel.BringToFront();
				this.LoginPanel.Visible = true;
				this.ProgressPanel.Focus();
				return;
			}
			this.FooterPanel.BringToFront();
			this.FooterPanel.Focus();
		}

		private void ShowResultsState()
		{
			this.viewMode = 2;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF");
			this.SetSearchHint("Scan");
			this.LoginPanel.BringToFront();
			this.WhitelistGrid.Focus();
			this.autoLoad = false;
		}

		/// <summary>
		/// Sets autoLoad to true and shows only malware rows, whereas ShowResultsState keeps the
		/// current grid and sets autoLoad to false.
		/// </summary>
		private void ShowAutoState()
		{
			this.viewMode = 2;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#056608");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#056608");
			this.SetSearchHint("Scan");
			this.LoadGrid(true);
			this.LoginPanel.BringToFront();
			this.WhitelistGrid.Focus();
			this.autoLoad = true;
		}

		private void ShowEmptyState()
		{
			this.viewMode = 3;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.SetSearchHint("Settings");
			this.LoadGrid(false);
			this.LoginPanel.BringToFront();
			this.WhitelistGrid.Focus();
		}

		private void ShowImportState()
		{
			this.viewMode = 4;
			this.ConnectionLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#056608");
			this.LastSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#666666");
			this.LastUpdateLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FF0000");
			this.NextSyncLabel.ForeColor = System.Drawing.ColorTranslator.FromHtml("#056608");
			this.IntervalPanel.BringToFront();
			this.IntervalPanel.Focus();
		}

		/// <summary>
		/// Relies on viewMode having been set first. View 2 shows a disabled, centred red hint,
		/// view 3 an editable left-aligned silver hint, and any other mode leaves the text box
		/// unchanged.
		/// </summary>
		private void SetSearchHint(string hint)
		{
			if (this.viewMode == 2)
			{
				this.UserNameTextBox.Enabled = false;
				this.UserNameTextBox.Text = hint;
				this.UserNameTextBox.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FC0100");
				this.UserNameTextBox.TextAlign = HorizontalAlignment.Center;
				return;
			}
			if (this.viewMode == 3)
			{
				this.UserNameTextBox.Enabled = true;
				this.UserNameTextBox.Text = hint;
				this.UserNameTextBox.ForeColor = Color.Silver;
				this.UserNameTextBox.TextAlign = HorizontalAlignment.Left;
			}
		}

		/// <summary>
		/// Rebuilds the grid from the ScanContext entry collection. With malwareOnly only "Malware"
		/// rows are kept; otherwise "HackTool", "PUP" and "Malware" rows are kept. Entries with any
		/// other verdict are never listed.
		/// </summary>
		private void LoadGrid(bool malwareOnly)
		{
			this.WhitelistGrid.Rows.Clear();
			foreach (var entry in ScanContext.bp.ff().ToList())
			{
				var verdict = this.GetVerdictText(entry);
				var include = false;
				if (malwareOnly)
				{
					if (verdict == "Malware")
						include = true;
				}
				else if (verdict == "HackTool" | verdict == "PUP" | verdict == "Malware")
					include = true;
				if (include)
					this.WhitelistGrid.Rows.Add(new object[]{entry.FileName(),entry.FilePath(), entry.FileHash(), entry.FilePublisher(),
						Math.Round(entry.FileSize() / 1.048576e+06, 2).ToString("F2") + " MB", entry.FileSize(),verdict});
			}
				
			if (this.WhitelistGrid.Rows.Count > 11)
				this.WhitelistGrid.Columns[0].Width = this.gridContentWidth;
			else
				this.WhitelistGrid.Columns[0].Width = this.firstColumnWidth;
			this.SortGridByColumn();
			this.WhitelistGrid.Focus();
			this.WhitelistGrid.ClearSelection();
		}

		/// <summary>
		/// Sets isRefreshing so that completion reloads the grid, leaves ProgressPanel on top and
		/// starts a mode-1 scan. If StartScan declines because a scan or load is active,
		/// isRefreshing stays set for the next completion.
		/// </summary>
		private void OnFilterClick(object sender, MouseEventArgs e)
		{
			this.isRefreshing = true;
			this.FooterPanel.Visible = false;
			this.FooterPanel.BringToFront();
			this.LoginPanel.Visible = false;
			this.LoginPanel.BringToFront();
			this.ProgressPanel.BringToFront();
			this.FooterPanel.Visible = true;
			this.LoginPanel.Visible = true;
			this.StartScan(1);
			this.WhitelistGrid.Focus();
		}

		private void OnFilterMenuClick(object sender, EventArgs e)
		{
			this.isRefreshing = true;
			this.FooterPanel.Visible = false;
			this.FooterPanel.BringToFront();
			this.LoginPanel.Visible = false;
			this.LoginPanel.BringToFront();
			this.ProgressPanel.BringToFront();
			this.FooterPanel.Visible = true;
			this.LoginPanel.Visible = true;
			this.StartScan(1);
			this.WhitelistGrid.Focus();
		}

		private void OnRecentClick(object sender, EventArgs e)
		{
			this.isRefreshing = true;
			this.FooterPanel.Visible = false;
			this.FooterPanel.BringToFront();
			this.LoginPanel.Visible = false;
			this.LoginPanel.BringToFront();
			this.ProgressPanel.BringToFront();
			this.FooterPanel.Visible = true;
			this.LoginPanel.Visible = true;
			// Same sequence as the filter handlers, but starts the scan in mode 2.
			this.StartScan(2);
			this.WhitelistGrid.Focus();
		}

		private void OnEmptyClick(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Accepts the drag as a copy only when the data contains a file list. Otherwise Effect
		/// keeps its default and the drop is refused. The six enter/drop pairs behave identically.
		/// </summary>
		private void OnDragEnterFirst(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropFirst(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender,e);
		}

		private void OnDragEnterSecond(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropSecond(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender,e);
		}

		private void OnDragEnterThird(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropThird(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender,e);
		}

		private void OnDragEnterFourth(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropFourth(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender, e);
		}

		private void OnDragEnterFifth(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropFifth(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender, e);
		}

		private void OnDragEnterSixth(object sender, DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(DataFormats.FileDrop))
				return;
			e.Effect = DragDropEffects.Copy;
		}

		private void OnDropSixth(object sender, DragEventArgs e)
		{
			this.HandleFileDrop(sender, e);
		}

		/// <summary>
		/// Places the form in the bottom-right corner of the working area of the screen that
		/// contains point (0, 0). For example, a 1920x1040 area and a 400x300 form give (1520,
		/// 740).
		/// </summary>
		private void OnFormLoad2(object sender, System.EventArgs e)
		{
			var workingArea = Screen.GetWorkingArea(new Point(0, 0));
			this.Location = new Point(workingArea.Width - this.Width, workingArea.Height - this.Height);
			this.SaveWindowPosition();
		}



		/// <summary>
		/// Stores the cursor's offset from the form's top-left corner, so moves keep that offset.
		/// For example, Left 100 with the cursor at 130 gives an offset of 30, and a cursor at 230
		/// then sets Left to 200.
		/// </summary>
		private void OnFormMouseDown(object sender, MouseEventArgs e)
		{
			this.isDragging = true;
			this.offsetX = Cursor.Position.X - this.Left;
			this.offsetY = Cursor.Position.Y - this.Top;
			this.Focus();
		}

		private void OnFormMouseMove(object sender, MouseEventArgs e)
		{
			if (!this.isDragging)
				return;
			this.Top = Cursor.Position.Y - this.offsetY;
			this.Left = Cursor.Position.X - this.offsetX;
		}

		/// <summary>
		/// The position is persisted only when the drag ends, not on each move.
		/// </summary>
		private void OnFormMouseUp(object sender, MouseEventArgs e)
		{
			this.isDragging = false;
			this.SaveWindowPosition();
		}

		private void OnHeaderMouseDown(object sender, MouseEventArgs e)
		{
			this.isDragging = true;
			this.offsetX = Cursor.Position.X - this.Left;
			this.offsetY = Cursor.Position.Y - this.Top;
			this.Focus();
		}

		private void OnHeaderMouseMove(object sender, MouseEventArgs e)
		{
			if (!this.isDragging)
				return;
			this.Top = Cursor.Position.Y - this.offsetY;
			this.Left = Cursor.Position.X - this.offsetX;
		}

		private void OnHeaderMouseUp(object sender, MouseEventArgs e)
		{
			this.isDragging = false;
			this.SaveWindowPosition();
		}
		//Save the position of the form / Remember it for next start
		private void SaveWindowPosition()
		{
			ConfigStore.jk("LabelPosLeft", this.Left);
			ConfigStore.jk("LabelPosTop", this.Top);
		}

		/// <summary>
		/// Shows the form at zero opacity and starts RetryTimer, then focuses the control for the
		/// current viewMode. View 3 rebuilds the grid with all threat verdicts first.
		/// </summary>
		private void ShowWindow()
		{
			this.Opacity = 0;
			this.Visible = true;
			this.RetryTimer.Start();
			if (this.viewMode == 1)
				this.OverviewPanel.Focus();
			else if (this.viewMode == 2)
			{
				if (this.scanProgress > 0)
					this.WhitelistGrid.BringToFront();
				this.WhitelistGrid.Focus();
			}
			else if (this.viewMode == 3)
			{
				this.LoadGrid(false);
				this.WhitelistGrid.Focus();
			}
			else if (this.viewMode == 4)
				this.IntervalPanel.Focus();
		}

		/// <summary>
		/// Completes the reveal by setting full opacity and starting HeartbeatTimer.
		/// </summary>
		private void FadeIn()
		{
			this.Opacity = 1;
			this.HeartbeatTimer.Start();
		}
	}
}
