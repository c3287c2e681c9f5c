Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Module Cryptography

    Public Const passPhrase As String = "PASSPHRASE_PLACEHOLDER"
    Public Const saltValue As String = "SALT_PLACEHOLDER"
    Public Const initVector As String = "@1B2c3D4e5F6g7H8"
    Public Const keySize As Integer = 256


    Public Function Encrypt(data As Byte(), ByVal passPhrase As String, ByVal saltValue As String,
        ByVal initVector As String, ByVal keySize As Integer) As Byte()

        Dim key As New Rfc2898DeriveBytes(passPhrase, Encoding.ASCII.GetBytes(saltValue))
        Dim set1 As New RijndaelManaged

        set1.Key = key.GetBytes(keySize / 8)
        set1.IV = Encoding.ASCII.GetBytes(initVector)


        ' Now perform the encryption 
        Using memoryStream As New MemoryStream()

            Dim cryptoStream As New CryptoStream(memoryStream, set1.CreateEncryptor(), CryptoStreamMode.Write)

            cryptoStream.Write(data, 0, data.Length)
            cryptoStream.FlushFinalBlock()

            cryptoStream.Close()

            Return memoryStream.ToArray()
        End Using 

    End Function


    Public Function Decrypt(ByVal cipher As Byte(), ByVal passPhrase As String, ByVal saltValue As String,
        ByVal initVector As String, ByVal keySize As Integer) As Byte()

        Dim key As New Rfc2898DeriveBytes(passPhrase, Encoding.ASCII.GetBytes(saltValue))
        Dim set1 As New RijndaelManaged

        set1.Key = key.GetBytes(keySize / 8)
        set1.IV = Encoding.ASCII.GetBytes(initVector)


        ' Now perform the decryption 
        Using memoryStream As New MemoryStream(cipher)

            Dim cryptoStream As New CryptoStream(memoryStream, set1.CreateDecryptor(), CryptoStreamMode.Read)
            Dim ciphertext As Byte() = New Byte(cipher.Length - 1) {}

            Dim lenght As Integer = cryptoStream.Read(ciphertext, 0, ciphertext.Length)

            cryptoStream.Close()

            Dim readBytes As Byte() = New Byte(lenght - 1) {}
            Array.Copy(ciphertext, readBytes, lenght)
            Return readBytes
        End Using

    End Function

End Module
