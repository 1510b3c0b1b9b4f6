' Reports a failure to the user and to support. It shows the error in a message box, appends a
' detailed entry to Error.log in the application folder, and writes a matching text dump and a
' screen capture into a folder on the desktop. It then offers to mail the dump. The two module
' fields hold the log's stream and writer only between OpenErrorLog and CloseErrorLog, so
' ReportError must open, write and close in that order within one call. If the log cannot be
' opened it is skipped without notice, and the dump, screenshot and prompt still follow.
Imports System

Public Module ErrorLog

    ''' <summary>
    ''' Set afresh by each OpenErrorLog call and closed by CloseErrorLog at the end of the same
    ''' report, so no open handle is meant to outlive one ReportError call.
    ''' </summary>
    Private ErrorStream As IO.FileStream
    Private ErrorStreamWriter As IO.StreamWriter

    ''' <summary>
    ''' Appends to an existing Error.log so earlier entries are kept, and otherwise creates it. Any
    ''' failure is swallowed and shows up only as a False return. ReportError then skips the log
    ''' section rather than failing while it is already handling an error.
    ''' </summary>
    Private Function OpenErrorLog() As Boolean

        Dim bolReturn As Boolean = False
        Dim strErrorLog As String = App.Path & "\Error.log"

        Try

            If IO.File.Exists(strErrorLog) Then
                ErrorStream = New IO.FileStream(strErrorLog, IO.FileMode.Append, IO.FileAccess.Write)
            Else
                ErrorStream = New IO.FileStream(strErrorLog, IO.FileMode.Create, IO.FileAccess.Write)
            End If

            ErrorStreamWriter = New IO.StreamWriter(ErrorStream)

            bolReturn = True

        Catch ex As Exception

        End Try

        Return bolReturn

    End Function

    ''' <summary>
    ''' The writer is closed first so its buffered lines are flushed before the stream goes. Errors
    ''' here are ignored so that a close failure cannot hide the error being reported.
    ''' </summary>
    Private Sub CloseErrorLog()

        Try

            ErrorStreamWriter.Close()
            ErrorStream.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The user sees the message box first, then the log, dump and screenshot are written, and only
    ''' then comes the offer to mail them. A non-empty CustomMessage replaces the exception text in
    ''' the dialog, but both texts go into the log and the dump. A Nothing prmUser leaves the user
    ''' line out of both files.
    ''' </summary>
    Public Sub ReportError(ByVal prmException As System.Exception, Optional ByVal prmUser As String = Nothing, Optional ByVal CustomMessage As String = "")

        If String.IsNullOrEmpty(CustomMessage) Then
            MsgBox("Error: " & prmException.Message, MsgBoxStyle.Critical, "PCJIMS Drop Box - Error")
        Else
            MsgBox("Error: " & CustomMessage, MsgBoxStyle.Critical, "PCJIMS Drop Box - Error")
        End If

        ' Account for multiple configurations of a client
        Dim strCountyName As String = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", _
                                                                   "Config", _
                                                                   "COUNTYNAME", _
                                                                   "")

        ' When the log cannot be opened this whole block is skipped and the report carries on with
        ' the desktop dump.
        If OpenErrorLog() Then

            ErrorStreamWriter.WriteLine()
            ErrorStreamWriter.WriteLine("***   Error    ***")
            ErrorStreamWriter.WriteLine("Date & Time:" & Now)
            ErrorStreamWriter.WriteLine("Version: " & App.InstalledVersionString)
            ErrorStreamWriter.WriteLine("Windows version: " & WindowsVersion.GetWindowsVersionName(False, PlatformID.Win32Windows))
            ErrorStreamWriter.WriteLine("County: " & strCountyName)

            If prmUser IsNot Nothing Then
                ErrorStreamWriter.WriteLine("PCJIMS Drop Box User ID: " & prmUser)
            End If

            If Not String.IsNullOrEmpty(CustomMessage) Then
                ErrorStreamWriter.WriteLine("Error Message: " & CustomMessage)
            End If

            ErrorStreamWriter.WriteLine("Error description: " & prmException.Message)
            ErrorStreamWriter.WriteLine("Source: " & prmException.Source)
            ' TargetSite can be Nothing, for example for an exception that was created but never
            ' thrown, so it is checked before ToString is called.
            ErrorStreamWriter.WriteLine("Target Site: " & If(prmException.TargetSite IsNot Nothing, prmException.TargetSite.ToString, ""))
            ErrorStreamWriter.WriteLine("Stack trace: " & prmException.StackTrace)
            ErrorStreamWriter.WriteLine()

            If prmException.InnerException IsNot Nothing Then

                ErrorStreamWriter.WriteLine("First inner exception: " & prmException.InnerException.ToString)
                ErrorStreamWriter.WriteLine("First inner exception stack trace: " & prmException.InnerException.StackTrace)

            End If

            ' The loop starts again at the first inner exception, so that exception is written
            ' both above and as the first loop entry. Each deeper one follows until InnerException
            ' is Nothing.
            Dim objException As Exception = prmException.InnerException

            Do While objException IsNot Nothing

                ErrorStreamWriter.WriteLine()
                ErrorStreamWriter.WriteLine("InnerException: " & objException.ToString)
                ErrorStreamWriter.WriteLine("StackTrace: " & objException.StackTrace)

                objException = objException.InnerException

            Loop

            CloseErrorLog()

        End If

        ' The dump goes to a fixed folder on the user's desktop. The folder is created on first
        ' use and reused by later reports.
        Dim strDesktopDir As String = FolderFunctions.GetSpecialFolder(Environment.SpecialFolder.DesktopDirectory)

        If Not IO.Directory.Exists(strDesktopDir & "\PCJIMS Drop Box Dump Files\") Then
            IO.Directory.CreateDirectory(strDesktopDir & "\PCJIMS Drop Box Dump Files\")
        End If

        strDesktopDir &= "\PCJIMS Drop Box Dump Files\"

        ' The .txt and .jpg share this stem so the pair can be matched. HH is the 24-hour clock,
        ' so 14:05:09 and 02:05:09 give different names.
        Dim strDumpFileNameNoExt As String = String.Format("OBVOTIXDump_{0:yyyyMMdd}_{0:HHmmss}", Now)
        ' FileMode.Create truncates an existing file. Two reports within the same second therefore
        ' share a name, and the later dump replaces the earlier one.
        Dim strDumpFile As String = IO.Path.Combine(strDesktopDir, strDumpFileNameNoExt & ".txt")
        Dim strImgDumpFile As String = IO.Path.Combine(strDesktopDir, strDumpFileNameNoExt & ".jpg")

        ' The dump repeats the log entry without the Target Site line and adds a header telling
        ' the user where to send it. The Using block closes the file before it may be attached to
        ' the mail message below.
        Using sw As New IO.StreamWriter(New IO.FileStream(strDumpFile, IO.FileMode.Create, IO.FileAccess.Write))

            sw.WriteLine("                               PCJIMS Drop Box Error Log")
            sw.WriteLine()
            sw.WriteLine("Attach this file to an e-mail to: support@brightwater.example")
            sw.WriteLine()
            sw.WriteLine("Date & Time:" & Now)
            sw.WriteLine("Version: " & App.InstalledVersionString)
            sw.WriteLine("Windows version: " & WindowsVersion.GetWindowsVersionName(False, PlatformID.Win32Windows))
            sw.WriteLine("County: " & strCountyName)

            If prmUser IsNot Nothing Then
                sw.WriteLine("User ID: " & prmUser)
            End If

            If Not String.IsNullOrEmpty(CustomMessage) Then
                sw.WriteLine("Error Message: " & CustomMessage)
            End If

            sw.WriteLine("Error description: " & prmException.Message)
            sw.WriteLine("Source: " & prmException.Source)
            sw.WriteLine("Stack trace: " & prmException.StackTrace)
            sw.WriteLine()

            If prmException.InnerException IsNot Nothing Then

                sw.WriteLine("First inner exception: " & prmException.InnerException.ToString)
                sw.WriteLine("First inner exception stack trace: " & prmException.InnerException.StackTrace)

            End If

            Dim objException As Exception = prmException.InnerException

            Do While objException IsNot Nothing
                sw.WriteLine()
                sw.WriteLine("InnerException: " & objException.ToString)
                sw.WriteLine("StackTrace: " & objException.StackTrace)

                objException = objException.InnerException
            Loop

        End Using

        ' Attempting to capture the screen now
        ScreenCapture.CaptureScreen(strImgDumpFile, 50)
        ' Whether the capture actually produced a file decides both whether the image is attached
        ' and which wording the later message boxes use.
        Dim bolImgIsValid As Boolean = IO.File.Exists(strImgDumpFile)

        If MsgBox("Would you like to automatically send error information to Brightwater?  This will require " & _
                  "an available internet connection, which we can bring up for you if needed.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


            ' The body carries the exception message and stack trace. The dump, plus the image
            ' when it exists, go as attachments. The subject joins the county setting and the
            ' user, and a Nothing user leaves a trailing separator.
            Dim smtpMail As New System.Net.Mail.SmtpClient
            smtpMail.Host = "mx.brightwater.example"
            smtpMail.Port = 25

            Dim mailMessage As New System.Net.Mail.MailMessage

            mailMessage.From = New System.Net.Mail.MailAddress("clientreporting@brightwater.example", "PCJIMS Drop Box Client")

            mailMessage.To.Add("support@brightwater.example")
            mailMessage.Subject = "PCJIMS Drop Box Dump - " & strCountyName & " - " & prmUser
            mailMessage.Body = "Error: " & prmException.Message & vbNewLine & _
                               "Stack trace: " & prmException.StackTrace
            mailMessage.Attachments.Add(New System.Net.Mail.Attachment(strDumpFile))
            If bolImgIsValid Then
                mailMessage.Attachments.Add(New System.Net.Mail.Attachment(strImgDumpFile))
            End If

            Try

                smtpMail.Send(mailMessage)
                ' Disposing the message also disposes its attachments and releases their handles
                ' on the dump files, which the deletes below rely on. The files are removed only
                ' after a send that did not throw.
                mailMessage.Dispose()

                DeleteFile(strDumpFile)
                DeleteFile(strImgDumpFile)

            Catch ex As Exception
                ' On any send failure both files stay on the desktop, and the user is told their
                ' paths instead.
                mailMessage.Dispose()

                If bolImgIsValid Then
                    MsgBox("Error sending email - a diagnostic file, " & strDumpFile & " has been saved to your desktop, " & _
                           "along with an image of the crashed application, " & strImgDumpFile & _
                           "." & vbNewLine & "Please e-mail them to support@brightwater.example.", _
                           MsgBoxStyle.Critical, "PCJIMS Drop Box - I/O Error")
                Else
                    MsgBox("Error sending email - a diagnostic file, " & strDumpFile & " has been saved to your desktop." & _
                           vbNewLine & "Please e-mail it to support@brightwater.example.", _
                           MsgBoxStyle.Critical, "PCJIMS Drop Box - I/O Error")
                End If

            End Try

            smtpMail = Nothing

        Else

            ' Declining the mail leaves both files in place and names them so the user can send
            ' them by hand.
            If bolImgIsValid Then
                MsgBox("A diagnostic file, " & strDumpFile & " has been saved to your desktop, along with an image of " & _
                       "the crashed application, " & strImgDumpFile & "." & vbNewLine & "Please e-mail them to support@brightwater.example.", _
                       MsgBoxStyle.Critical, "PCJIMS Drop Box - I/O Error")
            Else
                MsgBox("A diagnostic file, " & strDumpFile & " has been saved to your desktop." & _
                       vbNewLine & "Please e-mail it to support@brightwater.example.", _
                       MsgBoxStyle.Critical, "PCJIMS Drop Box - I/O Error")
            End If

        End If

    End Sub

End Module
