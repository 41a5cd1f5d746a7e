Namespace WhitelistCloud
''' <summary>
''' The program's hidden-string accessor: it returns the text it is given and decodes nothing.
''' </summary>
Public Module ak
    Public Function pi(text As String, index As Integer) As String
        Return text
    End Function
End Module
End Namespace
