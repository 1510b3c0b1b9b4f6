Public Module IDE

    ''' <summary>
    ''' True only while a debugger is attached to the program.
    ''' </summary>
    Public Function InIDE() As Boolean
        Return Debugger.IsAttached
    End Function

End Module
