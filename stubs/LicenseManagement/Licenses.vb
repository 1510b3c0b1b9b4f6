' Stand-in for the maker's licence service, which this build does not have. It always refuses:
' CheckLicenseStatus tells the user that no licence is available and returns False. No setting,
' date or argument changes that.
Namespace OBVOTIX.LicenseManagement

    Public Class Licenses
        Implements IDisposable

        ''' <summary>
        ''' The database and the two trailing strings are taken as the callers pass them and not
        ''' used. Always shows the refusal and returns False.
        ''' </summary>
        Public Function CheckLicenseStatus(ByVal prmDatabase As Object, ByVal prmAppID As String, ByVal prmParam1 As String, ByVal prmParam2 As String) As Boolean
            MessageBox.Show("No licence is available for " & prmAppID & ". The licence service is not part of this build.", "Licence", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
