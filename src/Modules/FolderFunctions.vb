Public Module FolderFunctions

    ''' <summary>
    ''' The user's temporary folder, ending in a separator so that names can be appended. With
    ''' prmCreate the folder is created when it is missing.
    ''' </summary>
    Public Function GetTempFolder(ByVal prmCreate As Boolean) As String
        Dim strFolder As String = IO.Path.GetTempPath()
        If prmCreate AndAlso Not IO.Directory.Exists(strFolder) Then IO.Directory.CreateDirectory(strFolder)
        If Not strFolder.EndsWith(IO.Path.DirectorySeparatorChar) Then strFolder &= IO.Path.DirectorySeparatorChar
        Return strFolder
    End Function

    Public Function GetSpecialFolder(ByVal prmFolder As Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(prmFolder)
    End Function

    ''' <summary>
    ''' Returns the folder the user chose, or an empty string when the dialog is cancelled.
    ''' </summary>
    Public Function BrowseForFolder(ByVal prmStartFolder As String, ByVal prmOwner As IWin32Window, ByVal prmTitle As String) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = prmTitle
            If IO.Directory.Exists(prmStartFolder) Then dlg.SelectedPath = prmStartFolder
            If dlg.ShowDialog(prmOwner) = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return String.Empty
    End Function

End Module
