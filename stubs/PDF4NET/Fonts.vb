' Stand-in replacement for the commercial PDF4NET library (O2S.Components.PDF4NET), built on
' PdfPig. It holds only the members the program calls.
Namespace O2S.Components.PDF4NET.Graphics.Fonts

    ''' <summary>
    ''' A standard font face at a size in points, drawn with PdfPig's Standard 14 fonts.
    ''' </summary>
    Public Class PDFFont
        Friend ReadOnly Face As PDFFontFace
        Public Property Size As Double
        Public Property Bold As Boolean
        Public Property Italic As Boolean

        Public Sub New(ByVal face As PDFFontFace, ByVal size As Double)
            Me.Face = face
            Me.Size = size
        End Sub
    End Class

    Public Enum PDFFontFace
        Helvetica
        Courier
        TimesRoman
    End Enum

End Namespace
