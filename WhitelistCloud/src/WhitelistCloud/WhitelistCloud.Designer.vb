Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits System.Windows.Forms.Form

#Region "Designer"

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WhitelistCloud))
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ButtonSearching = New System.Windows.Forms.Button()
        Me.ButtonOptions = New System.Windows.Forms.Button()
        Me.PanelStop = New System.Windows.Forms.Panel()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.LabelStop = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewSearch = New System.Windows.Forms.DataGridView()
        Me.SearchFilename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchHash = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchStartupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchStartupLocation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchAppId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchImage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SearchingWorker = New System.ComponentModel.BackgroundWorker()
        Me.SearchingFillMarqueeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBarTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PanelOptions2 = New System.Windows.Forms.Panel()
        Me.ButtonOptions2OK = New System.Windows.Forms.Button()
        Me.LabelOptionsUsername = New System.Windows.Forms.Label()
        Me.LabelOptionsID = New System.Windows.Forms.Label()
        Me.ButtonOptions2Close = New System.Windows.Forms.Button()
        Me.LabelOptionsCPU = New System.Windows.Forms.Label()
        Me.LabelOptionsMAC = New System.Windows.Forms.Label()
        Me.TextBoxOptionsUsername = New System.Windows.Forms.Label()
        Me.TextBoxOptionsPassword = New System.Windows.Forms.Label()
        Me.ButtonOptionsRevert = New System.Windows.Forms.Label()
        Me.ButtonOptionsSave = New System.Windows.Forms.Label()
        Me.CheckBoxOptionsConnect = New System.Windows.Forms.Label()
        Me.ComboBoxOptionsNamingScheme = New System.Windows.Forms.Label()
        Me.CheckboxOptionsLaunchApplication = New System.Windows.Forms.Label()
        Me.LabelOptions2Title = New System.Windows.Forms.Label()
        Me.PanelOptions3 = New System.Windows.Forms.Panel()
        Me.LabelUpdateDownloadProgressPercent = New System.Windows.Forms.Label()
        Me.LabelUpdateReleaseDateTitle = New System.Windows.Forms.Label()
        Me.LabelUpdateCoreVersionTitle = New System.Windows.Forms.Label()
        Me.LabelUpdateUpdateStatus = New System.Windows.Forms.Label()
        Me.LabelUpdateLastChecked = New System.Windows.Forms.Label()
        Me.PictureBoxUpdateStatus = New System.Windows.Forms.PictureBox()
        Me.LabelUpdateLastCheckedTitle = New System.Windows.Forms.Label()
        Me.LabelOptionsLocalPort = New System.Windows.Forms.Label()
        Me.LabelOptions3 = New System.Windows.Forms.Label()
        Me.ButtonOptionsUninstallService = New System.Windows.Forms.Label()
        Me.LabelOptionsUninsallProgressPercent = New System.Windows.Forms.Label()
        Me.LabelUpdateProductVersionTitle = New System.Windows.Forms.Label()
        Me.LabelUpdateLatestVersionTitle = New System.Windows.Forms.Label()
        Me.LabelOptionsUninsallProgress = New System.Windows.Forms.Label()
        Me.ButtonInstallService = New System.Windows.Forms.Label()
        Me.LabelOptionsServiceStatus = New System.Windows.Forms.Label()
        Me.ButtonOptionsInstallService = New System.Windows.Forms.Label()
        Me.PanelWarning = New System.Windows.Forms.Panel()
        Me.LabelOptionsInstallProgressPercent = New System.Windows.Forms.Label()
        Me.LabelOptionsInstallProgress = New System.Windows.Forms.Label()
        Me.ButtonWarningFinish = New System.Windows.Forms.Button()
        Me.ButtonWarningInstall = New System.Windows.Forms.Button()
        Me.LabelWarningText3 = New System.Windows.Forms.Label()
        Me.LabelWarningText2 = New System.Windows.Forms.Label()
        Me.ButtonWarningYes = New System.Windows.Forms.Button()
        Me.ButtonWarningNo = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PanelShowConnection = New System.Windows.Forms.Panel()
        Me.PanelConnectionTop = New System.Windows.Forms.Panel()
        Me.ButtonConnectionClose = New System.Windows.Forms.Button()
        Me.LabelConnectionRemotePort = New System.Windows.Forms.Label()
        Me.LabelConnectionLocalPort = New System.Windows.Forms.Label()
        Me.LabelConnectionUsername = New System.Windows.Forms.Button()
        Me.ButtonOpenConnectionFolder = New System.Windows.Forms.Label()
        Me.LabelWarningText = New System.Windows.Forms.Label()
        Me.OptionCheckboxStartOnBoot = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOptionsAutoStart = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOptionsMinimize = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOptionsRunAtBoot = New System.Windows.Forms.CheckBox()
        Me.PanelShowConnection3 = New System.Windows.Forms.Panel()
        Me.LabelOptionsPortNote = New System.Windows.Forms.Label()
        Me.ComboBoxOptionsLocalPort = New System.Windows.Forms.ComboBox()
        Me.ButtonOptionsCancelCon = New System.Windows.Forms.Button()
        Me.ButtonOptionsOKCon = New System.Windows.Forms.Button()
        Me.CheckBoxOptionsAlternativePort = New System.Windows.Forms.Label()
        Me.TextBoxOptionsServerLabel = New System.Windows.Forms.TextBox()
        Me.TextBoxOptionsServerName = New System.Windows.Forms.TextBox()
        Me.ButtonOptionsUpdate = New System.Windows.Forms.Button()
        Me.ButtonOptionsConnect = New System.Windows.Forms.Button()
        Me.OptionCheckboxAutoStartScan = New System.Windows.Forms.CheckBox()
        Me.OptionCheckboxAutoConnect = New System.Windows.Forms.ComboBox()
        Me.OptionCheckboxMinimizeToTray = New System.Windows.Forms.CheckBox()
        Me.TimerDebug = New System.Windows.Forms.Timer(Me.components)
        Me.PanelStart = New System.Windows.Forms.Panel()
        Me.TextBoxNotes = New System.Windows.Forms.TextBox()
        Me.CheckDependencies = New System.ComponentModel.BackgroundWorker()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelStop.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.DataGridViewSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelOptions2.SuspendLayout()
        Me.PanelOptions3.SuspendLayout()
        CType(Me.PictureBoxUpdateStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWarning.SuspendLayout()
        Me.PanelConnectionTop.SuspendLayout()
        Me.PanelShowConnection3.SuspendLayout()
        Me.PanelStart.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources.Logo
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox2.Location = New System.Drawing.Point(10, 10)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(240, 25)
        Me.PictureBox2.TabIndex = 133
        Me.PictureBox2.TabStop = False
        '
        'ButtonSearching
        '
        Me.ButtonSearching.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSearching.BackgroundImage = My.Resources.Resources.Searching
        Me.ButtonSearching.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonSearching.FlatAppearance.BorderSize = 0
        Me.ButtonSearching.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSearching.Font = New System.Drawing.Font("Arial Unicode MS", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSearching.Location = New System.Drawing.Point(502, 5)
        Me.ButtonSearching.Name = "ButtonSearching"
        Me.ButtonSearching.Size = New System.Drawing.Size(20, 20)
        Me.ButtonSearching.TabIndex = 132
        Me.ButtonSearching.TabStop = False
        Me.ButtonSearching.UseVisualStyleBackColor = False
        Me.ButtonSearching.Visible = False
        '
        'ButtonOptions
        '
        Me.ButtonOptions.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOptions.BackgroundImage = My.Resources.Resources.SmallButton
        Me.ButtonOptions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptions.FlatAppearance.BorderSize = 0
        Me.ButtonOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptions.Font = New System.Drawing.Font("Arial Unicode MS", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptions.Location = New System.Drawing.Point(525, 5)
        Me.ButtonOptions.Name = "ButtonOptions"
        Me.ButtonOptions.Size = New System.Drawing.Size(20, 20)
        Me.ButtonOptions.TabIndex = 130
        Me.ButtonOptions.TabStop = False
        Me.ButtonOptions.UseVisualStyleBackColor = False
        '
        'PanelStop
        '
        Me.PanelStop.BackColor = System.Drawing.Color.White
        Me.PanelStop.Controls.Add(Me.ButtonStop)
        Me.PanelStop.Controls.Add(Me.LabelStop)
        Me.PanelStop.Location = New System.Drawing.Point(10, 50)
        Me.PanelStop.Name = "PanelStop"
        Me.PanelStop.Size = New System.Drawing.Size(530, 290)
        Me.PanelStop.TabIndex = 136
        '
        'ButtonStop
        '
        Me.ButtonStop.BackColor = System.Drawing.Color.Transparent
        Me.ButtonStop.BackgroundImage = My.Resources.Resources.SmallButton
        Me.ButtonStop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonStop.FlatAppearance.BorderSize = 0
        Me.ButtonStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStop.Font = New System.Drawing.Font("Arial Unicode MS", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStop.Location = New System.Drawing.Point(505, 5)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(20, 20)
        Me.ButtonStop.TabIndex = 132
        Me.ButtonStop.TabStop = False
        Me.ButtonStop.UseVisualStyleBackColor = False
        '
        'LabelStop
        '
        Me.LabelStop.AutoSize = True
        Me.LabelStop.Font = New System.Drawing.Font("Arial Unicode MS", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelStop.Location = New System.Drawing.Point(125, 115)
        Me.LabelStop.MaximumSize = New System.Drawing.Size(280, 0)
        Me.LabelStop.MinimumSize = New System.Drawing.Size(280, 0)
        Me.LabelStop.Name = "LabelStop"
        Me.LabelStop.Size = New System.Drawing.Size(280, 50)
        Me.LabelStop.TabIndex = 0
        Me.LabelStop.Text = "Tracking Stopped"
        Me.LabelStop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripShow, Me.ToolStripSeparator1, Me.ToolStripStartup, Me.ToolStripExit})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 76)
        '
        'ToolStripShow
        '
        Me.ToolStripShow.Name = "ToolStripShow"
        Me.ToolStripShow.Size = New System.Drawing.Size(159, 22)
        Me.ToolStripShow.Text = "Show Window"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(156, 6)
        '
        'ToolStripStartup
        '
        Me.ToolStripStartup.Name = "ToolStripStartup"
        Me.ToolStripStartup.Size = New System.Drawing.Size(159, 22)
        Me.ToolStripStartup.Text = "Start Whitelist Cloud"
        '
        'ToolStripExit
        '
        Me.ToolStripExit.Name = "ToolStripExit"
        Me.ToolStripExit.Size = New System.Drawing.Size(159, 22)
        Me.ToolStripExit.Text = "Exit Whitelist Cloud"
        '
        'DataGridViewSearch
        '
        Me.DataGridViewSearch.AllowDrop = True
        Me.DataGridViewSearch.AllowUserToAddRows = False
        Me.DataGridViewSearch.AllowUserToDeleteRows = False
        Me.DataGridViewSearch.AllowUserToResizeColumns = False
        Me.DataGridViewSearch.AllowUserToResizeRows = False
        Me.DataGridViewSearch.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridViewSearch.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewSearch.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewSearch.ColumnHeadersHeight = 21
        Me.DataGridViewSearch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridViewSearch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SearchFilename, Me.SearchHash, Me.SearchDescription, Me.SearchStartupName, Me.SearchStartupLocation, Me.SearchAppId, Me.SearchImage})
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewSearch.DefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridViewSearch.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridViewSearch.EnableHeadersVisualStyles = False
        Me.DataGridViewSearch.GridColor = System.Drawing.Color.White
        Me.DataGridViewSearch.Location = New System.Drawing.Point(0, 23)
        Me.DataGridViewSearch.MultiSelect = False
        Me.DataGridViewSearch.Name = "DataGridViewSearch"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewSearch.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.DataGridViewSearch.RowHeadersVisible = False
        Me.DataGridViewSearch.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DataGridViewSearch.RowsDefaultCellStyle = DataGridViewCellStyle15
        Me.DataGridViewSearch.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.White
        Me.DataGridViewSearch.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridViewSearch.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DataGridViewSearch.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.White
        Me.DataGridViewSearch.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DataGridViewSearch.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridViewSearch.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewSearch.Size = New System.Drawing.Size(530, 268)
        Me.DataGridViewSearch.TabIndex = 138
        '
        'SearchFilename
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle16.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.SearchFilename.DefaultCellStyle = DataGridViewCellStyle16
        Me.SearchFilename.HeaderText = "Filename"
        Me.SearchFilename.Name = "SearchFilename"
        Me.SearchFilename.ReadOnly = True
        Me.SearchFilename.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SearchFilename.Width = 330
        '
        'SearchHash
        '
        Me.SearchHash.HeaderText = "Hash"
        Me.SearchHash.Name = "SearchHash"
        Me.SearchHash.ReadOnly = True
        Me.SearchHash.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SearchHash.Visible = False
        '
        'SearchDescription
        '
        Me.SearchDescription.HeaderText = "Filename"
        Me.SearchDescription.Name = "SearchDescription"
        Me.SearchDescription.ReadOnly = True
        Me.SearchDescription.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SearchDescription.Visible = False
        '
        'SearchStartupName
        '
        Me.SearchStartupName.HeaderText = "Description"
        Me.SearchStartupName.Name = "SearchStartupName"
        Me.SearchStartupName.ReadOnly = True
        Me.SearchStartupName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SearchStartupName.Visible = False
        '
        'SearchStartupLocation
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle17.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.SearchStartupLocation.DefaultCellStyle = DataGridViewCellStyle17
        Me.SearchStartupLocation.HeaderText = "Startup Location"
        Me.SearchStartupLocation.Name = "SearchStartupLocation"
        Me.SearchStartupLocation.ReadOnly = True
        Me.SearchStartupLocation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'SearchAppId
        '
        Me.SearchAppId.HeaderText = "Startup Location"
        Me.SearchAppId.Name = "SearchAppId"
        Me.SearchAppId.ReadOnly = True
        Me.SearchAppId.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SearchAppId.Visible = False
        '
        'SearchImage
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.SearchImage.DefaultCellStyle = DataGridViewCellStyle18
        Me.SearchImage.HeaderText = "Launched"
        Me.SearchImage.Name = "SearchImage"
        Me.SearchImage.ReadOnly = True
        Me.SearchImage.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'SearchingWorker
        '
        Me.SearchingWorker.WorkerReportsProgress = True
        Me.SearchingWorker.WorkerSupportsCancellation = True
        '
        'SearchingFillMarqueeTimer
        '
        Me.SearchingFillMarqueeTimer.Interval = 5
        '
        'ProgressBarTimer
        '
        Me.ProgressBarTimer.Interval = 5
        '
        'PanelOptions2
        '
        Me.PanelOptions2.BackColor = System.Drawing.Color.White
        Me.PanelOptions2.BackgroundImage = My.Resources.Resources.PanelBackground1
        Me.PanelOptions2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelOptions2.Controls.Add(Me.ButtonOptions2OK)
        Me.PanelOptions2.Controls.Add(Me.LabelOptionsUsername)
        Me.PanelOptions2.Controls.Add(Me.LabelOptionsID)
        Me.PanelOptions2.Controls.Add(Me.ButtonOptions2Close)
        Me.PanelOptions2.Controls.Add(Me.LabelOptionsCPU)
        Me.PanelOptions2.Controls.Add(Me.LabelOptionsMAC)
        Me.PanelOptions2.Controls.Add(Me.TextBoxOptionsUsername)
        Me.PanelOptions2.Controls.Add(Me.TextBoxOptionsPassword)
        Me.PanelOptions2.Controls.Add(Me.ButtonOptionsRevert)
        Me.PanelOptions2.Controls.Add(Me.ButtonOptionsSave)
        Me.PanelOptions2.Controls.Add(Me.CheckBoxOptionsConnect)
        Me.PanelOptions2.Controls.Add(Me.ComboBoxOptionsNamingScheme)
        Me.PanelOptions2.Controls.Add(Me.CheckboxOptionsLaunchApplication)
        Me.PanelOptions2.Controls.Add(Me.LabelOptions2Title)
        Me.PanelOptions2.Location = New System.Drawing.Point(10, 50)
        Me.PanelOptions2.Name = "PanelOptions2"
        Me.PanelOptions2.Size = New System.Drawing.Size(530, 290)
        Me.PanelOptions2.TabIndex = 140
        '
        'ButtonOptions2OK
        '
        Me.ButtonOptions2OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptions2OK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptions2OK.FlatAppearance.BorderSize = 0
        Me.ButtonOptions2OK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptions2OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptions2OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptions2OK.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonOptions2OK.ForeColor = System.Drawing.Color.White
        Me.ButtonOptions2OK.Location = New System.Drawing.Point(215, 245)
        Me.ButtonOptions2OK.Name = "ButtonOptions2OK"
        Me.ButtonOptions2OK.Size = New System.Drawing.Size(100, 25)
        Me.ButtonOptions2OK.TabIndex = 139
        Me.ButtonOptions2OK.Text = "ButtonOptions2OK"
        Me.ButtonOptions2OK.UseVisualStyleBackColor = False
        '
        'LabelOptionsUsername
        '
        Me.LabelOptionsUsername.AutoEllipsis = True
        Me.LabelOptionsUsername.AutoSize = True
        Me.LabelOptionsUsername.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsUsername.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsUsername.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsUsername.Location = New System.Drawing.Point(77, 125)
        Me.LabelOptionsUsername.MaximumSize = New System.Drawing.Size(433, 15)
        Me.LabelOptionsUsername.Name = "LabelOptionsUsername"
        Me.LabelOptionsUsername.Size = New System.Drawing.Size(55, 15)
        Me.LabelOptionsUsername.TabIndex = 138
        Me.LabelOptionsUsername.Text = "LabelOptionsUsername"
        Me.LabelOptionsUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptionsID
        '
        Me.LabelOptionsID.AutoEllipsis = True
        Me.LabelOptionsID.AutoSize = True
        Me.LabelOptionsID.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsID.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsID.Location = New System.Drawing.Point(75, 95)
        Me.LabelOptionsID.MaximumSize = New System.Drawing.Size(435, 15)
        Me.LabelOptionsID.Name = "LabelOptionsID"
        Me.LabelOptionsID.Size = New System.Drawing.Size(52, 15)
        Me.LabelOptionsID.TabIndex = 137
        Me.LabelOptionsID.Text = "LabelOptionsID"
        Me.LabelOptionsID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonOptions2Close
        '
        Me.ButtonOptions2Close.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOptions2Close.BackgroundImage = My.Resources.Resources.SmallButton
        Me.ButtonOptions2Close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptions2Close.FlatAppearance.BorderSize = 0
        Me.ButtonOptions2Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptions2Close.Font = New System.Drawing.Font("Arial Unicode MS", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptions2Close.Location = New System.Drawing.Point(505, 5)
        Me.ButtonOptions2Close.Name = "ButtonOptions2Close"
        Me.ButtonOptions2Close.Size = New System.Drawing.Size(20, 20)
        Me.ButtonOptions2Close.TabIndex = 131
        Me.ButtonOptions2Close.TabStop = False
        Me.ButtonOptions2Close.UseVisualStyleBackColor = False
        '
        'LabelOptionsCPU
        '
        Me.LabelOptionsCPU.AutoEllipsis = True
        Me.LabelOptionsCPU.AutoSize = True
        Me.LabelOptionsCPU.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsCPU.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsCPU.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.LabelOptionsCPU.Location = New System.Drawing.Point(159, 215)
        Me.LabelOptionsCPU.Name = "LabelOptionsCPU"
        Me.LabelOptionsCPU.Size = New System.Drawing.Size(66, 15)
        Me.LabelOptionsCPU.TabIndex = 136
        Me.LabelOptionsCPU.Text = "LabelOptionsCPU"
        Me.LabelOptionsCPU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptionsMAC
        '
        Me.LabelOptionsMAC.AutoEllipsis = True
        Me.LabelOptionsMAC.AutoSize = True
        Me.LabelOptionsMAC.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsMAC.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsMAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.LabelOptionsMAC.Location = New System.Drawing.Point(99, 185)
        Me.LabelOptionsMAC.MaximumSize = New System.Drawing.Size(411, 15)
        Me.LabelOptionsMAC.Name = "LabelOptionsMAC"
        Me.LabelOptionsMAC.Size = New System.Drawing.Size(66, 15)
        Me.LabelOptionsMAC.TabIndex = 134
        Me.LabelOptionsMAC.Text = "LabelOptionsMAC"
        Me.LabelOptionsMAC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxOptionsUsername
        '
        Me.TextBoxOptionsUsername.AutoEllipsis = True
        Me.TextBoxOptionsUsername.AutoSize = True
        Me.TextBoxOptionsUsername.BackColor = System.Drawing.Color.Transparent
        Me.TextBoxOptionsUsername.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOptionsUsername.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.TextBoxOptionsUsername.Location = New System.Drawing.Point(354, 258)
        Me.TextBoxOptionsUsername.MaximumSize = New System.Drawing.Size(490, 15)
        Me.TextBoxOptionsUsername.Name = "TextBoxOptionsUsername"
        Me.TextBoxOptionsUsername.Size = New System.Drawing.Size(161, 15)
        Me.TextBoxOptionsUsername.TabIndex = 132
        Me.TextBoxOptionsUsername.Text = "Cloud Username"
        Me.TextBoxOptionsUsername.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TextBoxOptionsUsername.Visible = False
        '
        'TextBoxOptionsPassword
        '
        Me.TextBoxOptionsPassword.AutoEllipsis = True
        Me.TextBoxOptionsPassword.AutoSize = True
        Me.TextBoxOptionsPassword.BackColor = System.Drawing.Color.Transparent
        Me.TextBoxOptionsPassword.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOptionsPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.TextBoxOptionsPassword.Location = New System.Drawing.Point(20, 155)
        Me.TextBoxOptionsPassword.MaximumSize = New System.Drawing.Size(490, 15)
        Me.TextBoxOptionsPassword.MinimumSize = New System.Drawing.Size(490, 15)
        Me.TextBoxOptionsPassword.Name = "TextBoxOptionsPassword"
        Me.TextBoxOptionsPassword.Size = New System.Drawing.Size(490, 15)
        Me.TextBoxOptionsPassword.TabIndex = 8
        Me.TextBoxOptionsPassword.Text = "Enter a strong password with at least two of the following types of character."
        Me.TextBoxOptionsPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonOptionsRevert
        '
        Me.ButtonOptionsRevert.AutoEllipsis = True
        Me.ButtonOptionsRevert.AutoSize = True
        Me.ButtonOptionsRevert.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOptionsRevert.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptionsRevert.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsRevert.Location = New System.Drawing.Point(20, 215)
        Me.ButtonOptionsRevert.MaximumSize = New System.Drawing.Size(490, 15)
        Me.ButtonOptionsRevert.Name = "ButtonOptionsRevert"
        Me.ButtonOptionsRevert.Size = New System.Drawing.Size(140, 15)
        Me.ButtonOptionsRevert.TabIndex = 7
        Me.ButtonOptionsRevert.Text = "Show Services"
        Me.ButtonOptionsRevert.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonOptionsSave
        '
        Me.ButtonOptionsSave.AutoEllipsis = True
        Me.ButtonOptionsSave.AutoSize = True
        Me.ButtonOptionsSave.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOptionsSave.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptionsSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsSave.Location = New System.Drawing.Point(20, 185)
        Me.ButtonOptionsSave.MaximumSize = New System.Drawing.Size(490, 15)
        Me.ButtonOptionsSave.Name = "ButtonOptionsSave"
        Me.ButtonOptionsSave.Size = New System.Drawing.Size(80, 15)
        Me.ButtonOptionsSave.TabIndex = 5
        Me.ButtonOptionsSave.Text = "Server Options"
        Me.ButtonOptionsSave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxOptionsConnect
        '
        Me.CheckBoxOptionsConnect.AutoEllipsis = True
        Me.CheckBoxOptionsConnect.AutoSize = True
        Me.CheckBoxOptionsConnect.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOptionsConnect.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxOptionsConnect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckBoxOptionsConnect.Location = New System.Drawing.Point(20, 125)
        Me.CheckBoxOptionsConnect.MaximumSize = New System.Drawing.Size(490, 15)
        Me.CheckBoxOptionsConnect.Name = "CheckBoxOptionsConnect"
        Me.CheckBoxOptionsConnect.Size = New System.Drawing.Size(58, 15)
        Me.CheckBoxOptionsConnect.TabIndex = 4
        Me.CheckBoxOptionsConnect.Text = "Check Now"
        Me.CheckBoxOptionsConnect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxOptionsNamingScheme
        '
        Me.ComboBoxOptionsNamingScheme.AutoEllipsis = True
        Me.ComboBoxOptionsNamingScheme.AutoSize = True
        Me.ComboBoxOptionsNamingScheme.BackColor = System.Drawing.Color.Transparent
        Me.ComboBoxOptionsNamingScheme.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxOptionsNamingScheme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ComboBoxOptionsNamingScheme.Location = New System.Drawing.Point(20, 95)
        Me.ComboBoxOptionsNamingScheme.MaximumSize = New System.Drawing.Size(490, 15)
        Me.ComboBoxOptionsNamingScheme.Name = "ComboBoxOptionsNamingScheme"
        Me.ComboBoxOptionsNamingScheme.Size = New System.Drawing.Size(55, 15)
        Me.ComboBoxOptionsNamingScheme.TabIndex = 3
        Me.ComboBoxOptionsNamingScheme.Text = "Format."
        Me.ComboBoxOptionsNamingScheme.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckboxOptionsLaunchApplication
        '
        Me.CheckboxOptionsLaunchApplication.AutoEllipsis = True
        Me.CheckboxOptionsLaunchApplication.AutoSize = True
        Me.CheckboxOptionsLaunchApplication.BackColor = System.Drawing.Color.Transparent
        Me.CheckboxOptionsLaunchApplication.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckboxOptionsLaunchApplication.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckboxOptionsLaunchApplication.Location = New System.Drawing.Point(20, 65)
        Me.CheckboxOptionsLaunchApplication.MaximumSize = New System.Drawing.Size(490, 15)
        Me.CheckboxOptionsLaunchApplication.MinimumSize = New System.Drawing.Size(490, 15)
        Me.CheckboxOptionsLaunchApplication.Name = "CheckboxOptionsLaunchApplication"
        Me.CheckboxOptionsLaunchApplication.Size = New System.Drawing.Size(490, 15)
        Me.CheckboxOptionsLaunchApplication.TabIndex = 2
        Me.CheckboxOptionsLaunchApplication.Text = "Connect when a new *.exe file is scanned."
        Me.CheckboxOptionsLaunchApplication.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptions2Title
        '
        Me.LabelOptions2Title.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptions2Title.Font = New System.Drawing.Font("Arial Unicode MS", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptions2Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.LabelOptions2Title.Location = New System.Drawing.Point(20, 12)
        Me.LabelOptions2Title.Name = "LabelOptions2Title"
        Me.LabelOptions2Title.Size = New System.Drawing.Size(490, 30)
        Me.LabelOptions2Title.TabIndex = 133
        Me.LabelOptions2Title.Text = "LabelOptions2Title"
        Me.LabelOptions2Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelOptions3
        '
        Me.PanelOptions3.BackColor = System.Drawing.Color.White
        Me.PanelOptions3.BackgroundImage = My.Resources.Resources.PanelBackground4
        Me.PanelOptions3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateDownloadProgressPercent)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateReleaseDateTitle)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateCoreVersionTitle)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateUpdateStatus)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateLastChecked)
        Me.PanelOptions3.Controls.Add(Me.PictureBoxUpdateStatus)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateLastCheckedTitle)
        Me.PanelOptions3.Controls.Add(Me.LabelOptionsLocalPort)
        Me.PanelOptions3.Controls.Add(Me.LabelOptions3)
        Me.PanelOptions3.Controls.Add(Me.ButtonOptionsUninstallService)
        Me.PanelOptions3.Controls.Add(Me.LabelOptionsUninsallProgressPercent)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateProductVersionTitle)
        Me.PanelOptions3.Controls.Add(Me.LabelUpdateLatestVersionTitle)
        Me.PanelOptions3.Location = New System.Drawing.Point(10, 50)
        Me.PanelOptions3.Name = "PanelOptions3"
        Me.PanelOptions3.Size = New System.Drawing.Size(530, 290)
        Me.PanelOptions3.TabIndex = 141
        '
        'LabelUpdateDownloadProgressPercent
        '
        Me.LabelUpdateDownloadProgressPercent.AutoEllipsis = True
        Me.LabelUpdateDownloadProgressPercent.AutoSize = True
        Me.LabelUpdateDownloadProgressPercent.BackColor = System.Drawing.Color.Transparent
        Me.LabelUpdateDownloadProgressPercent.Font = New System.Drawing.Font("Arial Unicode MS", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateDownloadProgressPercent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateDownloadProgressPercent.Location = New System.Drawing.Point(463, 275)
        Me.LabelUpdateDownloadProgressPercent.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateDownloadProgressPercent.Name = "LabelUpdateDownloadProgressPercent"
        Me.LabelUpdateDownloadProgressPercent.Size = New System.Drawing.Size(65, 12)
        Me.LabelUpdateDownloadProgressPercent.TabIndex = 155
        Me.LabelUpdateDownloadProgressPercent.Text = "Initializing"
        Me.LabelUpdateDownloadProgressPercent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelUpdateReleaseDateTitle
        '
        Me.LabelUpdateReleaseDateTitle.AutoEllipsis = True
        Me.LabelUpdateReleaseDateTitle.AutoSize = True
        Me.LabelUpdateReleaseDateTitle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateReleaseDateTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateReleaseDateTitle.Location = New System.Drawing.Point(196, 170)
        Me.LabelUpdateReleaseDateTitle.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateReleaseDateTitle.Name = "LabelUpdateReleaseDateTitle"
        Me.LabelUpdateReleaseDateTitle.Size = New System.Drawing.Size(70, 15)
        Me.LabelUpdateReleaseDateTitle.TabIndex = 154
        Me.LabelUpdateReleaseDateTitle.Text = "Publish Date"
        Me.LabelUpdateReleaseDateTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelUpdateReleaseDateTitle.Visible = False
        '
        'LabelUpdateCoreVersionTitle
        '
        Me.LabelUpdateCoreVersionTitle.AutoEllipsis = True
        Me.LabelUpdateCoreVersionTitle.AutoSize = True
        Me.LabelUpdateCoreVersionTitle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateCoreVersionTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateCoreVersionTitle.Location = New System.Drawing.Point(196, 140)
        Me.LabelUpdateCoreVersionTitle.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateCoreVersionTitle.Name = "LabelUpdateCoreVersionTitle"
        Me.LabelUpdateCoreVersionTitle.Size = New System.Drawing.Size(91, 15)
        Me.LabelUpdateCoreVersionTitle.TabIndex = 153
        Me.LabelUpdateCoreVersionTitle.Text = "Latest Version:"
        Me.LabelUpdateCoreVersionTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelUpdateCoreVersionTitle.Visible = False
        '
        'LabelUpdateUpdateStatus
        '
        Me.LabelUpdateUpdateStatus.AutoEllipsis = True
        Me.LabelUpdateUpdateStatus.AutoSize = True
        Me.LabelUpdateUpdateStatus.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateUpdateStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.LabelUpdateUpdateStatus.Location = New System.Drawing.Point(344, 20)
        Me.LabelUpdateUpdateStatus.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateUpdateStatus.Name = "LabelUpdateUpdateStatus"
        Me.LabelUpdateUpdateStatus.Size = New System.Drawing.Size(13, 15)
        Me.LabelUpdateUpdateStatus.TabIndex = 152
        Me.LabelUpdateUpdateStatus.Text = "Click to check for updates. You are currently up to date."
        Me.LabelUpdateUpdateStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelUpdateLastChecked
        '
        Me.LabelUpdateLastChecked.AutoEllipsis = True
        Me.LabelUpdateLastChecked.AutoSize = True
        Me.LabelUpdateLastChecked.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateLastChecked.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(38, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.LabelUpdateLastChecked.Location = New System.Drawing.Point(297, 50)
        Me.LabelUpdateLastChecked.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateLastChecked.Name = "LabelUpdateLastChecked"
        Me.LabelUpdateLastChecked.Size = New System.Drawing.Size(24, 15)
        Me.LabelUpdateLastChecked.TabIndex = 144
        Me.LabelUpdateLastChecked.Text = "5/14/13"
        Me.LabelUpdateLastChecked.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBoxUpdateStatus
        '
        Me.PictureBoxUpdateStatus.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxUpdateStatus.BackgroundImage = My.Resources.Resources.UpdateStatus
        Me.PictureBoxUpdateStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBoxUpdateStatus.Location = New System.Drawing.Point(16, 94)
        Me.PictureBoxUpdateStatus.Name = "PictureBoxUpdateStatus"
        Me.PictureBoxUpdateStatus.Size = New System.Drawing.Size(143, 75)
        Me.PictureBoxUpdateStatus.TabIndex = 151
        Me.PictureBoxUpdateStatus.TabStop = False
        '
        'LabelUpdateLastCheckedTitle
        '
        Me.LabelUpdateLastCheckedTitle.AutoEllipsis = True
        Me.LabelUpdateLastCheckedTitle.AutoSize = True
        Me.LabelUpdateLastCheckedTitle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateLastCheckedTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateLastCheckedTitle.Location = New System.Drawing.Point(196, 50)
        Me.LabelUpdateLastCheckedTitle.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateLastCheckedTitle.Name = "LabelUpdateLastCheckedTitle"
        Me.LabelUpdateLastCheckedTitle.Size = New System.Drawing.Size(102, 15)
        Me.LabelUpdateLastCheckedTitle.TabIndex = 143
        Me.LabelUpdateLastCheckedTitle.Text = "Last Checked On:"
        Me.LabelUpdateLastCheckedTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptionsLocalPort
        '
        Me.LabelOptionsLocalPort.AutoSize = True
        Me.LabelOptionsLocalPort.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsLocalPort.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsLocalPort.ForeColor = System.Drawing.Color.White
        Me.LabelOptionsLocalPort.Location = New System.Drawing.Point(13, 179)
        Me.LabelOptionsLocalPort.Name = "LabelOptionsLocalPort"
        Me.LabelOptionsLocalPort.Size = New System.Drawing.Size(151, 17)
        Me.LabelOptionsLocalPort.TabIndex = 142
        Me.LabelOptionsLocalPort.Text = "Connection Information."
        Me.LabelOptionsLocalPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelOptions3
        '
        Me.LabelOptions3.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptions3.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptions3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptions3.Location = New System.Drawing.Point(221, 234)
        Me.LabelOptions3.Name = "LabelOptions3"
        Me.LabelOptions3.Size = New System.Drawing.Size(267, 34)
        Me.LabelOptions3.TabIndex = 139
        Me.LabelOptions3.Text = "Sorry, updating is yet to be supported in beta. Thank you for your understanding" &
    ""
        Me.LabelOptions3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonOptionsUninstallService
        '
        Me.ButtonOptionsUninstallService.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOptionsUninstallService.AutoEllipsis = True
        Me.ButtonOptionsUninstallService.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOptionsUninstallService.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptionsUninstallService.ForeColor = System.Drawing.Color.White
        Me.ButtonOptionsUninstallService.Location = New System.Drawing.Point(20, 262)
        Me.ButtonOptionsUninstallService.Name = "ButtonOptionsUninstallService"
        Me.ButtonOptionsUninstallService.Size = New System.Drawing.Size(137, 15)
        Me.ButtonOptionsUninstallService.TabIndex = 137
        Me.ButtonOptionsUninstallService.Text = "Uninstall Service"
        Me.ButtonOptionsUninstallService.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelOptionsUninsallProgressPercent
        '
        Me.LabelOptionsUninsallProgressPercent.AutoEllipsis = True
        Me.LabelOptionsUninsallProgressPercent.AutoSize = True
        Me.LabelOptionsUninsallProgressPercent.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsUninsallProgressPercent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsUninsallProgressPercent.Location = New System.Drawing.Point(196, 20)
        Me.LabelOptionsUninsallProgressPercent.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelOptionsUninsallProgressPercent.Name = "LabelOptionsUninsallProgressPercent"
        Me.LabelOptionsUninsallProgressPercent.Size = New System.Drawing.Size(149, 15)
        Me.LabelOptionsUninsallProgressPercent.TabIndex = 136
        Me.LabelOptionsUninsallProgressPercent.Text = "Initializing"
        Me.LabelOptionsUninsallProgressPercent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelUpdateProductVersionTitle
        '
        Me.LabelUpdateProductVersionTitle.AutoEllipsis = True
        Me.LabelUpdateProductVersionTitle.AutoSize = True
        Me.LabelUpdateProductVersionTitle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateProductVersionTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateProductVersionTitle.Location = New System.Drawing.Point(196, 110)
        Me.LabelUpdateProductVersionTitle.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateProductVersionTitle.Name = "LabelUpdateProductVersionTitle"
        Me.LabelUpdateProductVersionTitle.Size = New System.Drawing.Size(160, 15)
        Me.LabelUpdateProductVersionTitle.TabIndex = 135
        Me.LabelUpdateProductVersionTitle.Text = "Current Product Version:"
        Me.LabelUpdateProductVersionTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelUpdateLatestVersionTitle
        '
        Me.LabelUpdateLatestVersionTitle.AutoEllipsis = True
        Me.LabelUpdateLatestVersionTitle.AutoSize = True
        Me.LabelUpdateLatestVersionTitle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpdateLatestVersionTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelUpdateLatestVersionTitle.Location = New System.Drawing.Point(196, 80)
        Me.LabelUpdateLatestVersionTitle.MaximumSize = New System.Drawing.Size(490, 15)
        Me.LabelUpdateLatestVersionTitle.Name = "LabelUpdateLatestVersionTitle"
        Me.LabelUpdateLatestVersionTitle.Size = New System.Drawing.Size(141, 15)
        Me.LabelUpdateLatestVersionTitle.TabIndex = 134
        Me.LabelUpdateLatestVersionTitle.Text = "Latest Product Version:"
        Me.LabelUpdateLatestVersionTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptionsUninsallProgress
        '
        Me.LabelOptionsUninsallProgress.AutoSize = True
        Me.LabelOptionsUninsallProgress.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsUninsallProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsUninsallProgress.Location = New System.Drawing.Point(336, 21)
        Me.LabelOptionsUninsallProgress.Name = "LabelOptionsUninsallProgress"
        Me.LabelOptionsUninsallProgress.Size = New System.Drawing.Size(35, 17)
        Me.LabelOptionsUninsallProgress.TabIndex = 142
        Me.LabelOptionsUninsallProgress.Text = "State:"
        Me.LabelOptionsUninsallProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonInstallService
        '
        Me.ButtonInstallService.AutoSize = True
        Me.ButtonInstallService.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonInstallService.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonInstallService.Location = New System.Drawing.Point(377, 21)
        Me.ButtonInstallService.Name = "ButtonInstallService"
        Me.ButtonInstallService.Size = New System.Drawing.Size(57, 17)
        Me.ButtonInstallService.TabIndex = 143
        Me.ButtonInstallService.Text = "Inactive"
        Me.ButtonInstallService.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelOptionsServiceStatus
        '
        Me.LabelOptionsServiceStatus.AutoSize = True
        Me.LabelOptionsServiceStatus.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsServiceStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsServiceStatus.Location = New System.Drawing.Point(440, 21)
        Me.LabelOptionsServiceStatus.Name = "LabelOptionsServiceStatus"
        Me.LabelOptionsServiceStatus.Size = New System.Drawing.Size(54, 17)
        Me.LabelOptionsServiceStatus.TabIndex = 144
        Me.LabelOptionsServiceStatus.Text = "Running"
        Me.LabelOptionsServiceStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonOptionsInstallService
        '
        Me.ButtonOptionsInstallService.AutoSize = True
        Me.ButtonOptionsInstallService.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOptionsInstallService.ForeColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptionsInstallService.Location = New System.Drawing.Point(287, 21)
        Me.ButtonOptionsInstallService.Name = "ButtonOptionsInstallService"
        Me.ButtonOptionsInstallService.Size = New System.Drawing.Size(43, 17)
        Me.ButtonOptionsInstallService.TabIndex = 145
        Me.ButtonOptionsInstallService.Text = "Install"
        Me.ButtonOptionsInstallService.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelWarning
        '
        Me.PanelWarning.BackColor = System.Drawing.Color.White
        Me.PanelWarning.BackgroundImage = My.Resources.Resources.PanelBackground2
        Me.PanelWarning.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelWarning.Controls.Add(Me.LabelOptionsInstallProgressPercent)
        Me.PanelWarning.Controls.Add(Me.LabelOptionsInstallProgress)
        Me.PanelWarning.Controls.Add(Me.ButtonWarningFinish)
        Me.PanelWarning.Controls.Add(Me.ButtonWarningInstall)
        Me.PanelWarning.Controls.Add(Me.LabelWarningText3)
        Me.PanelWarning.Controls.Add(Me.LabelWarningText2)
        Me.PanelWarning.Controls.Add(Me.ButtonWarningYes)
        Me.PanelWarning.Controls.Add(Me.ButtonWarningNo)
        Me.PanelWarning.Location = New System.Drawing.Point(10, 50)
        Me.PanelWarning.Name = "PanelWarning"
        Me.PanelWarning.Size = New System.Drawing.Size(530, 290)
        Me.PanelWarning.TabIndex = 146
        '
        'LabelOptionsInstallProgressPercent
        '
        Me.LabelOptionsInstallProgressPercent.AutoEllipsis = True
        Me.LabelOptionsInstallProgressPercent.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsInstallProgressPercent.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsInstallProgressPercent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsInstallProgressPercent.Location = New System.Drawing.Point(147, 188)
        Me.LabelOptionsInstallProgressPercent.MaximumSize = New System.Drawing.Size(510, 17)
        Me.LabelOptionsInstallProgressPercent.Name = "LabelOptionsInstallProgressPercent"
        Me.LabelOptionsInstallProgressPercent.Size = New System.Drawing.Size(373, 17)
        Me.LabelOptionsInstallProgressPercent.TabIndex = 88
        Me.LabelOptionsInstallProgressPercent.Text = "Initializing"
        Me.LabelOptionsInstallProgressPercent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptionsInstallProgress
        '
        Me.LabelOptionsInstallProgress.AutoEllipsis = True
        Me.LabelOptionsInstallProgress.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsInstallProgress.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsInstallProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsInstallProgress.Location = New System.Drawing.Point(147, 133)
        Me.LabelOptionsInstallProgress.MaximumSize = New System.Drawing.Size(373, 34)
        Me.LabelOptionsInstallProgress.Name = "LabelOptionsInstallProgress"
        Me.LabelOptionsInstallProgress.Size = New System.Drawing.Size(373, 17)
        Me.LabelOptionsInstallProgress.TabIndex = 87
        Me.LabelOptionsInstallProgress.Text = "Installing Service"
        Me.LabelOptionsInstallProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonWarningFinish
        '
        Me.ButtonWarningFinish.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonWarningFinish.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonWarningFinish.FlatAppearance.BorderSize = 0
        Me.ButtonWarningFinish.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningFinish.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningFinish.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonWarningFinish.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonWarningFinish.ForeColor = System.Drawing.Color.White
        Me.ButtonWarningFinish.Location = New System.Drawing.Point(20, 185)
        Me.ButtonWarningFinish.Name = "ButtonWarningFinish"
        Me.ButtonWarningFinish.Size = New System.Drawing.Size(100, 25)
        Me.ButtonWarningFinish.TabIndex = 86
        Me.ButtonWarningFinish.Text = "ButtonWarningFinish"
        Me.ButtonWarningFinish.UseVisualStyleBackColor = False
        '
        'ButtonWarningInstall
        '
        Me.ButtonWarningInstall.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonWarningInstall.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonWarningInstall.Enabled = False
        Me.ButtonWarningInstall.FlatAppearance.BorderSize = 0
        Me.ButtonWarningInstall.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningInstall.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningInstall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonWarningInstall.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonWarningInstall.ForeColor = System.Drawing.Color.White
        Me.ButtonWarningInstall.Location = New System.Drawing.Point(20, 130)
        Me.ButtonWarningInstall.Name = "ButtonWarningInstall"
        Me.ButtonWarningInstall.Size = New System.Drawing.Size(100, 25)
        Me.ButtonWarningInstall.TabIndex = 85
        Me.ButtonWarningInstall.Text = "ButtonWarningInstall"
        Me.ButtonWarningInstall.UseVisualStyleBackColor = False
        '
        'LabelWarningText3
        '
        Me.LabelWarningText3.AutoEllipsis = True
        Me.LabelWarningText3.BackColor = System.Drawing.Color.Transparent
        Me.LabelWarningText3.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWarningText3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelWarningText3.Location = New System.Drawing.Point(147, 78)
        Me.LabelWarningText3.MaximumSize = New System.Drawing.Size(373, 34)
        Me.LabelWarningText3.Name = "LabelWarningText3"
        Me.LabelWarningText3.Size = New System.Drawing.Size(373, 34)
        Me.LabelWarningText3.TabIndex = 84
        Me.LabelWarningText3.Text = "Are you sure you wish to do this"
        Me.LabelWarningText3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelWarningText2
        '
        Me.LabelWarningText2.AutoEllipsis = True
        Me.LabelWarningText2.BackColor = System.Drawing.Color.Transparent
        Me.LabelWarningText2.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWarningText2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelWarningText2.Location = New System.Drawing.Point(147, 23)
        Me.LabelWarningText2.MaximumSize = New System.Drawing.Size(510, 17)
        Me.LabelWarningText2.Name = "LabelWarningText2"
        Me.LabelWarningText2.Size = New System.Drawing.Size(373, 17)
        Me.LabelWarningText2.TabIndex = 83
        Me.LabelWarningText2.Text = "You are choosing to"
        Me.LabelWarningText2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonWarningYes
        '
        Me.ButtonWarningYes.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonWarningYes.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonWarningYes.Enabled = False
        Me.ButtonWarningYes.FlatAppearance.BorderSize = 0
        Me.ButtonWarningYes.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningYes.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningYes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonWarningYes.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonWarningYes.ForeColor = System.Drawing.Color.White
        Me.ButtonWarningYes.Location = New System.Drawing.Point(20, 75)
        Me.ButtonWarningYes.Name = "ButtonWarningYes"
        Me.ButtonWarningYes.Size = New System.Drawing.Size(100, 25)
        Me.ButtonWarningYes.TabIndex = 81
        Me.ButtonWarningYes.Text = "Yes"
        Me.ButtonWarningYes.UseVisualStyleBackColor = False
        '
        'ButtonWarningNo
        '
        Me.ButtonWarningNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonWarningNo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonWarningNo.FlatAppearance.BorderSize = 0
        Me.ButtonWarningNo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningNo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonWarningNo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonWarningNo.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonWarningNo.ForeColor = System.Drawing.Color.White
        Me.ButtonWarningNo.Location = New System.Drawing.Point(20, 20)
        Me.ButtonWarningNo.Name = "ButtonWarningNo"
        Me.ButtonWarningNo.Size = New System.Drawing.Size(100, 25)
        Me.ButtonWarningNo.TabIndex = 80
        Me.ButtonWarningNo.Text = "No"
        Me.ButtonWarningNo.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.White
        Me.ProgressBar1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 341)
        Me.ProgressBar1.MarqueeAnimationSpeed = 10
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(532, 8)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 147
        Me.ProgressBar1.Visible = False
        '
        'PanelShowConnection
        '
        Me.PanelShowConnection.BackColor = System.Drawing.Color.White
        Me.PanelShowConnection.Location = New System.Drawing.Point(10, 50)
        Me.PanelShowConnection.Name = "PanelShowConnection"
        Me.PanelShowConnection.Size = New System.Drawing.Size(530, 290)
        Me.PanelShowConnection.TabIndex = 148
        '
        'PanelConnectionTop
        '
        Me.PanelConnectionTop.BackColor = System.Drawing.Color.White
        Me.PanelConnectionTop.Controls.Add(Me.ButtonConnectionClose)
        Me.PanelConnectionTop.Controls.Add(Me.LabelConnectionRemotePort)
        Me.PanelConnectionTop.Controls.Add(Me.LabelConnectionLocalPort)
        Me.PanelConnectionTop.Controls.Add(Me.LabelConnectionUsername)
        Me.PanelConnectionTop.Controls.Add(Me.ButtonOpenConnectionFolder)
        Me.PanelConnectionTop.Controls.Add(Me.LabelWarningText)
        Me.PanelConnectionTop.Location = New System.Drawing.Point(10, 50)
        Me.PanelConnectionTop.Name = "PanelConnectionTop"
        Me.PanelConnectionTop.Size = New System.Drawing.Size(530, 290)
        Me.PanelConnectionTop.TabIndex = 149
        '
        'ButtonConnectionClose
        '
        Me.ButtonConnectionClose.BackColor = System.Drawing.Color.Transparent
        Me.ButtonConnectionClose.BackgroundImage = My.Resources.Resources.SmallButton
        Me.ButtonConnectionClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonConnectionClose.FlatAppearance.BorderSize = 0
        Me.ButtonConnectionClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonConnectionClose.Font = New System.Drawing.Font("Arial Unicode MS", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonConnectionClose.Location = New System.Drawing.Point(505, 5)
        Me.ButtonConnectionClose.Name = "ButtonConnectionClose"
        Me.ButtonConnectionClose.Size = New System.Drawing.Size(20, 20)
        Me.ButtonConnectionClose.TabIndex = 133
        Me.ButtonConnectionClose.TabStop = False
        Me.ButtonConnectionClose.UseVisualStyleBackColor = False
        '
        'LabelConnectionRemotePort
        '
        Me.LabelConnectionRemotePort.AutoEllipsis = True
        Me.LabelConnectionRemotePort.AutoSize = True
        Me.LabelConnectionRemotePort.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelConnectionRemotePort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelConnectionRemotePort.Location = New System.Drawing.Point(139, 233)
        Me.LabelConnectionRemotePort.Name = "LabelConnectionRemotePort"
        Me.LabelConnectionRemotePort.Size = New System.Drawing.Size(252, 15)
        Me.LabelConnectionRemotePort.TabIndex = 83
        Me.LabelConnectionRemotePort.Text = "55555"
        Me.LabelConnectionRemotePort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelConnectionRemotePort.Visible = False
        '
        'LabelConnectionLocalPort
        '
        Me.LabelConnectionLocalPort.AutoEllipsis = True
        Me.LabelConnectionLocalPort.AutoSize = True
        Me.LabelConnectionLocalPort.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelConnectionLocalPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelConnectionLocalPort.Location = New System.Drawing.Point(165, 213)
        Me.LabelConnectionLocalPort.Name = "LabelConnectionLocalPort"
        Me.LabelConnectionLocalPort.Size = New System.Drawing.Size(199, 15)
        Me.LabelConnectionLocalPort.TabIndex = 82
        Me.LabelConnectionLocalPort.Text = "59999"
        Me.LabelConnectionLocalPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelConnectionLocalPort.Visible = False
        '
        'LabelConnectionUsername
        '
        Me.LabelConnectionUsername.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LabelConnectionUsername.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LabelConnectionUsername.FlatAppearance.BorderSize = 0
        Me.LabelConnectionUsername.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelConnectionUsername.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelConnectionUsername.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabelConnectionUsername.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.LabelConnectionUsername.ForeColor = System.Drawing.Color.White
        Me.LabelConnectionUsername.Location = New System.Drawing.Point(215, 154)
        Me.LabelConnectionUsername.Name = "LabelConnectionUsername"
        Me.LabelConnectionUsername.Size = New System.Drawing.Size(100, 25)
        Me.LabelConnectionUsername.TabIndex = 81
        Me.LabelConnectionUsername.Text = "t23r4w32r5"
        Me.LabelConnectionUsername.UseVisualStyleBackColor = False
        '
        'ButtonOpenConnectionFolder
        '
        Me.ButtonOpenConnectionFolder.AutoEllipsis = True
        Me.ButtonOpenConnectionFolder.AutoSize = True
        Me.ButtonOpenConnectionFolder.Font = New System.Drawing.Font("Arial Unicode MS", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOpenConnectionFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOpenConnectionFolder.Location = New System.Drawing.Point(105, 156)
        Me.ButtonOpenConnectionFolder.MaximumSize = New System.Drawing.Size(510, 20)
        Me.ButtonOpenConnectionFolder.Name = "ButtonOpenConnectionFolder"
        Me.ButtonOpenConnectionFolder.Size = New System.Drawing.Size(319, 20)
        Me.ButtonOpenConnectionFolder.TabIndex = 1
        Me.ButtonOpenConnectionFolder.Text = "32"
        Me.ButtonOpenConnectionFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ButtonOpenConnectionFolder.Visible = False
        '
        'LabelWarningText
        '
        Me.LabelWarningText.Font = New System.Drawing.Font("Arial Unicode MS", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWarningText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelWarningText.Location = New System.Drawing.Point(20, 104)
        Me.LabelWarningText.Name = "LabelWarningText"
        Me.LabelWarningText.Size = New System.Drawing.Size(490, 75)
        Me.LabelWarningText.TabIndex = 0
        Me.LabelWarningText.Text = "will irreversibly " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "be removed from this device."
        Me.LabelWarningText.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'OptionCheckboxStartOnBoot
        '
        Me.OptionCheckboxStartOnBoot.AutoSize = True
        Me.OptionCheckboxStartOnBoot.Checked = True
        Me.OptionCheckboxStartOnBoot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OptionCheckboxStartOnBoot.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCheckboxStartOnBoot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.OptionCheckboxStartOnBoot.Location = New System.Drawing.Point(20, 50)
        Me.OptionCheckboxStartOnBoot.Name = "OptionCheckboxStartOnBoot"
        Me.OptionCheckboxStartOnBoot.Size = New System.Drawing.Size(202, 17)
        Me.OptionCheckboxStartOnBoot.TabIndex = 1
        Me.OptionCheckboxStartOnBoot.Text = "Start Windows with Whitelist Cloud!"
        Me.OptionCheckboxStartOnBoot.UseVisualStyleBackColor = True
        '
        'CheckBoxOptionsAutoStart
        '
        Me.CheckBoxOptionsAutoStart.AutoSize = True
        Me.CheckBoxOptionsAutoStart.Checked = True
        Me.CheckBoxOptionsAutoStart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOptionsAutoStart.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxOptionsAutoStart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckBoxOptionsAutoStart.Location = New System.Drawing.Point(20, 80)
        Me.CheckBoxOptionsAutoStart.Name = "CheckBoxOptionsAutoStart"
        Me.CheckBoxOptionsAutoStart.Size = New System.Drawing.Size(174, 17)
        Me.CheckBoxOptionsAutoStart.TabIndex = 2
        Me.CheckBoxOptionsAutoStart.Text = "Start Scanning On Launch"
        Me.CheckBoxOptionsAutoStart.UseVisualStyleBackColor = True
        '
        'CheckBoxOptionsMinimize
        '
        Me.CheckBoxOptionsMinimize.AutoSize = True
        Me.CheckBoxOptionsMinimize.Checked = True
        Me.CheckBoxOptionsMinimize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOptionsMinimize.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxOptionsMinimize.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckBoxOptionsMinimize.Location = New System.Drawing.Point(20, 110)
        Me.CheckBoxOptionsMinimize.Name = "CheckBoxOptionsMinimize"
        Me.CheckBoxOptionsMinimize.Size = New System.Drawing.Size(226, 17)
        Me.CheckBoxOptionsMinimize.TabIndex = 4
        Me.CheckBoxOptionsMinimize.Text = "Minimize to Tray On Close"
        Me.CheckBoxOptionsMinimize.UseVisualStyleBackColor = True
        '
        'CheckBoxOptionsRunAtBoot
        '
        Me.CheckBoxOptionsRunAtBoot.AutoSize = True
        Me.CheckBoxOptionsRunAtBoot.Checked = True
        Me.CheckBoxOptionsRunAtBoot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOptionsRunAtBoot.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxOptionsRunAtBoot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckBoxOptionsRunAtBoot.Location = New System.Drawing.Point(20, 140)
        Me.CheckBoxOptionsRunAtBoot.Name = "CheckBoxOptionsRunAtBoot"
        Me.CheckBoxOptionsRunAtBoot.Size = New System.Drawing.Size(324, 17)
        Me.CheckBoxOptionsRunAtBoot.TabIndex = 5
        Me.CheckBoxOptionsRunAtBoot.Text = "Active Protection - Scan Unknown Files when Launched"
        Me.CheckBoxOptionsRunAtBoot.UseVisualStyleBackColor = True
        '
        'PanelShowConnection3
        '
        Me.PanelShowConnection3.BackColor = System.Drawing.Color.White
        Me.PanelShowConnection3.BackgroundImage = My.Resources.Resources.PanelBackground3
        Me.PanelShowConnection3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelShowConnection3.Controls.Add(Me.LabelOptionsPortNote)
        Me.PanelShowConnection3.Controls.Add(Me.ComboBoxOptionsLocalPort)
        Me.PanelShowConnection3.Controls.Add(Me.ButtonOptionsCancelCon)
        Me.PanelShowConnection3.Controls.Add(Me.ButtonOptionsOKCon)
        Me.PanelShowConnection3.Controls.Add(Me.CheckBoxOptionsAlternativePort)
        Me.PanelShowConnection3.Controls.Add(Me.TextBoxOptionsServerLabel)
        Me.PanelShowConnection3.Controls.Add(Me.TextBoxOptionsServerName)
        Me.PanelShowConnection3.Controls.Add(Me.ButtonOptionsUpdate)
        Me.PanelShowConnection3.Controls.Add(Me.ButtonOptionsConnect)
        Me.PanelShowConnection3.Controls.Add(Me.OptionCheckboxAutoStartScan)
        Me.PanelShowConnection3.Controls.Add(Me.OptionCheckboxAutoConnect)
        Me.PanelShowConnection3.Controls.Add(Me.OptionCheckboxMinimizeToTray)
        Me.PanelShowConnection3.Controls.Add(Me.CheckBoxOptionsRunAtBoot)
        Me.PanelShowConnection3.Controls.Add(Me.CheckBoxOptionsMinimize)
        Me.PanelShowConnection3.Controls.Add(Me.CheckBoxOptionsAutoStart)
        Me.PanelShowConnection3.Controls.Add(Me.OptionCheckboxStartOnBoot)
        Me.PanelShowConnection3.Location = New System.Drawing.Point(10, 50)
        Me.PanelShowConnection3.Name = "PanelShowConnection3"
        Me.PanelShowConnection3.Size = New System.Drawing.Size(530, 290)
        Me.PanelShowConnection3.TabIndex = 137
        '
        'LabelOptionsPortNote
        '
        Me.LabelOptionsPortNote.AutoSize = True
        Me.LabelOptionsPortNote.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptionsPortNote.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptionsPortNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelOptionsPortNote.Location = New System.Drawing.Point(166, 171)
        Me.LabelOptionsPortNote.Name = "LabelOptionsPortNote"
        Me.LabelOptionsPortNote.Size = New System.Drawing.Size(173, 13)
        Me.LabelOptionsPortNote.TabIndex = 14
        Me.LabelOptionsPortNote.Text = "LabelOptionsPortNote"
        Me.LabelOptionsPortNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxOptionsLocalPort
        '
        Me.ComboBoxOptionsLocalPort.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxOptionsLocalPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ComboBoxOptionsLocalPort.FormattingEnabled = True
        Me.ComboBoxOptionsLocalPort.Items.AddRange(New Object() {"Item 1", "Item 2", "Item 3"})
        Me.ComboBoxOptionsLocalPort.Location = New System.Drawing.Point(80, 168)
        Me.ComboBoxOptionsLocalPort.Name = "ComboBoxOptionsLocalPort"
        Me.ComboBoxOptionsLocalPort.Size = New System.Drawing.Size(80, 21)
        Me.ComboBoxOptionsLocalPort.TabIndex = 7
        Me.ComboBoxOptionsLocalPort.Text = "Item 1"
        '
        'ButtonOptionsCancelCon
        '
        Me.ButtonOptionsCancelCon.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptionsCancelCon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptionsCancelCon.FlatAppearance.BorderSize = 0
        Me.ButtonOptionsCancelCon.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsCancelCon.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsCancelCon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptionsCancelCon.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonOptionsCancelCon.ForeColor = System.Drawing.Color.White
        Me.ButtonOptionsCancelCon.Location = New System.Drawing.Point(400, 104)
        Me.ButtonOptionsCancelCon.Name = "ButtonOptionsCancelCon"
        Me.ButtonOptionsCancelCon.Size = New System.Drawing.Size(120, 25)
        Me.ButtonOptionsCancelCon.TabIndex = 10
        Me.ButtonOptionsCancelCon.Text = "ButtonOptionsCancelCon"
        Me.ButtonOptionsCancelCon.UseVisualStyleBackColor = False
        '
        'ButtonOptionsOKCon
        '
        Me.ButtonOptionsOKCon.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptionsOKCon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptionsOKCon.FlatAppearance.BorderSize = 0
        Me.ButtonOptionsOKCon.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsOKCon.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsOKCon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptionsOKCon.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonOptionsOKCon.ForeColor = System.Drawing.Color.White
        Me.ButtonOptionsOKCon.Location = New System.Drawing.Point(400, 229)
        Me.ButtonOptionsOKCon.Name = "ButtonOptionsOKCon"
        Me.ButtonOptionsOKCon.Size = New System.Drawing.Size(120, 44)
        Me.ButtonOptionsOKCon.TabIndex = 13
        Me.ButtonOptionsOKCon.Text = "Save"
        Me.ButtonOptionsOKCon.UseVisualStyleBackColor = False
        '
        'CheckBoxOptionsAlternativePort
        '
        Me.CheckBoxOptionsAlternativePort.AutoSize = True
        Me.CheckBoxOptionsAlternativePort.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxOptionsAlternativePort.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxOptionsAlternativePort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.CheckBoxOptionsAlternativePort.Location = New System.Drawing.Point(16, 205)
        Me.CheckBoxOptionsAlternativePort.Name = "CheckBoxOptionsAlternativePort"
        Me.CheckBoxOptionsAlternativePort.Size = New System.Drawing.Size(149, 13)
        Me.CheckBoxOptionsAlternativePort.TabIndex = 7
        Me.CheckBoxOptionsAlternativePort.Text = "Alternative Port"
        Me.CheckBoxOptionsAlternativePort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxOptionsServerLabel
        '
        Me.TextBoxOptionsServerLabel.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOptionsServerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.TextBoxOptionsServerLabel.Location = New System.Drawing.Point(20, 255)
        Me.TextBoxOptionsServerLabel.Name = "TextBoxOptionsServerLabel"
        Me.TextBoxOptionsServerLabel.Size = New System.Drawing.Size(324, 22)
        Me.TextBoxOptionsServerLabel.TabIndex = 12
        Me.TextBoxOptionsServerLabel.Text = "Server Label"
        '
        'TextBoxOptionsServerName
        '
        Me.TextBoxOptionsServerName.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxOptionsServerName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.TextBoxOptionsServerName.Location = New System.Drawing.Point(20, 225)
        Me.TextBoxOptionsServerName.Name = "TextBoxOptionsServerName"
        Me.TextBoxOptionsServerName.Size = New System.Drawing.Size(324, 22)
        Me.TextBoxOptionsServerName.TabIndex = 11
        Me.TextBoxOptionsServerName.Text = "Create a New Server!"
        '
        'ButtonOptionsUpdate
        '
        Me.ButtonOptionsUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptionsUpdate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptionsUpdate.FlatAppearance.BorderSize = 0
        Me.ButtonOptionsUpdate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptionsUpdate.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonOptionsUpdate.ForeColor = System.Drawing.Color.White
        Me.ButtonOptionsUpdate.Location = New System.Drawing.Point(400, 64)
        Me.ButtonOptionsUpdate.Name = "ButtonOptionsUpdate"
        Me.ButtonOptionsUpdate.Size = New System.Drawing.Size(120, 25)
        Me.ButtonOptionsUpdate.TabIndex = 9
        Me.ButtonOptionsUpdate.Text = "Update"
        Me.ButtonOptionsUpdate.UseVisualStyleBackColor = False
        '
        'ButtonOptionsConnect
        '
        Me.ButtonOptionsConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(145, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonOptionsConnect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonOptionsConnect.FlatAppearance.BorderSize = 0
        Me.ButtonOptionsConnect.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsConnect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOptionsConnect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOptionsConnect.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.ButtonOptionsConnect.ForeColor = System.Drawing.Color.White
        Me.ButtonOptionsConnect.Location = New System.Drawing.Point(400, 24)
        Me.ButtonOptionsConnect.Name = "ButtonOptionsConnect"
        Me.ButtonOptionsConnect.Size = New System.Drawing.Size(120, 25)
        Me.ButtonOptionsConnect.TabIndex = 8
        Me.ButtonOptionsConnect.Text = "ButtonOptionsConnect"
        Me.ButtonOptionsConnect.UseVisualStyleBackColor = False
        '
        'OptionCheckboxAutoStartScan
        '
        Me.OptionCheckboxAutoStartScan.AutoSize = True
        Me.OptionCheckboxAutoStartScan.Checked = True
        Me.OptionCheckboxAutoStartScan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OptionCheckboxAutoStartScan.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCheckboxAutoStartScan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.OptionCheckboxAutoStartScan.Location = New System.Drawing.Point(20, 20)
        Me.OptionCheckboxAutoStartScan.Name = "OptionCheckboxAutoStartScan"
        Me.OptionCheckboxAutoStartScan.Size = New System.Drawing.Size(301, 17)
        Me.OptionCheckboxAutoStartScan.TabIndex = 0
        Me.OptionCheckboxAutoStartScan.Text = "Automatically Share Active Leafs"
        Me.OptionCheckboxAutoStartScan.UseVisualStyleBackColor = True
        '
        'OptionCheckboxAutoConnect
        '
        Me.OptionCheckboxAutoConnect.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCheckboxAutoConnect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.OptionCheckboxAutoConnect.FormattingEnabled = True
        Me.OptionCheckboxAutoConnect.Items.AddRange(New Object() {"Off", "Once an Hour", "Twice a Day", "Once Per Day", "Once A Week", "Once Per Month", "Never"})
        Me.OptionCheckboxAutoConnect.Location = New System.Drawing.Point(195, 78)
        Me.OptionCheckboxAutoConnect.Name = "OptionCheckboxAutoConnect"
        Me.OptionCheckboxAutoConnect.Size = New System.Drawing.Size(80, 21)
        Me.OptionCheckboxAutoConnect.TabIndex = 3
        Me.OptionCheckboxAutoConnect.Text = "Off"
        '
        'OptionCheckboxMinimizeToTray
        '
        Me.OptionCheckboxMinimizeToTray.AutoSize = True
        Me.OptionCheckboxMinimizeToTray.Checked = True
        Me.OptionCheckboxMinimizeToTray.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OptionCheckboxMinimizeToTray.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionCheckboxMinimizeToTray.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.OptionCheckboxMinimizeToTray.Location = New System.Drawing.Point(20, 170)
        Me.OptionCheckboxMinimizeToTray.Name = "OptionCheckboxMinimizeToTray"
        Me.OptionCheckboxMinimizeToTray.Size = New System.Drawing.Size(59, 17)
        Me.OptionCheckboxMinimizeToTray.TabIndex = 6
        Me.OptionCheckboxMinimizeToTray.Text = "Up to Date."
        Me.OptionCheckboxMinimizeToTray.UseVisualStyleBackColor = True
        '
        'TimerDebug
        '
        Me.TimerDebug.Interval = 3600000
        '
        'PanelStart
        '
        Me.PanelStart.BackColor = System.Drawing.Color.White
        Me.PanelStart.Controls.Add(Me.DataGridViewSearch)
        Me.PanelStart.Controls.Add(Me.TextBoxNotes)
        Me.PanelStart.Location = New System.Drawing.Point(10, 50)
        Me.PanelStart.Name = "PanelStart"
        Me.PanelStart.Size = New System.Drawing.Size(530, 290)
        Me.PanelStart.TabIndex = 150
        '
        'TextBoxNotes
        '
        Me.TextBoxNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxNotes.Font = New System.Drawing.Font("Arial Unicode MS", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNotes.ForeColor = System.Drawing.Color.Silver
        Me.TextBoxNotes.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxNotes.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxNotes.Name = "TextBoxNotes"
        Me.TextBoxNotes.Size = New System.Drawing.Size(530, 22)
        Me.TextBoxNotes.TabIndex = 10
        Me.TextBoxNotes.Text = "Re-Scan Loaded Threat DataBase"
        '
        'CheckDependencies
        '
        Me.CheckDependencies.WorkerSupportsCancellation = True
        '
        'WhitelistCloud
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(550, 350)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ButtonOptionsInstallService)
        Me.Controls.Add(Me.LabelOptionsServiceStatus)
        Me.Controls.Add(Me.ButtonInstallService)
        Me.Controls.Add(Me.LabelOptionsUninsallProgress)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.ButtonSearching)
        Me.Controls.Add(Me.ButtonOptions)
        Me.Controls.Add(Me.PanelOptions3)
        Me.Controls.Add(Me.PanelWarning)
        Me.Controls.Add(Me.PanelConnectionTop)
        Me.Controls.Add(Me.PanelStart)
        Me.Controls.Add(Me.PanelOptions2)
        Me.Controls.Add(Me.PanelShowConnection3)
        Me.Controls.Add(Me.PanelStop)
        Me.Controls.Add(Me.PanelShowConnection)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "WhitelistCloud"
        Me.Opacity = 0R
        Me.ShowInTaskbar = False
        Me.Text = "WhitelistCloud"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelStop.ResumeLayout(False)
        Me.PanelStop.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.DataGridViewSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelOptions2.ResumeLayout(False)
        Me.PanelOptions2.PerformLayout()
        Me.PanelOptions3.ResumeLayout(False)
        Me.PanelOptions3.PerformLayout()
        CType(Me.PictureBoxUpdateStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWarning.ResumeLayout(False)
        Me.PanelConnectionTop.ResumeLayout(False)
        Me.PanelConnectionTop.PerformLayout()
        Me.PanelShowConnection3.ResumeLayout(False)
        Me.PanelShowConnection3.PerformLayout()
        Me.PanelStart.ResumeLayout(False)
        Me.PanelStart.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonSearching As System.Windows.Forms.Button
    Friend WithEvents ButtonOptions As System.Windows.Forms.Button
    Friend WithEvents PanelStop As System.Windows.Forms.Panel
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents LabelStop As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewSearch As System.Windows.Forms.DataGridView
    Friend WithEvents SearchFilename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchHash As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchStartupName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchStartupLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchAppId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchImage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SearchingWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents SearchingFillMarqueeTimer As System.Windows.Forms.Timer
    Friend WithEvents ProgressBarTimer As System.Windows.Forms.Timer
    Friend WithEvents PanelOptions2 As System.Windows.Forms.Panel
    Friend WithEvents ButtonOptions2OK As System.Windows.Forms.Button
    Friend WithEvents LabelOptionsUsername As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsID As System.Windows.Forms.Label
    Friend WithEvents ButtonOptions2Close As System.Windows.Forms.Button
    Friend WithEvents LabelOptionsCPU As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsMAC As System.Windows.Forms.Label
    Friend WithEvents TextBoxOptionsUsername As System.Windows.Forms.Label
    Friend WithEvents TextBoxOptionsPassword As System.Windows.Forms.Label
    Friend WithEvents ButtonOptionsRevert As System.Windows.Forms.Label
    Friend WithEvents ButtonOptionsSave As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOptionsConnect As System.Windows.Forms.Label
    Friend WithEvents ComboBoxOptionsNamingScheme As System.Windows.Forms.Label
    Friend WithEvents CheckboxOptionsLaunchApplication As System.Windows.Forms.Label
    Friend WithEvents LabelOptions2Title As System.Windows.Forms.Label
    Friend WithEvents PanelOptions3 As System.Windows.Forms.Panel
    Friend WithEvents LabelUpdateDownloadProgressPercent As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateReleaseDateTitle As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateCoreVersionTitle As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateUpdateStatus As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateLastChecked As System.Windows.Forms.Label
    Friend WithEvents PictureBoxUpdateStatus As System.Windows.Forms.PictureBox
    Friend WithEvents LabelUpdateLastCheckedTitle As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsLocalPort As System.Windows.Forms.Label
    Friend WithEvents LabelOptions3 As System.Windows.Forms.Label
    Friend WithEvents ButtonOptionsUninstallService As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsUninsallProgressPercent As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateProductVersionTitle As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateLatestVersionTitle As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsUninsallProgress As System.Windows.Forms.Label
    Friend WithEvents ButtonInstallService As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsServiceStatus As System.Windows.Forms.Label
    Friend WithEvents ButtonOptionsInstallService As System.Windows.Forms.Label
    Friend WithEvents PanelWarning As System.Windows.Forms.Panel
    Friend WithEvents LabelOptionsInstallProgressPercent As System.Windows.Forms.Label
    Friend WithEvents LabelOptionsInstallProgress As System.Windows.Forms.Label
    Friend WithEvents ButtonWarningFinish As System.Windows.Forms.Button
    Friend WithEvents ButtonWarningInstall As System.Windows.Forms.Button
    Friend WithEvents LabelWarningText3 As System.Windows.Forms.Label
    Friend WithEvents LabelWarningText2 As System.Windows.Forms.Label
    Friend WithEvents ButtonWarningYes As System.Windows.Forms.Button
    Friend WithEvents ButtonWarningNo As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PanelShowConnection As System.Windows.Forms.Panel
    Friend WithEvents PanelConnectionTop As System.Windows.Forms.Panel
    Friend WithEvents ButtonConnectionClose As System.Windows.Forms.Button
    Friend WithEvents LabelConnectionRemotePort As System.Windows.Forms.Label
    Friend WithEvents LabelConnectionLocalPort As System.Windows.Forms.Label
    Friend WithEvents LabelConnectionUsername As System.Windows.Forms.Button
    Friend WithEvents ButtonOpenConnectionFolder As System.Windows.Forms.Label
    Friend WithEvents LabelWarningText As System.Windows.Forms.Label
    Friend WithEvents OptionCheckboxStartOnBoot As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOptionsAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOptionsMinimize As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOptionsRunAtBoot As System.Windows.Forms.CheckBox
    Friend WithEvents PanelShowConnection3 As System.Windows.Forms.Panel
    Friend WithEvents LabelOptionsPortNote As System.Windows.Forms.Label
    Friend WithEvents ComboBoxOptionsLocalPort As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOptionsCancelCon As System.Windows.Forms.Button
    Friend WithEvents ButtonOptionsOKCon As System.Windows.Forms.Button
    Friend WithEvents CheckBoxOptionsAlternativePort As System.Windows.Forms.Label
    Friend WithEvents TextBoxOptionsServerLabel As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxOptionsServerName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOptionsUpdate As System.Windows.Forms.Button
    Friend WithEvents ButtonOptionsConnect As System.Windows.Forms.Button
    Friend WithEvents OptionCheckboxAutoStartScan As System.Windows.Forms.CheckBox
    Friend WithEvents OptionCheckboxAutoConnect As System.Windows.Forms.ComboBox
    Friend WithEvents OptionCheckboxMinimizeToTray As System.Windows.Forms.CheckBox
    Friend WithEvents TimerDebug As System.Windows.Forms.Timer
    Friend WithEvents PanelStart As System.Windows.Forms.Panel
    Friend WithEvents TextBoxNotes As System.Windows.Forms.TextBox
    Friend WithEvents CheckDependencies As System.ComponentModel.BackgroundWorker

#End Region

End Class
End Namespace
