' The program's data layer (OBVOTIX.Connection), over PostgreSQL: the small Change Password dialog
' (Technical > Other > Change Password) that Database.ChangePassword shows.
Imports System.Data.Odbc

Namespace Connection

    ''' <summary>
    ''' Takes the current password and the new one twice, then changes the signed-in user's
    ''' password on the server.
    ''' </summary>
    Friend Class frmChangePassword
        Inherits Form

        Private txtCurrent As New TextBox
        Private txtNew As New TextBox
        Private txtConfirm As New TextBox
        Private WithEvents btnSave As New Button
        Private btnCancel As New Button
        Private UserID As String
        ''' <summary>
        ''' The connection Database.ChangePassword passes in is the signed-in session, and the new
        ''' password is set on it; no new connection is opened for that step.
        ''' </summary>
        Private Session As OdbcConnection

        Public Sub New(ByVal prmUserID As String, ByVal prmSession As OdbcConnection)
            UserID = prmUserID
            Session = prmSession
            Me.Text = "Change Password"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(320, 135)
            ' Rows sit 28 pixels apart, starting 12 pixels from the top, and each box hides what
            ' is typed.
            AddField("Current password:", txtCurrent, 12)
            AddField("New password:", txtNew, 40)
            AddField("Confirm new:", txtConfirm, 68)
            btnSave.Text = "&Save"
            btnSave.SetBounds(152, 100, 75, 25)
            btnCancel.Text = "&Cancel"
            btnCancel.SetBounds(233, 100, 75, 25)
            ' Only Cancel closes the dialog by itself. Save has no DialogResult, so a failed check
            ' leaves the dialog open for another try.
            btnCancel.DialogResult = DialogResult.Cancel
            Me.Controls.AddRange(New Control() {btnSave, btnCancel})
            Me.AcceptButton = btnSave
            Me.CancelButton = btnCancel
        End Sub

        Private Sub AddField(ByVal prmCaption As String, ByVal prmBox As TextBox, ByVal prmTop As Integer)
            Dim lbl As New Label With {.Text = prmCaption, .AutoSize = True}
            ' The caption sits three pixels lower so that it lines up with the text in the box.
            lbl.Location = New Point(12, prmTop + 3)
            prmBox.SetBounds(120, prmTop, 188, 20)
            prmBox.UseSystemPasswordChar = True
            Me.Controls.AddRange(New Control() {lbl, prmBox})
        End Sub

        ''' <summary>True when the server accepts prmPassword for the signed-in user.</summary>
        Private Function PasswordIsCurrent(ByVal prmPassword As String) As Boolean
            Try
                ' This is a separate test sign-in with the typed password, closed at once by
                ' Using, and the signed-in session is left untouched. Any OdbcException gives
                ' False, so an unreachable server is also reported as a wrong current password.
                Using cnn As New OdbcConnection(Database.ConnectionString(UserID, prmPassword))
                    cnn.Open()
                End Using
                Return True
            Catch ex As OdbcException
                Return False
            End Try
        End Function

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' The checks run in this order and stop at the first failure. For example, a wrong
            ' current password is reported even when both new boxes are blank.
            If Not PasswordIsCurrent(Me.txtCurrent.Text) Then
                FormFunctions.GiveErrorMessage(Me.txtCurrent, "The current password is not correct")
            ElseIf String.IsNullOrEmpty(Me.txtNew.Text) Then
                FormFunctions.GiveErrorMessage(Me.txtNew, "The new password cannot be blank")
            ElseIf Me.txtNew.Text <> Me.txtConfirm.Text Then
                FormFunctions.GiveErrorMessage(Me.txtConfirm, "The new passwords do not match")
            Else
                ' GALGEN.SETPASSWORD (db/schema.sql) runs ALTER ROLE for the signed-in user.
                Using cmd As New OdbcCommand("Select GALGEN.SETPASSWORD(?)", Session)
                    ' The new password is bound as a parameter, so quotes in it go through as
                    ' plain text.
                    cmd.Parameters.Add(New OdbcParameter With {.Value = Me.txtNew.Text})
                    cmd.ExecuteNonQuery()
                End Using
                MessageBox.Show("Your password has been changed.", "Change Password", MessageBoxButtons.OK)
                ' Setting DialogResult closes the modal dialog, and only this branch does so.
                Me.DialogResult = DialogResult.OK
            End If
        End Sub
    End Class

End Namespace
