' Stand-in for the PDF viewer control, which this build does not have. It renders no PDF: it shows
' the document's display name and path, and holds the properties frmDocTabs sets.
Namespace OBVOTIXControls

    Public Class JIMASPDFViewer
        Inherits UserControl

        Private lblDocument As Label
        Private propDocumentName As String = ""
        Private propDocumentDisplayName As String = ""

        Public Property UserID As String
        Public Property IsImagingDoc As Boolean
        Public Property AllowFormFill As Boolean
        Public Property AllowSave As Boolean
        Public Property AllowOpen As Boolean
        Public Property AllowPrint As Boolean
        Public Property AllowEmail As Boolean
        Public Property SignatureFile As IO.Stream

        Public Sub New()
            lblDocument = New Label()
            lblDocument.Dock = DockStyle.Fill
            lblDocument.TextAlign = ContentAlignment.MiddleCenter
            Me.Controls.Add(lblDocument)
            Me.BackColor = SystemColors.AppWorkspace
        End Sub

        ''' <summary>The path of the PDF file.</summary>
        Public Property DocumentName As String
            Get
                Return propDocumentName
            End Get
            Set(ByVal value As String)
                propDocumentName = value
                ShowDocument()
            End Set
        End Property

        Public Property DocumentDisplayName As String
            Get
                Return propDocumentDisplayName
            End Get
            Set(ByVal value As String)
                propDocumentDisplayName = value
                ShowDocument()
            End Set
        End Property

        Private Sub ShowDocument()
            lblDocument.Text = propDocumentDisplayName & vbCrLf & propDocumentName & vbCrLf & vbCrLf & "(PDF display is not part of this build.)"
        End Sub

    End Class

End Namespace
