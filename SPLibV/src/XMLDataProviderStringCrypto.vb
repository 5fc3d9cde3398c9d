Imports System.Xml


Public MustInherit Class XMLDataProviderStringCrypto
    'This encapsulates simple XML providers like GeoCachingData.xml
    Inherits XMLDataProviderString

#Region " Enrypt/Decrypt support "
    Private bytKey() As Byte
    Private bytIV() As Byte
    Sub New(ByVal XMLStringEncrypted As String, ByVal Key() As Byte, ByVal IV() As Byte)
        MyBase.New(XMLStringEncrypted)

        Me.Key = Key
        Me.IV = IV
    End Sub
    Property Key() As Byte()
        Get
            Return bytKey
        End Get
        Set(ByVal Value As Byte())
            bytKey = Value
        End Set
    End Property
    Property IV() As Byte()
        Get
            Return bytIV
        End Get
        Set(ByVal Value As Byte())
            bytIV = Value
        End Set
    End Property
    Public Overrides Sub DoLoad()
        Dim xml As New XmlDocument
        xml.LoadXml(XMLString)

        Dim strEncryptedBase64 As String = xml.FirstChild.InnerXml
        Dim strDecrypted As String = (New SPLibV.Crypto).DecryptStringFromBase64(strEncryptedBase64, Key, IV)
        xml.FirstChild.InnerXml = strDecrypted
        XMLString = xml.InnerXml

        'Call the base class to do the actual loading
        MyBase.DoLoad()
    End Sub
    Public Overrides Sub DoSave()
        'Call the base class to do the actual saving
        MyBase.DoSave()

        'We need to encrypt the inner part of the Xml
        Dim xml As New XmlDocument
        xml.LoadXml(DataSource.OuterXml)
        xml.FirstChild.InnerXml = (New SPLibV.Crypto).EncryptStringToBase64(xml.FirstChild.InnerXml, Key, IV)
        XMLString = xml.InnerXml
    End Sub
#End Region

End Class
