Imports OBVOTIX.Connection

Friend Class SignatureStore
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private Enum CryptoAction
        jmEncrypt = 1
        jmDecrypt = 2
    End Enum
    Private Input As IO.FileStream
    Private Output As IO.FileStream
    ''' <summary>
    ''' KeyWord and IVWord are replaced by CreateKeys when the object is built, shared by every
    ''' encrypt and decrypt call, and zeroed in Dispose.
    ''' </summary>
    Private KeyWord(31) As Byte
    Private IVWord(15) As Byte
    Private Const jmTestWord As String = "PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' Derives the key and IV from the password and salt with Rfc2898DeriveBytes at 1000
    ''' iterations; the two GetBytes calls continue one output stream, so the IV is the 16 bytes
    ''' after the key.
    ''' </summary>
    Private Sub CreateKeys(prmPassword As String)

        ' Create a string to derive the key from.

        Dim jSalt() As Byte
        Dim jSaltS As String
        Dim jKeySize As Integer
        Dim jpdb As System.Security.Cryptography.Rfc2898DeriveBytes
        jKeySize = 128
        jSaltS = "SALT_PLACEHOLDER"
        jSalt = System.Text.Encoding.ASCII.GetBytes(jSaltS)
        jpdb = New System.Security.Cryptography.Rfc2898DeriveBytes(prmPassword, jSalt, 1000)
        ' 128 / 8 = 16 bytes, so the 32-byte array declared on the field is replaced by a 16-byte
        ' key and RijndaelManaged runs as AES-128.
        KeyWord = jpdb.GetBytes(CInt(jKeySize / 8))
        IVWord = jpdb.GetBytes(CInt(jKeySize / 8))
        Array.Clear(jSalt, 0, jSalt.GetUpperBound(0))
        jSalt = Nothing
        jpdb = Nothing
    End Sub
    ''' <summary>
    ''' Streams the input file through a CryptoStream into the output file in chunks of up to 4097
    ''' bytes and returns True only when every step completes; any exception shows a message box and
    ''' returns False.
    ''' </summary>
    Private Function EncryptDecryptFile(prmInputFile As String, prmOutputFile As String,
                                        prmDirection As CryptoAction) As Boolean
        Dim SourceFileContents(4096) As Byte
        Dim bytesRead As Integer
        Dim cst As Security.Cryptography.CryptoStream
        Dim RMCrypto As System.Security.Cryptography.RijndaelManaged
        Dim icr As System.Security.Cryptography.ICryptoTransform
        Dim retVal As Boolean = False
        Try
            Input = New IO.FileStream(prmInputFile, IO.FileMode.Open, IO.FileAccess.Read)


            Output = New IO.FileStream(prmOutputFile, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
            ' OpenOrCreate keeps an existing file's length, so truncating it stops old bytes from
            ' trailing the new content.
            Output.SetLength(0)

            RMCrypto = New System.Security.Cryptography.RijndaelManaged
            If prmDirection = CryptoAction.jmEncrypt Then
                icr = RMCrypto.CreateEncryptor(KeyWord, IVWord)
            Else
                icr = RMCrypto.CreateDecryptor(KeyWord, IVWord)
            End If
            cst = New System.Security.Cryptography.CryptoStream(Output, icr, Security.Cryptography.CryptoStreamMode.Write)
            bytesRead = Input.Read(SourceFileContents, 0, SourceFileContents.Length)
            Do While bytesRead > 0
                cst.Write(SourceFileContents, 0, bytesRead)
                bytesRead = Input.Read(SourceFileContents, 0, SourceFileContents.Length)
            Loop
            ' FlushFinalBlock writes the padded last block, and without it the output is short and
            ' decrypting it fails on the padding.
            cst.FlushFinalBlock()
            cst.Close()
            cst.Dispose()
            Input.Close()
            Output.Close()
            Array.Clear(SourceFileContents, 0, SourceFileContents.GetUpperBound(0))
            icr.Dispose()
            icr = Nothing
            RMCrypto = Nothing
            retVal = True
        Catch Ex As Exception
            Dim strMessage As String
            If prmDirection = CryptoAction.jmEncrypt Then
                strMessage = "Error trying to save file." & Ex.Message
            Else
                strMessage = "Error trying to retrieve file. " & Ex.Message
            End If
            MsgBox(strMessage, MsgBoxStyle.Critical, "PCJIMS Imaging - Error")
        Finally
            ' Input and Output are fields, so they are closed here whether the copy finished or
            ' failed partway.
            If Input IsNot Nothing Then
                Input.Close()
                Input.Dispose()

            End If
            If Output IsNot Nothing Then
                Output.Close()
                Output.Dispose()
            End If

        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Writes to the temp folder as "G" plus the file name, so "C:\docs\a.pdf" becomes "Ga.pdf"
    ''' there. When that file already exists it is returned unchanged without decrypting again. A
    ''' failed decrypt deletes the partial output and returns an empty string.
    ''' </summary>
    Public Function DecryptDoc(prmFilePath As String,
                               Optional prmEncryptedFile As Boolean = True) As String

        Dim returnValue As String
        returnValue = GetTempFolder(True) & "G" & IO.Path.GetFileName(prmFilePath)
        If IO.File.Exists(returnValue) = False Then
            If prmEncryptedFile = True Then
                If Not EncryptDecryptFile(prmFilePath, returnValue, CryptoAction.jmDecrypt) Then IO.File.Delete(returnValue) : returnValue = String.Empty
            Else
                IO.File.Copy(prmFilePath, returnValue, True)
            End If
        End If
        Return returnValue
    End Function
    Private Function EncryptDoc(prmInFilePath As String, prmOutFilePath As String) As Boolean
        Return EncryptDecryptFile(prmInFilePath, prmOutFilePath, CryptoAction.jmEncrypt)
    End Function

    Public Function EncryptSignature(prmSignatureFile As String) As Byte()

        ' FreeFile's file number only varies the temp file name here.
        Dim TempFile As String = GetTempFolder(False) & FreeFile() & ".tmp"
        Dim retVal() As Byte = Nothing
        ' Returns Nothing when encryption fails, and the temp file is deleted in either case,
        ' ignoring delete errors.
        If EncryptDoc(prmSignatureFile, TempFile) Then retVal = IO.File.ReadAllBytes(TempFile)
        Try
            IO.File.Delete(TempFile)
        Catch ex As Exception

        End Try
        Return retVal

    End Function

    ''' <summary>
    ''' Reads the user's encrypted image, writes it to a temp file, and decrypts it through
    ''' DecryptDoc into a MemoryStream that the caller owns. It returns Nothing when no row exists
    ''' or decryption fails.
    ''' </summary>
    Public Function GetSignature(prmUserID As String) As IO.MemoryStream
        Dim sigStream As IO.MemoryStream = Nothing
        Dim dr As DataReader = New DataReader
        dr.Connect("Select SIGIMG from GALGEN.GENSIG where SIGUSR = ?", prmUserID)
        If dr.HasRows Then
            dr.Read()
            Dim encodedBytes() As Byte = dr.GetBytes("SIGIMG")
            Dim TempFile As String = GetTempFolder(True) & "JITemp" & FreeFile() & ".tmp"
            Dim imageBytes() As Byte
            IO.File.WriteAllBytes(TempFile, encodedBytes)
            ' Because DecryptDoc reuses an existing output file, deleting the decrypted copy below
            ' keeps a later call that produces the same temp name from returning this stale
            ' result.
            Dim DecryptedFile As String = DecryptDoc(TempFile, True)
            If DecryptedFile <> "" Then
                imageBytes = IO.File.ReadAllBytes(DecryptedFile)
                sigStream = New IO.MemoryStream(imageBytes)
            End If
            Try
                IO.File.Delete(TempFile)
            Catch ex As Exception

            End Try
            Try
                ' When decryption failed, DecryptedFile is empty and Delete throws, which the
                ' Catch absorbs.
                IO.File.Delete(DecryptedFile)
            Catch ex As Exception

            End Try
        End If
        dr.Close()
        dr.Dispose()
        dr = Nothing
        Return sigStream
    End Function

    Public Sub New()
        ' Every instance derives its keys from the same constant, so bytes encrypted by one
        ' instance decrypt in any other.
        CreateKeys(jmTestWord)
    End Sub
#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Zeroes and releases the key and IV, after which any encrypt or decrypt call fails and
        ' reports through the message box.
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

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
