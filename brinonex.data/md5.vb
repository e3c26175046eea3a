''' <summary>
''' MD5 checksums of files.
''' </summary>
Public Class md5
    ''' <summary>
    ''' Returns the MD5 hash of the file as lower-case hex.
    ''' </summary>
    Public Shared Function GenerateHashFromFile(ByVal path As String) As String
        Dim hash() As Byte
        Using stream As IO.FileStream = IO.File.OpenRead(path), _
              hasher As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            hash = hasher.ComputeHash(stream)
        End Using

        Return BitConverter.ToString(hash).Replace("-", "").ToLower()
    End Function
End Class
