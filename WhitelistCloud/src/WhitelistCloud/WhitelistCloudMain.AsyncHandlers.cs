/*
 * Runs the main form's async handlers. A file drop first checks that the service is ready and that
 * at most 15 items were dropped. It then resets and sizes the grid, marks a scan as running, and
 * shows the result once ValidateDropAsync finishes. The manage button adds or removes a firewall
 * rule for currentEntry, depending on a preference and the status label, then refreshes on a
 * worker thread and redraws the view. Four handlers do nothing but await LoadStartupDataAsync.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Net.Mail;
using System.ServiceProcess;
using System.Threading.Tasks;
using System.Timers;
using System.Windows.Forms;
using WhitelistCloud.Anti_Software_Piracy;
using WhitelistCloud.Cloud_MIAU;
using WhitelistCloud.Server__Control.System_Actions;
using WhitelistCloud.User_Interface.BasicUILoader;

namespace WhitelistCloud
{
    public partial class WhitelistCloudMain : Form
    {
        /// <summary>
        /// This is an async void event handler, so an exception thrown after the await is not
        /// returned to the caller and surfaces on the UI synchronization context.
        /// </summary>
        private async void HandleFileDrop(object sender, DragEventArgs e)
        {
            int count;
            // When the readiness check with 3000 fails, no scan starts and control falls through
            // to the header message further down.
            if (ServiceEndpoints.IsServiceReady(3000))
            {
                // The drop data is read as a string array, with format conversion allowed, and
                // counted.
                count = ((string[])e.Data.GetData(StringTable.GetString("", 4), true)).Count();

                // More than 15 items are refused without touching the grid. The label is centred
                // vertically in the header; for example, a header of 60 and a label of 20 give Top
                // (60 − 20) / 2 = 20.
                if (count > 15)
                {
                    ServiceStatusLabel.Text = StringTable.GetString("", 8);
                    ServiceStatusLabel.Top = (int)Math.Round(((HeaderPanel.Height - ServiceStatusLabel.Height) / 2.0));
                    HeaderPanel.BringToFront();
                    return;
                }
                // Any count other than one, including zero, clears the grid first. A single item
                // keeps the existing rows.
                if (count != 1)
                {
                    ClearGrid();
                }

                // While scanProgress is above zero, OnGridCellClick and UpdateViewState return
                // early, so setting it here blocks detail clicks while validation runs.
                scanProgress = 2;
                PrepareGrid();
                // With 12 to 15 items the first column gets gridContentWidth; with 11 or fewer it
                // gets firstColumnWidth.
                if (count > 11)
                {
                    WhitelistGrid.Columns[0].Width = gridContentWidth;
                }
                else
                {
                    WhitelistGrid.Columns[0].Width = firstColumnWidth;
                }
                // Control returns to the UI thread after validation, so ShowScanResult can update
                // controls directly.
                bool res = await ValidateDropAsync(sender, e);
                ShowScanResult(res, true);
                return;

            }

            ServiceStatusLabel.Text = StringTable.GetString("", 4);
            ServiceStatusLabel.Top = (int)Math.Round(((HeaderPanel.Height - ServiceStatusLabel.Height) / 2.0));
            HeaderPanel.BringToFront();


            // The window is restored only if it is hidden, so the header message can be seen.
            if (Visible == false)
            {
                RestoreWindow();
            }
        }

        private async void OnStartupReload(object sender, EventArgs e)
        {
            await LoadStartupDataAsync();
        }

        private async void OnManageButtonClick(object sender, EventArgs e)
        {
            try
            {
                // The button text is set to the same string it is compared with, so a second click
                // during the await below finds the text already changed and does nothing.
                if (ManageButton.Text != StringTable.GetString("", 7))
                {
                    ManageButton.Text = StringTable.GetString("", 7);


                    // A rule is added when the preference is on and the label matches one string,
                    // and removed when the preference is off and the label matches another. All
                    // other combinations leave the rules alone.
                    if (Preferences.IsEnabled(StringTable.GetString("", 6)))
                    {
                        if (SpeedLabel.Text == StringTable.GetString("", 8))
                        {
                            cloudClient.CheckAddFirewallRule(currentEntry.GetFilePath());
                        }
                    }
                    else if (SpeedLabel.Text == StringTable.GetString("", 1))
                    {
                        cloudClient.CheckRemoveFirewallRule(currentEntry.GetFilePath());
                    }


                    // RefreshCurrent runs on the thread pool. UpdateViewState then runs back on
                    // the UI thread after it completes.
                    await Task.Run(RefreshCurrent);


                    UpdateViewState();
                }

            }
            catch (Exception ex)
            {
                // Failures in the firewall calls or the refresh are only logged, and the button
                // keeps its new text.
                DeveloperLog.LogError(StringTable.GetString("", 3) + ex.Message + StringTable.GetString("", 3) + ex.StackTrace);
            }
        }

        private async void OnRefreshRequested(object sender, EventArgs e)
        {
            await LoadStartupDataAsync();
        }

        private async void OnApplyRequested(object sender, EventArgs e)
        {
            await LoadStartupDataAsync();
        }

        private async void OnCloseRequested(object sender, EventArgs e)
        {
            await LoadStartupDataAsync();
        }
    }
}
