' The main window runs a session that is gated by a login. On load it creates the database
' connection and puts the form in the logged-out state, and on show it checks the login
' requirements and restores the window position. A successful Login event opens the connection,
' checks the license, and records the user and office group. It then enables the working menus.
' SetLogOut reverses this by closing other forms, clearing the login control and closing the
' connection. Closing the form by any route runs ShutDownApp, which saves the window position,
' logs out and exits.
Imports OBVOTIX.App
Imports OBVOTIX.Connection
Imports OBVOTIX.OpenForms
Imports OBVOTIX.RegistryFunctions
Imports OBVOTIX.ScreenPos

Public Class frmMain

    ''' <summary>
    ''' Created once in Load and kept for the form's life. It is opened at login and closed at
    ''' logout, so the password and server-setting menus act on this same instance.
    ''' </summary>
    Private AS400 As Database
    Private InactivityShutdown As Boolean
    ''' <summary>
    ''' Empty while logged out. It is set only after both Open and HasLicense succeed, and it is
    ''' handed to the drag-and-drop and signature queue forms.
    ''' </summary>
    Private UserID As String

    ''' <summary>
    ''' Runs at load as well as at logout, so the form always starts logged out. Other forms are
    ''' closed first so no child window outlives the cleared UserID.
    ''' </summary>
    Private Sub SetLogOut()
        Me.CloseAllForms()

        Me.mnuFileLogOut.Enabled = False
        Me.mnuAppDD.Enabled = False
        Me.mnuAppDocQ.Enabled = False
        Me.mnuTechnicalOtherPassword.Enabled = False
        Me.mnuTechnicalFilingCodes.Enabled = False
        Me.mnuTechnicalSysConfig.Enabled = False
        ' Server settings can be changed only while logged out, because Login_Login disables this
        ' menu once a session opens.
        Me.mnuTechnicalOtherServerSetting.Enabled = True
        Me.SessionInfo.Visible = False
        UserID = String.Empty
        Me.Login.Clear()
        Me.Login.Visible = True
        Me.Login.Focus()

        'close the AS/400 connection
        If (Not AS400 Is Nothing) Then AS400.Close()

        'disable a few menus
        Me.mnuFileLogOut.Enabled = Not Me.Login.Visible
    End Sub

    Private Sub ShutDownApp()

        ' The position is saved before SetLogOut and Application.Exit tear the session down.
        Call SaveScreenPos(Me)

        SetLogOut()
        Application.Exit()

    End Sub

    Private Sub CloseAllForms()
        ' close all forms except the main form
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(i) IsNot Me Then
                Application.OpenForms(i).Close()
            End If
        Next
    End Sub

    Private Sub mnuFileLogOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileLogOut.Click
        Call SetLogOut()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Call ShutDownApp()
    End Sub

    Private Sub mnuAppDD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAppDD.Click
        'this will be used to drag and drop new documents to the sig queue
        Dim DroppingDocument As frmDnD

        ' Only one drag-and-drop window is allowed, so a second menu click does nothing.
        If IsFormOpen("frmDnD") Then Return

        DroppingDocument = New frmDnD

        With DroppingDocument
            .UserID = Me.UserID
            .Show()
        End With

    End Sub

    Private Sub mnuAppDocQ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAppDocQ.Click
        'this will be used to open the signature queue screen
        Dim SigQueue As frmSigQueue

        If IsFormOpen("frmSigQueue") Then Return

        SigQueue = New frmSigQueue(Me.UserID)
        SigQueue.Show()

    End Sub

    ''' <summary>
    ''' Form IDs depend on the office group, UserGrp, assigned at login. A blank group means no
    ''' office has been chosen.
    ''' </summary>
    Private Sub mnuTechnicalFilingCodes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTechnicalFilingCodes.Click
        'check to see if the user has selected an office
        If String.IsNullOrEmpty(UserGrp.Trim) Then
            MessageBox.Show("An office has not been selected. You must select an office in the System Config screen before you can modify Form IDs.")
            Return
        End If

        'show the form id screen to this user
        Dim FormIDs As frmFormIDs = New frmFormIDs

        With FormIDs
            .ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            .Dispose()
        End With

    End Sub

    Private Sub mnuTechnicalOtherPassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTechnicalOtherPassword.Click
        Me.AS400.ChangePassword(Nothing)
    End Sub

    Private Sub mnuTechnicalOtherServerSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTechnicalOtherServerSetting.Click
        Me.AS400.ChangeConnection()
    End Sub

    Private Sub mnuTechnicalSysConfig_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTechnicalSysConfig.Click
        OpenSystemConfig()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.Show()
    End Sub

    Private Sub mnuHelpInviteSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpInviteSupport.Click
        Call RemoteSupport.StartRemoteSupport()
    End Sub

    Private Sub Login_Login(ByVal sender As Object, ByVal e As LoginEventArgs) Handles Login.Login
        Me.Cursor = Cursors.WaitCursor

        ' If Open or HasLicense fails, nothing changes: the login control stays visible and only
        ' the cursor is reset.
        If Me.AS400.Open(Me.Login.UserID, Me.Login.Password, False) Then
            ' The office number comes from the registry. It defaults to "0" when absent and is
            ' converted to Short before GetImgGrp maps it to a group.
            If HasLicense(Me.AS400) Then

                'assign the UserID
                UserID = Login.UserID

                'assign user group
                UserGrp = GetImgGrp(CShort(GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "OFFICE", "0")))

                'pass the database to the session info
                Me.SessionInfo.Database = Me.AS400

                'set the visibility
                Me.SessionInfo.Visible = True
                Me.Login.Visible = False

                'disable a few menus
                Me.mnuFileLogOut.Enabled = Not Me.Login.Visible
                Me.mnuTechnicalOtherServerSetting.Enabled = False
                Me.mnuTechnicalOtherPassword.Enabled = True
                Me.mnuTechnicalFilingCodes.Enabled = True
                Me.mnuTechnicalSysConfig.Enabled = True
                Me.mnuAppDD.Enabled = True
                Me.mnuAppDocQ.Enabled = True

            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub SessionInfo_TimeOut(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionInfo.TimeOut
        Me.InactivityShutdown = True

        ' Closing raises FormClosed, which runs ShutDownApp, so an inactivity timeout ends the
        ' whole application rather than just logging out.
        Me.Close()
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' If the login control's requirement check fails, the application exits before the screen
        ' position is applied.
        If Not Me.Login.MeetsRequirements(True, True) Then
            Application.Exit()
            Return
        End If

        Call CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor

        'show the app name and version
        Me.Text = "PCJIMS Drop Box " & InstalledVersionString

        'establish the AS/400 connection
        AS400 = New Database(True)

        ' The connection must exist before this call, because SetLogOut closes it.
        Call SetLogOut()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every close route, including the menu exit and the timeout, passes through ShutDownApp
        ' here.
        Call ShutDownApp()
    End Sub

End Class
