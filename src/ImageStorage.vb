Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Stores document images in a folder tree under the repository path and reads them back, either as
''' plain copies or encrypted with Rijndael (AES block size) using a 128-bit key and IV that the
''' constructor derives once from a fixed password. GetDocumentPath turns a document id, and
''' optionally a case number, into a folder and file name. SaveDocument sends the source through
''' SavingDoc into that path and records the original size, encrypted size, MD5 and modification
''' time in the read-only properties. DecryptDoc writes plain copies under TempLocation and reuses a
''' copy that is not older than its source. Dispose wipes the key, so encryption and decryption fail
''' after it.
''' </summary>
Friend Class ImageStorage
    Implements IDisposable

    ''' <summary>
    ''' Guards Dispose so the key arrays are cleared only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private propMD5 As String
    Private propFileSize As Long
    Private propFilePathAndName As String
    Private propAfterEncryptFileSize As Long
    Private propFileSystemModTime As Long
    Private propTempLocation As String

    ''' <summary>
    ''' Shared by every EncryptDecryptFile call and closed in its Finally block, so one instance
    ''' should not run two transfers at the same time.
    ''' </summary>
    Private Input As FileStream
    Private Output As FileStream
    ''' <summary>
    ''' CreateKeys replaces this array with the bytes it derives, and Dispose zeroes it and sets it
    ''' to Nothing.
    ''' </summary>
    Private KeyWord(31) As Byte                                     '32 bytes = 256 bit
    Private IVWord(15) As Byte                                      '16 bytes = 128 bit

    ''' <summary>
    ''' The only password the constructor passes to CreateKeys, so every instance derives the same
    ''' key and IV. A file encrypted by one instance can therefore be decrypted by any other.
    ''' </summary>
    Private Const jmTestWord As String = "<encryption-password>"

    ''' <summary>
    ''' EncryptDecryptFile checks only for jmEncrypt, so any other value decrypts.
    ''' </summary>
    Private Enum CryptoAction As Integer
        jmEncrypt = 1
        jmDecrypt = 2
    End Enum

    Public ReadOnly Property MD5 As String
        Get
            Return propMD5
        End Get
    End Property

    Public ReadOnly Property FileSize As Long
        Get
            Return propFileSize
        End Get
    End Property

    Public ReadOnly Property AfterEncryptFileSize As Long
        Get
            Return propAfterEncryptFileSize
        End Get
    End Property

    Public ReadOnly Property FileSystemModTime As Long
        Get
            Return propFileSystemModTime
        End Get
    End Property

    ''' <summary>
    ''' DecryptDoc and EncryptSignature join this prefix directly to a file name with no separator,
    ''' so a folder value must end in a backslash.
    ''' </summary>
    Public Property TempLocation As String
        Get
            Return propTempLocation
        End Get
        Set(value As String)
            propTempLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Derives key material with PBKDF2 (Rfc2898DeriveBytes) over a fixed salt with 1000
    ''' iterations. The same password always gives the same key and IV.
    ''' </summary>
    Private Sub CreateKeys(ByVal prmPassword As String)
        Dim m_nKeySize As Integer = 128
        Dim m_strSalt As String = "<salt-placeholder>"
        Dim m_abytSalt() As Byte = System.Text.Encoding.ASCII.GetBytes(m_strSalt)
        Dim derivedBytes As New _
          System.Security.Cryptography.Rfc2898DeriveBytes(prmPassword, m_abytSalt, 1000)
        ' 128 / 8 gives 16, so the key is 16 bytes. The IV is the next 16 bytes of the same
        ' derived stream, so the two never share bytes.
        KeyWord = derivedBytes.GetBytes(m_nKeySize / 8)
        IVWord = derivedBytes.GetBytes(m_nKeySize / 8)
        Array.Clear(m_abytSalt, 0, m_abytSalt.GetUpperBound(0))
        m_abytSalt = Nothing
        derivedBytes = Nothing
    End Sub

    ''' <summary>
    ''' Hashes the whole file and stores it as lowercase hex with the dashes removed. For example,
    ''' the bytes AB 0C become "AB-0C" and then "ab0c", so a full MD5 becomes 32 characters.
    ''' </summary>
    Private Sub GetMD5(ByVal prmOutputFile As String)
        Using fs As FileStream = File.OpenRead(prmOutputFile)
            Dim md5Provider As New MD5CryptoServiceProvider
            md5Provider.ComputeHash(fs)
            propMD5 = BitConverter.ToString(md5Provider.Hash).Replace("-", String.Empty).ToLower
            md5Provider = Nothing
        End Using
    End Sub

    ''' <summary>
    ''' Returns the last write time as a Windows file time, converted to UTC by ToFileTime.
    ''' </summary>
    Private Function GetFileTime(prmInputFile As String) As Long
        Dim myFileTime As New FileInfo(prmInputFile)
        Return myFileTime.LastWriteTime.ToFileTime
    End Function

    ''' <summary>
    ''' Streams the input file through a CryptoStream into the output file. Returns True only when
    ''' every step completes. Any exception is shown in a message box, and the function then returns
    ''' False without rethrowing, so callers must check the result.
    ''' </summary>
    Private Function EncryptDecryptFile(ByVal prmInputFile As String, ByVal prmOutputFile As String, ByVal prmDirection As CryptoAction) As Boolean
        ' Upper bound 4096 gives 4097 elements, so each read takes at most 4097 bytes.
        Dim ByteIn(4096) As Byte
        Dim Bytes As Integer
        Dim Crypto As CryptoStream
        Dim RMCrypto As RijndaelManaged = Nothing
        Dim TSD As ICryptoTransform = Nothing
        EncryptDecryptFile = False
        Try
            Input = New FileStream(prmInputFile, FileMode.Open, FileAccess.Read)
            Output = New FileStream(prmOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
            ' OpenOrCreate does not truncate an existing file, so without this a shorter result
            ' would keep the old file's trailing bytes.
            Output.SetLength(0)
            RMCrypto = New RijndaelManaged()
            If prmDirection = CryptoAction.jmEncrypt Then
                TSD = RMCrypto.CreateEncryptor(KeyWord, IVWord)
            Else
                TSD = RMCrypto.CreateDecryptor(KeyWord, IVWord)
            End If
            Crypto = New CryptoStream(Output, TSD, CryptoStreamMode.Write)
            Bytes = Input.Read(ByteIn, 0, ByteIn.Length)
            Do While Bytes > 0
                Crypto.Write(ByteIn, 0, Bytes)
                Bytes = Input.Read(ByteIn, 0, ByteIn.Length)
            Loop
            ' Writes the final padded block. With the default PKCS7 padding an encrypted file
            ' grows to the next multiple of 16: 100 bytes become 112, and 96 bytes also become 112
            ' because a full padding block is added. On decryption, a wrong key or corrupt data
            ' throws here and reaches the Catch.
            Crypto.FlushFinalBlock()
            Crypto.Close()
            Crypto.Dispose()
            Input.Close()
            Output.Close()
            Array.Clear(ByteIn, 0, ByteIn.GetUpperBound(0))
            TSD.Dispose() : TSD = Nothing
            RMCrypto.Clear() : RMCrypto = Nothing
            EncryptDecryptFile = True
        Catch ex As Exception
            Dim strMessage As String
            If prmDirection = CryptoAction.jmEncrypt Then
                strMessage = "Error trying to save file." & ex.Message
            Else
                strMessage = "Error trying to retrieve file. " & ex.Message
            End If
            MsgBox(strMessage, vbCritical, "GARROVAN Imaging - Error")
        Finally
            ' Runs after both success and failure, so the streams are released even when the copy
            ' loop throws. Closing an already closed FileStream does nothing.
            If Not Input Is Nothing Then
                Input.Close()
                Input.Dispose()
            End If
            If Not Output Is Nothing Then
                Output.Close()
                Output.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the folder for a document id under the repository path. The id is zero-padded to 12
    ''' digits and split 4-4-4. For example, 12345 becomes "000000012345" and then "0000\0001\2345".
    ''' When reading and that folder is missing, the 3-3-3-3 layout "000\000\012\345" is used
    ''' instead.
    ''' </summary>
    Private Function GetStoragePath(ByVal prmDocId As Integer, ByVal CreatePath As Boolean) As String
        Dim strStoragePath As String = String.Empty
        Dim strRegGalPath As String = DropBoxSubs.GetRepositoryPath
        ' Removes every trailing slash or backslash one character at a time, so "D:\Repo\\"
        ' becomes "D:\Repo". An empty path skips the loop.
        For i As Integer = strRegGalPath.Length - 1 To 0 Step -1
            If strRegGalPath.Substring(i) <> "\" AndAlso strRegGalPath.Substring(i) <> "/" Then Exit For
            strRegGalPath = strRegGalPath.Substring(0, i)
        Next
        Dim strDocumentID As String = String.Format("{0:D12}", prmDocId)
        Dim strDirectory = Left(strDocumentID, 4) & "\" & Mid(strDocumentID, 5, 4) & "\" & Right(strDocumentID, 4)
        ' Only lookups fall back to the older 3-3-3-3 layout. New documents always go into the
        ' 4-4-4 layout.
        If Not CreatePath Then
            If My.Computer.FileSystem.DirectoryExists(System.IO.Path.Combine(strRegGalPath, strDirectory)) = False Then
                strDirectory = Left(strDocumentID, 3) & "\" & Mid(strDocumentID, 4, 3) & "\" & Mid(strDocumentID, 7, 3) & "\" & Right(strDocumentID, 3)
            End If
        End If
        strStoragePath = System.IO.Path.Combine(strRegGalPath, strDirectory)
        Dim myDirInfo As New DirectoryInfo(strStoragePath)
        If CreatePath Then
            If myDirInfo.Exists = False Then
                myDirInfo.Create()
            End If
        End If
        ' FullName returns the absolute, normalized path even when the folder does not exist.
        GetStoragePath = myDirInfo.FullName
        myDirInfo = Nothing
    End Function

    ''' <summary>
    ''' Records the source size first. Encrypt then fills the hash, encrypted size and time from the
    ''' written file. A plain copy leaves those three properties unchanged.
    ''' </summary>
    Private Function SavingDoc(ByVal prmFilePath As String, ByVal TempName As String, ByVal Encrypt As Boolean) As Boolean
        SavingDoc = False
        propFileSize = GetFileSize(prmFilePath)
        If Encrypt Then
            SavingDoc = EncryptDecryptFile(prmFilePath, TempName, CryptoAction.jmEncrypt)
            GetMD5(TempName)
            propAfterEncryptFileSize = GetFileSize(TempName)
            propFileSystemModTime = GetFileTime(TempName)
        Else
            Try
                ' Without the overwrite argument, the copy fails if the destination already
                ' exists. The error is shown and False is returned.
                System.IO.File.Copy(prmFilePath, TempName)
                SavingDoc = True
            Catch ex As Exception
                MsgBox(ex.Message, vbCritical, "GARROVAN Imaging - Error")
            End Try
        End If
    End Function

    ''' <summary>
    ''' Concatenates the digits of the doc id, year + 200, the character code of each end of the
    ''' case type, sequence + 200 and ".gal". For example, id 55, year 98, type "CF" and sequence
    ''' 123 give "55"+"298"+"67"+"70"+"323" = "552986770323.gal". An empty case type makes Asc raise
    ''' an error.
    ''' </summary>
    Private Function CreateCaseNumberFileName(ByVal prmDocId As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer) As String
        CreateCaseNumberFileName = prmDocId.ToString
        CreateCaseNumberFileName += CStr(prmCaseYear + 200)
        ' A one-character type contributes one code, not the same code twice.
        If prmCaseType.Length = 1 Then
            CreateCaseNumberFileName &= Asc(prmCaseType)
        Else
            CreateCaseNumberFileName &= Asc(Left(prmCaseType, 1)) & Asc(Right(prmCaseType, 1))
        End If
        CreateCaseNumberFileName += CStr(prmCaseSequence + 200)
        CreateCaseNumberFileName += ".gal"
    End Function

    ''' <summary>
    ''' Returns the case-number file name. When looking up (not creating) for any group other than
    ''' "CIRCUIT CLERK", a missing file is replaced by the first *.gal file in the folder, in
    ''' whatever order GetFiles returns them. If the folder is missing or holds no .gal file, the
    ''' computed name is kept.
    ''' </summary>
    Private Function GetFileName(ByVal prmStoragePath As String, ByVal prmDocId As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal CreateDirectory As Boolean, ByVal prmGroupID As String) As String
        Dim strImageFileName As String = CreateCaseNumberFileName(prmDocId, prmCaseYear, prmCaseType.Trim, prmCaseSequence)
        If CreateDirectory = False And prmGroupID <> "CIRCUIT CLERK" Then
            If File.Exists(prmStoragePath & "\" & strImageFileName) = False Then
                Dim strDirectoryInfo As New DirectoryInfo(prmStoragePath)
                If strDirectoryInfo.Exists Then
                    Dim aryFiles() As System.IO.FileInfo = strDirectoryInfo.GetFiles("*.gal")
                    For Each objFile As System.IO.FileInfo In aryFiles
                        strImageFileName = System.IO.Path.GetFileName(objFile.FullName)
                        Exit For
                    Next
                End If
            End If
        End If
        GetFileName = strImageFileName
    End Function

    ''' <summary>
    ''' FileInfo.Length throws if the file does not exist.
    ''' </summary>
    Public Function GetFileSize(ByVal prmFilePath As String) As Long
        Dim myFilePath As New FileInfo(prmFilePath)
        GetFileSize = myFilePath.Length
    End Function

    ''' <summary>
    ''' Returns a plain copy of the file at TempLocation plus the source's file name, or an empty
    ''' string if decryption fails. An existing temp copy is reused unless the source was written
    ''' more recently.
    ''' </summary>
    Public Function DecryptDoc(ByVal prmFilePath As String, Optional ByVal prmEncryptedFile As Boolean = True) As String
        Dim strTempFileName As String = propTempLocation & System.IO.Path.GetFileName(prmFilePath)
        If File.Exists(strTempFileName) Then
            Dim myFilePath As New FileInfo(prmFilePath)
            Dim myTempFilePath As New FileInfo(strTempFileName)
            If (myFilePath.LastWriteTime > myTempFilePath.LastWriteTime) Then
                Try
                    ' A failed delete is ignored because the decrypt truncates its output and
                    ' File.Copy overwrites, so the refresh still replaces the old contents.
                    File.Delete(strTempFileName)
                Catch ex As Exception
                    'Not a fatal error
                End Try
                If prmEncryptedFile Then
                    ' On failure the partial output is deleted, so callers never receive a
                    ' half-written file.
                    If Not EncryptDecryptFile(prmFilePath, strTempFileName, CryptoAction.jmDecrypt) Then File.Delete(strTempFileName) : strTempFileName = String.Empty 'decrypt into tempdoc; on failure no path
                Else
                    File.Copy(prmFilePath, strTempFileName, True)
                End If
            End If
        Else
            If prmEncryptedFile Then
                If Not EncryptDecryptFile(prmFilePath, strTempFileName, CryptoAction.jmDecrypt) Then File.Delete(strTempFileName) : strTempFileName = String.Empty 'decrypt into tempdoc; on failure no path
            Else
                File.Copy(prmFilePath, strTempFileName, True)
            End If
        End If
        DecryptDoc = strTempFileName
    End Function

    ''' <summary>
    ''' Decrypts only when the destination does not exist. An existing destination is returned
    ''' untouched whatever its age, and a failed decrypt returns an empty string.
    ''' </summary>
    Public Function DecryptDoc(ByVal prmOrigFilePath As String, ByVal prmNewFilePath As String) As String
        If File.Exists(prmNewFilePath) = False Then
            If Not EncryptDecryptFile(prmOrigFilePath, prmNewFilePath, CryptoAction.jmDecrypt) Then File.Delete(prmNewFilePath) : prmNewFilePath = String.Empty 'decrypt into tempdoc; on failure no path
        End If
        DecryptDoc = prmNewFilePath
    End Function

    Public Function EncryptDoc(ByVal prmInFilePath As String, ByVal prmOutFilePath As String) As Boolean
        Return EncryptDecryptFile(prmInFilePath, prmOutFilePath, CryptoAction.jmEncrypt)
    End Function

    ''' <summary>
    ''' Resolves and remembers the full path of a case-numbered document. CreateDirectory both
    ''' creates the 4-4-4 folder and turns off the folder and file-name fallbacks.
    ''' </summary>
    Public Function GetDocumentPath(ByVal prmDocId As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal CreateDirectory As Boolean, ByVal prmGroupID As String) As String
        Dim strStoragePath As String = GetStoragePath(prmDocId, CreateDirectory)
        Dim strFileName As String = GetFileName(strStoragePath, prmDocId, prmCaseYear, prmCaseType, prmCaseSequence, CreateDirectory, prmGroupID)
        propFilePathAndName = strStoragePath & "\" & strFileName
        GetDocumentPath = propFilePathAndName
    End Function

    ''' <summary>
    ''' Uses the unpadded id as the file name, so 12345 gives "...\0000\0001\2345\12345.gal".
    ''' </summary>
    Public Function GetDocumentPath(ByVal prmDocId As Integer, ByVal CreateDirectory As Boolean) As String
        Dim strStoragePath As String = GetStoragePath(prmDocId, CreateDirectory)
        Dim strFileName As String = prmDocId.ToString & ".gal"
        propFilePathAndName = strStoragePath & "\" & strFileName
        GetDocumentPath = propFilePathAndName
    End Function

    ''' <summary>
    ''' RenameFile takes a bare new name, so the file stays in its current folder. The returned path
    ''' is correct only if OldPath is in the folder GetStoragePath resolves. RenameFile throws if
    ''' the new name already exists.
    ''' </summary>
    Public Function RenameDocument(ByVal prmDocId As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal OldPath As String) As String
        Dim strStoragePath As String = GetStoragePath(prmDocId, False)
        Dim strFileName As String = CreateCaseNumberFileName(prmDocId, prmCaseYear, prmCaseType.Trim, prmCaseSequence)
        My.Computer.FileSystem.RenameFile(OldPath, strFileName)
        Return strStoragePath & "\" & strFileName
    End Function

    ''' <summary>
    ''' Always creates the folder and computes the case-number name. Returns the saved path, or an
    ''' empty string if the save failed.
    ''' </summary>
    Public Function SaveDocument(ByVal prmDocID As Integer, ByVal prmFilePath As String, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSeq As Integer, ByVal prmGroupID As String, Optional ByVal prmEncryptFile As Boolean = True) As String
        propFilePathAndName = GetDocumentPath(prmDocID, prmCaseYear, prmCaseType, prmCaseSeq, True, prmGroupID)
        If SavingDoc(prmFilePath, propFilePathAndName, prmEncryptFile) = False Then
            propFilePathAndName = String.Empty
        End If
        Return propFilePathAndName
    End Function

    Public Function SaveDocument(ByVal prmDocID As Integer, ByVal prmFilePath As String, Optional ByVal prmEncryptFile As Boolean = True) As String
        propFilePathAndName = GetDocumentPath(prmDocID, True)
        If SavingDoc(prmFilePath, propFilePathAndName, prmEncryptFile) = False Then
            propFilePathAndName = String.Empty
        End If
        Return propFilePathAndName
    End Function

    ''' <summary>
    ''' Always encrypts to the given destination. Updates the source size and MD5 but not
    ''' AfterEncryptFileSize or FileSystemModTime.
    ''' </summary>
    Public Function SaveDocument(ByVal prmSourcePath As String, ByVal prmDestPath As String, ByVal prmWriteRevision As Boolean) As String
        propFileSize = GetFileSize(prmSourcePath)
        If EncryptDecryptFile(prmSourcePath, prmDestPath, CryptoAction.jmEncrypt) = False Then
            prmDestPath = ""
        Else
            GetMD5(prmDestPath)
        End If
        Return prmDestPath
    End Function

    Public Function EncryptSignature(ByVal prmSignatureFile As String) As Byte()
        ' FreeFile returns the next unused file number, which serves here only to vary the temp
        ' file name.
        Dim strEncryptFileName As String = propTempLocation & FreeFile() & ".gal"
        Dim SignatureImg As Byte() = Nothing
        ' SignatureImg stays Nothing when encryption fails, so callers must handle a Nothing
        ' result.
        If EncryptDoc(prmSignatureFile, strEncryptFileName) Then SignatureImg = IO.File.ReadAllBytes(strEncryptFileName)
        Try
            File.Delete(strEncryptFileName)
        Catch ex As Exception
            'Not a fatal error
        End Try
        EncryptSignature = SignatureImg
    End Function

    ''' <summary>
    ''' Reads the encrypted signature stored for the user, writes it to a temp file and decrypts it
    ''' through DecryptDoc. Returns the plain bytes in a MemoryStream. Returns Nothing when the user
    ''' has no row or decryption fails.
    ''' </summary>
    Public Function GetSignature(ByVal prmUserID As String) As System.IO.MemoryStream
        GetSignature = Nothing
        Dim objSignature As New Connection.DataReader
        ' The ? placeholder receives prmUserID as a parameter value rather than as concatenated
        ' SQL text.
        objSignature.Connect("Select SIGIMG from GALGEN.GENSIG where SIGUSR = ?", prmUserID)
        If objSignature.HasRows Then
            objSignature.Read()
            Dim encodedBytes As Byte() = objSignature.GetBytes("SIGIMG")
            Dim TempFileName As String = FolderFunctions.GetTempFolder(True) & "JITemp" & FreeFile() & ".gal"
            File.WriteAllBytes(TempFileName, encodedBytes)
            ' The Boolean argument selects the overload that decrypts into TempLocation, not the
            ' two-path overload.
            Dim strDecryptedFileName As String = DecryptDoc(TempFileName, True)
            If strDecryptedFileName <> "" Then
                Dim imageBytes As Byte() = IO.File.ReadAllBytes(strDecryptedFileName)
                GetSignature = New System.IO.MemoryStream(imageBytes)
            End If
            Try
                File.Delete(TempFileName)
            Catch ex As Exception
                'Not a fatal error
            End Try
            Try
                File.Delete(strDecryptedFileName)
            Catch ex As Exception
                'Not a fatal error
            End Try
        End If
        objSignature.Close()
        objSignature.Dispose()
        objSignature = Nothing
    End Function

    ''' <summary>
    ''' Derives the key and IV once per instance, so every encrypt or decrypt method is usable right
    ''' after construction.
    ''' </summary>
    Public Sub New()
        CreateKeys(jmTestWord)
    End Sub

    ''' <summary>
    ''' Zeroes the key and IV before dropping them. Later encrypt or decrypt calls then fail inside
    ''' EncryptDecryptFile and return False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Array.Clear(KeyWord, 0, KeyWord.Length)
                Array.Clear(IVWord, 0, IVWord.Length)
                KeyWord = Nothing
                IVWord = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
