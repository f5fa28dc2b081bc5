' Encrypts and decrypts strings with Rijndael in CBC mode and carries the ciphertext as Base64
' text. Both directions build the key the same way. They join an optional alteration to a module
' pass phrase, then derive 32 key bytes through Rfc2898DeriveBytes with a fixed salt. Text only
' round-trips when both sides use the same alteration, salt, iteration count, IV and key size, so
' any change to one side must be copied to the other.
Option Explicit On
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Module Encryption

#Region "MEMBERS AND METHODS"

    Private ReadOnly passPhrase As String = "<PASS_PHRASE>"
    Private ReadOnly saltValue As String = "<SALT_VALUE>"

    Public Function Encrypt(plainText As String) As String

        Return Encrypt(plainText, "")

    End Function

    Public Function Encrypt(plainText As String, passPhraseAlteration As String) As String

        ' Hyphens are stripped from the alteration first, so "ab-cd" and "abcd" yield the same
        ' key.
        Dim finalPassPhrase As String = passPhraseAlteration.Replace("-", "") + passPhrase

        Dim passwordIterations As Integer = 2
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

        Dim plainTextBytes As Byte()
        plainTextBytes = Encoding.UTF8.GetBytes(plainText)

        Dim password As New Rfc2898DeriveBytes(finalPassPhrase, saltValueBytes, passwordIterations)

        Dim keyBytes As Byte()
        ' The key size is given in bits, and the integer division by 8 gives a 32-byte key.
        keyBytes = password.GetBytes(keySize \ 8)

        Dim symmetricKey As RijndaelManaged
        symmetricKey = New RijndaelManaged

        symmetricKey.Mode = CipherMode.CBC

        Dim encryptor As ICryptoTransform
        ' The ASCII bytes of the IV string serve as the CBC IV and must match the block size.
        encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

        Dim memoryStream As MemoryStream
        memoryStream = New MemoryStream

        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

        ' FlushFinalBlock writes the last padded block; reading the MemoryStream before this call
        ' would give truncated ciphertext.
        cryptoStream.FlushFinalBlock()

        Dim cipherTextBytes As Byte()
        cipherTextBytes = memoryStream.ToArray()

        memoryStream.Flush()
        memoryStream.Close()
        cryptoStream.Flush()
        cryptoStream.Close()

        Dim cipherText As String
        cipherText = Convert.ToBase64String(cipherTextBytes)

        Return cipherText

    End Function

    Public Function Decrypt(cipherText As String) As String

        Return Decrypt(cipherText, "")

    End Function

    ''' <summary>
    ''' A wrong alteration, altered ciphertext or invalid Base64 makes this throw, and the Catch
    ''' rethrows the error to the caller.
    ''' </summary>
    Public Function Decrypt(cipherText As String, passPhraseAlteration As String) As String
        Dim strPlainText As String
        Try
            Dim finalPassPhrase As String = passPhraseAlteration.Replace("-", "") + passPhrase

            Dim passwordIterations As Integer = 2
            Dim initVector As String = "@1B2c3D4e5F6g7H8"
            Dim keySize As Integer = 256


            Dim initVectorBytes As Byte()
            initVectorBytes = Encoding.ASCII.GetBytes(initVector)

            Dim saltValueBytes As Byte()
            saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

            Dim cipherTextBytes As Byte()
            cipherTextBytes = Convert.FromBase64String(cipherText)

            Dim password As New Rfc2898DeriveBytes(finalPassPhrase, saltValueBytes, passwordIterations)

            Dim keyBytes As Byte()
            keyBytes = password.GetBytes(keySize \ 8)

            Dim symmetricKey As RijndaelManaged
            symmetricKey = New RijndaelManaged

            symmetricKey.Mode = CipherMode.CBC

            Dim decryptor As ICryptoTransform
            decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            Dim memoryStream As MemoryStream
            memoryStream = New MemoryStream(cipherTextBytes)

            Dim cryptoStream As CryptoStream
            cryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

            Dim plainTextBytes As Byte()
            ' The ciphertext length bounds the plaintext length, because CBC padding only adds
            ' bytes.
            ReDim plainTextBytes(cipherTextBytes.Length - 1)

            Dim decryptedByteCount As Integer
            decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

            memoryStream.Flush()
            memoryStream.Close()
            cryptoStream.Flush()
            cryptoStream.Close()

            ' Only the bytes actually read are decoded, which drops the unused tail of the
            ' oversized buffer.
            strPlainText = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

        Catch ex As Exception
            Throw ex
        End Try
        Return strPlainText

    End Function

#End Region

End Module
