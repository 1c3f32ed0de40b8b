' Decrypts a Base64 string with Rijndael, using the MD5 hash of a second string as the key and the
' first 16 decoded bytes as the IV. Any failure returns an empty string.
Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Module Module2

    '------------------------------------
    ' Ent(schlüssen)-Function -----------
    '------------------------------------
    Public Function Ents(ByVal SText As String, ByVal strS As String) As String
        Try
            Dim algorithm As New RijndaelManaged()
            Dim bytedata As Byte()
            Dim salt As Byte()
            Dim plaintext As Byte()
            Dim blockSize As Integer = 16
            'Hashgenerierung aus Str(Ventilkenung md5 und 
            Dim md5 As New MD5CryptoServiceProvider()
            ' MD5 yields 16 bytes, so the key is 128 bits.
            salt = md5.ComputeHash(Encoding.UTF8.GetBytes(strS))
            md5.Clear()
            bytedata = Convert.FromBase64String(SText)

            Dim inputStream As New MemoryStream(bytedata)

            'Getting the IV
            Dim iv As Byte() = New Byte(blockSize - 1) {}
            inputStream.Read(iv, 0, blockSize)

            algorithm.IV = iv
            algorithm.Key = salt
            Dim cryptStream As New CryptoStream(inputStream, algorithm.CreateDecryptor(), CryptoStreamMode.Read)
            ' The upper bound is Length minus 16, one byte more than the ciphertext; only the read
            ' count is decoded on return.
            plaintext = New Byte(inputStream.Length - blockSize) {}
            Dim read As Integer = cryptStream.Read(plaintext, 0, plaintext.Length)

            cryptStream.Close()
            algorithm.Clear()

            Return Encoding.UTF8.GetString(plaintext, 0, read)

        Catch
            ' A bad Base64 string, a wrong key or bad padding all end here.
            Return ""
        End Try
    End Function

End Module
