' Entry point and last-chance error handling. Main registers handlers for unhandled exceptions on
' the AppDomain and on Windows Forms threads before any form runs, then chooses what to run from
' the first argument. Every route ends in ShutDown, which removes both handlers and exits. Each
' handler passes the exception through HandleException into ReportError.
Imports System
Imports System.AppDomain
Imports System.Threading
Imports System.Windows.Forms

Public Module Startup

    ''' <summary>
    ''' ExceptionObject is typed as Object and may be missing or something other than an Exception.
    ''' In those cases it is wrapped in a new Exception so ReportError always has a message to show
    ''' and log.
    ''' </summary>
    Private Sub AppDomain_CurrentDomain_UnhandledException(ByVal sender As Object, _
                                                           ByVal e As System.UnhandledExceptionEventArgs)

        Dim err As Exception

        If e.ExceptionObject IsNot Nothing Then
            If TypeOf e.ExceptionObject Is Exception Then

                err = CType(e.ExceptionObject, Exception)

            Else

                err = New Exception("AppDomain.CurrentDomain.UnhandledException: " & e.ExceptionObject.ToString)

            End If
        Else

            err = New Exception("AppDomain.CurrentDomain.UnhandledException: An error occurred, but no ExceptionObject was given.")

        End If

        HandleException(err)
        ShutDown()

    End Sub

    ''' <summary>
    ''' Reports the UI-thread exception and then ends that thread's message loop.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal sender As Object, _
                                            ByVal e As ThreadExceptionEventArgs)

        HandleException(e.Exception)
        Application.ExitThread()

    End Sub

    ''' <summary>
    ''' Passes no user and an empty custom message, so the dialog shows the exception's own message
    ''' and the user line is left out of the files.
    ''' </summary>
    Public Sub HandleException(ByVal ex As Exception)

        ReportError(ex, Nothing, "")

    End Sub

    ''' <summary>
    ''' The handlers are removed before exiting, so an error raised during exit is not routed
    ''' through them again.
    ''' </summary>
    Private Sub ShutDown()

        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_CurrentDomain_UnhandledException
        RemoveHandler Application.ThreadException, AddressOf Application_ThreadException
        Application.Exit()

    End Sub

    <STAThread()> _
    Public Sub Main(ByVal args() As String)

        Try

            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_CurrentDomain_UnhandledException
            AddHandler Application.ThreadException, AddressOf Application_ThreadException
            Application.EnableVisualStyles()

            ' With no arguments GetUpperBound returns -1 and the main form runs. "D" opens frmDnD,
            ' and any other first argument is handed to DroppedFile, with the application exiting
            ' if that returns False.
            If args.GetUpperBound(0) > -1 Then
                Select Case args(0)

                    Case "D"

                        Application.Run(New frmDnD)

                    Case Else

                        If Not DroppedFile(args(0), False, "", False, False) Then Application.Exit()

                End Select
            Else
                Application.Run(New frmMain)
            End If

        Catch ex As Exception
            ' Exceptions thrown by Main itself are reported the same way. The Finally block runs
            ' ShutDown on every path, including after Application.Run returns normally.
            HandleException(ex)
        Finally
            ShutDown()
        End Try

    End Sub

End Module
