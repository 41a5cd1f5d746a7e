Imports System.IO
Imports System.Reflection
Imports System.ServiceModel

Namespace ClientTests
''' <summary>
''' The tests' helper: a temp folder for this run's settings file and stand-in state, and the window's
''' private members reached by name.
''' </summary>
Friend Module Window
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ClientTests-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Directory.CreateDirectory(Folder)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Directory.Delete(Folder, True)
        Environment.SetEnvironmentVariable("WHITELISTCLOUD_FIREWALL_DIR", Folder)
        Environment.SetEnvironmentVariable("WHITELISTCLOUD_RUN_DIR", Folder)
        GetType(Global.WhitelistCloud.WCSettings).GetField("FilePath", Flags).SetValue(Nothing, Path.Combine(Folder, "settings.json"))
        ' The window's Load stops on a hidden string (README); keep such errors off Mono's error dialog.
        AddHandler Application.ThreadException, Sub(sender, e) Global.WhitelistCloudService.DeveloperLog.LogError(e.Exception.ToString())
    End Sub

    ''' <summary>Forgets the settings read so far, so that the next read comes from the file.</summary>
    Public Sub ReloadSettings()
        GetType(Global.WhitelistCloud.WCSettings).GetField("_items", Flags).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>A new main window with its handle, so that its code can post to it.</summary>
    Public Function Open() As Global.WhitelistCloud.WhitelistCloud
        File.Delete(Path.Combine(Folder, "settings.json"))
        File.Delete(Path.Combine(Folder, "firewall.txt"))
        ReloadSettings()
        Dim form As New Global.WhitelistCloud.WhitelistCloud()
        Dim handle As IntPtr = form.Handle
        Return form
    End Function

    ''' <summary>A field or property of the window (controls are WithEvents properties).</summary>
    Public Function Member(Of T)(target As Object, name As String) As T
        Dim prop As PropertyInfo = target.GetType().GetProperty(name, Flags)
        Return CType(If(prop IsNot Nothing, prop.GetValue(target), target.GetType().GetField(name, Flags).GetValue(target)), T)
    End Function

    ''' <summary>Calls a method of the window by name.</summary>
    Public Function Run(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>Whether the panel is in front of the others in its container.</summary>
    Public Function InFront(panel As Control) As Boolean
        Return panel.Parent.Controls.GetChildIndex(panel) = 0
    End Function

    ''' <summary>The service's WCF endpoint on the address that the client's App.config names.</summary>
    Public Function StartService() As ServiceHost
        Dim host As New ServiceHost(New Global.WhitelistCloudService.WhitelistCloudWCF())
        host.Description.Behaviors.Find(Of ServiceBehaviorAttribute)().UseSynchronizationContext = False
        host.AddServiceEndpoint(GetType(Global.WhitelistCloudService.IWhitelistCloud), New NetTcpBinding(SecurityMode.None), "net.tcp://localhost:8523/WhitelistCloudService")
        host.Open()
        Return host
    End Function

    ''' <summary>Answers the next message box that the window shows.</summary>
    Public Sub Answer(result As DialogResult)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is Global.WhitelistCloud.WhitelistCloud = False)
                                   If box IsNot Nothing Then
                                       timer.Dispose()
                                       box.DialogResult = result
                                   End If
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Runs the window's messages until done holds (at most ten seconds).</summary>
    Public Sub Pump(done As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso watch.ElapsedMilliseconds < 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Module
End Namespace
