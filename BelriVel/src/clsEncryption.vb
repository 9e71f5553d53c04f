Public Class clsEncryption

    ' symmetric algorithm key and initialization vector 
    Private key() As Byte = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
    Private initVector() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}


    Public Function Encrypt(ByVal plainText As String, Optional pKey As String = "") As Byte()
        Dim nKey As Byte()
        Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform

        'create encryptor from supplied key and initalization vector
        nKey = GetKey(pKey)
        Dim UTF8Encoder As New System.Text.UTF8Encoding()
        Dim inputInBytes() = UTF8Encoder.GetBytes(plainText)

        ' create service provider 
        Dim cryptoProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        cryptoTransform = cryptoProvider.CreateEncryptor(nKey, initVector)

        ' create encrypting stream
        Dim memoryStream As New System.IO.MemoryStream()
        Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

        ' encrypt the input
        cryptoStream.Write(inputInBytes, 0, inputInBytes.Length)
        cryptoStream.FlushFinalBlock()

        ' read encrypted value from the memory stream 
        memoryStream.Position = 0
        Dim encryptedBytes(memoryStream.Length - 1) As Byte
        memoryStream.Read(encryptedBytes, 0, memoryStream.Length)

        ' close both streams 
        cryptoStream.Close()

        Encrypt = encryptedBytes

    End Function

    Public Function EncryptStr(ByVal plainText As String, Optional pKey As String = "") As String

        Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform
        Dim nKey As Byte()
        Dim nStr As String = ""
        'create encryptor from supplied key and initalization vector
        nKey = GetKey(pKey)
        Dim UTF8Encoder As New System.Text.UTF8Encoding()
        Dim inputInBytes() = UTF8Encoder.GetBytes(plainText)

        ' create service provider 
        Dim cryptoProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        cryptoTransform = cryptoProvider.CreateEncryptor(nKey, initVector)

        ' create encrypting stream
        Dim memoryStream As New System.IO.MemoryStream()
        Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

        ' encrypt the input
        cryptoStream.Write(inputInBytes, 0, inputInBytes.Length)
        cryptoStream.FlushFinalBlock()

        ' read encrypted value from the memory stream 
        memoryStream.Position = 0
        Dim encryptedBytes(memoryStream.Length - 1) As Byte
        memoryStream.Read(encryptedBytes, 0, memoryStream.Length)

        ' close both streams 
        cryptoStream.Close()
        nStr = Convert.ToBase64String(encryptedBytes)
        Return nStr

    End Function

    Public Function Decrypt(ByVal inputInBytes() As Byte, Optional pKey As String = "") As String
        Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform
        Dim nKey As Byte()

        nKey = GetKey(pKey)
        ' create the decryptor from the supplied key and initialization vector 
        Dim UTF8Encoder As New System.Text.UTF8Encoding()
        Dim cryptoProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        cryptoTransform = cryptoProvider.CreateDecryptor(nKey, initVector)

        ' create the decrypting stream 
        Dim memoryStream As New System.IO.MemoryStream()
        Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

        ' decrypt the input 
        cryptoStream.Write(inputInBytes, 0, inputInBytes.Length)
        cryptoStream.FlushFinalBlock()

        ' read decrypted value from the memory stream 
        memoryStream.Position = 0
        Dim decryptedBytes(memoryStream.Length - 1) As Byte
        memoryStream.Read(decryptedBytes, 0, memoryStream.Length)

        ' close both streams 
        cryptoStream.Close()

        ' return the text as a string 
        Dim enc As New System.Text.UTF8Encoding()
        Return enc.GetString(decryptedBytes)

    End Function


    Public Function DecryptStr(ByVal input As String, Optional pKey As String = "") As String
        Dim nKey As Byte()
        Try

            Dim output As String = ""
            If Trim(input) = "" Then
                Return output
            End If

            nKey = GetKey(pKey)

            ' convert input into byte array 
            Dim inputInBytes() As Byte = System.Convert.FromBase64String(input)

            ' create the decryptor from the supplied key and initialization vector 
            Dim UTF8Encoder As New System.Text.UTF8Encoding()
            Dim cryptoProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
            Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform = cryptoProvider.CreateDecryptor(nKey, initVector)

            ' create the decrypting stream 
            Dim memoryStream As New System.IO.MemoryStream()
            Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

            ' decrypt the input 
            cryptoStream.Write(inputInBytes, 0, inputInBytes.Length)
            cryptoStream.FlushFinalBlock()

            ' read decrypted value from the memory stream 
            memoryStream.Position = 0
            Dim decryptedBytes(memoryStream.Length - 1) As Byte
            memoryStream.Read(decryptedBytes, 0, memoryStream.Length)

            ' close both streams 
            cryptoStream.Close()

            ' return the text as a string 
            Dim enc As New System.Text.UTF8Encoding()
            Return enc.GetString(decryptedBytes)
        Catch Ex As Exception

            'Do nothing
        End Try

        Return ""
    End Function


    Function GetDigest(ByVal pMessage As String) As String
        Dim hashValue As Byte()
        ' convert string message to byte array 
        Dim sha As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        Dim messageBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(pMessage)

        'hash message
        hashValue = sha.ComputeHash(messageBytes)

        'convert to string and return
        GetDigest = Convert.ToBase64String(hashValue)
    End Function


    Public Function GetDigest_SHA2(ByVal pMessage As String) As String
        Dim hashValue As Byte()
        Dim SHA256Man As System.Security.Cryptography.SHA256Managed = New System.Security.Cryptography.SHA256Managed()
        Dim messageBytes As Byte() = System.Text.UTF8Encoding.UTF8.GetBytes(pMessage)

        hashValue = SHA256Man.ComputeHash(messageBytes)
        Return GetStringFromHash(hashValue)
    End Function

    Private Shared Function GetStringFromHash(hash As Byte()) As String
        Dim result As New System.Text.StringBuilder()
        Dim i As Integer = 0
        Do While i <= hash.Length - 1
            result.Append(hash(i).ToString("X2").ToLower())
            i = i + 1
        Loop
        Return result.ToString()
    End Function

    Private Function GetKey(pKey As String) As Byte()
        pKey = pKey.Trim()
        If pKey <> "" Then

            Dim nKey() As Byte = System.Text.Encoding.UTF8.GetBytes(pKey)
            If nKey.Length < 24 Then
                ReDim Preserve nKey(23)
                For n = 0 To 23
                    If nKey(n) = 0 Then nKey(n) = key(n)
                Next

            End If
            If nKey.Length > 24 Then ReDim Preserve nKey(23) 'TripleDES takes at most 24 bytes
            Return nKey
        End If
        Return key
    End Function

End Class
