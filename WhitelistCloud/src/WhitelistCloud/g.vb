Namespace WhitelistCloud
''' <summary>
''' The user item the main window keeps (userItem); the window reads none of its members.
''' </summary>
Public Class g
End Class
End Namespace
