' The program's data layer (OBVOTIX.Connection), over PostgreSQL: raised when a row lock can't be had.
Namespace Connection

    ''' <summary>A row another session holds locked could not be locked in time.</summary>
    Public Class RecordLockException
        Inherits Exception

        Public Sub New(ByVal prmMessage As String, ByVal prmInner As Exception)
            MyBase.New(prmMessage, prmInner)
        End Sub
    End Class

End Namespace
