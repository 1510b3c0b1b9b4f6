' Stand-in replacement for the commercial PDF4NET library (O2S.Components.PDF4NET), built on
' PdfPig. It holds only the members the program calls.
Imports O2S.Components.PDF4NET.Graphics
Imports O2S.Components.PDF4NET.Graphics.Fonts
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

Namespace O2S.Components.PDF4NET.PDFFile

    ''' <summary>
    ''' One page of a PDFDocument. Text drawn on its Canvas is kept until the document is saved.
    ''' </summary>
    Public Class PDFImportedPage
        Private ReadOnly Source As UglyToad.PdfPig.PdfDocument
        Private ReadOnly propCanvas As New PDFPageCanvas

        Friend ReadOnly Number As Integer

        Friend Sub New(ByVal document As UglyToad.PdfPig.PdfDocument, ByVal pageNumber As Integer)
            Source = document
            Number = pageNumber
        End Sub

        ''' <summary>
        ''' Page width in points.
        ''' </summary>
        Public ReadOnly Property Width As Double
            Get
                Return Source.GetPage(Number).Width
            End Get
        End Property

        Public ReadOnly Property Canvas As PDFPageCanvas
            Get
                Return propCanvas
            End Get
        End Property

        ''' <summary>
        ''' The page's text line by line, top to bottom, separated by Environment.NewLine. Letters
        ''' sharing a baseline make one line, read left to right; a gap wider than a quarter of the
        ''' font size between two letters reads as a space.
        ''' </summary>
        Public Function ExtractText() As String
            Dim lines As New List(Of List(Of Letter))
            For Each item In Source.GetPage(Number).Letters.OrderByDescending(Function(l) l.StartBaseLine.Y)
                If lines.Count = 0 OrElse lines.Last()(0).StartBaseLine.Y - item.StartBaseLine.Y > 1 Then
                    lines.Add(New List(Of Letter))
                End If
                lines.Last().Add(item)
            Next
            Return String.Join(Environment.NewLine, lines.Select(AddressOf LineText))
        End Function

        Private Shared Function LineText(ByVal letters As List(Of Letter)) As String
            Dim line As New Text.StringBuilder
            Dim lastEnd As Double
            For Each item In letters.OrderBy(Function(l) l.StartBaseLine.X)
                If line.Length > 0 AndAlso item.StartBaseLine.X - lastEnd > item.PointSize / 4 _
                    AndAlso Not Char.IsWhiteSpace(line.Chars(line.Length - 1)) Then
                    line.Append(" ")
                End If
                line.Append(item.Value)
                lastEnd = item.EndBaseLine.X
            Next
            Return line.ToString
        End Function
    End Class

    ''' <summary>
    ''' Records text drawn on a page; PDFDocument.Save writes it.
    ''' </summary>
    Public Class PDFPageCanvas
        Private ReadOnly Drawn As New List(Of Tuple(Of String, PDFFont, PDFBrush, Double, Double))

        ''' <summary>
        ''' Draws text with its top-right corner at (x, y), measured in points from the page's
        ''' top-left corner (the only alignment the program uses). The pen and angle are not used.
        ''' </summary>
        Public Sub DrawText(ByVal text As String, ByVal font As PDFFont, ByVal pen As Object, ByVal brush As PDFBrush,
                            ByVal x As Double, ByVal y As Double, ByVal angle As Double, ByVal align As PDFTextAlign)
            Drawn.Add(Tuple.Create(text, font, brush, x, y))
        End Sub

        Friend Sub DrawOn(ByVal builder As PdfDocumentBuilder, ByVal page As PdfPageBuilder, ByVal height As Double)
            For Each item In Drawn
                Dim font = item.Item2
                Dim added = builder.AddStandard14Font(Standard14(font))
                Dim letters = page.MeasureText(item.Item1, font.Size, New PdfPoint(0, 0), added)
                Dim width As Double = 0
                Dim ascent As Double = 0
                If letters.Count > 0 Then
                    width = letters.Max(Function(l) l.EndBaseLine.X)
                    ascent = letters.Max(Function(l) l.BoundingBox.Top)
                End If
                Dim colour = item.Item3.Color.Color
                page.SetTextAndFillColor(colour.R, colour.G, colour.B)
                page.AddText(item.Item1, font.Size,
                             New PdfPoint(item.Item4 - width, height - item.Item5 - ascent), added)
                page.ResetColor()
            Next
        End Sub

        Private Shared Function Standard14(ByVal font As PDFFont) As Standard14Font
            Dim style As Integer = If(font.Bold, 1, 0) + If(font.Italic, 2, 0)
            Select Case font.Face
                Case PDFFontFace.Courier
                    Return {Standard14Font.Courier, Standard14Font.CourierBold,
                            Standard14Font.CourierOblique, Standard14Font.CourierBoldOblique}(style)
                Case PDFFontFace.TimesRoman
                    Return {Standard14Font.TimesRoman, Standard14Font.TimesBold,
                            Standard14Font.TimesItalic, Standard14Font.TimesBoldItalic}(style)
                Case Else
                    Return {Standard14Font.Helvetica, Standard14Font.HelveticaBold,
                            Standard14Font.HelveticaOblique, Standard14Font.HelveticaBoldOblique}(style)
            End Select
        End Function
    End Class

End Namespace
