Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace WhitelistCloud
''' <summary>
''' The client's typed settings, kept across runs as JSON in the user's application data folder.
''' Each type keeps its own items; an item never set reads as its type's SettingsItemData default.
''' </summary>
Public NotInheritable Class WCSettings
    ''' <summary>
    ''' Fallback values for items never written, keyed by the CLR type of the accessor; the five
    ''' keys match the five typed properties below, which are the only callers of GetItem.
    ''' </summary>
    Private Shared ReadOnly Defaults As New Dictionary(Of Type, SettingsItemData) From {
        {GetType(String), New StringSettingsData(String.Empty)},
        {GetType(Integer), New IntegerSettingsData()},
        {GetType(Boolean), New BooleanSettingsData()},
        {GetType(DateTime), New DateSettingsData()},
        {GetType(Double), New DoubleSettingsData()}}

    ''' <summary>
    ''' Resolves to the roaming application data folder, then a folder named after this assembly,
    ''' then settings.json; SetItem creates that folder before each write.
    ''' </summary>
    Public Shared ReadOnly FilePath As String = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        GetType(WCSettings).Assembly.GetName().Name, "settings.json")

    ''' <summary>
    ''' Guards _items and the file: GetItem and SetItem hold this lock while Section loads or
    ''' changes the tree, so concurrent UI and worker-thread calls do not interleave.
    ''' </summary>
    Private Shared ReadOnly Lock As New Object
    ''' <summary>
    ''' The whole settings tree, loaded on first use and kept for the process, with one JSON object
    ''' per type name, e.g. {"Boolean": {...}, "Double": {...}}, so an Integer item and a Double
    ''' item of the same name never collide.
    ''' </summary>
    Private Shared _items As JObject

    Private Sub New()
    End Sub

    Public Shared Property StringItem(name As String) As String
        Get
            Return GetItem(Of String)(name)
        End Get
        Set(value As String)
            SetItem(name, value)
        End Set
    End Property

    Public Shared Property IntegerItem(name As String) As Integer
        Get
            Return GetItem(Of Integer)(name)
        End Get
        Set(value As Integer)
            SetItem(name, value)
        End Set
    End Property

    Public Shared Property BooleanItem(name As String) As Boolean
        Get
            Return GetItem(Of Boolean)(name)
        End Get
        Set(value As Boolean)
            SetItem(name, value)
        End Set
    End Property

    Public Shared Property DateTimeItem(name As String) As DateTime
        Get
            Return GetItem(Of DateTime)(name)
        End Get
        Set(value As DateTime)
            SetItem(name, value)
        End Set
    End Property

    Public Shared Property DoubleItem(name As String) As Double
        Get
            Return GetItem(Of Double)(name)
        End Get
        Set(value As Double)
            SetItem(name, value)
        End Set
    End Property

    Private Shared Function GetItem(Of T)(name As String) As T
        SyncLock Lock
            ' The section is chosen by the type argument, so IntegerItem("n") and DoubleItem("n")
            ' read different entries.
            Dim value As JToken = Section(GetType(T))(name)
            ' A name that is absent yields Nothing from the JObject indexer; a stored JSON null is
            ' a JValue, not Nothing, and goes on to ToObject.
            If value Is Nothing Then
                Return CType(Defaults(GetType(T)).DefaultValue, T)
            End If
            ' ToObject converts the stored JSON to T, e.g. a stored 3 read through IntegerItem
            ' comes back as the Integer 3.
            Return value.ToObject(Of T)()
        End SyncLock
    End Function

    Private Shared Sub SetItem(Of T)(name As String, value As T)
        SyncLock Lock
            ' Nothing is stored as an explicit JSON null rather than removing the name, so the
            ' name stays in the file.
            Section(GetType(T))(name) = If(value Is Nothing, JValue.CreateNull(), JToken.FromObject(value))
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
            ' The whole tree is rewritten, indented, on every set, so each change costs one full
            ' write of the file.
            File.WriteAllText(FilePath, _items.ToString(Formatting.Indented))
        End SyncLock
    End Sub

    Private Shared Function Section(type As Type) As JObject
        If _items Is Nothing Then
            ' Runs once, on the first get or set; a missing file starts an empty tree that the
            ' first SetItem then writes out.
            _items = If(File.Exists(FilePath), JObject.Parse(File.ReadAllText(FilePath)), New JObject)
        End If
        ' A section that is absent or is not a JSON object is replaced by a fresh empty one.
        Dim items As JObject = TryCast(_items(type.Name), JObject)
        If items Is Nothing Then
            items = New JObject
            _items(type.Name) = items
        End If
        Return items
    End Function
End Class
End Namespace
