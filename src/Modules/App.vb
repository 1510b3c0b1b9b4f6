''' <summary>
''' The program's folder and version. A class rather than a module, so that its Path does not hide
''' System.IO.Path from the rest of the program.
''' </summary>
Public NotInheritable Class App

    ''' <summary>
    ''' The program's folder, without a closing separator.
    ''' </summary>
    Public Shared ReadOnly Property Path() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    Public Shared ReadOnly Property InstalledVersionString() As String
        Get
            Return My.Application.Info.Version.ToString(3)
        End Get
    End Property

End Class
