Imports System.IO
Imports System.Windows.Forms

Public Class Functions

#Region " Time support "
    ''' <summary>
    ''' Formats H:MM:SS:mmm with the hour left unpadded; for example, 1 h 5 min 3 s 7 ms gives
    ''' "1:05:03:007". Only time-of-day parts are used, so any whole days in the value are dropped.
    ''' </summary>
    Function TimeElapsedString(ByVal TimeElapsed As Date) As String
        Return TimeElapsed.Hour & ":" & MinDigits(TimeElapsed.Minute) & ":" & MinDigits(TimeElapsed.Second) & ":" & MinDigits(TimeElapsed.Millisecond, 3)
    End Function
    ''' <summary>
    ''' Pads on the left with zeros but never cuts digits off: MinDigits(7) gives "07" and
    ''' MinDigits(123) gives "123".
    ''' </summary>
    Function MinDigits(ByVal Number As Int32, Optional ByVal Digits As Int32 = 2) As String
        Return Number.ToString.PadLeft(Digits, "0"c)
    End Function
#End Region

#Region " XML support "
    ''' <summary>
    ''' If StartupPath throws, a fixed device folder is returned in its place.
    ''' </summary>
    Function GetAppDir() As String
        Try
            Return OpenNETCF.Windows.Forms.ApplicationEx.StartupPath
        Catch
            Return "\Storage\Program Files\StopWatch\"
        End Try
    End Function
    ''' <summary>
    ''' Relative paths are resolved against the application folder; FileMode.Open throws if the file
    ''' does not exist.
    ''' </summary>
    Function ReadTextFile(ByVal FilePath As String) As String
        If Not System.IO.Path.IsPathRooted(FilePath) Then
            FilePath = System.IO.Path.Combine(GetAppDir, FilePath)
        End If

        Dim fs As New FileStream(FilePath, FileMode.Open)
        Dim sr As New StreamReader(fs)
        Dim strReturn As String = sr.ReadToEnd
        sr.Close()
        sr = Nothing
        fs = Nothing
        Return strReturn
    End Function
    ''' <summary>
    ''' FileMode.Create creates the file or truncates an existing one, and closing the writer
    ''' flushes the text and closes the stream under it.
    ''' </summary>
    Sub WriteTextFile(ByVal FilePath As String, ByVal FileContent As String)
        If Not System.IO.Path.IsPathRooted(FilePath) Then
            FilePath = System.IO.Path.Combine(GetAppDir, FilePath)
        End If

        Dim fs As New FileStream(FilePath, FileMode.Create)
        Dim sw As New StreamWriter(fs)
        sw.Write(FileContent)
        sw.Close()
        sw = Nothing
        fs = Nothing
    End Sub

    Function TextWithoutTabs(ByVal Text As String) As String
        'Useful to save space in the app, but still have a nice XML file structure
        Return Text.Replace(vbTab, "")
    End Function
    Function NewGuid() As Guid
        Return OpenNETCF.GuidEx.NewGuid()
    End Function
    ''' <summary>
    ''' Replacements are read as name and value pairs, so each "#name#" is replaced by the value
    ''' after it; for example, ("VER", "1.2") turns "#VER#" into "1.2". An odd count puts i + 1 out
    ''' of range on the last name.
    ''' </summary>
    Function ReadHelpFile(ByVal FileName As String, ByVal ParamArray Replacements As String()) As String
        Dim strHelp As String = ReadTextFile(Path.Combine(GetAppDir, FileName))

        For i As Integer = 0 To Replacements.Length - 1 Step 2
            strHelp = strHelp.Replace("#" & Replacements(i) & "#", Replacements(i + 1))
        Next

        Return strHelp
    End Function
#End Region

#Region " Owner Name "
    ''' <summary>
    ''' If the key or value is missing, the exception shows a message box and the function returns
    ''' Nothing.
    ''' </summary>
    Function GetOwnerName() As String
        'We can read the owner information directly from the registry with this structure
        Try
            Return OpenNETCF.Win32.Registry.CurrentUser.OpenSubKey("ControlPanel\Owner").GetValue("Name").ToString
        Catch ex As Exception
            MessageBox.Show("Please enter Owner Name in your phone!")
        End Try
    End Function
#End Region

#Region " App Version "
    ''' <summary>
    ''' GetExecutingAssembly returns the assembly that holds this code, so this is the library's
    ''' version, not necessarily the calling program's.
    ''' </summary>
    Function GetAppVersion() As Version
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
    End Function
#End Region

#Region " Classes "
    ''' <summary>
    ''' Stores settings under HKLM\SOFTWARE\Vendor\AppName, with an optional Section subkey below
    ''' that.
    ''' </summary>
    Class AppSettings
        Sub New(ByVal Vendor As String, ByVal AppName As String)
            Me.Vendor = Vendor
            Me.AppName = AppName
        End Sub
        Property Vendor As String
        Property AppName As String
        ''' <summary>
        ''' An empty Section reads from the application key itself; a missing key leaves rk as
        ''' Nothing, so GetValue throws and "" is returned.
        ''' </summary>
        Function GetAppSetting(ByVal Section As String, ByVal SettingName As String) As String
            Dim strParent As String = "SOFTWARE\" & Vendor & "\" & AppName
            If Section.Length > 0 Then
                strParent &= "\" & Section
            End If

            Dim rk As OpenNETCF.Win32.RegistryKey = _
                        OpenNETCF.Win32.Registry.LocalMachine. _
                        OpenSubKey(strParent)

            Try
                Return CStr(rk.GetValue(SettingName))
            Catch
                Return ""
            Finally
                ' Runs after the Return value has been read, and closes the key only when it was
                ' opened.
                If Not rk Is Nothing Then rk.Close()
            End Try
        End Function

        ''' <summary>
        ''' Opens the key for writing and creates it if it is missing; every error is swallowed, so
        ''' a failed write is silent.
        ''' </summary>
        Sub SetAppSetting(ByVal Section As String, ByVal SettingName As String, ByVal SettingValue As String)
            Try
                Dim strParent As String = "SOFTWARE\" & Vendor & "\" & AppName
                If Section.Length > 0 Then
                    strParent &= "\" & Section
                End If

                Dim rk As OpenNETCF.Win32.RegistryKey = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(strParent, True)

                'Does it exist at all
                If rk Is Nothing Then
                    ' The key returned by CreateSubKey is closed at once and then opened again for
                    ' writing, so only one handle remains to close.
                    OpenNETCF.Win32.Registry.LocalMachine.CreateSubKey(strParent).Close()
                    rk = OpenNETCF.Win32.Registry.LocalMachine.OpenSubKey(strParent, True)
                End If

                'Set it
                rk.SetValue(SettingName, SettingValue)
                rk.Close()
            Catch
            End Try
        End Sub
    End Class
#End Region

End Class
