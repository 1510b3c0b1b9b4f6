' Test helper: makes the small PDF files the PDF tests drop, with PdfPig's builder or, for an
' AcroForm, a few lines of hand-written PDF.
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

Public Module PdfFiles

    ''' <summary>A new path for name in this run's own temp folder.</summary>
    Public Function NewPath(ByVal prmName As String) As String
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "pdftests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return IO.Path.Combine(strFolder, prmName)
    End Function

    ''' <summary>
    ''' A one-page letter-size PDF holding prmLines top to bottom in 12 point Helvetica (none gives
    ''' a blank page), with the document information given.
    ''' </summary>
    Public Function TextPdf(ByVal prmName As String, ByVal prmLines() As String, Optional ByVal prmAuthor As String = Nothing,
                            Optional ByVal prmTitle As String = Nothing, Optional ByVal prmKeywords As String = Nothing) As String
        Dim strPath As String = NewPath(prmName)
        Using builder As New PdfDocumentBuilder()
            builder.DocumentInformation.Author = prmAuthor
            builder.DocumentInformation.Title = prmTitle
            builder.DocumentInformation.Keywords = prmKeywords
            Dim font As PdfDocumentBuilder.AddedFont = builder.AddStandard14Font(Standard14Font.Helvetica)
            Dim page As PdfPageBuilder = builder.AddPage(612, 792)
            For i As Integer = 0 To prmLines.Length - 1
                page.AddText(prmLines(i), 12, New PdfPoint(72, 600 - 20 * i), font)
            Next
            File.WriteAllBytes(strPath, builder.Build())
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' A one-page PDF whose AcroForm holds text fields given as name, value pairs, and whose page
    ''' shows prmText (none when empty).
    ''' </summary>
    Public Function FormPdf(ByVal prmName As String, ByVal prmText As String, ByVal ParamArray prmNameValues() As String) As String
        Dim strPath As String = NewPath(prmName)
        Dim intFields As Integer = prmNameValues.Length \ 2
        Dim fieldRefs As String = String.Join(" ", Enumerable.Range(6, intFields).Select(Function(n) n & " 0 R"))
        Dim content As String = If(prmText = "", "", "BT /F1 12 Tf 72 720 Td (" & prmText & ") Tj ET")
        Dim objects As New List(Of String) From {
            "<< /Type /Catalog /Pages 2 0 R /AcroForm << /Fields [" & fieldRefs & "] >> >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R /Annots [" & fieldRefs & "] >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>",
            "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream"}
        For i As Integer = 0 To intFields - 1
            objects.Add("<< /Type /Annot /Subtype /Widget /FT /Tx /T (" & prmNameValues(2 * i) & ") /V (" & prmNameValues(2 * i + 1) &
                        ") /Rect [72 " & (600 - 30 * i) & " 300 " & (620 - 30 * i) & "] /P 3 0 R >>")
        Next
        Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            offsets.Add(pdf.Length)
            pdf.Append((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim intXref As Integer = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each intOffset As Integer In offsets
            pdf.Append(intOffset.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & intXref & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(strPath, pdf.ToString(), Text.Encoding.ASCII)
        Return strPath
    End Function

    ''' <summary>The text of a PDF's first page as PdfPig reads it.</summary>
    Public Function PageText(ByVal prmPath As String) As String
        Using doc As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(prmPath)
            Return String.Join(" ", doc.GetPage(1).GetWords().Select(Function(w) w.Text))
        End Using
    End Function

End Module
