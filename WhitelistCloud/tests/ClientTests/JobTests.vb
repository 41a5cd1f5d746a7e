Imports System.IO
Imports System.ServiceModel
Imports System.Threading.Tasks
Imports WhitelistCloud
Imports Xunit

Namespace ClientTests
''' <summary>The window's jobs, each started from its control as the program joins it.</summary>
Public Class JobTests
    ''' <summary>
    ''' The file sits in Window.Folder, which the Window module makes the firewall directory. A
    ''' missing file gives an empty array, so callers get no lines instead of an exception.
    ''' </summary>
    Private Shared Function FirewallState() As String()
        Dim file As String = Path.Combine(Window.Folder, "firewall.txt")
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    <Fact>
    Public Sub ShownAppliesTheOptionsAndLeavesTheWindowInTheTrayOnTheOverview()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            Window.Member(Of CheckBox)(form, "OptionCheckboxStartOnBoot").Checked = False
            Window.Member(Of CheckBox)(form, "CheckBoxOptionsAutoStart").Checked = True
            ' With "Twice a Day" chosen, the timer interval checked below must be 43200000, which
            ' is 12 hours in milliseconds.
            Window.Member(Of ComboBox)(form, "OptionCheckboxAutoConnect").Text = "Twice a Day"

            Window.Run(form, "OnShown", EventArgs.Empty)

            Assert.True(Window.Member(Of NotifyIcon)(form, "NotifyIcon1").Visible)
            ' After OnShown the form is expected to be hidden, with only the tray icon visible.
            Assert.False(form.Visible)
            Assert.True(form.TopMost)
            Assert.True(Window.InFront(Window.Member(Of Panel)(form, "PanelOptions3")))
            Dim timer As Timer = Window.Member(Of Timer)(form, "TimerDebug")
            Assert.True(timer.Enabled)
            Assert.Equal(43200000, timer.Interval)
        End Using
    End Sub

    <Fact>
    Public Sub QuickScanButtonStartsTheScanAndKeepsItsTimeAndCancelStopsIt()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            Dim before As DateTime = DateTime.Now
            ' Window.Run calls the protected OnClick directly, so the button's Click handlers run
            ' as they would for a real click.
            Window.Run(Window.Member(Of Button)(form, "ButtonWarningNo"), "OnClick", EventArgs.Empty)
            ' The scan runs off the UI thread, so the test pumps messages until the stored date
            ' reaches the start time, then checks that it falls between the start and now.
            Window.Pump(Function() WCSettings.DateTimeItem(String.Empty) >= before)
            Assert.InRange(WCSettings.DateTimeItem(String.Empty), before, DateTime.Now)
            Assert.True(Window.InFront(Window.Member(Of Panel)(form, "PanelConnectionTop")))
            Assert.False(Window.Member(Of Panel)(form, "PanelStop").AllowDrop)

            ' LabelConnectionUsername is the control that cancels the scan. After a click it is
            ' disabled and the worker has a cancellation pending.
            Dim cancel As Control = Window.Member(Of Control)(form, "LabelConnectionUsername")
            Window.Run(cancel, "OnClick", EventArgs.Empty)
            Assert.False(cancel.Enabled)
            Assert.True(Window.Member(Of ComponentModel.BackgroundWorker)(form, "SearchingWorker").CancellationPending)
        End Using
    End Sub

    <Fact>
    Public Sub MenuEntriesBringTheirViewsToFront()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            ' Each key is a control to click and each value is the panel that must then be first
            ' in its parent's child order.
            Dim views As New Dictionary(Of String, String) From {
                {"LabelOptionsUninsallProgress", "PanelWarning"}, {"LabelOptionsServiceStatus", "PanelShowConnection3"},
                {"ButtonOptionsInstallService", "PanelOptions3"}}
            For Each view As KeyValuePair(Of String, String) In views
                Window.Run(Window.Member(Of Control)(form, view.Key), "OnClick", EventArgs.Empty)
                Assert.True(Window.InFront(Window.Member(Of Panel)(form, view.Value)), view.Value)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ImportingMoreThanFifteenFilesShowsTheMessageAndImportsNone()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            Dim grid As DataGridView = Window.Member(Of DataGridView)(form, "DataGridViewSearch")
            ' The existing row lets the test confirm afterwards that the refused import left the
            ' grid as it was.
            grid.Rows.Add("shown.exe", "", "", "", "1", 1048576UL, "")
            ' Sixteen paths is one more than the limit of fifteen. The files are never created, so
            ' the test does not depend on their contents.
            Dim files As String() = Enumerable.Range(0, 16).Select(Function(i) Path.Combine(Window.Folder, i & ".exe")).ToArray()
            Dim import = CType(Window.Run(form, "ImportFiles", New Object() {files}), Task)
            Window.Pump(Function() import.IsCompleted)
            Assert.True(Window.InFront(Window.Member(Of Panel)(form, "PanelStop")))
            Assert.Equal("shown.exe", grid.Rows(0).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub ToggleButtonAddsTheProgramsFirewallRuleThroughTheService()
        ' The service host is opened before the window, so the window's call to the service finds
        ' a listening endpoint.
        Using host As ServiceHost = Window.StartService(), form As WhitelistCloud.WhitelistCloud = Window.Open()
            WCSettings.BooleanItem(String.Empty) = True
            Dim item As New WhitelistItem(DateTime.Now, 1, 0, 0, "tool.exe", "C:\Apps\tool.exe", "", "", 1UL, 0, 0, 0, 0, 0, "", 0, 0, 0, 0, Nothing, "")
            ' currentWhitelistItem is private, so it is set through reflection to give the OK
            ' button a program path to act on.
            form.GetType().GetField("currentWhitelistItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(form, item)
            Window.Member(Of Label)(form, "LabelOptions2Title").Text = String.Empty

            Window.Run(Window.Member(Of Button)(form, "ButtonOptions2OK"), "OnClick", EventArgs.Empty)

            ' A rule line starts with "Whitelist agent - " and the full path, followed by a tab
            ' and the remaining fields.
            Assert.Contains(FirewallState(), Function(rule) rule.StartsWith("Whitelist agent - C:\Apps\tool.exe" & ControlChars.Tab))
        End Using
    End Sub

    <Fact>
    Public Sub FirewallStatusOffersToEnableTheFirewallAndTheServiceEnablesIt()
        Using host As ServiceHost = Window.StartService(), form As WhitelistCloud.WhitelistCloud = Window.Open()
            ' The firewall starts off, and the file exists from here on, so indexing its first
            ' line while pumping below does not fail.
            File.WriteAllText(Path.Combine(Window.Folder, "firewall.txt"), "enabled=False" & Environment.NewLine)
            WCSettings.BooleanItem(String.Empty) = True
            ' Answer must be queued before the click, because the message box blocks until its
            ' timer sets the result.
            Window.Answer(DialogResult.Yes)

            Window.Run(Window.Member(Of Label)(form, "LabelUpdateLastChecked"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Window.Pump(Function() FirewallState()(0) = "enabled=True")

            Assert.Equal({"enabled=True"}, FirewallState())
        End Using
    End Sub

    <Fact>
    Public Sub UninstallAnsweredNoKeepsTheRulesAndTheWindow()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            ' The file holds the enabled line plus one rule, so a count of 2 afterwards means the
            ' rule was kept.
            File.WriteAllLines(Path.Combine(Window.Folder, "firewall.txt"), {"enabled=True", "Whitelist agent - C:\Apps\tool.exe" & ControlChars.Tab & "C:\Apps\tool.exe" & ControlChars.Tab & "2" & ControlChars.Tab & "0" & ControlChars.Tab & "2147483647" & ControlChars.Tab & "256" & ControlChars.Tab & "True" & ControlChars.Tab & "All"})
            Window.Answer(DialogResult.No)

            Window.Run(Window.Member(Of Control)(form, "ButtonOptionsUninstallService"), "OnClick", EventArgs.Empty)

            Assert.False(form.IsDisposed)
            Assert.Equal(2, FirewallState().Length)
        End Using
    End Sub

    <Fact>
    Public Sub DraggingTheWindowMovesItAndKeepsItsPlace()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            form.Location = New Drawing.Point(100, 100)
            Cursor.Position = New Drawing.Point(200, 200)
            ' At mouse-down the form is at (100,100) and the cursor at (200,200). The cursor then
            ' moves by (30,50), so the form is expected to end at (130,150).
            Window.Run(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
            Cursor.Position = New Drawing.Point(230, 250)
            Window.Run(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 130, 150, 0))
            Window.Run(form, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 130, 150, 0))

            Assert.Equal(New Drawing.Point(130, 150), form.Location)
            ' The stored integer is expected to equal the form's new top, 150.
            Assert.Equal(150, WCSettings.IntegerItem(String.Empty))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedUpdateDownloadLeavesTheDownloaderReadyForTheNext()
        Using downloader As New UpdateDownloader
            ' A second call returning Nothing shows that the first failure left the downloader
            ' able to try again.
            Assert.Null(downloader.Download())
            Assert.Null(downloader.Download())
        End Using
    End Sub

    <Fact>
    Public Sub TrayMenuSettingsShowsTheOptionsView()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            Window.Run(Window.Member(Of ToolStripMenuItem)(form, "ToolStripStartup"), "OnClick", EventArgs.Empty)
            Assert.True(Window.InFront(Window.Member(Of Panel)(form, "PanelShowConnection3")))
        End Using
    End Sub
End Class
End Namespace
