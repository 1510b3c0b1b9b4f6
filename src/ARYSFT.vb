' The program's own class: the court's own record in GALCRT.ARYSFT.

''' <summary>The clerk's name and the county's name, read once when created.</summary>
Friend Class ARYSFT
    Private propClerkName As String = String.Empty
    Private propCountyName As String = String.Empty

    Public ReadOnly Property ClerkName As String
        Get
            Return propClerkName
        End Get
    End Property

    Public ReadOnly Property CountyName As String
        Get
            Return propCountyName
        End Get
    End Property

    Public Sub New()
        Using dr As New Connection.DataReader
            dr.Connect("Select SFTCLKNAM, SFTCTYNAM From GALCRT.ARYSFT")
            If dr.Read() Then
                propClerkName = dr.GetString("SFTCLKNAM").Trim
                propCountyName = dr.GetString("SFTCTYNAM").Trim
            End If
        End Using
    End Sub
End Class
