Public Module WindowsVersion

    ''' <summary>
    ''' The operating system's name and version, with its service pack when prmServicePack is set.
    ''' prmPlatform is the platform assumed when the system reports none.
    ''' </summary>
    Public Function GetWindowsVersionName(ByVal prmServicePack As Boolean, ByVal prmPlatform As PlatformID) As String
        Dim os As OperatingSystem = Environment.OSVersion
        Dim strName As String = If(os Is Nothing, prmPlatform.ToString, os.Platform.ToString & " " & os.Version.ToString)
        If prmServicePack AndAlso os IsNot Nothing AndAlso Not String.IsNullOrEmpty(os.ServicePack) Then strName &= " " & os.ServicePack
        Return strName
    End Function

End Module
