' Stand-in for OpenNETCF.Security.Cryptography: the framework's Triple DES and MD5 do the work.
Imports System.Security.Cryptography

Namespace Security.Cryptography

    Public Class TripleDESCryptoServiceProvider
        Private ReadOnly objDES As TripleDES = TripleDES.Create()

        Public Property Key() As Byte()
            Get
                Return objDES.Key
            End Get
            Set(ByVal Value As Byte())
                objDES.Key = Value
            End Set
        End Property

        Public Property IV() As Byte()
            Get
                Return objDES.IV
            End Get
            Set(ByVal Value As Byte())
                objDES.IV = Value
            End Set
        End Property

        Public Function EncryptValue(ByVal Data() As Byte) As Byte()
            Return objDES.CreateEncryptor().TransformFinalBlock(Data, 0, Data.Length)
        End Function

        Public Function DecryptValue(ByVal Data() As Byte) As Byte()
            Return objDES.CreateDecryptor().TransformFinalBlock(Data, 0, Data.Length)
        End Function
    End Class

    Public Class MD5CryptoServiceProvider
        Public Function ComputeHash(ByVal Data() As Byte) As Byte()
            Return MD5.Create().ComputeHash(Data)
        End Function
    End Class

End Namespace
