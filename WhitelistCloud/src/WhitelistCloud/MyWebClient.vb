' Extends WebClient so that each request it creates gets the Timeout value, in milliseconds, that
' was passed to the constructor or set later.
Imports System.Net

Namespace WhitelistCloud
Public Class MyWebClient
    Inherits WebClient
    Public Property Timeout() As Integer

    Public Sub New(ByVal timeout As Integer)
        Me.Timeout = timeout
    End Sub

    Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As System.Net.WebRequest

        Dim objWebRequest As WebRequest = MyBase.GetWebRequest(address)
        If objWebRequest IsNot Nothing Then
            objWebRequest.Timeout = Timeout
        End If
        Return objWebRequest
    End Function
End Class
End Namespace
