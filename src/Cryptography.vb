Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Module Cryptography

    ''' <summary>
    ''' Default arguments for Encrypt and Decrypt. Data decrypts only with the same passphrase,
    ''' salt, IV and key size that encrypted it.
    ''' </summary>
    Public Const passPhrase As String = "PASSPHRASE_PLACEHOLDER"
    Public Const saltValue As String = "SALT_PLACEHOLDER"
    ''' <summary>
    ''' Sixteen ASCII characters give the 16-byte IV that matches Rijndael's default 128-bit block.
    ''' </summary>
    Public Const initVector As String = "@1B2c3D4e5F6g7H8"
    Public Const keySize As Integer = 256


    Public Function Encrypt(data As Byte(), ByVal passPhrase As String, ByVal saltValue As String,
        ByVal initVector As String, ByVal keySize As Integer) As Byte()

        Dim key As New Rfc2898DeriveBytes(passPhrase, Encoding.ASCII.GetBytes(saltValue))
        Dim rijndael As New RijndaelManaged

        ' keySize is in bits. The floating-point division 256 / 8 gives 32, which becomes a
        ' 32-byte key.
        rijndael.Key = key.GetBytes(keySize / 8)
        rijndael.IV = Encoding.ASCII.GetBytes(initVector)


        ' Now perform the encryption 
        Using memoryStream As New MemoryStream()

            Dim cryptoStream As New CryptoStream(memoryStream, rijndael.CreateEncryptor(), CryptoStreamMode.Write)

            cryptoStream.Write(data, 0, data.Length)
            ' Writes the final padded block, so the output grows to the next multiple of 16 bytes.
            ' For example, 20 input bytes become 32.
            cryptoStream.FlushFinalBlock()

            cryptoStream.Close()

            ' MemoryStream.ToArray still works after the CryptoStream has closed the underlying
            ' stream.
            Return memoryStream.ToArray()
        End Using 

    End Function


    Public Function Decrypt(ByVal cipher As Byte(), ByVal passPhrase As String, ByVal saltValue As String,
        ByVal initVector As String, ByVal keySize As Integer) As Byte()

        Dim key As New Rfc2898DeriveBytes(passPhrase, Encoding.ASCII.GetBytes(saltValue))
        Dim rijndael As New RijndaelManaged

        rijndael.Key = key.GetBytes(keySize / 8)
        rijndael.IV = Encoding.ASCII.GetBytes(initVector)


        ' Now perform the decryption 
        Using memoryStream As New MemoryStream(cipher)

            Dim cryptoStream As New CryptoStream(memoryStream, rijndael.CreateDecryptor(), CryptoStreamMode.Read)
            ' Padded ciphertext is never shorter than the plaintext, so a buffer of cipher length
            ' is large enough.
            Dim plainBytes As Byte() = New Byte(cipher.Length - 1) {}

            ' The returned length excludes the removed padding. For example, 32 cipher bytes from
            ' a 20-byte input yield 20.
            Dim length As Integer = cryptoStream.Read(plainBytes, 0, plainBytes.Length)

            cryptoStream.Close()

            ' Trims the buffer to the bytes actually read.
            Dim readBytes As Byte() = New Byte(length - 1) {}
            Array.Copy(plainBytes, readBytes, length)
            Return readBytes
        End Using

    End Function

End Module
