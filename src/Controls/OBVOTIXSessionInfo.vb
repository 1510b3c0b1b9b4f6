''' <summary>
''' The session panel of the main window while someone is signed in: who, to which server, since
''' when. While it is shown it raises TimeOut once the program has had no keyboard or mouse use
''' for the number of minutes in the Config setting TIMEOUT (30 when not set).
''' </summary>
Public Class OBVOTIXSessionInfo
    Inherits UserControl
    Implements IMessageFilter

    Private Const AppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

    Private gbSession As GroupBox
    Private lblSession As Label
    Private WithEvents tmrIdle As Timer
    Private propDatabase As Connection.Database
    Private SignedInAt As Date

    ''' <summary>When the last key or mouse message reached the program.</summary>
    Friend LastActivity As Date = Now

    Public Event TimeOut(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        gbSession = New GroupBox()
        lblSession = New Label()
        tmrIdle = New Timer()

        gbSession.Text = "Session"
        gbSession.Dock = DockStyle.Fill
        lblSession.Dock = DockStyle.Fill
        lblSession.Font = New Font(Me.Font.FontFamily, 10)
        gbSession.Controls.Add(lblSession)
        Me.Controls.Add(gbSession)

        tmrIdle.Interval = 1000
        Application.AddMessageFilter(Me)
    End Sub

    ''' <summary>
    ''' The signed-in session. Setting it notes the time and shows the session's user, server and
    ''' database.
    ''' </summary>
    Public Property Database As Connection.Database
        Get
            Return propDatabase
        End Get
        Set(ByVal value As Connection.Database)
            propDatabase = value
            SignedInAt = Now
            If value IsNot Nothing Then ShowSession()
        End Set
    End Property

    Private Sub ShowSession()
        lblSession.Text = "Signed in as:  " & propDatabase.UserID & vbCrLf & vbCrLf &
            "Server:  " & Connection.Database.ServerSetting("HOST") & ", port " &
            Connection.Database.ServerSetting("PORT") & vbCrLf & vbCrLf &
            "Database:  " & Connection.Database.ServerSetting("DATABASE") & vbCrLf & vbCrLf &
            "Since:  " & SignedInAt.ToString("g") & vbCrLf & vbCrLf &
            "Closes after " & TimeOutMinutes() & " minute(s) without keyboard or mouse use."
    End Sub

    Friend Function TimeOutMinutes() As Double
        Return Val(RegistryFunctions.GetSetting(AppName, "Config", "TIMEOUT", "30"))
    End Function

    ' The idle clock runs only while the panel is shown, i.e. while someone is signed in.
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        LastActivity = Now
        tmrIdle.Enabled = Me.Visible AndAlso propDatabase IsNot Nothing
    End Sub

    ''' <summary>Raises TimeOut once, when the program has been idle for the set time.</summary>
    Friend Sub CheckIdle()
        If Now.Subtract(LastActivity).TotalMinutes >= TimeOutMinutes() Then
            tmrIdle.Enabled = False
            RaiseEvent TimeOut(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub tmrIdle_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrIdle.Tick
        CheckIdle()
    End Sub

    ' Sees every message of the program's windows: a key or mouse one restarts the idle clock.
    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Const WM_KEYFIRST As Integer = &H100, WM_KEYLAST As Integer = &H109
        Const WM_MOUSEFIRST As Integer = &H200, WM_MOUSELAST As Integer = &H20E

        If (m.Msg >= WM_KEYFIRST AndAlso m.Msg <= WM_KEYLAST) OrElse (m.Msg >= WM_MOUSEFIRST AndAlso m.Msg <= WM_MOUSELAST) Then
            LastActivity = Now
        End If
        Return False
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Application.RemoveMessageFilter(Me)
            tmrIdle.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
