Namespace WhitelistCloud
Partial Public Class WhitelistCloud
    Inherits Form

    ''' <summary>
    ''' Adds a new file via drag-and-drop.
    ''' </summary>
    ''' <param name="sFileName">Complete path of file to be added.</param>
    ''' <param name="iFileCount">The number of files being imported.</param>
    ''' <returns>True if the file was added or its type is not supported. False otherwise.</returns>
    Private Async Function AddFileFromDragDrop(sFileName As String, iFileCount As Integer) As Task(Of Boolean)

        ' variables
        Dim bResult As Boolean ' result of the operation

        ' process the file in the background
        bResult = Await Task.Run(Of Boolean)(Function()

                                                 ' verify file type
                                                 If AppGlobals.IsValidFileType(System.IO.Path.GetExtension(sFileName).ToLower) Then ' file extension is among the supported ones

                                                     ' variables
                                                     Dim lFileSize As Long = FileLen(sFileName) ' file size

                                                     ' verify file size
                                                     If lFileSize > 0 AndAlso lFileSize < AppGlobals.MaxFileSize Then ' the file is not empty nor over the version limit

                                                         ' variables
                                                         Dim sHash As String = Nothing ' file hash
                                                         Dim sShortName As String = Nothing ' short file name (no path)
                                                         Dim oOpResult As WhitelistItem = Nothing ' result of the operation

                                                         ' get short filename
                                                         sShortName = System.IO.Path.GetFileName(sFileName)

                                                         ' get hash
                                                         sHash = Crypto.GetSHA256(sFileName)

                                                         ' create and add item
                                                         oOpResult = AddWhitelistItem(New WhitelistItem(Nothing, Nothing, Nothing, Nothing, sShortName, sFileName, sHash, Nothing, CULng(lFileSize), Nothing, Nothing, Nothing, Nothing, Nothing, AppGlobals.DefaultFileStatus, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), iFileCount)

                                                         ' verify result
                                                         If Not IsNothing(oOpResult) Then ' the file was added successfully

                                                             ' variables
                                                             Dim sDetails As String = GetWhitelistItemStatus(oOpResult) ' item details

                                                             ' add the row to the grid
                                                             BeginInvoke(New MethodInvoker(Sub()
                                                                                               DataGridViewSearch.Rows.Add(New Object() {sShortName, sFileName, oOpResult.FileHash, oOpResult.FilePublisher, Math.Round(oOpResult.FileSize / 1048576, 2).ToString("") & "", oOpResult.FileSize, sDetails})
                                                                                           End Sub))

                                                             bResult = True

                                                         Else ' the file was not added

                                                             bResult = False

                                                         End If

                                                     Else ' invalid file size

                                                         ' show error
                                                         BeginInvoke(New MethodInvoker(AddressOf ShowFileSizeError))

                                                     End If

                                                 Else ' unsupported file type

                                                     bResult = True

                                                 End If

                                                 ' return status of the file operation
                                                 Return bResult

                                             End Function)

        ' return result
        Return bResult

    End Function

    ''' <summary>
    ''' Imports a file passed to the application.
    ''' </summary>
    ''' <param name="sFilePath">Complete path of file to be added.</param>
    ''' <param name="iFileCount">The number of files being imported.</param>
    Private Async Function ImportFileFromArgument(sFilePath As String, iFileCount As Integer) As Task

        ' variables
        Dim bResult As Boolean ' result of the operation

        ' verify connection
        If Utilities.CheckForInternetConnection() Then ' connected

            ' verify file
            If sFilePath.Equals("") Then

                ' show warning
                MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Else

                ' show the wait panel
                PanelShowConnection.BringToFront()

                ' set column width
                DataGridViewSearch.Columns(0).Width = DatagridviewColumnWidth

                ' verify visibility
                If Not Me.Visible Then

                    Me.Opacity = 0
                    Me.Visible = True
                    ProgressBarTimer.Start()

                End If

                ' set current view
                LastScannedProgress = 2

                ' show the wait panel
                ShowWaitPanel()

                Try

                    ' verify file existance
                    If System.IO.File.Exists(sFilePath) Then bResult = Await AddFileFromDragDrop(sFilePath, iFileCount)

                Catch ex As Exception

                End Try

                ' hide panel
                PanelShowConnection.SendToBack()

                ' show result
                ShowImportResult(bResult, True)

            End If

        Else ' not connected

            ShowNoConnectionError()

        End If

    End Function

    ''' <summary>
    ''' Imports the files selected in a file dialog.
    ''' </summary>
    Private Async Function ImportFilesFromDialog() As Task

        Try

            ' verify connection
            If Utilities.CheckForInternetConnection() Then ' connected

                Using oDialog As New OpenFileDialog

                    ' get last directory
                    Dim sInitialDir As String = WCSettings.StringItem("")

                    If String.IsNullOrEmpty(sInitialDir) Or Not System.IO.Directory.Exists(sInitialDir) Then sInitialDir = AppGlobals.DefaultDirectory

                    ' set dialog options
                    oDialog.Title = ""
                    oDialog.InitialDirectory = sInitialDir
                    oDialog.Filter = ""
                    oDialog.FilterIndex = 2
                    oDialog.RestoreDirectory = True
                    oDialog.Multiselect = True

                    ' show dialog
                    If oDialog.ShowDialog() = DialogResult.Cancel Then

                        Me.Focus()

                    Else

                        ' save directory
                        WCSettings.StringItem("") = System.IO.Path.GetDirectoryName(oDialog.FileName)

                        Await ImportFiles(oDialog.FileNames)

                    End If

                End Using

            Else ' not connected

                ShowNoConnectionError()

            End If

        Catch ex As Exception

            DeveloperLog.LogError("" & ex.Message & "" & ex.StackTrace)

        End Try

    End Function

    ''' <summary>
    ''' Imports up to 15 files (from the dialog or dropped on the window) and shows the result.
    ''' </summary>
    Private Async Function ImportFiles(sFiles As String()) As Task

        ' variables
        Dim iFileCount As Integer ' number of selected files
        Dim bResult As Boolean ' result of the operation

        ' get number of files
        iFileCount = sFiles.Length

        ' verify number of files
        If iFileCount > 15 Then ' too many files

            ' show error label
            LabelStop.Text = ""
            LabelStop.Top = CInt((PanelStop.Height - LabelStop.Height) / 2)
            PanelStop.BringToFront()

        Else

            If iFileCount <> 1 Then PrepareMultipleImport()

            ' set current view
            LastScannedProgress = 2

            ' show the wait panel
            ShowWaitPanel()

            ' set column width
            If iFileCount > 11 Then
                DataGridViewSearch.Columns(0).Width = DatagridviewColumnWidthScrollbar
            Else
                DataGridViewSearch.Columns(0).Width = DatagridviewColumnWidth
            End If

            ' loop its items
            For Each sFile As String In sFiles

                ' verify cancellation
                If ScanCancelPending Then Exit For

                Try

                    ' add each file
                    If System.IO.File.Exists(sFile) Then bResult = Await AddFileFromDragDrop(sFile, iFileCount)

                Catch ex As Exception

                End Try

            Next

            ' show result
            ShowImportResult(bResult, True)

        End If

    End Function

    ''' <summary>
    ''' The handling view's import button: the file dialog.
    ''' </summary>
    Private Async Sub BtnImportFiles_Click(sender As Object, e As EventArgs) Handles ButtonWarningFinish.Click
        Await ImportFilesFromDialog()
    End Sub

    Private Sub DropTarget_DragEnter(sender As Object, e As DragEventArgs) Handles PanelOptions3.DragEnter, PanelWarning.DragEnter, DataGridViewSearch.DragEnter, PanelOptions2.DragEnter, PanelShowConnection3.DragEnter, PanelStop.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Files dropped on the views or the grid are imported as the dialog's are.
    ''' </summary>
    Private Async Sub DropTarget_DragDrop(sender As Object, e As DragEventArgs) Handles PanelOptions3.DragDrop, PanelWarning.DragDrop, DataGridViewSearch.DragDrop, PanelOptions2.DragDrop, PanelShowConnection3.DragDrop, PanelStop.DragDrop
        If Utilities.CheckForInternetConnection() Then
            Await ImportFiles(CType(e.Data.GetData(DataFormats.FileDrop), String()))
        Else
            ShowNoConnectionError()
        End If
    End Sub

    Private Sub ShowNoConnectionError()

        ' show error label
        LabelStop.Text = ""
        LabelStop.Top = CInt((PanelStop.Height - LabelStop.Height) / 2)
        PanelStop.BringToFront()

        ' verify visibility
        If Not Me.Visible Then ShowMainWindow()

    End Sub

    ''' <summary>
    ''' Asks for confirmation to uninstall the application.
    ''' </summary>
    Private Async Sub UninstallClick(sender As Object, e As EventArgs) Handles ButtonOptionsUninstallService.Click

        Await ConfirmUninstall()

    End Sub

    ''' <summary>
    ''' Looks up a file's verdict (a Windows system file, or the whitelist database) and keeps it in the local whitelist.
    ''' </summary>
    ''' <returns>The item with its verdict, or Nothing when none can be had.</returns>
    Private Function AddWhitelistItem(item As WhitelistItem, iFileCount As Integer) As WhitelistItem
        Dim oResult As WhitelistItem = Nothing
        Try
            If serviceClient.IsValidWindowsSystemFile(item.FilePath) Then
                oResult = New WhitelistItem(DateTime.Now, 1, 1, 1, item.FileName, item.FilePath, item.FileHash, item.FilePublisher, item.FileSize, -1, -1, -1, -1, -1,
                                            WCSettings.StringItem(AppGlobals.ea), 0, 0, 0, 0, Nothing, Nothing)
            Else
                Using oStored As WhitelistItem = ReadSingleDataByScan(item.FileHash, CLng(item.FileSize))
                    If Not IsNothing(oStored) Then
                        oResult = New WhitelistItem(oStored.TimeStamp, oStored.ValidFile, oStored.TrustedFile, oStored.SafeFile, item.FileName, item.FilePath, oStored.FileHash,
                                                    oStored.FilePublisher, oStored.FileSize, oStored.SmartScreenResult, oStored.Algorithm1Probability, oStored.Algorithm2Probability,
                                                    oStored.Algorithm3Probability, oStored.VoodooAiComposite, WCSettings.StringItem(AppGlobals.ea), item.UserManuallyAllowed,
                                                    item.UserFalsePositive, oStored.MachineID, oStored.ManualVerdict, oStored.ManualVerdictDate, oStored.MalwareAnalyst)
                    End If
                End Using
            End If
            If Not IsNothing(oResult) Then WhitelistDatabase.AddWhitelistItem(oResult)
        Catch ex As Exception
            DeveloperLog.LogError("" & ex.Message & "" & ex.StackTrace)
            oResult = Nothing
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Clears the grid before several files are imported into it.
    ''' </summary>
    Private Sub PrepareMultipleImport()
        DataGridViewSearch.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Shows the wait panel while files are imported.
    ''' </summary>
    Private Sub ShowWaitPanel()
        DisableDragDrop()
        ProgressBar1.Visible = True
        PanelShowConnection.BringToFront()
    End Sub

    ''' <summary>
    ''' Ends an import: shows the imported file, the list of them or, when none was added, the message panel.
    ''' </summary>
    Private Sub ShowImportResult(bResult As Boolean, bUpdateView As Boolean)
        ProgressBar1.Visible = False
        PanelShowConnection.SendToBack()
        LastScannedProgress = 0
        ScanCancelPending = False
        EnableDragDrop()
        If bUpdateView Then
            ShowUpdatedView(bResult)
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes the program's firewall rules and its whitelist and closes it.
    ''' </summary>
    Private Async Function ConfirmUninstall() As Task
        If MessageBox.Show("", "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
            Return
        End If
        Try
            Await Helper.RunAsync(AddressOf serviceClient.ClearRules)
            Await Helper.RunAsync(AddressOf serviceClient.CleanupWhitelist)
        Catch ex As Exception
            DeveloperLog.LogError("" & ex.Message & "" & ex.StackTrace)
        End Try
        Me.Close()
    End Function

End Class

End Namespace
