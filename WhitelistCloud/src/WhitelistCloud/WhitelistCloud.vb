Imports WhitelistCloud.WhitelistCloudService
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.ServiceProcess

Imports System.Runtime.InteropServices.Marshal

Namespace WhitelistCloud
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WhitelistCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client for the background service; the form uses it to push settings at load, ask the
    ''' service to turn the Windows Firewall on, and report that the user exited when the form
    ''' closes.
    ''' </summary>
    Private WithEvents serviceClient As New Global.WhitelistCloud.WhitelistCloudService.WhitelistCloudClient

    ''' <summary>
    ''' Read once when the form is built, then reused for the start-up log entry and the uninstall
    ''' button's caption.
    ''' </summary>
    Private productVersion As String = Utilities.GetProductVersion()
    ''' <summary>
    ''' True while the window is shown and False while only the tray icon is left; SetTrayOnly is
    ''' the only place that sets it.
    ''' </summary>
    Private interfaceState As Boolean = False
    Private monitoringState As Boolean = False

    Private pressCount As Integer = 0

    Private serviceOptionEnabled As Boolean = False
    Private serviceOptionDisabled As Boolean = False
    Private serviceOptionStarted As Boolean = False

    Private serviceOptionStopped As Boolean = False

    Private columnWidth As Integer
    Private columnWidthWithScroll As Integer
    Private viewMode As Integer = 1
    Private columnIndex As Integer = 0


    Private currentWhitelistItem As WhitelistItem


    Private userItem As g = New g()
    ''' <summary>
    ''' Set by a mouse press on the form and cleared on release; while it is True, mouse moves drag
    ''' the window.
    ''' </summary>
    Private holdActive As Boolean
    ''' <summary>
    ''' Cursor position minus the window's top-left corner at the moment of the press, so the window
    ''' keeps that distance from the cursor while it is dragged.
    ''' </summary>
    Private offsetX As Integer
    Private offsetY As Integer

    Private mouseHold As Stopwatch = New Stopwatch

    Private mouseWait As Boolean = True

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnMinimize As System.Windows.Forms.Button
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents iconMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvWhitelist As System.Windows.Forms.DataGridView
    Friend WithEvents bgwScan As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmrAutoScan As System.Windows.Forms.Timer
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents lblFingerprint As System.Windows.Forms.Label
    Friend WithEvents lblLastScan As System.Windows.Forms.Label
    Friend WithEvents lblScanTime As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlWhitelist As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblScanProgress As System.Windows.Forms.Label
    Friend WithEvents prgScan As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatusTitle As System.Windows.Forms.Label
    Friend WithEvents lblStatusValue As System.Windows.Forms.Label
    Friend WithEvents lblStatusInfo As System.Windows.Forms.Label
    Friend WithEvents lblBanner As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoScan As System.Windows.Forms.CheckBox
    Friend WithEvents chkProtection As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cboScanInterval As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents FirewallBtnLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnMD5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnPath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFolder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnChecked As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnModified As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents bgwService As System.ComponentModel.BackgroundWorker
    Friend WithEvents tSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblControlVersion As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets up networking and security, then takes one of two set-up paths chosen by a stored flag.
    ''' It styles the grid and the tray, makes sure the service runs and has the current settings,
    ''' imports a file given on the command line, and creates the whitelist file if it is absent.
    ''' </summary>
    Private Sub WhitelistCloud_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The default proxy signs in with the logged-on user's network credentials, so web
        ' requests made through it pass an authenticating proxy.
        System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials


        ' Limits later HTTPS connections made through ServicePointManager to TLS 1.2, before any
        ' service or web call is made.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        ' The first branch records this machine and places the window from scratch. The second
        ' branch restores the saved position and the stored scan and update details.
        If WCSettings.BooleanItem(AppGlobals.dz) = True Then
            WCSettings.StringItem(AppGlobals.ea) = System.Environment.MachineName

            ' The machine name and the fingerprint are written here and written again in the Shown
            ' handler, so the settings always hold the current values after start-up.
            WCSettings.StringItem(AppGlobals.eb) = HardwareFingerPrint.Value()

            LabelUpdateCoreVersionTitle.Text = AppGlobals.t + WCSettings.StringItem(AppGlobals.t)
            LabelUpdateReleaseDateTitle.Text = AppGlobals.t + WCSettings.StringItem(AppGlobals.x)


            ' Working area of the screen that contains point (0,0), which excludes the taskbar;
            ' for example, 1920×1040 with a 400×300 form puts the window at (1520, 740).
            Dim workingRectangle As Rectangle = Screen.GetWorkingArea(New Point())

            Me.Location = New Point(workingRectangle.Width - Me.Width, workingRectangle.Height - Me.Height)


            ' Saves the computed position at once, so the second branch can read it back on a
            ' later start.
            ApplyLayout()


            ' The service controls are all disabled on this path, and the install button is
            ' recoloured to look inactive.
            ButtonOptionsInstallService.Enabled = False
            LabelOptionsUninsallProgress.Enabled = False
            ButtonInstallService.Enabled = False
            LabelOptionsServiceStatus.Enabled = False

            ButtonOptionsInstallService.ForeColor = ColorTranslator.FromHtml(AppGlobals.by)

            PanelOptions3.BringToFront()

            ButtonConnectionClose.Visible = False
            LabelConnectionUsername.Visible = False
            ButtonOpenConnectionFolder.Visible = True
            LabelConnectionLocalPort.Visible = True
            LabelConnectionRemotePort.Visible = True


            PanelConnectionTop.BringToFront()

            LabelUpdateUpdateStatus.Text = Nothing


            ' The tray menu's exit item is disabled on this path, so the window can be closed only
            ' through other controls.
            ToolStripExit.Enabled = False

            serviceOptionDisabled = True

            ' The user is offered the firewall choice only on this path; UpdateFirewallStatus
            ' below runs on both paths.
            Call CheckFirewall()
        Else
            ' Reads back the Left and Top that ApplyLayout stores under the same two keys.
            Me.Left = WCSettings.IntegerItem(ak.pi("", 7))
            Me.Top = WCSettings.IntegerItem(ak.pi("", 0))

            LoadStatistics()

            LabelUpdateLatestVersionTitle.Text = ak.pi("", 4) + CStr(WCSettings.DateTimeItem(ak.pi("", 0)))
            LabelUpdateProductVersionTitle.Text = ak.pi("", 4) + CStr(WCSettings.DoubleItem(ak.pi("", 5))) + ak.pi("", 8)

            ' The core-version and release-date labels are filled and shown only when the stored
            ' string under that key is not empty.
            If WCSettings.StringItem(ak.pi("", 8)).Length > 0 Then
                LabelUpdateCoreVersionTitle.Text = ak.pi("", 7) + WCSettings.StringItem(ak.pi("", 1))
                LabelUpdateReleaseDateTitle.Text = ak.pi("", 6) + WCSettings.StringItem(ak.pi("", 7))
                LabelUpdateCoreVersionTitle.Visible = True
                LabelUpdateReleaseDateTitle.Visible = True
            End If

            PanelOptions3.BringToFront()
        End If

        ' Sets a non-public instance property of the grid to True through reflection, because that
        ' property cannot be set from outside the control.
        DataGridViewSearch.GetType().GetProperty(ak.pi("", 7), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(DataGridViewSearch, True, Nothing)

        DataGridViewSearch.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewSearch.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewSearch.Columns(6).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGridViewSearch.Columns(0).HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(ak.pi("", 5))
        DataGridViewSearch.Columns(4).HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(ak.pi("", 8))
        DataGridViewSearch.Columns(6).HeaderCell.Style.ForeColor = ColorTranslator.FromHtml(ak.pi("", 5))

        ' Keeps the first column's width, and the same width less the system scroll bar width; for
        ' example, 300 with a 17-pixel bar gives 283.
        DatagridviewColumnWidth = DataGridViewSearch.Columns(0).Width
        DatagridviewColumnWidthScrollbar = DatagridviewColumnWidth - SystemInformation.VerticalScrollBarWidth

        ContextMenuStrip1.ForeColor = ColorTranslator.FromHtml(ak.pi("", 7))
        ContextMenuStrip1.BackColor = ColorTranslator.FromHtml(ak.pi("", 6))

        ' The tray icon takes the form's title as its tooltip and the styled context menu as its
        ' menu, before it is made visible.
        BuildTrayMenu()

        UpdateFirewallStatus()

        NotifyIcon1.Visible = True

        Try

            ' If the named service does not exist, reading Status throws. The exception goes to
            ' the Catch below, which ends the process.
            Using serviceController As New ServiceController(AppGlobals.ServiceName)
                If serviceController.Status = ServiceControllerStatus.Stopped Then
                    serviceController.Start()
                    ' Waits up to two minutes for the service to run; if it still is not running,
                    ' a timeout exception also ends the process through the Catch.
                    serviceController.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromMinutes(2))
                End If
            End Using


            ' Sends one string to the service: the flag as "True" or "False", then a separator,
            ' then a stored string.
            serviceClient.UpdateSettings(CStr(WCSettings.BooleanItem(AppGlobals.fi)) + AppGlobals.gk + WCSettings.StringItem(AppGlobals.cm))

            DeveloperLog.LogInfo(AppGlobals.gl + productVersion + AppGlobals.gq)

            ButtonOptionsUninstallService.Text = String.Format(AppGlobals.ie, productVersion)

            ' Element 0 is the program's own path, so only a second element means a file was
            ' passed; only that first argument is imported.
            Dim commands As String() = System.Environment.GetCommandLineArgs

            If commands.Length > 1 Then
                ImportFileFromArgument(commands(1), 1)
            End If

        Catch ex As Exception
            ' Any failure while starting the service, sending settings or importing is shown with
            ' its stack trace, logged, and ends the process with exit code -1.
            System.Windows.Forms.MessageBox.Show(AppGlobals.ip + ex.Message + AppGlobals.gk + ex.StackTrace + AppGlobals.gm)

            DeveloperLog.LogError(AppGlobals.in + ex.Message + AppGlobals.gx + ex.StackTrace)
            System.Environment.[Exit](-1)
        End Try

        ' The schema is written only when the file is absent. If writing it fails, the failure is
        ' only logged and loading goes on.
        If System.IO.File.Exists(AppGlobals.WhitelistFilePath) = False Then
            If Storage.InitializeWhitelistFileSchema(AppGlobals.WhitelistFilePath) = False Then
                DeveloperLog.LogInfo(AppGlobals.ir)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs after Load, once the form is first displayed. It decides whether the window stays
    ''' visible, applies the start-up check boxes, and arms the auto-scan timer.
    ''' </summary>
    Private Sub WhitelistCloud_Shown(sender As Object, e As EventArgs) Handles Me.Shown


        ' When the flag is False the form hides straight away, which leaves only the tray icon.
        If WCSettings.BooleanItem(AppGlobals.fr) = True Then

            ShowMainWindow()

            StartMonitoring()
        Else
            Me.Visible = False
            SetTrayOnly(True)
        End If


        If OptionCheckboxAutoStartScan.Checked = True Then
            Me.TopMost = True
        End If


        ' With this box checked, the scan handler runs at once with argument 1 instead of the
        ' default panel being shown.
        If OptionCheckboxStartOnBoot.Checked = True Then

            BackgroundWorkerServiceScanHandler(1)
        Else

            ShowDefaultPanel()
        End If

        If CheckBoxOptionsAutoStart.Checked = True Then

            ' The interval comes from the selected entry of the interval list. Entries that map to
            ' nothing give Integer.MaxValue, about 24.8 days.
            TimerDebug.Interval = GetIntervalMilliseconds(OptionCheckboxAutoConnect.Text)
            TimerDebug.Enabled = True
        End If

        WCSettings.StringItem(AppGlobals.ea) = System.Environment.MachineName

        WCSettings.StringItem(AppGlobals.eb) = HardwareFingerPrint.Value()
        ' Monitoring is marked on here even on the path that hid the window and did not call
        ' StartMonitoring.
        monitoringState = True

    End Sub


    Private Sub DragSurface_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        holdActive = True
        ' Example: a press with the cursor at (500,300) and the window at (400,250) stores the
        ' offsets 100 and 50.
        offsetX = Cursor.Position.X - Me.Left
        offsetY = Cursor.Position.Y - Me.Top
    End Sub

    ''' <summary>
    ''' Releasing the mouse ends the drag and saves the new position, so the next start restores it.
    ''' </summary>
    Private Sub DragSurface_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        holdActive = False
        ApplyLayout()
    End Sub

    ''' <summary>
    ''' Handles both a press on the options button and a double-click on the tray icon. When a scan
    ''' has progressed, it first sets the flag and then shows or hides the window.
    ''' </summary>
    Private Sub TrayIcon_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ButtonOptions.MouseDown, NotifyIcon1.MouseDoubleClick

        If LastScannedProgress > 0 Then

            serviceOptionDisabled = True
        End If

        ToggleWindow()
    End Sub

    Private Sub WhitelistCloud_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' CancelAsync only asks the worker to stop; the worker must check for cancellation
            ' itself, and closing does not wait for it.
            If SearchingWorker.IsBusy = True Then

                SearchingWorker.CancelAsync()
            End If


            ' Tells the service that the user left, before the tray icon goes away.
            serviceClient.UserExited(True)

            ' The icon is hidden before it is disposed, so it does not stay in the notification
            ' area after the process exits.
            Me.NotifyIcon1.Visible = False
            Me.NotifyIcon1.Dispose()

        Catch ex As Exception
            ' Any failure while closing is logged, and the process ends with exit code -1.
            DeveloperLog.LogError(AppGlobals.ik + ex.Message + AppGlobals.gx + ex.StackTrace)
            System.Environment.[Exit](-1)
        End Try
    End Sub

    ''' <summary>
    ''' Example continued: moving the cursor to (600,320) puts the window at (500,270), keeping the
    ''' stored offsets.
    ''' </summary>
    Private Sub DragSurface_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If holdActive Then
            Me.Top = Cursor.Position.Y - offsetY
            Me.Left = Cursor.Position.X - offsetX
        End If
    End Sub

    ''' <summary>
    ''' A press on the search button also shows or hides the window.
    ''' </summary>
    Private Sub TrayMenu_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ButtonSearching.MouseDown

        ToggleWindow()
    End Sub


    ''' <summary>
    ''' Asks the user about protection when the current firewall profile is off. The stored
    ''' protection flag and its check box are cleared only if the user answers Yes.
    ''' </summary>
    Private Sub CheckFirewall()
        Dim firewallManager As NetFwTypeLib.INetFwMgr

        ' Late-bound COM object created from the firewall manager ProgID, so its members are
        ' resolved at run time.
        firewallManager = CreateObject(AppGlobals.FirewallManagerProgId)

        If firewallManager.LocalPolicy.CurrentProfile.FirewallEnabled = True Then
            Return
        End If


        ' Any answer other than Yes, including closing the dialog, leaves the settings unchanged.
        If MessageBox.Show(AppGlobals.gp, AppGlobals.ic, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> System.Windows.Forms.DialogResult.Yes Then
            Return
        End If


        WCSettings.BooleanItem(AppGlobals.fj) = False

        OptionCheckboxMinimizeToTray.Checked = False
    End Sub

    ''' <summary>
    ''' Shows one of three firewall states in the label. When the firewall is off and the stored
    ''' flag is set, it offers to have the service turn the firewall on.
    ''' </summary>
    Private Sub UpdateFirewallStatus()
        Dim firewallManager As NetFwTypeLib.INetFwMgr

        firewallManager = CreateObject(AppGlobals.FirewallManagerProgId)

        ' An enabled profile gives the first state and ends the method without any prompt.
        If firewallManager.LocalPolicy.CurrentProfile.FirewallEnabled = True Then
            LabelUpdateLastChecked.Text = AppGlobals.ha
            LabelUpdateLastChecked.ForeColor = ColorTranslator.FromHtml(AppGlobals.cd)
            Return
        End If

        LabelUpdateLastChecked.Text = AppGlobals.jt
        LabelUpdateLastChecked.ForeColor = ColorTranslator.FromHtml(AppGlobals.ld)

        ' The prompt appears only while this stored flag is True. Otherwise the label keeps the
        ' "off" state.
        If WCSettings.BooleanItem(AppGlobals.fi) = True Then

            If MessageBox.Show(AppGlobals.gt, AppGlobals.gx, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Yes Then

                ' The label switches to the third state right after the call, without checking the
                ' firewall profile again.
                serviceClient.EnableWindowsFirewall()

                LabelUpdateLastChecked.Text = AppGlobals.ma
                LabelUpdateLastChecked.ForeColor = ColorTranslator.FromHtml(AppGlobals.bv)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Views other than 3 always sort by column 6. View 3 sorts by column 0 when the stored integer
    ''' is 0, and by column 6 for any other value.
    ''' </summary>
    Private Sub SortWhitelistGrid()

        If ActualView <> 3 Then
            DataGridViewSearch.Sort(Me.DataGridViewSearch.Columns(6), System.ComponentModel.ListSortDirection.Ascending)
            Return
        End If


        If WCSettings.IntegerItem(AppGlobals.eg) = 0 Then
            DataGridViewSearch.Sort(Me.DataGridViewSearch.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        Else
            DataGridViewSearch.Sort(Me.DataGridViewSearch.Columns(6), System.ComponentModel.ListSortDirection.Ascending)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the window's place on the screen, which the next start restores.
    ''' </summary>
    Private Sub ApplyLayout()
        WCSettings.IntegerItem(ak.pi("", 7)) = Me.Left
        WCSettings.IntegerItem(ak.pi("", 0)) = Me.Top
    End Sub

    ''' <summary>
    ''' Reads the whitelist's count of entries that are not safe into the settings the scan views show.
    ''' </summary>
    Private Sub LoadStatistics()
        WCSettings.IntegerItem("") = AppGlobals.WhitelistDatabase.GetNotSafeItemsCount()
    End Sub

    Private Sub BuildTrayMenu()
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.ContextMenuStrip = ContextMenuStrip1
    End Sub

    ''' <summary>
    ''' Driven by the window's current visibility: a visible window goes to the tray, a hidden one
    ''' fades back in.
    ''' </summary>
    Private Sub ToggleWindow()
        If Me.Visible Then
            Me.Visible = False
            SetTrayOnly(True)
        Else
            ShowMainWindow()
        End If
    End Sub

    ''' <summary>
    ''' Shows the window transparent and lets the fade-in timer bring it up.
    ''' </summary>
    Private Sub ShowMainWindow() Handles ToolStripShow.Click
        Me.Opacity = 0
        Me.Visible = True
        SetTrayOnly(False)
        ProgressBarTimer.Start()
        Me.Activate()
    End Sub

    Private Sub FadeIn_Tick(sender As Object, e As EventArgs) Handles ProgressBarTimer.Tick
        ' Starting from 0, about ten ticks reach full opacity; the first tick after that stops the
        ' timer.
        If Me.Opacity < 1 Then
            Me.Opacity += 0.1
        Else
            ProgressBarTimer.Stop()
        End If
    End Sub

    Private Sub StartMonitoring()
        monitoringState = True
    End Sub

    ''' <summary>
    ''' The tray icon is kept visible in both states, so the window can always be brought back from
    ''' the tray.
    ''' </summary>
    Private Sub SetTrayOnly(trayOnly As Boolean)
        interfaceState = Not trayOnly
        NotifyIcon1.Visible = True
    End Sub

    ''' <summary>
    ''' The default panel is the one ChangeView1 selects.
    ''' </summary>
    Private Sub ShowDefaultPanel()
        ChangeView1()
    End Sub

    ''' <summary>
    ''' The auto-scan interval that the interval list's entry stands for (off and never wait longest).
    ''' </summary>
    Private Function GetIntervalMilliseconds(text As String) As Integer
        ' The position of the given text in the list picks the interval: 1 is one hour, 2 is
        ' twelve hours, 3 is one day, and 4 is seven days (604,800,000 ms).
        Select Case OptionCheckboxAutoConnect.Items.IndexOf(text)
            Case 1
                Return 3600000
            Case 2
                Return 43200000
            Case 3
                Return 86400000
            Case 4
                Return 604800000
            ' Index 0, any index past 4, and -1 for text not in the list all fall here.
            Case Else
                Return Integer.MaxValue
        End Select
    End Function

    ''' <summary>
    ''' Closing the form raises FormClosing, which cancels the search, notifies the service and
    ''' removes the tray icon.
    ''' </summary>
    Private Sub CloseWhitelistmanager() Handles ToolStripExit.Click
        Me.Close()
    End Sub
End Class
End Namespace
