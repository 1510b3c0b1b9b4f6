''' <summary>
''' A read-only box that shows a value, such as the filing type on the Edit Form ID dialog.
''' </summary>
Public Class OBVOTIXDataLabel
    Inherits Label

    Public Sub New()
        Me.AutoSize = False
        Me.TextAlign = ContentAlignment.MiddleLeft
    End Sub

End Class
