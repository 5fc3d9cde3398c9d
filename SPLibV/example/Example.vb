' SPLibV in use: an XML file provider, an encrypted XML string provider, Crypto and AppSettings.
Imports System.IO

''' <summary>
''' Each provider class supplies only DoReset, the document used when no stored one can be loaded.
''' </summary>
Module Example
    ' A shopping list kept in an XML file; DoReset writes its first document.
    Class ShoppingListFile
        Inherits SPLibV.XMLDataProviderFile
        Sub New(ByVal FileName As String)
            MyBase.New(FileName)
        End Sub
        Public Overrides Sub DoReset()
            DataSource.LoadXml("<List><Item>Milk</Item></List>")
        End Sub
    End Class

    ' The same list kept as an encrypted string.
    Class SecretList
        Inherits SPLibV.XMLDataProviderStringCrypto
        Sub New(ByVal XMLStringEncrypted As String)
            ' The key and IV come from two fresh Crypto objects, and loading the saved string back
            ' needs the same pair.
            MyBase.New(XMLStringEncrypted, (New SPLibV.Crypto).PrivateKey, (New SPLibV.Crypto).PrivateIV)
        End Sub
        Public Overrides Sub DoReset()
            DataSource.LoadXml("<List><Item>Milk</Item></List>")
        End Sub
    End Class

    Sub Main()
        Dim file As String = Path.Combine(Path.GetTempPath(), "SPLibV-example.xml")
        ' Deleting the file makes the first provider build its document through DoReset.
        System.IO.File.Delete(file)
        Dim list As New ShoppingListFile(file)
        Console.WriteLine("File provider, first document: " & list.DataSource.OuterXml)
        list.DataSource.DocumentElement.FirstChild.InnerText = "Bread"
        ' Save writes the changed document to the file, which the new instance below reads back
        ' with Bread.
        list.Save()
        Console.WriteLine("File provider, loaded again: " & New ShoppingListFile(file).DataSource.OuterXml)

        Dim secret As New SecretList("")
        secret.DataSource.DocumentElement.FirstChild.InnerText = "Eggs"
        secret.Save()
        ' After Save, XMLString holds the encrypted document rather than plain XML.
        Console.WriteLine("Encrypted string: " & secret.XMLString)
        Console.WriteLine("Loaded back: " & New SecretList(secret.XMLString).DataSource.OuterXml)

        Dim crypto As New SPLibV.Crypto
        Dim base64 As String = crypto.EncryptStringToBase64("Hello", crypto.PrivateKey, crypto.PrivateIV)
        Console.WriteLine("EncryptStringToBase64(""Hello""): " & base64)
        Console.WriteLine("DecryptStringFromBase64: " & crypto.DecryptStringFromBase64(base64, crypto.PrivateKey, crypto.PrivateIV))
        Console.WriteLine("MD5Hash(""Hello""): " & crypto.MD5Hash("Hello"))

        Dim settings As New SPLibV.Functions.AppSettings("SPLibV", "Example")
        ' The "s" format gives a sortable date and time text.
        settings.SetAppSetting("", "LastRun", Date.Now.ToString("s"))
        Console.WriteLine("AppSettings LastRun: " & settings.GetAppSetting("", "LastRun"))
    End Sub
End Module
