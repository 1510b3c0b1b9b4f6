' Helpers for the drop box: they map office numbers to names, check licensing, validate the
' registry-stored repository path and create its DROP_BOX subfolder, prepare a private temp
' folder, test whether a file can be opened, clean text of path-unsafe characters, and wrap copy
' and delete in user-facing GALException messages. CheckRepository calls ValidateRepositoryPath
' and, on failure, OpenForms.OpenSystemConfig before it touches the folder.
Imports System.IO
Imports OBVOTIX.Configuration
Imports OBVOTIX.LicenseManagement
Imports OBVOTIX.Countywide.Forms

Friend Module DropBoxSubs
    ''' <summary>
    ''' Appended to the repository path with no separator, so the stored path must end in a
    ''' backslash, as frmSystemConfig saves it: "D:\Repo\" becomes "D:\Repo\DROP_BOX".
    ''' </summary>
    Public Const DropBoxDir As String = "DROP_BOX"
    Public Const jmClerkGroup As String = "CIRCUIT CLERK"
    Public Const jmProbationGrp As String = "PROBATION"
    Public Const jmSAGroup As String = "PROSECUTOR"
    Public Const jmDefenderGroup As String = "PUBLIC DEFENDER"

    Public Const DropBoxPath As String = "Talrazo Associates, Ltd\PCJ Drop Box"

    Public UserGrp As String

    ''' <summary>
    ''' Uses the same 1 to 4 numbering as the configuration combo, e.g. 2 gives PROSECUTOR; any
    ''' other number, including 0, returns an empty string.
    ''' </summary>
    Public Function GetImgGrp(ByVal GrpNum As Short) As String
        Dim retVal As String
        retVal = String.Empty

        Select Case GrpNum
            Case 1
                retVal = jmClerkGroup
            Case 2
                retVal = jmSAGroup
            Case 3
                retVal = jmProbationGrp
            Case 4
                retVal = jmDefenderGroup
        End Select

        Return retVal
    End Function

    Public Function HasLicense(ByVal prmAS400 As OBVOTIX.Connection.Database) As Boolean
        Dim objLice As Licenses
        Dim retVal As Boolean

        retVal = False

        ' Inside the IDE the license check is skipped and True is returned; otherwise the result
        ' of the license status check decides.
        If (Not InIDE()) Then
            objLice = New Licenses

            If (objLice.CheckLicenseStatus(prmAS400, "PCJIMS Drop Box.exe", "", "")) Then
                retVal = True
            End If

            objLice.Dispose()
        Else
            retVal = True
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Any exception on opening, such as a sharing violation while another process still writes the
    ''' file, counts as in use. A path that does not exist returns False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If System.IO.File.Exists(sFile) Then
            Try
                Dim F As New FileStream(sFile, FileMode.Open)
                F.Close()
                F.Dispose()
            Catch
                ' the file is unavailable because it is:
                ' still being written to
                ' or being processed by another thread
                ' or does not exist (has already been processed)
                Return True
            End Try
        End If

        ' the file is not in use
        Return False
    End Function

    Public Function GetUserWinID() As String
        Dim retVal As String = WindowsUser.GetUserID()

        ' A twelve-character ID keeps its first ten characters; shorter IDs pass through
        ' unchanged.
        If (retVal.Length > 10) Then
            retVal = retVal.Substring(0, 10)
        End If

        Return retVal
    End Function

    Public Function CheckRepository() As Boolean
        Dim retVal As Boolean = True

        ' ValidateRepositoryPath has already shown its error box; the configuration call's result
        ' then decides, and the path is not re-validated before DROP_BOX is created.
        If (Not ValidateRepositoryPath()) Then
            retVal = OpenForms.OpenSystemConfig()
        End If

        If (retVal) Then
            Dim ReposPath As String
            ReposPath = GetRepositoryPath()
            ReposPath += DropBoxDir

            If (Not System.IO.Directory.Exists(ReposPath)) Then
                System.IO.Directory.CreateDirectory(ReposPath)
            End If
        End If

        Return retVal
    End Function

    Public Function GetRepositoryPath() As String
        Return RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "REPOSITORYPATH", "")
    End Function

    Public Function ValidateRepositoryPath() As Boolean
        Dim ReposPath As String = GetRepositoryPath()

        If (String.IsNullOrEmpty(ReposPath.Trim()) OrElse Not System.IO.Directory.Exists(ReposPath)) Then
            MessageBox.Show("Reposistory path For this machine Is invalid.", "Error", MessageBoxButtons.OK)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Without overwrite, an existing target raises an IOException that falls into the generic
    ''' branch; each failure is rethrown as a GALException carrying only a user-readable message.
    ''' </summary>
    Public Sub CopyFile(ByVal OldFilePath As String, ByVal NewFilePath As String)
        'This method copies a file from it's current location to the new path

        Try
            System.IO.File.Copy(OldFilePath, NewFilePath)
        Catch ex As System.IO.FileNotFoundException
            Throw New GALException("File Not found.")
        Catch ex As System.Security.SecurityException
            Throw New GALException("You Do Not have the required permissions To copy this file.")
        Catch ex As Exception
            Throw New GALException("A problem occurred trying To copy the file. It will Not be copied.")
        End Try
    End Sub

    Public Sub DeleteFile(ByVal FilePath As String)
        'This method deletes the old file

        Try
            ' File.Delete does not throw for a missing file, so a path that is already removed
            ' succeeds silently.
            System.IO.File.Delete(FilePath)
        Catch ex As System.IO.IOException
            Throw New GALException("The selected file Is In use And cannot be deleted.")
        Catch ex As System.UnauthorizedAccessException
            Throw New GALException("You Do Not have the required permissions To delete this file.")
        Catch ex As Exception
            Throw New GALException("A problem occurred trying To delete the file. It will Not be deleted.")
        End Try
    End Sub

    Public Function GetTempLocation() As String
        Dim TempFolder As String
        Dim NewACL As System.Security.AccessControl.DirectorySecurity
        Dim ACLAccessRule As System.Security.AccessControl.FileSystemAccessRule
        Dim DirInfo As System.IO.DirectoryInfo
        Dim User As String

        TempFolder = FolderFunctions.GetTempFolder(True)

        TempFolder += "PCJDropBox\"

        ' Permissions are set only when the folder is first created.
        If (Not System.IO.Directory.Exists(TempFolder)) Then
            System.IO.Directory.CreateDirectory(TempFolder)

            Try
                User = System.Environment.UserDomainName & "\" & System.Environment.UserName
                ' The rule grants the current user full control, inherited by subfolders and
                ' files; protecting the ACL without copying inherited rules leaves it as the only
                ' entry. Failures here are swallowed and the folder is still returned.
                ACLAccessRule = New System.Security.AccessControl.FileSystemAccessRule(User, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.None, System.Security.AccessControl.AccessControlType.Allow)

                NewACL = New System.Security.AccessControl.DirectorySecurity
                NewACL.AddAccessRule(ACLAccessRule)

                DirInfo = New System.IO.DirectoryInfo(TempFolder)
                NewACL.SetAccessRuleProtection(True, False)
                DirInfo.SetAccessControl(NewACL)
            Catch ex As Exception
            End Try
        End If

        Return TempFolder
    End Function

    Public Function CleanUpString(ByVal prmCleanString As String) As String
        Dim retVal As String
        Dim blnHasApostrophe As Boolean

        ' Tested on the original text, ignoring case, so only strings starting with sheriff's keep
        ' their apostrophes: "Sheriff's Report: 1/2" becomes "Sheriff's Report  1 2". Each listed
        ' character becomes one space, so the length never changes.
        If (prmCleanString.ToLower().StartsWith("sheriff's")) Then
            blnHasApostrophe = True
        End If

        retVal = prmCleanString.Replace("/", " ")
        retVal = retVal.Replace("\", " ")
        retVal = retVal.Replace(",", " ")
        retVal = retVal.Replace(":", " ")
        retVal = retVal.Replace(";", " ")
        retVal = retVal.Replace("?", " ")
        retVal = retVal.Replace("<", " ")
        retVal = retVal.Replace(">", " ")
        retVal = retVal.Replace("|", " ")
        retVal = retVal.Replace("*", " ")
        retVal = retVal.Replace(Chr(34), " ")
        retVal = retVal.Replace(".", " ")
        retVal = retVal.Replace("-", " ")
        retVal = retVal.Replace("_", " ")
        retVal = retVal.Replace("(", " ")
        retVal = retVal.Replace(")", " ")

        If (Not blnHasApostrophe) Then
            retVal = retVal.Replace("'", " ")
        End If

        Return retVal
    End Function

    Public Function SignatureLoginNeeded(ByVal prmUserID As String) As Boolean
        Dim retVal As Boolean = True
        Dim LastSigDate As String

        LastSigDate = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMS Drop Box", "Signatures", prmUserID, "")
        If (Not String.IsNullOrEmpty(LastSigDate)) Then
            ' Needed when no time is stored for the user or four hours have passed: a stored 9:00
            ' gives False at 12:59 and True at 13:01. CDate parses the stored text with the
            ' current culture.
            retVal = DateAdd(DateInterval.Hour, 4, CDate(LastSigDate)) < Now
        End If

        Return retVal
    End Function

End Module
