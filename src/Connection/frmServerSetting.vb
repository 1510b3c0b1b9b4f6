' The program's data layer (OBVOTIX.Connection), over PostgreSQL: the small Server Setting dialog
' (Technical > Other > Server Setting) that Database.ChangeConnection shows.

Namespace Connection

    ''' <summary>Shows and saves the court database server's address, port and database.</summary>
    Friend Class frmServerSetting
        Inherits Form

        Private txtHost As New TextBox
        Private txtPort As New TextBox
        Private txtDatabase As New TextBox
        Private WithEvents btnSave As New Button
        Private btnCancel As New Button

        Public Sub New()
            Me.Text = "Server Setting"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(300, 135)
            AddField("Server:", txtHost, 12, "HOST")
            AddField("Port:", txtPort, 40, "PORT")
            AddField("Database:", txtDatabase, 68, "DATABASE")
            btnSave.Text = "&Save"
            btnSave.SetBounds(132, 100, 75, 25)
            btnCancel.Text = "&Cancel"
            btnCancel.SetBounds(213, 100, 75, 25)
            ' Save has no DialogResult, so the dialog stays open until all three values pass their
            ' checks.
            btnCancel.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {btnSave, btnCancel})
            Me.AcceptButton = btnSave
            Me.CancelButton = btnCancel
        End Sub

        Private Sub AddField(ByVal prmCaption As String, ByVal prmBox As TextBox, ByVal prmTop As Integer, ByVal prmKey As String)
            Dim lbl As New Label With {.Text = prmCaption, .AutoSize = True}
            lbl.Location = New Point(12, prmTop + 3)
            prmBox.SetBounds(90, prmTop, 198, 20)
            prmBox.Text = Database.ServerSetting(prmKey)
            Me.Controls.AddRange(New Control() {lbl, prmBox})
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' Values are trimmed before they are checked and saved. A box holding only spaces
            ' counts as blank, and " db1 " is saved as "db1".
            If String.IsNullOrEmpty(Me.txtHost.Text.Trim) Then
                FormFunctions.GiveErrorMessage(Me.txtHost, "Server cannot be blank")
            ElseIf Not NumericFunctions.IsNumber(Me.txtPort.Text.Trim) Then
                FormFunctions.GiveErrorMessage(Me.txtPort, "Port must be a number")
            ElseIf String.IsNullOrEmpty(Me.txtDatabase.Text.Trim) Then
                FormFunctions.GiveErrorMessage(Me.txtDatabase, "Database cannot be blank")
            Else
                ' All three values are saved only after every check passes. The open session is
                ' not reconnected: ServerSetting reads the new values the next time a connection
                ' string is built, as at the next sign-in or password check.
                RegistryFunctions.SaveSetting(Database.AppName, "Server", "HOST", Me.txtHost.Text.Trim)
                RegistryFunctions.SaveSetting(Database.AppName, "Server", "PORT", Me.txtPort.Text.Trim)
                RegistryFunctions.SaveSetting(Database.AppName, "Server", "DATABASE", Me.txtDatabase.Text.Trim)
                ' This closes the dialog. Database.ChangeConnection does not look at the result.
                Me.DialogResult = DialogResult.OK
            End If
        End Sub
    End Class

End Namespace
