Namespace Global.ElbeZa.EA.Common

    ''' <summary>
    ''' Access to the application's settings under the current user's registry key.
    ''' </summary>
    Public Module ApplicationResources

        ''' <summary>
        ''' Opens the key at the given path. A writable key is created when it does not exist; a
        ''' key only read is Nothing then.
        ''' </summary>
        Public Function GetRegKey(ByVal Path As String, ByVal Writable As Boolean) As Microsoft.Win32.RegistryKey
            If Writable Then
                Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Path)
            End If
            Return Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Path)
        End Function

    End Module

End Namespace
