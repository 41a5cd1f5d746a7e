' Computes a file's SHA-256 digest as lowercase hex, returning an empty string when the path
' contains invalid characters, the file does not exist or anything throws.
Imports System.Security.Cryptography
Imports System.IO

Namespace WhitelistCloud
Module Crypto

    Public Function GetSHA256(ByVal processPath As String) As String

        Try

            ' A null path throws here, so it too ends in the catch and yields an empty string.
            If processPath.Contains(ak.pi("", 7)) Then
                processPath = processPath.Replace(ak.pi("", 6), "").TrimEnd(" "c)
            End If

            If FilePathHasInvalidChars(processPath) Then
                Return String.Empty
            End If

            If File.Exists(processPath) Then

                Using reader As FileStream = File.OpenRead(processPath)

                    Using hashAlgorithm As SHA256 = SHA256.Create()

                        ' BitConverter.ToString gives uppercase hex pairs with separators between
                        ' them, hence the lowercasing before return.
                        Dim hash As String = BitConverter.ToString(hashAlgorithm.ComputeHash(New BufferedStream(reader))).Replace(ak.pi("", 5), "").ToLower()
                        
                        If hash = Nothing Then hash = String.Empty
                        
                        Return hash.ToLower()

                    End Using

                End Using

            End If

            Return String.Empty

        Catch ex As Exception
            
            If Not ex.Message.Contains(ak.pi("", 7)) Then
                DeveloperLog.LogError(ak.pi("", 7) + ex.Message + ak.pi("", 5) + ex.StackTrace + ak.pi("", 8) + processPath)
            End If

            Return String.Empty
        End Try


    End Function

    Public Function FilePathHasInvalidChars(ByVal processPath As String) As Boolean

        ' Null or empty paths report no invalid characters; File.Exists then rejects an empty
        ' path.
        Return (Not String.IsNullOrEmpty(processPath)) AndAlso (processPath.IndexOfAny(Path.GetInvalidPathChars) >= 0)
    End Function

End Module
End Namespace
