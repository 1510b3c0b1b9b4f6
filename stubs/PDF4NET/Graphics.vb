' Stand-in replacement for the commercial PDF4NET library (O2S.Components.PDF4NET), built on
' PdfPig. It holds only the members the program calls.
Namespace O2S.Components.PDF4NET.Graphics

    ''' <summary>
    ''' A solid fill in one colour, used for drawn text.
    ''' </summary>
    Public Class PDFBrush
        Friend ReadOnly Color As PDFRgbColor

        Public Sub New(ByVal color As PDFRgbColor)
            Me.Color = color
        End Sub
    End Class

    Public Class PDFRgbColor
        Friend ReadOnly Color As Drawing.Color

        Public Sub New(ByVal color As Drawing.Color)
            Me.Color = color
        End Sub
    End Class

    Public Enum PDFTextAlign
        TopRight
    End Enum

End Namespace
