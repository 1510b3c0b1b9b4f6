' Configuration form that stores the repository path and office number for this machine in the
' registry. Load fills the office combo and shows the saved values; Save validates them, appends a
' trailing backslash to the path, writes both settings and closes. CheckRepository depends on that
' backslash when it appends DROP_BOX, and the office numbers follow the order GetImgGrp uses.
Imports OBVOTIX.Configuration
Imports OBVOTIX.Countywide.Forms

Friend Class frmSystemConfig

    Private Sub LoadCombos()
        ' Each item pairs an office name with its number after a tab, in the 1 to 4 order that
        ' GetImgGrp maps back to names.
        cboOffice.AddItem("CIRCUIT CLERK" & vbTab & 1)
        cboOffice.AddItem("PROSECUTOR" & vbTab & 2)
        cboOffice.AddItem("PROBATION" & vbTab & 3)
        cboOffice.AddItem("PUBLIC DEFENDER" & vbTab & 4)
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first error, so a missing office is reported before any
    ''' path problem; the path must name an existing folder, not just hold text.
    ''' </summary>
    Private Function ErrorInFields() As Boolean
        'This function validates the fields on the form

        If (cboOffice.ValueShort = 0) Then
            GiveErrorMessage(cboOffice, "An office must be selected.")
            Return True
        ElseIf (String.IsNullOrEmpty(txtDefaultPath.Text)) Then
            GiveErrorMessage(txtDefaultPath, "Reposistory path cannot be blank.")
            Return True
        ElseIf (Not String.IsNullOrEmpty(txtDefaultPath.Text) AndAlso Not System.IO.Directory.Exists(txtDefaultPath.Text)) Then
            GiveErrorMessage(txtDefaultPath, "Reposistory path for this machine is invalid.")
            Return True
        End If

        Return False
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If (Not ErrorInFields()) Then
            Dim ReposPath As String
            Me.Cursor = Cursors.WaitCursor

            ReposPath = txtDefaultPath.Text
            ' Guarantees the trailing backslash, e.g. D:\Repo is saved as D:\Repo\.
            If (Not ReposPath.Trim().EndsWith("\")) Then
                ReposPath += "\"
            End If
            RegistryFunctions.SaveSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "REPOSITORYPATH", ReposPath)
            RegistryFunctions.SaveSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "OFFICE", cboOffice.ValueString)

            btnSave.Enabled = False

            Me.Cursor = Cursors.Default

            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOpenDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDefault.Click
        txtDefaultPath.Text = FolderFunctions.BrowseForFolder("C:\", Me, "PCJIMS Imaging Repository Path")

        btnSave.Enabled = True
    End Sub

    Private Sub txtDefaultPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDefaultPath.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub frmSystemConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadCombos()

        ' Setting the text raises TextChanged when the value differs, which re-enables Save; the
        ' default "0" is used when no office is stored.
        txtDefaultPath.Text = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "REPOSITORYPATH", "")
        cboOffice.Value = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "OFFICE", "0")
    End Sub

End Class
