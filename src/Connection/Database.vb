' The program's data layer (OBVOTIX.Connection), over PostgreSQL: the sign-in session with the court database,
' reached over ODBC (psqlODBC) instead of the original DB2 for i server.
Imports System.Data.Odbc

Namespace Connection

    ''' <summary>
    ''' One sign-in session. Open connects as the given user to the server named by the Server
    ''' settings and makes it the session every DataReader uses until Close.
    ''' </summary>
    Public Class Database
        Friend Const AppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

        ''' <summary>The open session DataReaders run on.</summary>
        Friend Shared Current As OdbcConnection

        Private cnn As OdbcConnection
        Private previous As OdbcConnection
        Private propUserID As String

        ''' <summary>The user the session signed in as.</summary>
        Public ReadOnly Property UserID() As String
            Get
                Return propUserID
            End Get
        End Property

        ''' <summary>The Boolean is kept for the callers' form; it changes nothing.</summary>
        Public Sub New(ByVal prmConnectLater As Boolean)
        End Sub

        Private Shared ReadOnly ServerDefaults As New Dictionary(Of String, String) From {
            {"HOST", "127.0.0.1"}, {"PORT", "5432"}, {"DATABASE", "pcjims"}}

        ''' <summary>
        ''' A Server setting (HOST, PORT or DATABASE); by default this machine's sample database.
        ''' </summary>
        Friend Shared Function ServerSetting(ByVal prmKey As String) As String
            Return RegistryFunctions.GetSetting(AppName, "Server", prmKey, ServerDefaults(prmKey))
        End Function

        ''' <summary>
        ''' The ODBC connection string for the configured server.
        ''' </summary>
        Friend Shared Function ConnectionString(ByVal prmUser As String, ByVal prmPassword As String) As String
            Return "Driver={PostgreSQL Unicode};Server=" & ServerSetting("HOST") &
                ";Port=" & ServerSetting("PORT") &
                ";Database=" & ServerSetting("DATABASE") &
                ";Uid=" & prmUser & ";Pwd=" & prmPassword & ";"
        End Function

        ''' <summary>
        ''' Signs in. On failure the user is told why (wrong user or password, server not
        ''' reachable) and False is returned. The Boolean is kept for the callers' form.
        ''' </summary>
        Public Function Open(ByVal prmUser As String, ByVal prmPassword As String, ByVal prmQuiet As Boolean) As Boolean
            Close()
            Dim newCnn As New OdbcConnection(ConnectionString(prmUser, prmPassword))
            Try
                newCnn.Open()
                ' A row another session holds locked fails after 2 seconds (RecordLockException).
                Using cmd As New OdbcCommand("SET lock_timeout = 2000", newCnn)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As OdbcException
                newCnn.Dispose()
                MessageBox.Show(FailureReason(ex), "Sign In", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            cnn = newCnn
            propUserID = prmUser
            previous = Current
            Current = cnn
            Return True
        End Function

        Private Shared Function FailureReason(ByVal ex As OdbcException) As String
            If ex.Message.Contains("password") Then
                Return "The user ID or password is not correct."
            End If
            Return "The court database server could not be reached." & vbCrLf & vbCrLf & ex.Message
        End Function

        ''' <summary>Ends the session; the session open before it, if still open, is current again.</summary>
        Public Sub Close()
            If cnn Is Nothing Then Return
            If Current Is cnn Then
                If previous IsNot Nothing AndAlso previous.State = ConnectionState.Open Then
                    Current = previous
                Else
                    Current = Nothing
                End If
            End If
            cnn.Dispose()
            cnn = Nothing
            previous = Nothing
        End Sub

        ''' <summary>
        ''' Technical > Other > Server Setting: shows and saves the server's address, port and
        ''' database.
        ''' </summary>
        Public Sub ChangeConnection()
            Using dlg As New frmServerSetting
                dlg.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' Technical > Other > Change Password: changes the signed-in user's password on the
        ''' server. The argument is kept for the callers' form.
        ''' </summary>
        Public Sub ChangePassword(ByVal prmOwner As Object)
            If cnn Is Nothing Then Return
            Using dlg As New frmChangePassword(propUserID, cnn)
                dlg.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
