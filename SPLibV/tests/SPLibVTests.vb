Imports System.IO
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Parallel runs are off because the tests write shared registry keys and files in the program
''' folder.
''' </summary>
Public Class SPLibVTests
    ''' <summary>
    ''' This is DoReset's document, and it is compared against OuterXml text exactly.
    ''' </summary>
    Private Const FirstList As String = "<List><Item>Milk</Item></List>"

    Private Class ListFile
        Inherits XMLDataProviderFile
        ''' <summary>
        ''' Counts DataUpdated events, which the delayed-save test reads.
        ''' </summary>
        Public Updates As Integer
        Sub New(ByVal FileName As String)
            MyBase.New(FileName)
            AddHandler DataUpdated, Sub() Updates += 1
        End Sub
        Public Overrides Sub DoReset()
            DataSource.LoadXml(FirstList)
        End Sub
    End Class

    Private Class SecretList
        Inherits XMLDataProviderStringCrypto
        Sub New(ByVal XMLStringEncrypted As String)
            MyBase.New(XMLStringEncrypted, (New Crypto).PrivateKey, (New Crypto).PrivateIV)
        End Sub
        Public Overrides Sub DoReset()
            DataSource.LoadXml(FirstList)
        End Sub
    End Class

    <Fact>
    Public Sub Crypto_Base64PairNeedsTheSameKey_MD5HashGivesTheKnownDigest()
        Dim crypto As New Crypto
        Dim encrypted As String = crypto.EncryptStringToBase64("Milk and eggs", crypto.PrivateKey, crypto.PrivateIV)
        Assert.Equal("Milk and eggs", crypto.DecryptStringFromBase64(encrypted, crypto.PrivateKey, crypto.PrivateIV))
        ' Decrypting with another key returns some other text rather than the original.
        Assert.NotEqual("Milk and eggs", crypto.DecryptStringFromBase64(encrypted, crypto.PasswordFillOutKey, crypto.PrivateIV))
        ' MD5 of the text's UTF-16 bytes, the library's TextEncoding.
        Assert.Equal("ce1473cf80c6b3fda8e3dfc006adc315", crypto.MD5Hash("abc"))
        ' The non-Base64 EncryptString and DecryptString pair also round-trips.
        Assert.Equal("Milk", crypto.DecryptString(crypto.EncryptString("Milk", crypto.PrivateKey, crypto.PrivateIV), crypto.PrivateKey, crypto.PrivateIV))
    End Sub

    <Fact>
    Public Sub FileProvider_ResetsAMissingOrBrokenFile_SavesAChangeAfterTheWaitingTime()
        Dim file As String = Path.GetTempFileName()
        ' The temp name is deleted at once so the provider starts with no file.
        System.IO.File.Delete(file)
        Dim list As New ListFile(file)
        ' Reading DataSource on a missing file runs DoReset and writes the result to disk.
        Assert.Equal(FirstList, list.DataSource.OuterXml)
        Assert.True(System.IO.File.Exists(file))

        ' Saving into a missing folder fails once; a later change is still saved.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim unsaved As New ListFile(Path.Combine(folder, "List.xml"))
        ' The folder does not exist yet, so writing the reset document throws.
        Assert.ThrowsAny(Of IOException)(Function() unsaved.DataSource)
        Directory.CreateDirectory(folder)
        unsaved.DataSource.DocumentElement.FirstChild.InnerText = "Tea"
        list.DataSource.DocumentElement.FirstChild.InnerText = "Bread"
        ' Changes are not saved at once, so no DataUpdated has fired yet.
        Assert.Equal(0, list.Updates)
        Dim until As Date = Date.Now.AddSeconds(4)
        ' The save runs from a timer, so the loop pumps window messages for four seconds to let it
        ' fire.
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        ' Only the list's handler counts, and its one save raised DataUpdated once.
        Assert.Equal(1, list.Updates)
        Assert.Equal("<List><Item>Bread</Item></List>", New ListFile(file).DataSource.OuterXml)
        ' The provider that failed earlier saved its later change once the folder existed.
        Assert.Equal("<List><Item>Tea</Item></List>", New ListFile(Path.Combine(folder, "List.xml")).DataSource.OuterXml)

        System.IO.File.WriteAllText(file, "<List><Item>")
        ' Truncated XML cannot load, so the provider resets to FirstList and rewrites the file.
        Assert.Equal(FirstList, New ListFile(file).DataSource.OuterXml)
        Assert.Contains("Milk", System.IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub CryptoStringProvider_SavesEncrypted_LoadsWithTheSameKeyAndIV()
        Dim list As New SecretList("")
        list.DataSource.DocumentElement.FirstChild.InnerText = "Eggs"
        list.Save()
        ' The saved string does not hold the item's plain text.
        Assert.DoesNotContain("Eggs", list.XMLString)
        Assert.Equal("<List><Item>Eggs</Item></List>", New SecretList(list.XMLString).DataSource.OuterXml)
    End Sub

    <Fact>
    Public Sub Functions_TextAndHelpFilesRelativeToTheProgramsFolder()
        Dim functions As New Functions
        functions.WriteTextFile("SPLibVTest.htm", "<p>#Name# #Version#</p>")
        Assert.True(System.IO.File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SPLibVTest.htm")))
        ' Each name and value pair replaces the matching marker in the file read from the program
        ' folder, so #Name# becomes ReminderList.
        Assert.Equal("<p>ReminderList 1.0</p>", functions.ReadHelpFile("SPLibVTest.htm", "Name", "ReminderList", "Version", "1.0"))
    End Sub

    <Fact>
    Public Sub Functions_AppSettingsAndOwnerNameFromTheRegistry()
        Dim settings As New Functions.AppSettings("SPLibV", "Tests")
        settings.SetAppSetting("Colours", "Favourite", "Blue")
        Assert.Equal("Blue", settings.GetAppSetting("Colours", "Favourite"))
        ' An unknown application gives an empty string rather than an error.
        Assert.Equal("", New Functions.AppSettings("SPLibV", "Unknown").GetAppSetting("", "Favourite"))
        ' GetOwnerName reads the Name value under the current user's ControlPanel\Owner key.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Owner").SetValue("Name", "Ann")
        Assert.Equal("Ann", (New Functions).GetOwnerName())
    End Sub

    <Fact>
    Public Sub Functions_TimeElapsedTabsGuidsAndVersion()
        Dim functions As New Functions
        ' The Date's time part is formatted as hours:minutes:seconds:milliseconds, so 1 hour, 2
        ' minutes, 3 seconds and 4 ms give 1:02:03:004.
        Assert.Equal("1:02:03:004", functions.TimeElapsedString(New Date(1, 1, 1, 1, 2, 3, 4)))
        ' Every tab is removed, including the one inside the element text.
        Assert.Equal("<a>b</a>", functions.TextWithoutTabs(vbTab & "<a>" & vbTab & "b</a>"))
        Assert.NotEqual(functions.NewGuid(), functions.NewGuid())
        Assert.Equal(GetType(Functions).Assembly.GetName().Version, functions.GetAppVersion())
    End Sub
End Class
