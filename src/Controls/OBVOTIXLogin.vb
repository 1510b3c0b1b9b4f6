''' <summary>
''' The sign-in panel of the main window: user ID and password boxes and a Sign In button that
''' raises Login. It opens no connection itself; the handler of Login does.
''' </summary>
Public Class OBVOTIXLogin
    Inherits UserControl

    Private lblUserID As Label
    Friend WithEvents txtUserID As TextBox
    Private lblPassword As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents btnLogin As Button

    Public Event Login(ByVal sender As Object, ByVal e As LoginEventArgs)

    ''' <summary>Set by the designer; the licence check itself is made by the caller.</summary>
    Public Property CheckLicenseForAppID As String

    Public Property Database As Connection.Database

    Public Sub New()
        lblUserID = New Label()
        txtUserID = New TextBox()
        lblPassword = New Label()
        txtPassword = New TextBox()
        btnLogin = New Button()

        lblUserID.Text = "&User ID:"
        lblUserID.SetBounds(8, 8, 200, 16)
        txtUserID.SetBounds(8, 26, 208, 20)
        txtUserID.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblPassword.Text = "&Password:"
        lblPassword.SetBounds(8, 54, 200, 16)
        txtPassword.SetBounds(8, 72, 208, 20)
        txtPassword.Anchor = txtUserID.Anchor
        txtPassword.UseSystemPasswordChar = True
        btnLogin.Text = "&Sign In"
        btnLogin.SetBounds(8, 104, 208, 25)
        btnLogin.Anchor = txtUserID.Anchor

        ' Sized before the boxes are added, so their anchors keep them inside it.
        Me.Size = New Size(225, 140)
        Me.Controls.AddRange(New Control() {lblUserID, txtUserID, lblPassword, txtPassword, btnLogin})
    End Sub

    Public ReadOnly Property UserID As String
        Get
            Return txtUserID.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    ''' <summary>Empties both boxes and puts the cursor in the user ID box.</summary>
    Public Sub Clear()
        txtUserID.Clear()
        txtPassword.Clear()
        txtUserID.Select()
    End Sub

    ''' <summary>
    ''' Checks that the machine can run the program: with prmCheckScreen, that the screen's working
    ''' area holds the window this control is on at its minimum size (its size when it has none).
    ''' With prmTellUser the user is told what is missing. Returns False when something is.
    ''' </summary>
    Public Function MeetsRequirements(ByVal prmCheckScreen As Boolean, ByVal prmTellUser As Boolean) As Boolean
        Dim MainForm As Form = Me.FindForm()

        If prmCheckScreen AndAlso MainForm IsNot Nothing Then
            Dim Needed As Size = If(MainForm.MinimumSize.IsEmpty, MainForm.Size, MainForm.MinimumSize)
            Dim Area As Rectangle = Screen.FromControl(MainForm).WorkingArea

            If Area.Width < Needed.Width OrElse Area.Height < Needed.Height Then
                If prmTellUser Then
                    MessageBox.Show(String.Format("This program needs a screen of at least {0} x {1} pixels; this one offers {2} x {3}. Please use a larger screen or a higher resolution.",
                                                  Needed.Width, Needed.Height, Area.Width, Area.Height),
                                    "Screen too small", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        RaiseEvent Login(Me, New LoginEventArgs())
    End Sub

    ' Enter in either box signs in, as the button would.
    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtUserID.KeyDown, txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            btnLogin.PerformClick()
        End If
    End Sub

End Class

Public Class LoginEventArgs
    Inherits EventArgs
End Class
