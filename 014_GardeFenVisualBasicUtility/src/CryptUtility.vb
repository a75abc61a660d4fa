Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates


''' <summary> Utilities to encrypt and decrypt data. With and without keys.
'''           Utilities to create MD5, SHA hashes </summary>
Public Module CryptUtility


#Region " Encryption / Decryption -- Without key "

    ''' <summary> Simple encryption, without key </summary>
    ''' <returns> Encrypted string, Base64 </returns>
    Public Function Encrypt( _
                            ByVal input As String _
                            ) As String

        ' Encodings to String
        Dim enc As New UTF8Encoding

        ' Double Conversion
        ' string->Base64->reverse->Base64
        Dim chrSource() As Char = Convert.ToBase64String(enc.GetBytes(input)).ToCharArray
        Array.Reverse(chrSource)
        Return Convert.ToBase64String(enc.GetBytes(chrSource))

    End Function

    ''' <summary> Simple decryption, without key </summary>
    ''' <returns> Successfully decrypted string </returns>
    Public Function Decrypt( _
                            ByVal input As String _
                            ) As String

        ' Encodings to String
        Dim enc As New UTF8Encoding

        ' Double DeConversion
        ' Base64->String->reverse->string->Base64->DeSerializedString
        Dim chrSource() As Char = enc.GetString(Convert.FromBase64String(input)).ToCharArray
        Array.Reverse(chrSource)
        Return enc.GetString(Convert.FromBase64String(New String(chrSource)))

    End Function

#End Region

#Region " Encryption / Decryption -- Using secret key (AES / TripleDES) "

    ''' <summary> Simple encryption, with a secret key </summary>
    ''' <returns> encrypted string, Base64 </returns>
    ''' <exception cref="System.Exception"> Input or key is null </exception>
    Public Function Encrypt( _
                            ByVal input As String, ByVal key As String _
                            ) As String

        ' Encodings to String
        Dim enc As New UTF8Encoding

        Dim result() As Byte

        ' Use MD5 to generate reasonable key from password
        Dim md5 As New MD5CryptoServiceProvider
        Dim keyVal() As Byte = md5.ComputeHash(enc.GetBytes(key))

        ' Define algorithm
        Dim tdesAlg As New TripleDESCryptoServiceProvider

        ' Setup
        tdesAlg.Key = keyVal
        tdesAlg.Mode = CipherMode.ECB
        tdesAlg.Padding = PaddingMode.PKCS7

        ' Setup source
        Dim cipherSource() As Byte = enc.GetBytes(input)

        Try
            ' Perform transform
            Dim em As ICryptoTransform = tdesAlg.CreateEncryptor
            result = em.TransformFinalBlock(cipherSource, 0, cipherSource.Length)

        Catch ex As Exception
            Throw ex

        Finally
            ' Release resources
            tdesAlg.Clear()
            md5.Clear()

        End Try

        Return Convert.ToBase64String(result)

    End Function

    ''' <summary> Simple decryption, with a secret key </summary>
    ''' <returns> Decrypted string </returns>
    ''' <exception cref="System.Exception"> Input or key is null </exception>
    Public Function Decrypt( _
                            ByVal input As String, ByVal key As String _
                            ) As String

        ' Encodings to String
        Dim enc As New UTF8Encoding

        ' Result bytes
        Dim result() As Byte

        ' Use MD5 to generate reasonable key from password
        Dim md5 As New MD5CryptoServiceProvider
        Dim keyVal() As Byte = md5.ComputeHash(enc.GetBytes(key))

        ' Define algorithm
        Dim tdesAlg As New TripleDESCryptoServiceProvider

        ' Setup
        tdesAlg.Key = keyVal
        tdesAlg.Mode = CipherMode.ECB
        tdesAlg.Padding = PaddingMode.PKCS7

        ' Setup source
        Dim cipherSource() As Byte = Convert.FromBase64String(input)

        Try
            ' Perform transform
            Dim em As ICryptoTransform = tdesAlg.CreateDecryptor
            result = em.TransformFinalBlock(cipherSource, 0, cipherSource.Length)

        Catch ex As Exception
            Throw ex

        Finally
            ' Release resources
            tdesAlg.Clear()
            md5.Clear()

        End Try ' Exceptions

        Return enc.GetString(result)

    End Function

#Region " AES Encryption/Decrytion "

    ''' <summary> Simple AES encrypt, with a secret key </summary>
    ''' <param name="input"> input string </param>
    ''' <param name="key"> encryption key for AES </param>
    ''' <param name="iv"> encryption IV for AES </param>
    ''' <returns> encrypted string, Base64 </returns>
    Public Function EncryptAES(ByVal input As String, ByVal key As String, ByVal iv As String) As String

        Dim md5 As New MD5CryptoServiceProvider

        Dim keyVal() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Dim ivVal() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(iv))
        Dim inputVal() As Byte = System.Text.Encoding.UTF8.GetBytes(input)

        Dim result() As Byte
        Using aes As New System.Security.Cryptography.AesManaged
            Dim final As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor(keyVal, ivVal)
            aes.Mode = CipherMode.ECB
            aes.Padding = PaddingMode.PKCS7
            result = final.TransformFinalBlock(inputVal, 0, inputVal.Length)
        End Using

        Return Convert.ToBase64String(result)
    End Function

    ''' <summary> Simple AES decrypt, with a secret key </summary>
    ''' <param name="input"> input string </param>
    ''' <param name="key"> encryption key for AES </param>
    ''' <param name="iv"> encryption IV for AES </param>
    ''' <returns> decrypted string </returns>
    Public Function DecryptAES(ByVal input As String, ByVal key As String, ByVal iv As String) As String
        Dim md5 As New MD5CryptoServiceProvider

        Dim keyVal() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Dim ivVal() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(iv))
        Dim inputVal() As Byte = System.Convert.FromBase64String(input)

        Dim result() As Byte
        Using aes As New System.Security.Cryptography.AesManaged
            Dim final As System.Security.Cryptography.ICryptoTransform = aes.CreateDecryptor(keyVal, ivVal)
            result = final.TransformFinalBlock(inputVal, 0, inputVal.Length)
        End Using

        Return System.Text.Encoding.UTF8.GetString(result)
    End Function

#End Region

    ''' <summary> Decrypts a portion of the input, and returns the remainder unchanged. Default delimiters are "{{" and "}}" </summary>
    ''' <seealso cref="SmartAutoDecrypt(String, String, String)"/>
    ''' <returns> A string with the delimited portion decrypted, or the original input </returns>
    Public Function SmartAutoDecrypt(ByVal input As String) As String
        Return SmartAutoDecrypt(input, "{{", "}}")
    End Function

    ''' <summary> Decrypts a portion of the input, and returns the remainder unchanged, for the specified delimiters </summary>
    ''' <param name="input"> the string to decrypt </param>
    ''' <param name="prefix"> the prefix that denotes the start of encrypted text </param>
    ''' <param name="postfix"> the postfix that denotes the end of encrypted text </param>
    ''' <returns> A string with the delimited portion decrypted, or the original input </returns>
    Public Function SmartAutoDecrypt(ByVal input As String, ByVal prefix As String, ByVal postfix As String) As String

        Dim startIndex As Integer = input.IndexOf(prefix)
        Dim endIndex As Integer = input.IndexOf(postfix)

        If (input.Contains(prefix) AndAlso input.Contains(postfix) AndAlso endIndex >= startIndex + prefix.Length) Then
            Dim before As String = ""
            Dim middle As String = input.Substring(startIndex + prefix.Length, endIndex - startIndex - prefix.Length)
            Dim after As String = ""
            If (startIndex > 0) Then before = input.Substring(0, startIndex)
            middle = Decrypt(middle)
            If (endIndex < input.Length - postfix.Length) Then after = input.Substring(endIndex + postfix.Length)
            Return before + middle + after
        Else
            Return input
        End If

    End Function

    ''' <summary> Decrypts a portion of the input using the specified key, and returns the remainder unchanged. Default delimiters are "{{" and "}}" </summary>
    ''' <seealso cref="SmartAutoDecrypt(String, String, String, String)"/>
    ''' <returns> A string with the delimited portion decrypted, or the original input </returns>
    Public Function SmartAutoDecrypt(ByVal input As String, ByVal key As String) As String
        Return SmartAutoDecrypt(input, key, "{{", "}}")
    End Function

    ''' <summary> Decrypts a portion of the input using the specified key, and returns the remainder unchanged, for the specified delimiters </summary>
    ''' <param name="input"> the string to decrypt </param>
    ''' <param name="key"> the secret key </param>
    ''' <param name="prefix"> the prefix that denotes the start of encrypted text </param>
    ''' <param name="postfix"> the postfix that denotes the end of encrypted text </param>
    ''' <returns> A string with the delimited portion decrypted, or the original input </returns>
    Public Function SmartAutoDecrypt(ByVal input As String, ByVal key As String, ByVal prefix As String, ByVal postfix As String) As String

        Dim startIndex As Integer = input.IndexOf(prefix)
        Dim endIndex As Integer = input.IndexOf(postfix)

        If (input.Contains(prefix) AndAlso input.Contains(postfix) AndAlso endIndex >= startIndex + prefix.Length) Then
            Dim before As String = ""
            Dim middle As String = input.Substring(startIndex + prefix.Length, endIndex - startIndex - prefix.Length)
            Dim after As String = ""
            If (startIndex > 0) Then before = input.Substring(0, startIndex)
            middle = Decrypt(middle, key)
            If (endIndex < input.Length - postfix.Length) Then after = input.Substring(endIndex + postfix.Length)
            Return before + middle + after
        Else
            Return input
        End If

    End Function

#End Region


#Region "Create Hashs"

    Public Function GenerateSHA256Hash(ByVal Data() As Byte) As String

        Dim SHA256 As New System.Security.Cryptography.SHA256CryptoServiceProvider

        Dim HashBytesData() As Byte

        HashBytesData = SHA256.ComputeHash(Data)

        Return System.Convert.ToBase64String(HashBytesData)

    End Function

    Public Function GenerateSHA1Hash(ByVal Data() As Byte) As String

        Dim SHA1 As New System.Security.Cryptography.SHA1CryptoServiceProvider

        Dim HashBytesData() As Byte

        HashBytesData = SHA1.ComputeHash(Data)

        Return System.Convert.ToBase64String(HashBytesData)

    End Function

    Public Function GenerateMD5Hash(ByVal SourceText As String) As String

        ' Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New UTF8Encoding
        ' Retrieve a byte array based on the source text
        Dim ByteSourceText() As Byte = Ue.GetBytes(SourceText)
        ' Instantiate an MD5 Provider object
        Dim Md5 As New MD5CryptoServiceProvider
        ' Compute the hash value from the source
        Dim ByteHash() As Byte = Md5.ComputeHash(ByteSourceText)
        ' And convert it to String format for return
        Dim ResStr As New StringBuilder
        Dim I As Integer
        For I = 0 To ByteHash.Length - 1
            ResStr.Append(ByteHash(I).ToString("x2"))
        Next
        Return ResStr.ToString

    End Function


    Public Function GenerateMD5Hash_Unicode(ByVal SourceText As String) As String

        ' Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New UnicodeEncoding
        ' Retrieve a byte array based on the source text
        Dim ByteSourceText() As Byte = Ue.GetBytes(SourceText)
        ' Instantiate an MD5 Provider object
        Dim Md5 As New MD5CryptoServiceProvider
        ' Compute the hash value from the source
        Dim ByteHash() As Byte = Md5.ComputeHash(ByteSourceText)
        ' And convert it to base64 String format for return
        Return System.Convert.ToBase64String(ByteHash)

    End Function

    Public Function GenerateMD5Hash_UTF8(ByVal SourceText As String) As String

        ' Create an encoding object to ensure the encoding standard for the source text
        Dim Ue As New UTF8Encoding
        ' Retrieve a byte array based on the source text
        Dim ByteSourceText() As Byte = Ue.GetBytes(SourceText)
        ' Instantiate an MD5 Provider object
        Dim Md5 As New MD5CryptoServiceProvider
        ' Compute the hash value from the source
        Dim ByteHash() As Byte = Md5.ComputeHash(ByteSourceText)
        ' And convert it to String format for return
        Return System.Convert.ToBase64String(ByteHash)

    End Function

    Public Function GenerateMD5Hash_Binary(ByVal SourceData() As Byte) As String

        ' Instantiate an MD5 Provider object
        Dim Md5 As New MD5CryptoServiceProvider
        ' Compute the hash value from the source
        Dim ByteHash() As Byte = Md5.ComputeHash(SourceData)
        ' And convert it to String format for return
        Return System.Convert.ToBase64String(ByteHash)

    End Function

#End Region

    ''' <summary> Changes an object to a byteArray </summary>
    ''' <returns> the byte array created from the object, or a 1 byte sized array </returns>
    Public Function ObjectToByteArray(ByVal _Object As Object) As Byte()
        Dim byteArray(0) As Byte
        Try
            Dim memoryStream As New MemoryStream
            Dim binaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            binaryFormatter.Serialize(memoryStream, _Object)
            byteArray = memoryStream.ToArray
        Catch ex As Exception
        End Try
        Return byteArray
    End Function

End Module
