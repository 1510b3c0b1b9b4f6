''' <summary>
''' Gives the name of the user the current process runs as, in upper case.
''' </summary>
Public Module WindowsUser

    Public Function GetUserID() As String
        Return Environment.UserName.ToUpper
    End Function

End Module
