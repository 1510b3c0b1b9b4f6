' Test fixture: points the program's Server settings at the sample court database (db/sampledb.sh,
' tests/data/court.sql) and signs in through the program's own Database.Open.
Imports System.Reflection
Imports OBVOTIX.Connection

Public Module CourtDatabase
    ''' <summary>The sample court's sign-in (tests/data/court.sql).</summary>
    Public Const SampleUser As String = "clerk"
    Public Const SamplePassword As String = "clerk123"

    Private signedIn As Database

    ''' <summary>Env PCJIMS_DB_PORT, default 5432.</summary>
    Public Function Port() As String
        Dim value As String = Environment.GetEnvironmentVariable("PCJIMS_DB_PORT")
        Return If(String.IsNullOrEmpty(value), "5432", value)
    End Function

    ''' <summary>Saves the Server settings the program reads: 127.0.0.1, Port(), pcjims.</summary>
    Public Sub UseSampleServer()
        OBVOTIX.RegistryFunctions.SaveSetting(Database.AppName, "Server", "HOST", "127.0.0.1")
        OBVOTIX.RegistryFunctions.SaveSetting(Database.AppName, "Server", "PORT", Port())
        OBVOTIX.RegistryFunctions.SaveSetting(Database.AppName, "Server", "DATABASE", "pcjims")
    End Sub

    ''' <summary>
    ''' A Database signed in as the sample user with the real Open; DataReaders run on it. Opened
    ''' once and reused while its session is current.
    ''' </summary>
    Public Function SignIn() As Database
        If signedIn Is Nothing OrElse Database.Current Is Nothing Then
            UseSampleServer()
            signedIn = New Database(True)
            Using TestSupport.AnswerDialogs("OK")
                If Not signedIn.Open(SampleUser, SamplePassword, False) Then
                    Throw New InvalidOperationException("Sample court database not reachable on port " & Port() & ": " & String.Join("; ", TestSupport.SeenDialogs))
                End If
            End Using
        End If
        Return signedIn
    End Function

    ''' <summary>
    ''' Signs a Submission in behind the licence check: its own Database opens for real as
    ''' YOUR_DB_USER, then its LoggedIn is set True.
    ''' </summary>
    Public Sub SignInSubmission(ByVal prmSubmission As Object)
        UseSampleServer()
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim db As Database = CType(prmSubmission.GetType().GetField("AS400", flags).GetValue(prmSubmission), Database)
        Using TestSupport.AnswerDialogs("OK")
            If Not db.Open("YOUR_DB_USER", "YOUR_DB_PASSWORD", False) Then
                Throw New InvalidOperationException("YOUR_DB_USER could not sign in: " & String.Join("; ", TestSupport.SeenDialogs))
            End If
        End Using
        prmSubmission.GetType().GetField("LoggedIn", flags).SetValue(prmSubmission, True)
    End Sub
End Module
