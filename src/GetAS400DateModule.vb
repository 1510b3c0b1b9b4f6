' The program's own module: the court database server's current date and time.

''' <summary>
''' Reads the date and time from the database server, so every workstation files by the same
''' clock.
''' </summary>
Public Module GetAS400DateModule

    ''' <summary>The server's current date (no time part).</summary>
    Public Function GetAS400Date() As Date
        Using dr As New Connection.DataReader
            dr.Connect("Select CURRENT_DATE As SRVDATE")
            dr.Read()
            Return CDate(dr("SRVDATE")).Date
        End Using
    End Function

    ''' <summary>The server's current date and time. The argument is kept for the callers' form.</summary>
    Public Function GetAS400TimeStamp(ByVal prmDatabase As Object) As DateTime
        Using dr As New Connection.DataReader
            dr.Connect("Select LOCALTIMESTAMP As SRVTIME")
            dr.Read()
            Return CDate(dr("SRVTIME"))
        End Using
    End Function

End Module
