' The program's own grid library (not held by the first commit), written anew for this build.
Namespace Grid

    ''' <summary>
    ''' Passed with OBVOTIXGrid.ContextMenuOpening: the row the grid's pop-up menu is opening for.
    ''' </summary>
    Public Class ContextMenuEventArgs
        Inherits EventArgs

        Private propRow As Integer

        Public Sub New(ByVal prmRow As Integer)
            propRow = prmRow
        End Sub

        Public ReadOnly Property Row() As Integer
            Get
                Return propRow
            End Get
        End Property
    End Class

End Namespace
