Imports OBVOTIX.Connection

Friend Class GENSEQ
    Implements IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls'

    Private adoGENSEQ As New DataReader

    ''' <summary>
    ''' Increments the named counter, then reads it back, so the first call after 41 returns 42.
    ''' Both run in one transaction: the updated row stays locked until it is read, so another
    ''' client cannot get the same number. When no row matches, nothing is updated and the result is 0.
    ''' </summary>
    Public Function GetNextSequence(ByVal prmSequenceDesc As String) As Integer

        adoGENSEQ.Connect("Begin")
        Try
            adoGENSEQ.Connect("Update GALGEN.GENSEQ set SEQNUM = SEQNUM + 1 " &
            "Where SEQDSC = ?", prmSequenceDesc)
            adoGENSEQ.Connect("SELECT SEQNUM From GALGEN.GENSEQ Where SEQDSC = ?", prmSequenceDesc)

            If adoGENSEQ.HasRows Then
                adoGENSEQ.Read()
                GetNextSequence = adoGENSEQ.GetInteger("SEQNUM")
            End If
        Finally
            adoGENSEQ.Connect("Commit")
        End Try

    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                adoGENSEQ.Close()
                adoGENSEQ.Dispose()
                adoGENSEQ = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
