''' <summary>
''' Per-user settings, kept under HKEY_CURRENT_USER\Software\app\section (Mono keeps that hive in a
''' file in the user's Mono folder).
''' </summary>
Public Module RegistryFunctions

    ''' <summary>
    ''' Reads one string value. It gives prmDefault when the section key is missing or the value is
    ''' not in it.
    ''' </summary>
    Public Function GetSetting(ByVal prmAppName As String, ByVal prmSection As String, ByVal prmKey As String, _
                               Optional ByVal prmDefault As String = "") As String
        ' OpenSubKey opens the key read-only and gives Nothing when the key does not exist. The
        ' Using block closes it, even on the early return.
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & prmAppName & "\" & prmSection)
            If regKey Is Nothing Then Return prmDefault
            Return CStr(regKey.GetValue(prmKey, prmDefault))
        End Using
    End Function

    Public Sub SaveSetting(ByVal prmAppName As String, ByVal prmSection As String, ByVal prmKey As String, ByVal prmValue As String)
        ' CreateSubKey opens the section for writing, and creates it and any missing parent keys
        ' first.
        Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & prmAppName & "\" & prmSection)
            regKey.SetValue(prmKey, CStr(prmValue))
        End Using
    End Sub

End Module
