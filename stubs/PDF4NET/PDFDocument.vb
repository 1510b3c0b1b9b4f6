' Stand-in replacement for the commercial PDF4NET library (O2S.Components.PDF4NET), built on
' PdfPig. It holds only the members the program calls.
Imports O2S.Components.PDF4NET.PDFFile
Imports UglyToad.PdfPig.AcroForms
Imports UglyToad.PdfPig.Writer

Namespace O2S.Components.PDF4NET

    ''' <summary>
    ''' A PDF file read into memory, so the file itself is not held open. Pages count from 0.
    ''' Save writes the pages with the text drawn on them and the current DocumentInformation.
    ''' </summary>
    Public Class PDFDocument
        Implements IDisposable

        Private ReadOnly Source As UglyToad.PdfPig.PdfDocument
        Private ReadOnly propPages As New List(Of PDFImportedPage)
        Private ReadOnly propForm As New PDFForm

        Public Property SerialNumber As String
        Public Property DocumentInformation As PDFDocumentInformation

        Public Sub New(ByVal path As String)
            Source = UglyToad.PdfPig.PdfDocument.Open(IO.File.ReadAllBytes(path))
            DocumentInformation = New PDFDocumentInformation
            DocumentInformation.Author = If(Source.Information.Author, "")
            DocumentInformation.Title = If(Source.Information.Title, "")
            DocumentInformation.Keywords = If(Source.Information.Keywords, "")
            For i As Integer = 1 To Source.NumberOfPages
                propPages.Add(New PDFImportedPage(Source, i))
            Next
            Dim acro As AcroForm = Nothing
            If Source.TryGetForm(acro) Then
                For Each field In acro.GetFields()
                    Dim nameValue = field.GetFieldValue()
                    propForm.Fields.Add(New PDFField(If(nameValue.Key, ""), If(nameValue.Value, "")))
                Next
            End If
        End Sub

        Public ReadOnly Property Pages As List(Of PDFImportedPage)
            Get
                Return propPages
            End Get
        End Property

        Public ReadOnly Property Form As PDFForm
            Get
                Return propForm
            End Get
        End Property

        ''' <summary>
        ''' Copies every page and adds what was drawn on each, then writes the
        ''' file, replacing any file at path.
        ''' </summary>
        Public Sub Save(ByVal path As String)
            Using builder As New PdfDocumentBuilder()
                For Each page In propPages
                    page.Canvas.DrawOn(builder, builder.AddPage(Source, page.Number), Source.GetPage(page.Number).Height)
                Next
                If DocumentInformation IsNot Nothing Then
                    builder.DocumentInformation.Author = DocumentInformation.Author
                    builder.DocumentInformation.Title = DocumentInformation.Title
                    builder.DocumentInformation.Keywords = DocumentInformation.Keywords
                End If
                IO.File.WriteAllBytes(path, builder.Build())
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Source.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The document's Author, Title and Keywords; "" where the file has none.
    ''' </summary>
    Public Class PDFDocumentInformation
        Public Property Author As String = ""
        Public Property Title As String = ""
        Public Property Keywords As String = ""
    End Class

    ''' <summary>
    ''' The document's AcroForm: its fields with data, children of field groups included.
    ''' </summary>
    Public Class PDFForm
        Public ReadOnly Property Fields As New List(Of PDFField)
    End Class

    ''' <summary>
    ''' One form field's partial name and its value as text ("" when empty).
    ''' </summary>
    Public Class PDFField
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As String

        Friend Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

End Namespace
