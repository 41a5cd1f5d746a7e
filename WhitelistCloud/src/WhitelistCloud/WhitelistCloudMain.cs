/*
 * A Windows Forms tray window that drives a local Windows service through one WCF proxy,
 * `cloudClient`. On load a stored flag picks one of two setups. One records machine name and date,
 * docks the window at the bottom-right of the working area and checks the firewall. The other
 * restores the saved position and statistics. Both then style the grid and tray menu and show the
 * firewall state. They start the service if it is stopped and push settings to it. A failure in
 * that step shows the error and ends the process with -1. Tray clicks and closing share the
 * `scanProgress` and `showAfterScan` flags.
 */
using Microsoft.VisualBasic;
using Newtonsoft.Json;
using NetFwTypeLib;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Management;
using System.Net;
using System.Reflection;
using System.ServiceModel;
using System.ServiceProcess;
using System.Windows.Forms;
using WhitelistCloud.WhitelistCloudService;
namespace WhitelistCloud
{
  public partial class WhitelistCloudMain : Form
  {
    private int offsetX;
    private int offsetY;
    private IContainer components;
    internal Button ToggleButton;
    internal Button ExitButton;
    internal PictureBox LogoPictureBox;
    internal Panel HeaderPanel;
    internal Label ServiceStatusLabel;
    internal NotifyIcon TrayIcon;
    internal ContextMenuStrip TrayMenu;
    internal ToolStripMenuItem ShowMenuItem;
    internal ToolStripMenuItem DisableFirewallMenuItem;
    internal DataGridView WhitelistGrid;
    internal BackgroundWorker SyncWorker;
    internal Timer HeartbeatTimer;
    internal Timer RetryTimer;
    internal Panel DetailsPanel;
    internal Label VersionLabel;
    internal Label ComputerLabel;
    internal Label ExpiryLabel;
    internal Label UserLabel;
    internal Label ModeLabel;
    internal Label CountLabel;
    internal Button RefreshButton;
    internal Label MessageLabel;
    internal Panel OverviewPanel;
    internal Label WelcomeLabel;
    internal Label AddressLabel;
    internal Label ListCountLabel;
    internal Label EntryCountLabel;
    internal Label LastSyncLabel;
    internal Label LastUpdateLabel;
    internal Label NextSyncLabel;
    internal Label ConnectionLabel;
    internal Panel FooterPanel;
    internal Button SaveButton;
    internal Button CancelButton;
    internal Label ErrorLabel;
    internal Label HintLabel;
    internal Button ApplyButton;
    internal Button ResetButton;
    internal Label StatsLabel;
    internal Label DurationLabel;
    internal Label ProgressLabel;
    internal ProgressBar SyncProgressBar;
    internal Label SpeedLabel;
    internal Label TotalLabel;
    internal Label FilterLabel;
    internal Label SourceLabel;
    internal Label TargetLabel;
    internal Panel SettingsPanel;
    internal Panel ProgressPanel;
    internal Label TitleLabel;
    internal CheckBox ShowOnStartCheckBox;
    internal CheckBox AutoSyncCheckBox;
    internal CheckBox NotifyCheckBox;
    internal CheckBox LogCheckBox;
    internal Panel IntervalPanel;
    internal ComboBox IntervalComboBox;
    internal CheckBox FirewallCheckBox;
    internal Timer ScheduleTimer;
    internal Button ManageButton;
    internal CheckBox TopMostCheckBox;
    internal Button HelpButton;
    internal Label ItemsLabel;
    internal Label FooterLabel;
    internal Label SizeLabel;
    internal Label ModifiedLabel;
    internal DataGridViewTextBoxColumn ColumnAddress;
    internal DataGridViewTextBoxColumn ColumnPort;
    internal DataGridViewTextBoxColumn ColumnName;
    internal DataGridViewTextBoxColumn ColumnStatus;
    internal DataGridViewTextBoxColumn ColumnType;
    internal DataGridViewTextBoxColumn ColumnDate;
    internal DataGridViewTextBoxColumn ColumnNote;
    internal Button AddButton;
    internal Button DetailsButton;
    internal Label FirewallStatusLabel;
    internal Label FirewallHintLabel;
    internal Button OpenFirewallButton;
    internal Button EnableFirewallButton;
    internal Panel LoginPanel;
    internal TextBox UserNameTextBox;
    internal PictureBox AvatarPictureBox;
    internal Label StatusMessageLabel;
    internal Label ServerLabel;
    internal Label UserInfoLabel;
    internal Button LoginButton;
    internal Label PasswordLabel;
    internal TextBox PasswordTextBox;
    internal TextBox EmailTextBox;
    internal Button RegisterButton;
    internal Label RegisterLabel;
    internal ComboBox ServerComboBox;
    internal BackgroundWorker RefreshWorker;
    internal ToolStripMenuItem AboutMenuItem;
    internal ToolStripSeparator TrayMenuSeparator;
    internal Label AboutLabel;
    /// <summary>
    /// Set only by `RefreshTrayState`, after it has written the machine name and date.
    /// </summary>
    private bool updateAvailable = false;
    private bool isSettingsSaved = false;
    /// <summary>
    /// A value above zero makes a tray click set `showAfterScan` before toggling the window.
    /// </summary>
    private int scanProgress = 0;
    private bool scanCancelPending;
    private bool showAfterScan;
    private bool autoLoad;
    private bool isRefreshing = false;
    /// <summary>
    /// Read once in `OnFormLoad` from column 0, and the source of `gridContentWidth`.
    /// </summary>
    private int firstColumnWidth;
    private int gridContentWidth;
    private int scrollRowIndex;
    /// <summary>
    /// Built in a field initializer, so a configuration error in the proxy's endpoint surfaces
    /// while the form is being constructed. This one proxy is used for every call to the service
    /// below.
    /// </summary>
    private WhitelistCloudService.WhitelistCloudClient cloudClient = new WhitelistCloudService.WhitelistCloudClient();
    private string productVersion = ServiceEndpoints.GetProductVersion();
    private FileEntry currentEntry;
    /// <summary>
    /// Only the value 3 lets `SortGridByColumn` consult the stored sort preference. Any other
    /// value, including this default of 1, sorts by column 6.
    /// </summary>
    private int viewMode = 1;
    private AppSettings2 settingsCache = new AppSettings2();
    private bool isDragging;
    private Stopwatch scanStopwatch = new Stopwatch();
    public WhitelistCloudMain()
    {
      // The controls exist only after this call, so every handler below depends on it having run.
      this.InitializeControls();
    }

    private void OnFormLoad(object sender, System.EventArgs e)
    {
      // Gives the default web proxy the logged-on user's network credentials for later HTTP
      // requests.
      WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultNetworkCredentials;
      // Assignment replaces the whole set of enabled protocols, so later `ServicePointManager`
      // connections offer TLS 1.2 alone.
      ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
      if (Preferences.GetBool(StringTable.Get("", 0)))
      {
        Preferences.Set(StringTable.Get("", 0), System.Environment.MachineName);
        Preferences.Set(StringTable.Get("", 2), HostInfo.GetCurrentDate());
        this.UserInfoLabel.Text = StringTable.Get("", 5) + Preferences.GetString(StringTable.Get("", 6));
        this.ServerLabel.Text = StringTable.Get("", 2) + Preferences.GetString(StringTable.Get("", 1));
        // The working area of the screen that contains the point (0,0). For a 1920x1040 working
        // area and a 400x300 window, the location becomes (1520, 740), flush with the bottom-right
        // corner.
        Rectangle workingArea = Screen.GetWorkingArea(new Point(0, 0));
        this.Location = new Point(workingArea.Width - this.Width, workingArea.Height - this.Height);
        this.ApplyLayout();
        this.ConnectionLabel.Enabled = false;
        this.LastSyncLabel.Enabled = false;
        this.LastUpdateLabel.Enabled = false;
        this.NextSyncLabel.Enabled = false;
        this.ConnectionLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 0));
        this.OverviewPanel.BringToFront();
        this.DetailsButton.Visible = false;
        this.HelpButton.Visible = false;
        this.ItemsLabel.Visible = true;
        this.ModifiedLabel.Visible = true;
        this.SizeLabel.Visible = true;
        // Brought forward after `OverviewPanel`, so `ProgressPanel` ends up on top in this branch.
        this.ProgressPanel.BringToFront();
        this.StatusMessageLabel.Text = null;
        this.DisableFirewallMenuItem.Enabled = false;
        // Raised before the firewall prompt, so the window is flagged to show when a scan ends.
        this.showAfterScan = true;
        this.ConfirmFirewallDisable();
      }
      else
      {
        this.Left = Preferences.GetInt(StringTable.Get("", 6));
        this.Top = Preferences.GetInt(StringTable.Get("", 8));
        this.LoadStatistics();
        this.EntryCountLabel.Text = StringTable.Get("", 3) + Preferences.GetLong(StringTable.Get("", 3)).ToString();
        this.ListCountLabel.Text = StringTable.Get("", 6) + Preferences.GetDouble(StringTable.Get("", 3)).ToString() + StringTable.Get("", 1);
        // The user and server labels are filled and shown only when this stored string is
        // non-empty.
        if (Preferences.GetString(StringTable.Get("", 4)).Length > 0)
        {
          this.UserInfoLabel.Text = StringTable.Get("", 3) + Preferences.GetString(StringTable.Get("", 7));
          this.ServerLabel.Text = StringTable.Get("", 5) + Preferences.GetString(StringTable.Get("", 4));
          this.UserInfoLabel.Visible = true;
          this.ServerLabel.Visible = true;
        }
        this.OverviewPanel.BringToFront();
      }
      // Sets a non-public instance property of the grid, found by name through reflection. If the
      // name does not exist, `GetProperty` returns null and the call throws. It sits outside the
      // try block, so loading stops here.
      this.WhitelistGrid.GetType().GetProperty(StringTable.Get("", 0), BindingFlags.Instance | BindingFlags.NonPublic).SetValue(this.WhitelistGrid, true, null);
      // Indexes 0, 4 and 6 require the grid to have at least seven columns.
      this.WhitelistGrid.Columns[0].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
      this.WhitelistGrid.Columns[4].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
      this.WhitelistGrid.Columns[6].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
      this.WhitelistGrid.Columns[0].HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 0));
      this.WhitelistGrid.Columns[4].HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 2));
      this.WhitelistGrid.Columns[6].HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 6));
      this.firstColumnWidth = this.WhitelistGrid.Columns[0].Width;
      // The first column's width less the vertical scrollbar width. For example, 300 - 17 gives
      // 283.
      this.gridContentWidth = this.firstColumnWidth - SystemInformation.VerticalScrollBarWidth;
      this.TrayMenu.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 8));
      this.TrayMenu.BackColor = ColorTranslator.FromHtml(StringTable.Get("", 6));
      this.BuildTrayMenu();
      this.UpdateFirewallStatus();
      // The tray icon appears only once the menu is built and the firewall label is set.
      this.TrayIcon.Visible = true;
      try
      {
        // Only the `Stopped` state triggers a start. `WaitForStatus` throws if the service is not
        // running within two minutes, and the catch block below then ends the process.
        using (ServiceController serviceController = new ServiceController(StringTable.Get("", 3)))
        {
          if (serviceController.Status == ServiceControllerStatus.Stopped)
          {
            serviceController.Start();
            serviceController.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromMinutes(2.0));
          }
        }
        // Sends a settings string to the service: the stored bool as "True" or "False", a
        // separator, then a stored string. The call waits for the reply, and its bool result is
        // not used.
        this.cloudClient.UpdateSettings(Preferences.GetBool(StringTable.Get("", 6)).ToString() + StringTable.Get("", 0) + Preferences.GetString(StringTable.Get("", 5)));
        DeveloperLog.LogInfo(StringTable.Get("", 5) + this.productVersion + StringTable.Get("", 1));
        this.WelcomeLabel.Text = string.Format(StringTable.Get("", 7), this.productVersion);
        ReadOnlyCollection<string> commandLineArgs = new ReadOnlyCollection<string>(Environment.GetCommandLineArgs());
        // Index 0 is the program's own path, so this checks the first real argument. The whole
        // list, path included, is passed on.
        if (commandLineArgs.Count > 1 && File.Exists(commandLineArgs[1]))
        {
          this.ProcessDroppedFilesAsync(commandLineArgs);
        }
      }
      catch (Exception ex)
      {
        // The message box blocks until it is dismissed. Only then is the error logged and the
        // process ended with -1.
        MessageBox.Show(StringTable.Get("", 6) + Environment.NewLine + Environment.NewLine + StringTable.Get("", 2) + Environment.NewLine + Environment.NewLine + ex.Message + StringTable.Get("", 0) + ex.StackTrace + StringTable.Get("", 4));
        DeveloperLog.LogError(StringTable.Get("", 0) + ex.Message + StringTable.Get("", 5) + ex.StackTrace);
        Environment.Exit(-1);
      }
      // Short-circuiting means `CreateDatabase` runs only when the file is missing. A false result
      // is logged, and loading continues.
      if (!File.Exists(AppConfig.DatabasePath) && !DatabaseHelper.CreateDatabase(AppConfig.DatabasePath))
      {
        DeveloperLog.LogInfo(StringTable.Get("", 0));
      }
    }

    private void RefreshTrayState(object sender, System.EventArgs e)
    {
      // A stored flag chooses between showing the window with monitoring, or hiding it and leaving
      // only the tray.
      if (Preferences.GetBool(StringTable.Get("", 5)))
      {
        this.ShowMainWindow();
        this.StartMonitoring();
      }
      else
      {
        this.Visible = false;
        this.SetTrayOnly(true);
      }
      if (this.TopMostCheckBox.Checked)
      {
        // `TopMost` is only ever turned on here. An unchecked box leaves the current value as it
        // is.
        base.TopMost = true;
      }
      if (this.ShowOnStartCheckBox.Checked)
      {
        this.ShowPanel(1);
      }
      else
      {
        this.ShowDefaultPanel();
      }
      if (this.AutoSyncCheckBox.Checked)
      {
        // The combo box text is converted to milliseconds. A Windows Forms `Timer` rejects an
        // interval below 1, so the converted value must be positive.
        this.ScheduleTimer.Interval = this.GetIntervalMilliseconds(this.IntervalComboBox.Text);
        this.ScheduleTimer.Enabled = true;
      }
      Preferences.Set(StringTable.Get("", 6), System.Environment.MachineName);
      Preferences.Set(StringTable.Get("", 7), HostInfo.GetCurrentDate());
      this.isSettingsSaved = true;
    }

    private void OnTrayIconClick(object sender, MouseEventArgs e)
    {
      // While a scan is running, the click also marks the window to be shown once the scan
      // finishes.
      if (this.scanProgress > 0)
      {
        this.showAfterScan = true;
      }
      this.ToggleWindow();
    }

    private void ShutDownClient(object sender, FormClosingEventArgs e)
    {
      try
      {
        if (this.SyncWorker.IsBusy)
        {
          // `CancelAsync` only requests cancellation. The worker must check `CancellationPending`,
          // and the worker must allow cancellation or this call throws.
          this.SyncWorker.CancelAsync();
        }
        // A synchronous request-reply call. If the service cannot be reached, it throws, and the
        // catch block logs the error and exits with -1.
        this.cloudClient.UserExited(true);
        // Hidden before disposal so the icon does not linger in the notification area.
        this.TrayIcon.Visible = false;
        this.TrayIcon.Dispose();
      }
      catch (Exception ex)
      {
        DeveloperLog.LogError(StringTable.Get("", 2) + ex.Message + StringTable.Get("", 4) + ex.StackTrace);
        Environment.Exit(-1);
      }
    }

    private void OnTrayMenuClick(object sender, MouseEventArgs e)
    {
      this.ToggleWindow();
    }

    private void ConfirmFirewallDisable()
    {
      if (ServiceEndpoints.IsFirewallManageable())
      {
        // `GetTypeFromProgID` with `throwOnError` false returns null for an unregistered ProgID,
        // and `CreateInstance` then throws.
        INetFwMgr netFwMgr = (INetFwMgr) Activator.CreateInstance(Type.GetTypeFromProgID(StringTable.Get("", 1), false));
        bool firewallEnabled = netFwMgr.LocalPolicy.CurrentProfile.FirewallEnabled;
        // The prompt appears only while the firewall's current profile is off. Answering Yes
        // clears a stored flag and unchecks the box.
        if (!firewallEnabled && MessageBox.Show(StringTable.Get("", 3) + Environment.NewLine + Environment.NewLine + StringTable.Get("", 6), StringTable.Get("", 8), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
        {
          Preferences.Set(StringTable.Get("", 5), false);
          this.FirewallCheckBox.Checked = false;
        }
      }
      else
      {
        // Without a manageable firewall, a stored flag is cleared and the box unchecked without
        // asking.
        Preferences.Set(StringTable.Get("", 7), false);
        this.FirewallCheckBox.Checked = false;
      }
    }

    /// <summary>
    /// The label is put into one of three states: enabled, disabled, or unmanageable.
    /// </summary>
    private void UpdateFirewallStatus()
    {
      if (ServiceEndpoints.IsFirewallManageable())
      {
        INetFwMgr netFwMgr = (INetFwMgr) Activator.CreateInstance(Type.GetTypeFromProgID(StringTable.Get("", 0), false));
        bool firewallEnabled = netFwMgr.LocalPolicy.CurrentProfile.FirewallEnabled;
        if (firewallEnabled)
        {
          this.FirewallStatusLabel.Text = StringTable.Get("", 3);
          this.FirewallStatusLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 8));
        }
        else
        {
          this.FirewallStatusLabel.Text = StringTable.Get("", 2);
          this.FirewallStatusLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 0));
          // Offers to turn the firewall on only when a stored flag is set and the firewall is off.
          if (Preferences.GetBool(StringTable.Get("", 7)) && MessageBox.Show(StringTable.Get("", 5) + Environment.NewLine + Environment.NewLine + StringTable.Get("", 6) + Environment.NewLine + Environment.NewLine + StringTable.Get("", 8), StringTable.Get("", 7), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes)
          {
            this.cloudClient.EnableWindowsFirewall();
            // The label is set from the user's answer, not re-read from the firewall after the
            // service call.
            this.FirewallStatusLabel.Text = StringTable.Get("", 3);
            this.FirewallStatusLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 8));
          }
        }
      }
      else
      {
        this.FirewallStatusLabel.Text = StringTable.Get("", 0);
        this.FirewallStatusLabel.ForeColor = ColorTranslator.FromHtml(StringTable.Get("", 3));
      }
    }

    private void SortGridByColumn()
    {
      // In mode 3, a stored value of 0 sorts by column 0, and any other value sorts by column 6.
      // Every other mode sorts by column 6 ascending.
      if (this.viewMode != 3)
      {
        this.WhitelistGrid.Sort(this.WhitelistGrid.Columns[6], ListSortDirection.Ascending);
      }
      else
      {
        if (Preferences.GetInt(StringTable.Get("", 1)) == 0)
        {
          this.WhitelistGrid.Sort(this.WhitelistGrid.Columns[0], ListSortDirection.Ascending);
        }
        else
        {
          this.WhitelistGrid.Sort(this.WhitelistGrid.Columns[6], ListSortDirection.Ascending);
        }
      }
    }
  }
}
