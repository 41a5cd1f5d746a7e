' Static helpers that read the assembly's informational version, fetch a network time and probe
' connectivity. GetNistTime takes the HTTP Date header from a short-timeout request and falls back
' to the local UTC clock on any error. CheckForInternetConnection tries one public URL and then
' AzureDbSettings.CloudUrl. The other two probes first ask wininet whether the machine is online,
' and only then open the cloud URL or a SQL connection.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices

Namespace WhitelistCloud
Public Class Utilities
    Public Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' Returns "0.0.0" when the assembly carries no AssemblyInformationalVersionAttribute.
    ''' </summary>
    Public Shared Function GetProductVersion() As String
        Dim customAttributes() As Object = Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(Reflection.AssemblyInformationalVersionAttribute), False)
        If Nothing Is customAttributes Or customAttributes.Length = 0 Then
            Return "0.0.0"
        End If
        ' InformationalVersion is read late-bound from an Object element.
        Return customAttributes(0).InformationalVersion
    End Function

    Public Shared Function GetNistTime() As DateTime
        Dim result As DateTime
        Try
            Dim httpWebRequest As HttpWebRequest = WebRequest.Create("http://nist.time.gov/actualtime.cgi?lzbc=siqm9b")
            ' The timeout is in milliseconds. The parsed value has no zone, so AssumeUniversal
            ' treats it as UTC and converts the result to local time.
            httpWebRequest.Timeout = 1000
            result = DateTime.ParseExact(httpWebRequest.GetResponse().Headers("Date"), "ddd, d MMM yyyy HH:mm:ss G\MT", CultureInfo.InvariantCulture.DateTimeFormat, DateTimeStyles.AssumeUniversal)
        Catch ex As System.Exception
            ' Any failure lands here, including a timeout or a missing Date header.
            result = DateTime.UtcNow
        End Try
        Return result
    End Function

    ' Attempts to open a connection to Bitsight for a fast check for connectivity to the internet.
    Public Shared Function CheckForInternetConnection() As Boolean
        Dim result As Boolean
        Dim statusOK As Boolean = False
        Try
            Try
                Using client = New MyWebClient(3000)
                    Using stream = client.OpenRead("http://www.survey.bitsighttech.com/")
                        statusOK = True
                    End Using
                End Using
            Catch ex As Exception
                ' A failure of the first URL is swallowed so the second probe still runs. An
                ' exception from the second probe becomes False in the outer Catch.
                statusOK = False
            End Try

            If Not statusOK Then
                Using client = New MyWebClient(3000)
                    Using stream = client.OpenRead(AzureDbSettings.CloudUrl)
                        statusOK = True
                    End Using
                End Using
            End If

            result = statusOK
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ' Attempts to open a connection to the Whitelist Cloud URL to make sure the IIS website is up and working.
    Public Shared Function CheckForConnectionToWhitelistCloudURL() As Boolean
        Dim result As Boolean
        Dim statusOK As Boolean
        Try
            ' The flags written to the ByRef argument are ignored; only the Boolean result decides
            ' whether the cloud URL is tried.
            statusOK = NativeMethods.InternetGetConnectedState(0, 0)
            If (statusOK) Then
                Try
                    Using client = New MyWebClient(3000)
                        Using stream = client.OpenRead(AzureDbSettings.CloudUrl)
                            statusOK = True
                        End Using
                    End Using
                Catch ex As Exception
                    Return False
                End Try
            End If
            result = statusOK
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function


    ' Attempts to open a connection to the Whitelist Cloud Azure database to make sure it is up and working.
    Public Shared Function IsAzureDatabaseAlive() As Boolean
        Dim statusOK As Boolean
        ' Only SqlException is caught, so other exceptions from building or opening the connection
        ' reach the caller. Using closes the connection on every path.
        statusOK = NativeMethods.InternetGetConnectedState(0, 0)
        If (statusOK) Then
            Using connection = New SqlConnection(AzureDbSettings.GetAzureConnectionString)
                Try
                    connection.Open()
                    Return True
                Catch ex As SqlException
                    Return False
                End Try
            End Using
        End If

        ' Reached only when the machine reported being offline, so this returns False.
        Return statusOK
    End Function

    <ComVisibleAttribute(False)>
    Friend Class NativeMethods
        <DllImport("wininet.dll", EntryPoint:="InternetGetConnectedState")>
        Friend Shared Function InternetGetConnectedState(ByRef description As Integer, ByVal reservedValue As Integer) As Boolean
        End Function
    End Class
End Class
End Namespace
