Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Components
    ''' <summary>
    ''' Password-derived AES (Rijndael, CBC, PKCS7) over text: the key comes from the pass phrase and
    ''' the salt through PasswordDeriveBytes with the named hash and iteration count, the vector from
    ''' the first 16 bytes of initVector (padded with zeros when shorter). The cipher text is Base64.
    ''' A hash name that .NET does not know, or a blank one, uses SHA1.
    ''' </summary>
    Public Class CLS_AES
        ''' <summary>
        ''' Only the one-argument Encrypt and Decrypt use these. Both pass them with 2 iterations
        ''' and a 256-bit key, so text made by one is read back by the other. Changing any of them
        ''' makes earlier cipher text unreadable.
        ''' </summary>
        Private Const PASS_PHRASE As String = "<PASS_PHRASE>"
        Private Const SALT_VALUE As String = "<SALT_VALUE>"
        Private Const HASH_ALGORITHM As String = "<HASH_ALGORITHM>"
        Private Const INIT_VECTOR As String = "<INIT_VECTOR>"

        Public Shared Function Encrypt(ByVal plainText As String) As String
            Return Encrypt(plainText, PASS_PHRASE, SALT_VALUE, HASH_ALGORITHM, 2, INIT_VECTOR, 256)
        End Function

        Public Shared Function Decrypt(ByVal cipherText As String) As String
            Return Decrypt(cipherText, PASS_PHRASE, SALT_VALUE, HASH_ALGORITHM, 2, INIT_VECTOR, 256)
        End Function

        Public Shared Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String,
                                       ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            ' A Nothing input is treated as empty, and PKCS7 still adds a full block of padding,
            ' so the result is 16 bytes, or 24 Base64 characters. 20 UTF-8 bytes pad to 32 bytes,
            ' giving 44 characters.
            Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(If(plainText, String.Empty))
            Using symmetricKey As RijndaelManaged = CreateKey(passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                Using encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(), memoryStream As New MemoryStream()
                    Using cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
                        ' Without this, the bytes of the last partial block and its padding would
                        ' not yet be in memoryStream when ToArray reads it.
                        cryptoStream.FlushFinalBlock()
                        Return Convert.ToBase64String(memoryStream.ToArray())
                    End Using
                End Using
            End Using
        End Function

        Public Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String,
                                       ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            ' Text that is not Base64 throws FormatException here. A wrong pass phrase, salt or
            ' vector usually fails the padding check when the reader pulls the stream.
            Dim cipherTextBytes As Byte() = Convert.FromBase64String(If(cipherText, String.Empty))
            Using symmetricKey As RijndaelManaged = CreateKey(passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                Using decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(), memoryStream As New MemoryStream(cipherTextBytes)
                    Using cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read), reader As New StreamReader(cryptoStream, Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Function

        Private Shared Function CreateKey(ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String,
                                          ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As RijndaelManaged
            ' Trim lets a known algorithm name with surrounding spaces still match.
            Dim hashName As String = If(hashAlgorithm, String.Empty).Trim
            If hashName = String.Empty OrElse CryptoConfig.CreateFromName(hashName) Is Nothing Then hashName = "SHA1"
            ' The salt is read as ASCII, so each character outside ASCII becomes '?'. Salts that
            ' differ only in such characters give the same key.
            Dim password As New PasswordDeriveBytes(If(passPhrase, String.Empty), Encoding.ASCII.GetBytes(If(saltValue, String.Empty)), hashName, passwordIterations)
            Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(If(initVector, String.Empty))
            ' RijndaelManaged keeps its default 128-bit block here, and the IV must be exactly one
            ' block, which is 16 bytes (indices 0 to 15).
            ReDim Preserve initVectorBytes(15)
            Dim symmetricKey As New RijndaelManaged()
            symmetricKey.Mode = CipherMode.CBC
            symmetricKey.Padding = PaddingMode.PKCS7
            ' keySize is in bits and is divided with integer division: 256 gives 32 bytes and 128
            ' gives 16. RijndaelManaged refuses any result other than 16, 24 or 32 with an
            ' exception.
            symmetricKey.Key = password.GetBytes(keySize \ 8)
            symmetricKey.IV = initVectorBytes
            ' The caller owns the returned object and disposes it in its Using block.
            Return symmetricKey
        End Function
    End Class
End Namespace
