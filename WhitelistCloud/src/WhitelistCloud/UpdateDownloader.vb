' Fetches an update installer from a fixed URI into a fixed file in the temp folder, either
' synchronously with Download or asynchronously with BeginDownload followed by EndDownload or
' CancelDownload. A non-null _client marks a download in progress and blocks starting another.
' DownloadFileCompleted records cancellation and error, then sets _manualResetEvent, which the
' ending calls wait on. EndDownload calls CancelDownload after its wait, so each asynchronous
' download needs exactly one EndDownload or CancelDownload before the next BeginDownload.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Threading

Namespace WhitelistCloud
Public Class UpdateDownloader
    Implements IDisposable


    Public Sub BeginDownload()
        If (Not _client Is Nothing) Then
            Throw New InvalidOperationException("The previous download must be canceled using 'CancelDownload' method before starting a new one.")
        End If

        ' Deleting an earlier copy first means the File.Exists check in EndDownload reflects only
        ' this download.
        If (File.Exists(_file)) Then
            File.Delete(_file)
        End If

        Try
            _client = New WebClient()
            AddHandler _client.DownloadFileCompleted, New AsyncCompletedEventHandler(AddressOf DownloadFileCompleted)
            AddHandler _client.DownloadProgressChanged, New DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)

            ' Reset before starting so the ending calls block until this download's completion,
            ' not an earlier one.
            _manualResetEvent.Reset()
            _loadCompleted = False
            _isCanceled = False

            _client.DownloadFileAsync(_uri, _file)
        Catch ex As WebException
            DeveloperLog.LogError("ERROR: URL doesn't exist, malformed, no connectivity, etc. " + ex.Message)
        End Try
    End Sub

    Public Sub CancelDownload()
        If (_client Is Nothing) Then
            Throw New InvalidOperationException("A download must be started before attempting to cancel it.")
        End If

        _client.CancelAsync()
        ' Waits for DownloadFileCompleted to signal, so its flags are recorded before the client
        ' is disposed; clearing _client is what permits the next BeginDownload.
        _manualResetEvent.WaitOne()
        _client.Dispose()
        _client = Nothing
    End Sub


    Public Function EndDownload() As String
        Return EndDownload(-1)
    End Function

    ''' <summary>
    ''' The timeout is in milliseconds, and -1 waits without limit. canceledOk is False if the wait
    ''' times out, and the following CancelDownload then aborts the transfer.
    ''' </summary>
    Public Function EndDownload(timeout As Integer) As String
        If (_client Is Nothing) Then
            Throw New InvalidOperationException("A download must be started before attempting to end it.")
        End If

        Dim canceledOk = _manualResetEvent.WaitOne(timeout)

        ' Do not allow any subsequent calls
        CancelDownload()

        ' Return the filename only if everything was downloaded without any problems
        If (canceledOk AndAlso Not _isCanceled AndAlso _loadException Is Nothing AndAlso File.Exists(_file)) Then
            Return _file
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Shares _client with the asynchronous path, so the two cannot overlap. Finally disposes and
    ''' clears the client on success and on WebException. Other exception types propagate after that
    ''' cleanup.
    ''' </summary>
    Public Function Download() As String
        If (Not _client Is Nothing) Then
            Throw New InvalidOperationException("This service does not allow multiple concurrent downloads.")
        End If

        If (File.Exists(_file)) Then
            File.Delete(_file)
        End If

        Try
            _client = New WebClient()
            _client.DownloadFile(_uri, _file)
        Catch ex As WebException
            DeveloperLog.LogError("ERROR: URL doesn't exist, malformed, no connectivity, etc. " + ex.Message)
            Return Nothing
        Finally
            _client.Dispose()
            _client = Nothing
        End Try

        Return _file
    End Function


    ''' <summary>
    ''' WebClient raises this when the transfer ends, including on cancellation. The flags are
    ''' written before Set, so a thread released from WaitOne reads this download's outcome.
    ''' </summary>
    Private Sub DownloadFileCompleted(ByVal sender As Object, ByVal args As AsyncCompletedEventArgs)
        _loadCompleted = True
        _isCanceled = args.Cancelled
        _loadException = args.[Error]

        ' A new delegate to the same method on the same instance compares equal, so this removes
        ' the handler added in BeginDownload.
        RemoveHandler _client.DownloadFileCompleted, New AsyncCompletedEventHandler(AddressOf DownloadFileCompleted)
        _manualResetEvent.[Set]()
        DeveloperLog.LogDebug("DownloadFileCompleted:  {0}; {1}", _isCanceled, If(_loadException Is Nothing, "No exception", _loadException.Message))
    End Sub

    Private Sub DownloadProgressChanged(ByVal sender As Object, ByVal args As DownloadProgressChangedEventArgs)
    End Sub


    ''' <summary>
    ''' True once DownloadFileCompleted has run; BeginDownload sets it back to False.
    ''' </summary>
    Public ReadOnly Property IsDownloadCompleted() As Boolean
        Get
            Return _loadCompleted
        End Get
    End Property

    Private _uri As Uri = New Uri("https://updates.example/api/v1/Downloads/GetWhitelistCloudUpdateSetup")
    Private _file As String = Path.Combine(Path.GetTempPath(), "WhitelistCloudUpdateSetup.exe")
    Private _client As WebClient
    Private _loadCompleted As Boolean
    Private _isCanceled As Boolean
    Private _loadException As Exception
    Private _manualResetEvent As New ManualResetEvent(False)


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If _disposed Then Return

        If disposing Then
            _manualResetEvent.Close()
            If _client IsNot Nothing Then
                _client.Dispose()
            End If
        End If
        _disposed = True
    End Sub

    ' Track whether Dispose has been called
    Private _disposed As Boolean = False
End Class
End Namespace
