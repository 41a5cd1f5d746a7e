' Builds a per-machine identifier by reading several WMI class properties through the
' GetManagementValue overloads. It joins them in a fixed order with separator strings, UTF-8
' encodes the text and hex-encodes the bytes in GetFingerPrint. The result is cached in the shared
' _value, so every instance sees the same value, and the queries are repeated only while the cache
' is empty. Any change to the queries, their order or the separators changes the identifier
' produced on every machine.
Imports System.Management

Namespace WhitelistCloud
Partial Public Class HardwareFingerPrint

    ''' <summary>
    ''' Stores a given String Value.
    ''' </summary>
    Private Shared _value As String = String.Empty

    ''' <summary>
    ''' This is a Constructor so that this class can be used for a Instance.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Call this method to the the Value of this Hardware.
    ''' </summary>
    Public Shared Function Value() As String
        ' Empty doubles as "not yet computed"; there is no locking, so concurrent first calls may
        ' each run the full set of queries.
        If String.IsNullOrEmpty(_value) Then
            _value = _
            GetFingerPrint(System.Text.Encoding.UTF8.GetBytes(ak.pi("", 4) +
                        GetManagementValue() +
                        ak.pi("", 3) +
                        GetMB() +
                        ak.pi("", 0) +
                        GetProcessorName() +
                        ak.pi("", 3) +
                        GetMachineGuid() +
                        ak.pi("", 0) +
                        GetProductID()))
        End If
        Return _value
    End Function

    ''' <summary>
    ''' Writes each byte as two uppercase hex digits, high nibble first, and adds a separator after
    ''' every second byte except at the end. For example, bytes 4A 3F 10 give "4A3F", the separator,
    ''' then "10". An empty buffer gives an empty string.
    ''' </summary>
    Private Shared Function GetFingerPrint(ByVal buffer As Byte()) As String
        Dim index As Integer
        Dim byteValue As Integer
        Dim length As Integer
        Dim hexString As String = String.Empty
        length = buffer.Length - 1
        For index = 0 To length
            byteValue = buffer(index)
            Dim lowNibble As Integer = byteValue And &HF
            Dim highNibble As Integer = byteValue >> 4 And &HF

            ' Values 10 to 15 map to ChrW(n + 55), which is 'A' to 'F'; lower values use their
            ' decimal digit.
            If (highNibble > 9) Then
                hexString += (ChrW(highNibble - 10 + 65)).ToString()
            Else
                hexString += highNibble.ToString()
            End If

            If (lowNibble > 9) Then
                hexString += (ChrW(lowNibble - 10 + 65)).ToString()
            Else
                hexString += lowNibble.ToString()
            End If

            If ((index + 1) <> buffer.Length AndAlso (index + 1) Mod 2 = 0) Then
                hexString += ak.pi("", 7)
            End If

        Next index
        Return hexString
    End Function

    ''' <summary>
    ''' Returns propertyString from the first instance whose [property] value, as text, equals the
    ''' comparison string. A failed read leaves result empty, so later matching instances are still
    ''' tried.
    ''' </summary>
    Private Shared Function GetManagementValue(ByVal path As String,
                                       ByVal propertyString As String,
                                       ByVal [property] As String) As String

        Dim result As String = String.Empty

        Using mc As New System.Management.ManagementClass(path)

            Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
            For Each mo As System.Management.ManagementObject In moc
                If mo([property]).ToString() = ak.pi("", 0) Then
                    If result = "" Then
                        Try
                            result =
                                mo(propertyString).ToString()
                        Catch
                        End Try
                    End If
                End If
            Next

            Return result
        End Using

    End Function

    ''' <summary>
    ''' This Method tries to get the ManagementValue from the Computer.
    ''' </summary>
    Private Shared Function GetManagementValue(ByVal path As String,
                               ByVal [property] As String) As String

        Dim result As String = String.Empty

        Using mc As New ManagementClass(path)
            Dim moc As ManagementObjectCollection = mc.GetInstances()

            ' Takes the first instance whose formatted property is non-empty; read or format
            ' errors are swallowed, and a class with no instances yields an empty string.
            For Each mo As ManagementObject In moc
                If (result = "") Then
                    Try
                        result = String.Format(ak.pi("", 0), mo([property]))
                    Catch
                    End Try
                End If
            Next
            Return result
        End Using
    End Function

    ''' <summary>
    ''' This method will collects informations about the Hardware.
    ''' </summary>
    Private Shared Function GetManagementValue() As String
        ' Falls back through alternative queries while the result stays empty. The innermost retry
        ' repeats the first query's arguments, and the extra value appended at the end is added
        ' only when the first query came back empty.
        Dim hardwareValue As String = GetManagementValue(ak.pi("", 8), ak.pi("", 5))
        If hardwareValue = "" Then
            hardwareValue = GetManagementValue(ak.pi("", 3), ak.pi("", 1))

            If hardwareValue = "" Then
                hardwareValue = GetManagementValue(ak.pi("", 7), ak.pi("", 6))

                If hardwareValue = "" Then
                    hardwareValue = GetManagementValue(ak.pi("", 8), ak.pi("", 5))
                End If

                hardwareValue = hardwareValue + GetManagementValue(ak.pi("", 5), ak.pi("", 2))
            End If
        End If

        Return hardwareValue
    End Function

    Private Shared Function GetMB() As String
        ' Empty results add nothing, so the joined text does not record which query supplied which
        ' part.
        Return (GetManagementValue(ak.pi("", 2), ak.pi("", 4)) +
                GetManagementValue(ak.pi("", 4), ak.pi("", 6)) +
                GetManagementValue(ak.pi("", 6), ak.pi("", 4)) +
                GetManagementValue(ak.pi("", 3), ak.pi("", 8)) +
                GetManagementValue(ak.pi("", 6), ak.pi("", 7)) +
                GetManagementValue(ak.pi("", 8), ak.pi("", 7)))
    End Function

    Private Shared Function GetProcessorName() As String

        Return GetManagementValue(ak.pi("", 5), ak.pi("", 3)) +
               GetManagementValue(ak.pi("", 2), ak.pi("", 4)) +
               GetManagementValue(ak.pi("", 0), ak.pi("", 6)) +
               GetManagementValue(ak.pi("", 4), ak.pi("", 0))
    End Function

    Private Shared Function GetMachineGuid() As String
        Return GetManagementValue(ak.pi("", 2), ak.pi("", 8)) +
          GetManagementValue(ak.pi("", 3), ak.pi("", 0))
    End Function

    Private Shared Function GetProductID() As String
        ' Uses the filtering overload, so only an instance whose filter property matches the
        ' comparison string contributes.
        Return GetManagementValue(ak.pi("", 5), ak.pi("", 8), ak.pi("", 0))
    End Function
End Class
End Namespace
