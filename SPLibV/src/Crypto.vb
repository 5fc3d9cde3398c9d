Imports OpenNETCF.Security.Cryptography

''' <summary>
''' Wraps Triple DES encryption, MD5 hashing and UTF-16 text conversion; every string is turned into
''' bytes through TextEncoding, so encrypt and decrypt agree on the byte form.
''' </summary>
Public Class Crypto
    'Default IV and Key
    Private bytPrivateIV() As Byte
    Private bytPrivateKey() As Byte

    ''' <summary>
    ''' Builds a new 24-byte array on each read, so a caller that changes the returned array does
    ''' not change what later reads return; 24 bytes is the three-key Triple DES key length.
    ''' </summary>
    Public ReadOnly Property PrivateKey() As Byte()
        Get
            'Placeholder key: replace with your own 24 bytes
            Dim bKey() As Byte = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
            Return bKey
        End Get
    End Property
    ''' <summary>
    ''' Eight bytes, matching the 64-bit Triple DES block size that an IV must have; a new array is
    ''' built on each read.
    ''' </summary>
    Public ReadOnly Property PrivateIV() As Byte()
        Get
            Dim bIV() As Byte = {65, 158, 144, 219, 177, 100, 137, 204}
            Return bIV
        End Get
    End Property
    Public ReadOnly Property PrivateHashKey() As String
        Get
            Return "YOUR_HASH_KEY_HERE"
        End Get
    End Property
    ''' <summary>
    ''' A second 24-byte Triple DES key, kept apart from PrivateKey and likewise rebuilt on each
    ''' read.
    ''' </summary>
    Public ReadOnly Property PasswordFillOutKey() As Byte()
        Get
            'Placeholder key: replace with your own 24 bytes
            Dim bKey() As Byte = {24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2, 1}
            Return bKey
        End Get
    End Property

#Region " String Encryption using .NET support"
    ''' <summary>
    ''' Encrypts the UTF-16 bytes of the text, then packs each pair of cipher bytes into one Char;
    ''' for example, a 16-byte result allocates chars 0 to 7 (16 \ 2 - 1 = 7), and BlockCopy fills
    ''' those 8 chars byte for byte.
    ''' </summary>
    Function EncryptString(ByVal StringToEncrypt As String, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Dim bytes() As Byte = TextEncoding.GetBytes(StringToEncrypt)
        'The cipher bytes are carried as UTF-16 code units as they are: decoding them would alter unpaired surrogates
        Dim bytEncrypted() As Byte = Encrypt(bytes, Key, IV)
        Dim chrEncrypted(bytEncrypted.Length \ 2 - 1) As Char
        Buffer.BlockCopy(bytEncrypted, 0, chrEncrypted, 0, bytEncrypted.Length)
        Return New String(chrEncrypted)
    End Function
    ''' <summary>
    ''' A new provider is made on each call, so no key, IV or cipher state carries over from one
    ''' call to the next.
    ''' </summary>
    Function Encrypt(ByVal BytesToEncrypt() As Byte, ByVal Key() As Byte, ByVal IV() As Byte) As Byte()
        Dim myDES As New TripleDESCryptoServiceProvider
        myDES.Key = Key
        myDES.IV = IV

        Return myDES.EncryptValue(BytesToEncrypt)
    End Function
    ''' <summary>
    ''' Reverses EncryptString: each char gives back its two bytes in memory order (8 chars become
    ''' 16 bytes), and these are decrypted and read as UTF-16.
    ''' </summary>
    Function DecryptString(ByVal StringToDecrypt As String, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Dim bytes(StringToDecrypt.Length * 2 - 1) As Byte
        Buffer.BlockCopy(StringToDecrypt.ToCharArray(), 0, bytes, 0, bytes.Length)
        Return BytesToString(Decrypt(bytes, Key, IV))
    End Function
    ''' <summary>
    ''' Needs the same Key and IV that Encrypt was given.
    ''' </summary>
    Function Decrypt(ByVal BytesToDecrypt() As Byte, ByVal Key() As Byte, ByVal IV() As Byte) As Byte()
        Dim myDES As New TripleDESCryptoServiceProvider
        myDES.Key = Key
        myDES.IV = IV

        Return myDES.DecryptValue(BytesToDecrypt)
    End Function
#End Region

#Region " String Encryption before saving to XML and using text as the encoding interface "
    ''' <summary>
    ''' Base64 holds the cipher bytes as plain ASCII, which fits into XML text; any exception
    ''' returns an empty string instead of being thrown.
    ''' </summary>
    Function EncryptStringToBase64(ByVal StringToEncrypt As String, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Try
            'Encrypt the string bytes and keep the raw result for the Base64 text
            Dim bytes() As Byte = Encrypt(TextEncoding.GetBytes(StringToEncrypt), Key, IV)
            Return Convert.ToBase64String(bytes, 0, bytes.Length)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Malformed Base64, a wrong key or a decrypt error all return an empty string.
    ''' </summary>
    Function DecryptStringFromBase64(ByVal StringToDecrypt As String, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Try
            Dim bytes() As Byte = Decrypt(Convert.FromBase64String(StringToDecrypt), Key, IV)
            Return TextEncoding.GetString(bytes, 0, bytes.Length)
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region " String Hash using Additives support"
    Function MD5Hash(ByVal StringToHash As String) As String
        ' Hashes the UTF-16 bytes, not UTF-8, then removes the dashes from BitConverter's output
        ' and lowercases it, so the 16-byte digest becomes 32 hex characters.
        Return BitConverter.ToString(New MD5CryptoServiceProvider().ComputeHash(TextEncoding.GetBytes(StringToHash))).Replace("-", "").ToLower()
    End Function
#End Region

#Region " String Conversion support"
    ''' <summary>
    ''' UTF-16 little-endian, two bytes per char; every string conversion in this class uses it.
    ''' </summary>
    ReadOnly Property TextEncoding() As System.Text.Encoding
        Get
            Return System.Text.Encoding.Unicode
        End Get
    End Property
    Function BytesToString(ByVal BytesIn() As Byte) As String
        Return TextEncoding.GetString(BytesIn, 0, BytesIn.Length)
    End Function
    Function StringToBytes(ByVal StringToConvert As String) As Byte()
        Return TextEncoding.GetBytes(StringToConvert)
    End Function
#End Region

End Class
