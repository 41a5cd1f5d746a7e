Namespace WhitelistCloud
''' <summary>
''' Names of the local whitelist file's layout; the table is the one the service part creates.
''' </summary>
Public Module Layout
    Public ReadOnly Twhitelist As String = Storage.ItemTableName
End Module
End Namespace
