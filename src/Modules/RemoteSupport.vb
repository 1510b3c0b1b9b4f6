Public Module RemoteSupport

    Public Const SupportPage As String = "http://www.contososystems.example"

    ''' <summary>
    ''' Opens the support page, where a remote-support session is started with the support staff.
    ''' </summary>
    Public Sub StartRemoteSupport()
        Contact.GotoWeb(SupportPage)
    End Sub

End Module
