Namespace WhitelistCloud
''' <summary>
''' The client's globals.
''' Members that carry the program's hidden text stay empty.
''' </summary>
Public Module AppGlobals
    ''' <summary>The Windows service the client starts and talks to.</summary>
    Public ReadOnly ServiceName As String = AgentService.Name
    ''' <summary>The whitelist file, shared with the service part.</summary>
    Public ReadOnly WhitelistFilePath As String = AppPaths.GetStatusDirectory()
    Public ReadOnly WhitelistDatabase As New WhitelistStorage(WhitelistFilePath)
    Public ReadOnly MaxFileSize As Long = 524288000
    Public ReadOnly FirewallManagerProgId As String = "HNetCfg.FwMgr"
    Public ReadOnly DatabaseConnectionString As String = AzureDbSettings.GetAzureConnectionString()
    Public ReadOnly WhitelistTableName As String = String.Empty
    Public ReadOnly DefaultFileStatus As String = String.Empty
    Public ReadOnly DefaultDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

    Public Function IsValidFileType(extension As String) As Boolean
        Return extension = ".exe"
    End Function

    ' Setting keys, captions, messages and colours the program hides.
    Public ReadOnly by As String = String.Empty, bv As String = String.Empty, cd As String = String.Empty, cm As String = String.Empty, dz As String = String.Empty, ea As String = String.Empty
    Public ReadOnly eb As String = String.Empty, eg As String = String.Empty, fi As String = String.Empty, fj As String = String.Empty, fr As String = String.Empty, gk As String = String.Empty
    Public ReadOnly gl As String = String.Empty, gm As String = String.Empty, gp As String = String.Empty, gq As String = String.Empty, gt As String = String.Empty, gx As String = String.Empty
    Public ReadOnly ha As String = String.Empty, ic As String = String.Empty, ie As String = String.Empty, ik As String = String.Empty, [in] As String = String.Empty, ip As String = String.Empty
    Public ReadOnly ir As String = String.Empty, jt As String = String.Empty, ld As String = String.Empty, ma As String = String.Empty, t As String = String.Empty, x As String = String.Empty
End Module
End Namespace
