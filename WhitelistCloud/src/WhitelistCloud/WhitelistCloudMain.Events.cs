/*
 * Handles the main form's events and its update path. These cover a confirmed scan start, a
 * confirmed clearing of rules, search-box hint text, a grid rebuilt from ScanContext entries with
 * size sorting by raw bytes, and tray and info dialogs. Update checking reads a remote text and
 * extracts a version with a regex from both it and productVersion. When the remote version is
 * newer and the user confirms, RefreshWorker starts. Its DoWork runs LoadEntries(true), which
 * repeats a retry dialog until a download target is found, then opens it and ends the process.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Globalization;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.IO;
using System.Security.Permissions;
using System.Text.RegularExpressions;

namespace WhitelistCloud
{
    public partial class WhitelistCloudMain : Form
    {
        #region "Events / Methods"

        #region "Toolstrip Events"
        /// <summary>
        /// An unreachable endpoint shows only a header message and returns. Otherwise Yes resets
        /// the shared ScanContext before StartScan(1), and focus moves to IntervalPanel after
        /// either answer.
        /// </summary>
        private void OnFormLoad3(object sender, EventArgs e)
        {
            if (!ServiceEndpoints.IsReachable(3000)) 
            {
                ServiceStatusLabel.Text = Localization.GetString("Tray_ExpiredDemo");
                ServiceStatusLabel.Top = System.Convert.ToInt32(Math.Round((double)(HeaderPanel.Height - ServiceStatusLabel.Height) / 2));
                HeaderPanel.BringToFront();

                return;
            }

            if (MessageBox.Show("", Localization.GetString("Tray_Exit"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
            {
                ScanContext.Instance.Reset();
                StartScan(1);
            }

            IntervalPanel.Focus();
        }

        /// <summary>
        /// Any failure to start the process is swallowed, and focus then stays where it was.
        /// </summary>
        private void OnOpenLinkClick(object sender, EventArgs e)
        {
            try
            {
                Process.Start(StringResources.Get("", 0));
                IntervalPanel.Focus();
            }
            catch (Exception)
            {
            }
        }

        private void OnPanelEnter(object sender, EventArgs e)
        {
            IntervalPanel.Focus();
        }

        #endregion

        #region "Conext Menu Events"
        private void OnClearRulesClick(object sender, EventArgs e)
        {
            // The request is ignored while a scan is running. After the prompt, only Yes calls
            // ClearRules, and focus returns to IntervalPanel in both cases.
            if (scanProgress != 0)
                return;

            //Are you sure? dialog
            if(MessageBox.Show("", Localization.GetString("Tray_ClearRules"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
            {         
                IntervalPanel.Focus();
                
                return;
            }

            cloudClient.ClearRules();
            IntervalPanel.Focus();
        }
        #endregion

        #region "Form Handlers"

        #region "Form1 events"
        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            try
            {
                // settingsCache and cloudClient are released only on an explicit dispose while
                // components is non-null. base.Dispose runs in finally even if one of them throws.
                if (disposing && components != null)
                {
                    settingsCache.Dispose();
                    cloudClient.Close();

                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private void OnUserNameTextBoxKeyUp(object sender, KeyEventArgs e)
        {
            // Each key release rebuilds the whole grid, applying the current box text as the
            // filter.
            RefreshEntryGrid();
        }

        private void OnSearchBoxLeave(object sender, EventArgs e)
        {
            // The box is cleared and set to black only when the text seen on entering was empty or
            // the current text equals the Tray_SearchFor string. Typed text survives leaving the
            // box.
            if (!(string.IsNullOrEmpty(System.Convert.ToString(UserNameTextBox.Tag)) | UserNameTextBox.Text == Localization.GetString("Tray_SearchFor")))
                return;

            //Make have the text appear black rather than grey for when we start typing.
            UserNameTextBox.ForeColor = ColorTranslator.FromHtml("#000");
            UserNameTextBox.Text = string.Empty;
        }

        private void OnSearchBoxEnter(object sender, EventArgs e)
        {
            // The text on entry is saved in Tag for OnSearchBoxLeave to check. An empty box then
            // gets grey Main_TxtFilter hint text.
            UserNameTextBox.Tag = UserNameTextBox.Text;
            if (!string.IsNullOrEmpty(UserNameTextBox.Text))
                return;

            UserNameTextBox.ForeColor = Color.Silver;
            UserNameTextBox.Text = Localization.GetString("Main_TxtFilter");
        }
        #endregion

        #region "Data Grid View event Handlers"
        private void RefreshEntryGrid()
        {
            // Rows are rebuilt from a list copy of the ScanContext entries. When the box has text,
            // a name is kept if it contains that text, compared after ToLower on both sides.
            WhitelistGrid.Rows.Clear();
            if (UserNameTextBox.Text.Length > 0)
            {
                foreach (FileEntry entry in ScanContext.Instance.GetEntries().ToList())
                {
                    if (entry.FileName().ToLower().Contains(UserNameTextBox.Text.ToLower()))
                    {
                        // Cell 4 is the size in MB, rounded to two places and formatted, and cell
                        // 5 is the raw byte count. For example, 1572864 bytes gives 1572864 /
                        // 1048576 = 1.5 before formatting.
                        WhitelistGrid.Rows.Add(new object[] { entry.FileName(), entry.FilePath(), entry.FileHash(), entry.FilePublisher(), Math.Round(entry.FileSize() / (double)(1024 * 1024), 2).ToString(Localization.GetString("Main_DgvGridSizeFormat")) + " MB", entry.FileSize(), GetVerdictText(entry) });
                    }
                }
            }
            else // == the default rows
            {
                foreach (FileEntry entry in ScanContext.Instance.GetEntries().ToList())
                {
                    WhitelistGrid.Rows.Add(new object[] { entry.FileName(), entry.FilePath(), entry.FileHash(), entry.FilePublisher(), Math.Round(entry.FileSize() / (double)(1024 * 1024), 2).ToString(Localization.GetString("Main_DgvGridSizeFormat")) + " MB", entry.FileSize(), GetVerdictText(entry) });
                }
            }

            // The grid is sorted once, after all rows are in.
            SortGridByColumn();
        }

        /// <summary>
        /// Cell 4 holds formatted text that would sort as strings, placing "10.00 MB" before "9.00
        /// MB". The raw byte counts in cell 5 are compared instead, and other columns keep the
        /// default sorting.
        /// </summary>
        private void OnGridSortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            //if it's the size tab get right sorting 
            if (e.Column.Index == 4)
            {
                e.SortResult = Convert.ToInt64(WhitelistGrid.Rows[e.RowIndex1].Cells[5].Value).CompareTo(Convert.ToInt64(WhitelistGrid.Rows[e.RowIndex2].Cells[5].Value));
                e.Handled = true;
            }
        }


        #endregion


        private void OnTrayMenuClosed(object sender, EventArgs e)
        {
            // Focus returns to the grid only once the tray menu is actually hidden.
            if (TrayMenu.Visible)
                return;
            WhitelistGrid.Focus();
        }

        private void OnAboutClick(object sender, EventArgs e)
        {
            MessageBox.Show(Localization.GetString("Tray_ActivateInfo"), Localization.GetString("Main_TxtFilter"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private void OnHelpClick(object sender, EventArgs e)
        {
            MessageBox.Show(Localization.GetString("Tray_ContactSupportInfo"),
                            Localization.GetString("Tray_Activate"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
        }
        #endregion


        #region "Get Latest WL Version Code"
        private void OnInputBoxKeyPress(object sender, KeyPressEventArgs e)
        {
            // A key press in an empty box refills it with the Main_TxtEmail text; non-empty text
            // is left as typed.
            if (!string.IsNullOrEmpty(PasswordTextBox.Text))
                return;

            PasswordTextBox.Text = Localization.GetString("Main_TxtEmail");
        }

        private void OnNoteBoxLeave(object sender, EventArgs e)
        {
            // An empty email box gets the fixed text "Email" on leave, not a localized string.
            if (string.IsNullOrEmpty(EmailTextBox.Text))
            {
                EmailTextBox.Text = "Email";
                return;
            }
        }

        private void OnLinkMouseEnter(object sender, EventArgs e)
        {
            //underline the info-link
            WelcomeLabel.Font = new System.Drawing.Font(WelcomeLabel.Font, FontStyle.Underline);
        }

        private void OnLinkMouseLeave(object sender, EventArgs e)
        {
            //Unerline it
            WelcomeLabel.Font = new System.Drawing.Font(WelcomeLabel.Font, FontStyle.Regular);
            // On mouse leave the label text is reset to the no-update message, with productVersion
            // filled in.
            WelcomeLabel.Text = string.Format(Localization.GetString("Main_LblActivMessage_NoUpdate"), productVersion);
        }

        private void OnLinkClick(object sender, MouseEventArgs e)
        {
            // CheckForUpdates sets updateAvailable. When no update was found, the label shows the
            // online-update text. The flag is cleared afterwards so the next click starts from
            // false.
            CheckForUpdates(true);
            WelcomeLabel.Font = new System.Drawing.Font(WelcomeLabel.Font, FontStyle.Regular);
            if (!updateAvailable)
            {
                WelcomeLabel.Text = Localization.GetString("Main_LblActivMessage_OnlineUpdateInfo");
            }
            updateAvailable = false;
        }
        #endregion
        #endregion

        #region "Update Checking"

        #region "Checking if there's an update (using the website)"
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        private void CheckForUpdates(bool blnAutoUpdate)
        {
            try
            {
                // If the endpoint is unreachable, the method returns at once and updateAvailable
                // keeps its previous value.
                if (!ServiceEndpoints.IsReachable(3000))
                    return;

                System.Text.RegularExpressions.Regex rx = new System.Text.RegularExpressions.Regex(Localization.GetString("Main_HasUpdatedRX"));
                // The whole response body is read as one string before the version is extracted.
                string remoteVersion = new System.IO.StreamReader(((HttpWebResponse)((HttpWebRequest)WebRequest.Create(Localization.GetString("Main_HasUpdatedURL"))).GetResponse()).GetResponseStream()).ReadToEnd();

                // Both numbers are parsed as decimals in the invariant culture, so "." is the
                // separator and versions compare as numbers (2.5 > 2.45). A regex that finds no
                // match yields an empty Value, and the resulting FormatException is caught and
                // logged.
                decimal installedVersion = decimal.Parse(rx.Match(productVersion).Value, NumberFormatInfo.InvariantInfo);
                decimal latestVersion = decimal.Parse(rx.Match(remoteVersion).Value, NumberFormatInfo.InvariantInfo);

                updateAvailable = latestVersion > installedVersion;

                // The dialog appears only when the remote number is strictly greater, and Yes
                // starts the background worker.
                if (updateAvailable && MessageBox.Show(Localization.GetString("Tray_NewVersion") + remoteVersion + Localization.GetString("Main_Update_Message1") + Environment.NewLine + Environment.NewLine + Localization.GetString("Main_Update_Message2"),
                        Localization.GetString("Main_LblActivMessage_OnlineUpdateInfo"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
                {
                    StartRefresh();
                }
            }
            catch (Exception ex)
            {
                DeveloperLog.LogError(Localization.GetString("Main_Update_Error_NoConnection") + ex.Message + Localization.GetString("Tray_Error") + ex.StackTrace);
            }
        }
        #endregion

        #region "Checking if there's an update (through the Widget - automatically)"
        //This creates the WL update function in a back thread so it can't freeze the app

        internal void StartRefresh()
        {
            //make sure it isn't busy anymore
            if (RefreshWorker.IsBusy)
                return;

            //start clean background worder
            RefreshWorker.RunWorkerAsync();
        }

        private void OnRefreshDoWork(object sender, DoWorkEventArgs e)
        {
            // LoadEntries runs on the BackgroundWorker thread, so its dialogs and the process exit
            // happen off the UI thread.
            LoadEntries(true);
        }

        private void OnRefreshCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            //finish background thread
            RefreshWorker.CancelAsync();                        
        }


        /// <summary>
        /// Each pass creates a new ScanContext. Auto mode calls AutoUpdateDLURLFile before
        /// GetAutoUpdateURL, and an exception from the getter counts as no target; manual mode
        /// reads GetManualUpdateURL.
        /// </summary>
        private void LoadEntries(bool blnAutoUpdate)
        {
            try
            {
                DialogResult dialogResult = DialogResult.Retry;

                while (dialogResult == DialogResult.Retry)
                {
                    using (global::ScanContext oUpdateInfo = new global::ScanContext())
                    {
                        string strDownloadedFile = null;

                        if (blnAutoUpdate)
                        {
                            oUpdateInfo.AutoUpdateDLURLFile();
                            try
                            {
                                strDownloadedFile = oUpdateInfo.GetAutoUpdateURL();
                            }
                            catch (Exception)
                            {
                                strDownloadedFile = null;
                            }
                        }
                        else
                        {
                            strDownloadedFile = oUpdateInfo.GetManualUpdateURL();
                        }

                        // Without a target, the user chooses: Abort ends the process with −1,
                        // Ignore returns and leaves the app running, and Retry starts a new pass.
                        if (strDownloadedFile == null)
                        {
                            dialogResult = MessageBox.Show(Localization.GetString("Tray_AutoUpdateError") + Environment.NewLine +
                                Environment.NewLine + Localization.GetString("Tray_AutoUpdateErrorBrowser") + Environment.NewLine + Localization.GetString("Tray_AutoUpdateErrorRetry") + Environment.NewLine +
                                Localization.GetString("Tray_AutoUpdateErrorManualURL"),
                                Localization.GetString("Tray_NewVersion1"), MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);

                            if (dialogResult == DialogResult.Abort)
                            {
                                // The tray icon is disposed before exit so it leaves the
                                // notification area at once.
                                TrayIcon.Dispose();
                                Environment.Exit(-1);

                                return;
                            }

                            if (dialogResult == DialogResult.Ignore)
                                return;
                            if (dialogResult == DialogResult.Retry)
                                continue;
                        }

                        // A found target is opened with Process.Start, and the process then exits
                        // with −1.
                        Process.Start(strDownloadedFile);
                        TrayIcon.Dispose();
                        Environment.Exit(-1);

                        return;
                    } //End Using
                }

            }
            catch (Exception ex)
            {
                // Errors, including a failed Process.Start, are only logged, and the application
                // keeps running.
                DeveloperLog.LogError(Localization.GetString("Main_Update_Error1") + ex.Message + Localization.GetString("Tray_Error") + ex.StackTrace);
            }
        }
        #endregion
        #endregion
    }

}
