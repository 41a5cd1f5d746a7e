Imports System.IO
Imports System.Reflection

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
    End Sub

    ''' <summary>Forgets the settings read so far, so that the next read comes from the file.</summary>
    Public Sub ReloadSettings()
        GetType(Global.WhitelistCloud.WCSettings).GetField("_items", Flags).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>A new main window with its handle, so that its code can post to it.</summary>
    Public Function Open() As Global.WhitelistCloud.WhitelistCloud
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
