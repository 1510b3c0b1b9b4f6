Public Module App

    ''' <summary>
    ''' The program's folder, without a closing separator.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    Public ReadOnly Property InstalledVersionString() As String
        Get
            Return My.Application.Info.Version.ToString(3)
        End Get
    End Property

    ''' <summary>
    ''' True only while a debugger is attached to the program.
    ''' </summary>
    Public Function InIDE() As Boolean
        Return Debugger.IsAttached
    End Function

End Module
