' Stand-in for OpenNETCF.Win32.Registry and RegistryKey: the framework's registry does the work
' (Mono keeps it in files).
Namespace Win32

    Public Class Registry
        Public Shared ReadOnly LocalMachine As New RegistryKey(Microsoft.Win32.Registry.LocalMachine)
        Public Shared ReadOnly CurrentUser As New RegistryKey(Microsoft.Win32.Registry.CurrentUser)
    End Class

    Public Class RegistryKey
        Private ReadOnly objKey As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal Key As Microsoft.Win32.RegistryKey)
            objKey = Key
        End Sub

        Private Shared Function Wrap(ByVal Key As Microsoft.Win32.RegistryKey) As RegistryKey
            If Key Is Nothing Then Return Nothing
            Return New RegistryKey(Key)
        End Function

        Public Function OpenSubKey(ByVal Name As String) As RegistryKey
            Return OpenSubKey(Name, False)
        End Function

        Public Function OpenSubKey(ByVal Name As String, ByVal Writable As Boolean) As RegistryKey
            Return Wrap(objKey.OpenSubKey(Name, Writable))
        End Function

        Public Function CreateSubKey(ByVal Name As String) As RegistryKey
            Return Wrap(objKey.CreateSubKey(Name))
        End Function

        Public Function GetValue(ByVal Name As String) As Object
            Return objKey.GetValue(Name)
        End Function

        Public Sub SetValue(ByVal Name As String, ByVal Value As Object)
            objKey.SetValue(Name, Value)
        End Sub

        Public Sub Close()
            objKey.Close()
        End Sub
    End Class

End Namespace
