/*
 * Loads user-chosen files into the whitelist grid, either through an open-file dialog, from an
 * argument list or from a drag-and-drop payload. Every path checks the extension, rejects empty or
 * oversized files, hashes each file on a thread-pool thread and resolves it through
 * FindOrFetchEntry. Grid rows and status text are then posted back to the UI thread with
 * BeginInvoke. While files load, scanProgress is 2, which makes the click handlers in the Scan
 * part ignore input. The per-file loops stop early when scanCancelPending is set, and StartLoading
 * and FinishLoading bracket each batch.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace WhitelistCloud
{
    public partial class WhitelistCloudMain : Form
    {
        #region Yöntemler

        /// <summary>
        /// Saves currentEntry first and then redraws from the same object, so the view shows the
        /// state that was just persisted.
        /// </summary>
        private void RefreshCurrent()
        {
            AppConfig.Database.Save(currentEntry);
            DisplayEntry(currentEntry);
        }

        private async Task OpenFilesAsync()
        {
            try
            {
                // When the service check fails, the status label is centred vertically in the
                // header and the method stops, so no dialog opens. For example, a 60-pixel header
                // and a 20-pixel label give Top = (60 - 20) / 2 = 20.
                if (!ServiceEndpoints.IsAvailable(3000))
                {
                    ServiceStatusLabel.Text = StringTable.Get("", 8);
                    ServiceStatusLabel.Top = (int)Math.Round((HeaderPanel.Height - ServiceStatusLabel.Height) / 2.0);
                    HeaderPanel.BringToFront();

                    if (!Visible)
                        ShowMainWindow();
                    return;
                }

                OpenFileDialog OpenFileDialog1;

                using (OpenFileDialog1 = new OpenFileDialog())
                {
                    #region

                    // The last folder used is read from a preferences key. An empty value or a
                    // folder that no longer exists falls back to the default folder. The
                    // non-short-circuit | still evaluates Directory.Exists on null, which returns
                    // false rather than throwing.
                    var lastFolder = Preferences.GetString(Registrys.HKCULMDCentralRegKey + "\\" + b64.Decode64(Values.K8UMaintain3));

                    if (string.IsNullOrEmpty(lastFolder) | !Directory.Exists(lastFolder))
                        lastFolder = AppConfig.DefaultFolder;

                    OpenFileDialog1.Title = Locs.Instance.Locs.Restoration1;
                    OpenFileDialog1.InitialDirectory = lastFolder;
                    OpenFileDialog1.Filter = Config.OpenFilesMaskU.GwSubstring(0, 0) + Config.OpenFilesMaskU.GwSubstring(2, 0);
                    // FilterIndex is 1-based, so 2 preselects the second description/pattern pair
                    // in Filter.
                    OpenFileDialog1.FilterIndex = 2;
                    OpenFileDialog1.RestoreDirectory = true;
                    OpenFileDialog1.Multiselect = true;

                    // Cancelling only returns focus to the form; the grid and the stored folder
                    // stay unchanged.
                    if (OpenFileDialog1.ShowDialog() == DialogResult.Cancel)
                    {
                        Focus();
                        return;
                    }

                    // FileName is the first selected file, so its directory becomes the next
                    // starting folder.
                    Preferences.SetString(Registrys.HKCULMDCentralRegKey + "\\" + b64.Decode64(Values.K8UMaintain3), Path.GetDirectoryName(OpenFileDialog1.FileName));

                    #endregion

                    int fileCount = OpenFileDialog1.FileNames.Length;

                    // A selection of more than 15 files loads nothing and only shows a message in
                    // the header.
                    if (fileCount > 15)
                    {
                        ServiceStatusLabel.Text = Locs.Instance.Locs.WindowsAction3;
                        ServiceStatusLabel.Top = (int)Math.Round((HeaderPanel.Height - ServiceStatusLabel.Height) / 2.0);
                        HeaderPanel.BringToFront();
                        return;
                    }

                    // A single file is appended to the rows already in the grid; a multi-file
                    // selection replaces them.
                    if (fileCount != 1)
                        ResetGrid();

                    // A value of 2 marks file loading, and the navigation handlers return early
                    // while it is set.
                    scanProgress = 2;

                    StartLoading();

                    // Uses the same 11-row threshold as LoadGrid to choose the first column's
                    // width.
                    if (fileCount > 11)
                        WhitelistGrid.Columns[0].Width = gridContentWidth;
                    else
                        WhitelistGrid.Columns[0].Width = firstColumnWidth;

                    var dosyalarArray = OpenFileDialog1.FileNames;
                    // This flag is overwritten by each verified file, so it holds the last result
                    // rather than an aggregate. For example, a valid file followed by an oversized
                    // one ends as false.
                    bool firstFile = false;

                    for (int i = 0; i < dosyalarArray.Length; i++)
                    {
                        // Cancellation is checked between files, so a file that is already hashing
                        // finishes first.
                        if (scanCancelPending)
                            break;
                        try
                        {
                            var fileName = dosyalarArray[i];

                            // Missing files and unsupported extensions are skipped silently. The
                            // extension is lower-cased before the check, and exceptions for a
                            // single file are swallowed so the remaining files still load.
                            if (File.Exists(fileName) && AppConfig.IsSupportedExtension(Path.GetExtension(fileName).ToLower()))
                                firstFile = await VerifyFileAsync(fileName, fileCount);
                        }
                        catch (Exception) { }
                    }

                    dosyalarArray = null;
                    FinishLoading(firstFile, true);
                }
            }
            catch (Exception outmostErr)
            {
                // Only failures outside the per-file loop reach this handler and are logged.
                DeveloperLog.LogError(Locations.FLocations.FF4 + outmostErr.Message + Locations.FLocations.FBack + outmostErr.StackTrace);
            }
        }

        /// <summary>
        /// Handles an argument list in which the file path is at index 1. A list with exactly one
        /// element, or a set preference flag, does nothing.
        /// </summary>
        private async Task ProcessDroppedFilesAsync(ReadOnlyCollection<string> args)
        {
            if (args.Count == 1 || Preferences.GetBool(StringTable.Get("", 7)))
                return;

            if (!ServiceEndpoints.IsAvailable(3000))
            {
                ServiceStatusLabel.Text = StringTable.Get("", 8);
                ServiceStatusLabel.Top = (int)Math.Round((HeaderPanel.Height - ServiceStatusLabel.Height) / 2.0);
                HeaderPanel.BringToFront();

                if (!Visible)
                    ShowMainWindow();
                return;
            }

            string argument = string.Empty;

            if (args.Count > 1)
                argument = args[1];

            // A second argument that equals this table entry shows a message box and loads
            // nothing.
            if (argument.Equals(StringTable.Get("", 7)))
            {
                MessageBox.Show(StringTable.Get("", 6) + Environment.NewLine + Environment.NewLine + StringTable.Get("", 6), StringTable.Get("", 8), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            SettingsPanel.BringToFront();
            WhitelistGrid.Columns[0].Width = firstColumnWidth;

            // A hidden window is made visible at zero opacity and RetryTimer is started, instead
            // of the window being shown at full opacity.
            if (!Visible)
            {
                Opacity = 0;
                Visible = true;
                RetryTimer.Start();

                // For this argument the overview panel is shown and the method returns before
                // StartLoading, so scanProgress is not changed.
                if (args[1].Equals(StringTable.Get("", 5)))
                {
                    OverviewPanel.BringToFront();
                    return;
                }
            }

            scanProgress = 2;

            StartLoading();

            bool success = false;

            try
            {
                // The single argument is verified with a file count of 1. An argument that is not
                // an existing supported file still goes through FinishLoading, with success false.
                if (File.Exists(argument) && AppConfig.IsSupportedExtension(Path.GetExtension(argument).ToLower()))
                {
                    success = await VerifyFileAsync(argument, 1);

                    // Visibility is checked again after the await, because the window state can
                    // change while the file is hashed.
                    if (!Visible)
                    {
                        Opacity = 0;
                        Visible = true;
                        RetryTimer.Start();
                    }
                }
            }
            catch (Exception) { }

            SettingsPanel.SendToBack();
            FinishLoading(success, true);
        }

        /// <summary>
        /// Runs the size check, hashing and lookup on a thread-pool thread. The size must be
        /// strictly between 0 and MaxFileSize. A placeholder FileEntry carrying only the name,
        /// path, hash, size and default source is passed to FindOrFetchEntry, and a null result
        /// means failure. The captured success flag is read only after the await, so it reflects
        /// the worker's final assignment.
        /// </summary>
        private async Task<bool> VerifyFileAsync(string fileName, int fileCount)
        {
            bool success = false;

            await Task.Run(() =>
            {
                long fileSize = new FileInfo(fileName).Length;

                if (fileSize > 0 && fileSize < AppConfig.MaxFileSize)
                {
                    string eName = Path.GetFileName(fileName);
                    string fileHash = FileHasher.ComputeHash(fileName);

                    FileEntry dRow = FindOrFetchEntry(new FileEntry(default(DateTime), 0, 0, 0, eName, fileName, fileHash, null, (ulong)fileSize, 0, 0d, 0d, 0d, 0d, AppConfig.DefaultSource, 0, 0, 0, 0, default(DateTime), null), fileCount);

                    if (dRow == null)
                    {
                        success = false;
                        return;
                    }

                    // The verdict text is computed on the worker thread, and the UI thread then
                    // only adds the prepared values.
                    string verdict = GetVerdictText(dRow);
                    BeginInvoke(new MethodInvoker(delegate ()
                    {
                        // Row columns are: name, path, status, publisher, size in MB (1048576
                        // bytes, so 5242880 gives 5.00 MB), raw size and verdict. BeginInvoke does
                        // not wait, so the method can return before the row appears.
                        WhitelistGrid.Rows.Add(new object[] { eName, fileName, dRow.GetStatus(), dRow.GetPublisher(), Math.Round(dRow.GetSize() / 1048576.0, 2).ToString(Locs.Instance.f20) + Locs.Instance.Locs.RelMeasure2_0_MB, dRow.GetSize(), verdict });
                    }));

                    success = true;
                }
                else
                {
                    BeginInvoke(new MethodInvoker(delegate ()
                    {
                        // The size limit is shown in whole megabytes. For example, a limit of
                        // 52428800 bytes displays 50.
                        ServiceStatusLabel.Text = Locs.Instance.Locs.WindowsAction5 + Math.Round(AppConfig.MaxFileSize / 1048576.0, 0).ToString() + Locs.Instance.Locs.WindowsAction6;
                    }));
                }
            });

            return success;
        }

        /// <summary>
        /// Reads the dropped paths inside the worker task and processes them like the dialog path,
        /// passing the number of dropped items as the file count. The returned flag is set by each
        /// path processed and keeps the last value written, so the last file that reaches an
        /// assignment decides the result.
        /// </summary>
        private async Task<bool> ScanDroppedFilesAsync(DragEventArgs e)
        {
            bool firstFile = false;

            await Task.Run(() =>
            {
                string[] dndFilePaths = (string[])e.Data.GetData(DataFormats.FileDrop, true);

                for (int i = 0; i < dndFilePaths.Length; i++)
                {
                    string fileName = dndFilePaths[i];

                    if (scanCancelPending)
                        break;

                    try
                    {
                        // Existence is not checked first. A missing path makes FileInfo.Length
                        // throw FileNotFoundException, which the empty catch swallows so that path
                        // is skipped.
                        if (AppConfig.IsSupportedExtension(Path.GetExtension(fileName).ToLower()))
                        {
                            long fileSize = new FileInfo(fileName).Length;

                            if (fileSize > 0 && fileSize < AppConfig.MaxFileSize)
                            {
                                string fileNameBackup = Path.GetFileName(fileName);
                                string fileHash = FileHasher.ComputeHash(fileName);

                                FileEntry dRow = FindOrFetchEntry(new FileEntry(default(DateTime), 0, 0, 0, fileNameBackup, fileName, fileHash, null, (ulong)fileSize, 0, 0d, 0d, 0d, 0d, AppConfig.DefaultSource, 0, 0, 0, 0, default(DateTime), null), dndFilePaths.Count());

                                if (dRow == null)
                                {
                                    firstFile = false;
                                    continue;
                                }

                                string verdict = GetVerdictText(dRow);
                                BeginInvoke(new MethodInvoker(delegate ()
                                {
                                    WhitelistGrid.Rows.Add(new object[] { fileNameBackup, fileName, dRow.GetStatus(), dRow.GetPublisher(), Math.Round(dRow.GetSize() / 1048576.0, 2).ToString(Locs.Instance.f20) + Locs.Instance.Locs.RelMeasure2_0_MB, dRow.GetSize(), verdict });
                                }));

                                firstFile = true;
                            }
                            else
                            {
                                BeginInvoke(new MethodInvoker(delegate ()
                                {
                                    ServiceStatusLabel.Text = Locs.Instance.Locs.WindowsAction7 + Math.Round(AppConfig.MaxFileSize / 1048576.0, 0).ToString() + Locs.Instance.Locs.WindowsAction8;
                                }));
                            }
                        }
                        else
                        {
                            // A path with an unsupported extension sets the result to true without
                            // adding a row.
                            firstFile = true;
                        }
                    }
                    catch (Exception) { }
                }
            });

            return firstFile;
        }

        #endregion
    }
}
