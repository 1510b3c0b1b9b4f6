' Opens a PDF from a path and reads its first page's text, its metadata and its form fields. From
' them it works out whether the document is a state-approved form, its form ID, a shortened title
' and a court case number split into year, type and sequence. The constructor opens the file and
' runs AnalyzePDF, which fills TextLines and the state-form flag. GetDocData must be called after
' that, since it relies on those lines and on the regular expressions built in the constructor.
' Candidate case numbers come first from form fields, then from text lines, and each goes through
' ParseCaseNumber. FileStampIt draws a filing stamp on one page and can save over the source file.
Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.PDFFile
Imports O2S.Components.PDF4NET.Graphics
Imports O2S.Components.PDF4NET.Graphics.Fonts
Imports System.Text.RegularExpressions
Friend Class DropPDF
    Implements IDisposable
    Private disposedValue As Boolean
    ''' <summary>
    ''' Stays Nothing when the file could not be opened and is set to Nothing on disposal; the
    ''' members that read pages, draw or save need it.
    ''' </summary>
    Private pdfDoc As O2S.Components.PDF4NET.PDFDocument
    Private propDocPath As String
    Private propFileName As String
    ''' <summary>
    ''' Zero means no case number has been accepted; ParseCaseNumber sets year, type and sequence
    ''' together or clears all three.
    ''' </summary>
    Private propCaseYear As Short
    Private propCaseType As String
    Private propCaseSequence As Integer
    Private propCaseNo As String
    Private propPlaintiffName As String
    Private propDefendantName As String
    Private propDocTitle As String
    Private propFormID As String
    Private propPDFDocInfo As PDFDocumentInformation
    Private propHasFormFields As Boolean
    Private propHasText As Boolean
    Private PDFFileInfo As IO.FileInfo
    Private FirstPageText As String
    Private FirstPage As PDFImportedPage
    Private propStateForm As Boolean
    Private StateFormTitle As String = String.Empty
    ''' <summary>
    ''' Holds only the trimmed, non-blank lines of the first page's text, in page order.
    ''' </summary>
    Private propTextLines As List(Of String)
    Private CaseTypeTest As CaseTypes
    Private CaseNoTest As Regex
    Private CaseNoTestSpaces As Regex
    Private FormIDTest As Regex

    Public ReadOnly Property DocPath() As String
        Get
            Return propDocPath
        End Get
    End Property
    Public Property FileName() As String
        Get
            Return propFileName
        End Get
        Set(ByVal value As String)
            propFileName = value
        End Set
    End Property
    Public Property CaseYear() As Short
        Get
            Return propCaseYear
        End Get
        Set(ByVal value As Short)
            propCaseYear = value
        End Set
    End Property
    Public Property CaseType() As String
        Get
            Return propCaseType
        End Get
        Set(ByVal value As String)
            propCaseType = value
        End Set
    End Property
    Public Property CaseSequence() As Integer
        Get
            Return propCaseSequence
        End Get
        Set(ByVal value As Integer)
            propCaseSequence = value
        End Set
    End Property
    Public ReadOnly Property CaseNo() As String
        Get
            ' Built anew on every read from the current year, type and sequence, so it follows any
            ' later parse or property change.
            CaseNo = FormatCaseNumber(propCaseYear, propCaseType, propCaseSequence, Nothing, 0, True)
        End Get
    End Property
    Public Property PlaintiffName() As String
        Get
            Return propPlaintiffName
        End Get
        Set(ByVal value As String)
            propPlaintiffName = value
        End Set
    End Property
    Public Property DefendantName() As String
        Get
            Return propDefendantName
        End Get
        Set(ByVal value As String)
            propDefendantName = value
        End Set
    End Property
    Public Property PDFDocInfo() As PDFDocumentInformation
        Get
            Return propPDFDocInfo
        End Get
        Set(ByVal value As PDFDocumentInformation)
            ' The setter writes through to the open document, so it needs a document that opened
            ' and has not been disposed.
            If pdfDoc.DocumentInformation Is Nothing Then
                pdfDoc.DocumentInformation = New PDFDocumentInformation
            End If
            propPDFDocInfo = value
            pdfDoc.DocumentInformation = value
        End Set
    End Property
    Public Property DocTitle() As String
        Get
            Return propDocTitle
        End Get
        Set(ByVal value As String)
            propDocTitle = value
        End Set
    End Property
    Public Property FormID() As String
        Get
            Return propFormID
        End Get
        Set(ByVal value As String)
            propFormID = value
        End Set
    End Property
    Public Property TextLines() As List(Of String)
        Get
            Return propTextLines
        End Get
        Set(ByVal value As List(Of String))
            propTextLines = value
        End Set
    End Property
    Public Property StateForm() As Boolean
        Get
            Return propStateForm
        End Get
        Set(ByVal value As Boolean)
            propStateForm = value
        End Set
    End Property
    Public ReadOnly Property HasFormFields() As Boolean
        Get
            Return propHasFormFields
        End Get
    End Property
    Public ReadOnly Property HasText() As Boolean
        Get
            Return propHasText
        End Get
    End Property

    ''' <summary>
    ''' Fills the state-form flag, the title, the file name, the form-field flag and TextLines from
    ''' metadata and the first page; the constructor runs it once.
    ''' </summary>
    Private Sub AnalyzePDF()
        If Not propPDFDocInfo Is Nothing Then
            ' The author must equal StateAuthor exactly; the second author string is tried only
            ' when the first does not match.
            propStateForm = propPDFDocInfo.Author = StateAuthor
            If Not propStateForm Then
                propStateForm = propPDFDocInfo.Author = "Office of Child Support Enforcement"
            End If
            propDocTitle = propPDFDocInfo.Title
        End If

        propFileName = IO.Path.GetFileNameWithoutExtension(propDocPath)
        ' All later text searches, including the form ID and case number scans, see only the first
        ' page.
        FirstPage = pdfDoc.Pages(0)
        propHasFormFields = pdfDoc.Form.Fields.Count > 0

        FirstPageText = FirstPage.ExtractText
        propHasText = FirstPageText.Trim.Length > 0
        If propHasText Then
            Dim SplitHolder() As String
            ' Only the exact Environment.NewLine sequence separates lines; each piece is trimmed
            ' and blank ones are dropped.
            SplitHolder = FirstPageText.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

            For i As Integer = 0 To SplitHolder.Count - 1
                If Not String.IsNullOrEmpty(SplitHolder(i).Trim) Then
                    TextLines.Add(SplitHolder(i).Trim)
                End If
            Next
            If Not propStateForm Then
                ' Because the trimmed page text is non-empty, at least one line survives, so
                ' TextLines(0) exists here.
                propStateForm = TextLines(0).Trim.StartsWith(StateFormText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for a case number in three tiers for each field in turn: an exact field name, a name
    ''' containing the phrase, then a value shaped like a case number.
    ''' </summary>
    Private Sub CheckFormFields()
        If HasFormFields Then
            Dim i As Integer
            Dim frmCaseNumber As String
            Dim HasCaseNumField As Boolean = False
            Dim CaseNumFldIndexChg As Boolean = False
            For i = 0 To pdfDoc.Form.Fields.Count - 1

                Select Case pdfDoc.Form.Fields.Item(i).Name.ToLower
                    Case "casenumber", "casenum", "caseno", "caseid", "case number", "page 1 - case number"
                        ' The flag is set even when the value is empty, which turns off tiers two
                        ' and three for every later field; only exact names are still tried.
                        HasCaseNumField = True
                        frmCaseNumber = pdfDoc.Form.Fields.Item(i).Value.ToString
                        If Not String.IsNullOrEmpty(frmCaseNumber) Then
                            ParseCaseNumber(frmCaseNumber)
                            ' The search ends after the first non-empty value is parsed, whether
                            ' or not ParseCaseNumber accepts it.
                            Exit For
                        End If
                End Select

                If Not HasCaseNumField Then
                    ' IndexOf must be above zero, so the phrase counts only when something comes
                    ' before it in the name.
                    If pdfDoc.Form.Fields.Item(i).Name.ToLower.IndexOf("casenumber") > 0 _
                         Or pdfDoc.Form.Fields.Item(i).Name.ToLower.IndexOf("case number") > 0 Then
                        ' When the next field's name, the last field's too, contains "case number", this
                        ' field is passed over. The flag stays set for the rest of the loop, so tiers two
                        ' and three stay off from then on.
                        If i + 1 < pdfDoc.Form.Fields.Count Then
                            If pdfDoc.Form.Fields.Item(i + 1).Name.ToLower.IndexOf("case number") > 0 Then
                                CaseNumFldIndexChg = True
                            End If
                        End If
                        If Not CaseNumFldIndexChg Then
                            HasCaseNumField = True
                            frmCaseNumber = pdfDoc.Form.Fields.Item(i).Value.ToString
                            If Not String.IsNullOrEmpty(frmCaseNumber) Then
                                ParseCaseNumber(frmCaseNumber)
                                Exit For
                            End If
                        End If
                    End If
                End If

                If Not HasCaseNumField And Not CaseNumFldIndexChg Then
                    'Next test the field value itself for a CaseNo pattern
                    If CaseNoTest.IsMatch(pdfDoc.Form.Fields.Item(i).Value.ToString) Then
                        frmCaseNumber = pdfDoc.Form.Fields.Item(i).Value.ToString
                        If Not String.IsNullOrEmpty(frmCaseNumber) Then
                            ParseCaseNumber(frmCaseNumber)
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits a candidate string into year, type and sequence, either from a hyphenated form or by
    ''' scanning digits and letters, then widens the year and checks it and the type.
    ''' </summary>
    Private Sub ParseCaseNumber(ByVal prmCaseNum As String)
        Dim StartNumber As Integer
        Dim EndNumber As Integer
        Dim aryCaseNum As String()
        Dim i As Integer
        Dim IsHypenated As Boolean

        ' Hyphen form: at least three parts, the first all digits and the second without digits.
        ' The third must be digits, with at most one trailing punctuation mark, which is trimmed. A
        ' hyphen at index 0 does not count, and such input goes to the space test instead.
        If prmCaseNum.IndexOf("-") > 0 Then
            Dim LastChar As Char
            aryCaseNum = prmCaseNum.Split(New Char() {"-"c})
            For i = 0 To aryCaseNum.GetUpperBound(0)
                aryCaseNum(i) = aryCaseNum(i).Trim
            Next
            ' Parts are trimmed, so '21 - D - 123456' passes as well as '21-D-123456'.
            IsHypenated = aryCaseNum.Length > 2
            For i = 0 To aryCaseNum(0).Length - 1
                If Not IsNumeric(aryCaseNum(0).Substring(i, 1)) Then
                    IsHypenated = False
                End If
            Next
            If IsHypenated Then
                For i = 0 To aryCaseNum(1).Length - 1
                    If IsNumeric(aryCaseNum(1).Substring(i, 1)) Then
                        IsHypenated = False
                    End If
                Next
            End If
            If IsHypenated Then
                For i = 0 To aryCaseNum(2).Length - 1
                    If Not IsNumeric(aryCaseNum(2).Substring(i, 1)) Then
                        If aryCaseNum(2).Length - 1 = i Then
                            'if single trailing punctuation remove it
                            LastChar = CType(aryCaseNum(2).Substring(i, 1), Char)
                            If Char.IsPunctuation(LastChar) Then
                                aryCaseNum(2) = aryCaseNum(2).TrimEnd(LastChar)
                            Else
                                IsHypenated = False
                            End If
                        Else
                            IsHypenated = False
                        End If
                    End If
                Next
            End If
            If IsHypenated Then
                ' With four or more parts the checks pass but nothing is assigned, and the text
                ' scan below is skipped. The test below then sees the fields' current values; from
                ' a fresh state that is '000', which fails.
                If aryCaseNum.GetUpperBound(0) = 2 Then

                    ' The string is converted implicitly to Short; '21' stays 21 here and is
                    ' widened to a full year further down.
                    propCaseYear = aryCaseNum(0)
                    propCaseType = aryCaseNum(1).ToUpper
                    propCaseSequence = CType(aryCaseNum(2), Integer)
                End If
                'Test for a valid case number
                If Not CaseNoTest.IsMatch(propCaseYear.ToString("00") & propCaseType & propCaseSequence.ToString) Then
                    propCaseYear = 0
                    propCaseType = ""
                    propCaseSequence = 0
                End If
            End If
        ElseIf prmCaseNum.IndexOf(" ") > 0 Then
            ' '21 D 123456' gives three parts joined into '21D123456'. With runs of spaces, empty
            ' parts are dropped before joining. All words are joined, so any leading words stay in
            ' the string.
            aryCaseNum = prmCaseNum.Split(New Char() {" "c})
            'This code needs to address a case no that is spaced like so .... 01 D 888888
            If aryCaseNum.Length = 3 Then
                For i = 0 To aryCaseNum.GetUpperBound(0)
                    aryCaseNum(i) = aryCaseNum(i).Trim
                Next
                prmCaseNum = String.Join("", aryCaseNum)
            Else
                Dim TestCollection As New List(Of String)
                TestCollection = aryCaseNum.ToList
                TestCollection.RemoveAll(Function(p) String.IsNullOrEmpty(p))
                aryCaseNum = TestCollection.ToArray
                prmCaseNum = String.Join("", aryCaseNum)
            End If
        End If

        If Not IsHypenated Then
            ' This path runs only while no year is set, so it never replaces a case number already
            ' held; the hyphen path above does overwrite.
            If propCaseYear = 0 Then
                'Test for a valid case number
                If CaseNoTest.IsMatch(prmCaseNum) Then
                    ' Leading words before the case number are skipped, so the scan starts at its year.
                    prmCaseNum = prmCaseNum.Substring(CaseNoTest.Match(prmCaseNum).Index)
                    'Minimum case sequence 6 digits
                    'Minimum Case type 1 Character
                    'Minimum case year 2 digits
                    For i = 0 To prmCaseNum.Length - 1
                        'get first integer position
                        If Not NumericFunctions.IsNumber(prmCaseNum.Substring(i, 1)) Then
                            ' StartNumber becomes the index of the first non-digit, and EndNumber
                            ' the index of the first digit after it. For '21D123456', StartNumber
                            ' is 2 and EndNumber is 3, giving year 21, type 'D' and sequence
                            ' 123456.
                            If StartNumber = 0 Then
                                StartNumber = i
                            End If
                        Else
                            If StartNumber > 0 Then
                                EndNumber = i
                                Exit For
                            End If
                        End If
                    Next

                    ' At most four year digits are taken; if the type starts later, nothing is
                    ' assigned.
                    If StartNumber <= 4 Then
                        propCaseYear = CType(prmCaseNum.Substring(0, StartNumber), Short)
                        propCaseType = prmCaseNum.Substring(StartNumber, EndNumber - StartNumber).ToUpper.Trim
                        ' Everything from EndNumber to the end of the string is the sequence and
                        ' may be at most six characters; a longer tail clears all three fields.
                        If prmCaseNum.Length - EndNumber <= 6 Then
                            propCaseSequence = CType(prmCaseNum.Substring(EndNumber, prmCaseNum.Length - EndNumber), Integer)
                        Else
                            propCaseYear = 0
                            propCaseType = ""
                            propCaseSequence = 0
                        End If
                    End If
                End If
            End If
        End If
        ' Each rejection below clears year, type and sequence together, so callers need only test
        ' for a year above zero.
        If propCaseYear > 0 Then
            ' A year of 0 to 99 becomes 20yy, or 19yy when 20yy would lie after the current year.
            If propCaseYear < 100 Then
                If 2000 + propCaseYear > Now.Year Then
                    propCaseYear = 1900 + propCaseYear
                Else
                    propCaseYear = 2000 + propCaseYear
                End If
            End If
            'Ooooops, new case number
            If propCaseYear > Now.Year Then
                propCaseYear = 0
                propCaseType = ""
                propCaseSequence = 0
            End If

            If propCaseYear > 0 Then
                ' The type is checked by CaseTypeTest only once the year has been accepted.
                If Not CaseTypeTest.VerifyCaseType(propCaseType) Then
                    propCaseYear = 0
                    propCaseType = ""
                    propCaseSequence = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shortens propDocTitle to the form name. The name starts after 'APPROVED', or else after one
    ''' of two statewide-form phrases. Parenthesised words are dropped, and the name stops at the
    ''' first word holding a digit or at FINAL or REVISED.
    ''' </summary>
    Private Sub ParseStateDocTitle()
        Dim SplitStateTitle() As String
        Dim SubStateTitle As String = String.Empty
        Dim DocTitlePos As Integer
        Dim IsApprovedPos As Integer
        Dim StandardizedFormsPos As Integer
        Dim RevisedFinalFormText As String = String.Empty
        Dim i As Integer

        If Not String.IsNullOrEmpty(propDocTitle.Trim) Then
            'New Premaster Docs are "IL APPROVED"
            '    "Illinois Standardized Forms approved 01/19"
            IsApprovedPos = propDocTitle.ToUpper.IndexOf("APPROVED")
            ' Adding 8, the length of 'APPROVED', moves past the word; when it is absent, -1
            ' becomes 7, which the next test rejects.
            IsApprovedPos = IsApprovedPos + 8
            If IsApprovedPos >= 8 Then
                SubStateTitle = propDocTitle.Substring(IsApprovedPos, propDocTitle.Length - IsApprovedPos)
            Else
                'This code specifically checks for the title "ILLINOIS STATEWIDE FORMS as outlined in the Official Forms 
                'Directory produced by The Illinois Supreme Court_Commission On Access To Justice rev 2018
                StandardizedFormsPos = propDocTitle.ToUpper.IndexOf("ILLINOIS STATEWIDE FORMS")
                If StandardizedFormsPos < 0 Then
                    StandardizedFormsPos = propDocTitle.ToUpper.IndexOf("ILLINOIS STANDARDIZED FORMS")
                    If StandardizedFormsPos >= 0 Then
                        ' 27 is the length of the standardized-forms phrase, so the slice starts
                        ' right after it.
                        StandardizedFormsPos = StandardizedFormsPos + 27
                    End If
                Else
                    ' 24 is the length of the statewide-forms phrase.
                    StandardizedFormsPos = StandardizedFormsPos + 24
                End If
                'Now eating our own tail...This code is to interpret older doc titles vs newer titles
                If StandardizedFormsPos > 0 Then
                    SubStateTitle = propDocTitle.Substring(StandardizedFormsPos, propDocTitle.Length - StandardizedFormsPos)
                End If
            End If
            If Not String.IsNullOrEmpty(SubStateTitle.Trim) Then
                Dim RemovingForm As Boolean = False
                Dim StartPos As Integer = 0
                Dim NumMatches As Regex
                NumMatches = New Regex("[0-9]")
                SplitStateTitle = SubStateTitle.Trim.Split(New Char() {" "c})
                ' A leading '-' separator word is skipped.
                If SplitStateTitle(0) = "-" Then
                    StartPos = 1
                End If
                ' ' - PETITION FOR ORDER (FORM) REVISED' keeps PETITION, FOR and ORDER, drops
                ' '(FORM)' and stops at REVISED, giving ' PETITION FOR ORDER'.
                For i = StartPos To SplitStateTitle.Count - 1
                    If NumMatches.IsMatch(SplitStateTitle(i)) _
                    OrElse SplitStateTitle(i) = "FINAL" _
                    Or SplitStateTitle(i) = "REVISED" Then
                        Exit For
                    Else
                        If Not RemovingForm Then
                            If SplitStateTitle(i).StartsWith("(") Then
                                ' Words from one starting with '(' through one ending with ')' are
                                ' dropped; a single '(...)' word opens and closes at once.
                                RemovingForm = True
                                If SplitStateTitle(i).EndsWith(")") Then
                                    RemovingForm = False
                                End If
                            Else
                                ' Each kept word is prefixed by a space, so the new title begins
                                ' with a space.
                                RevisedFinalFormText = RevisedFinalFormText & " " & SplitStateTitle(i)
                            End If
                        Else
                            If SplitStateTitle(i).EndsWith(")") Then
                                RemovingForm = False
                            End If
                        End If
                    End If
                Next
            End If
            ' When no word was kept, the original title stands.
            If Not String.IsNullOrEmpty(RevisedFinalFormText) Then
                propDocTitle = RevisedFinalFormText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Call after construction. It finds the form ID and, for state forms, shortens the title. It
    ''' then looks for a case number in form fields and, failing that, in the text lines.
    ''' </summary>
    Public Sub GetDocData()
        propFormID = String.Empty
        If propStateForm Then
            If TextLines.Count > 0 Then
                Dim StartPos As Integer
                ' For a last line 'AB-CD 1234.5 Page 1 of 3', StartPos is 13 and the ID becomes
                ' 'AB-CD 1234.5' without the space before 'Page'; the dot cut below leaves 'AB-CD
                ' 1234'.
                StartPos = TextLines(TextLines.Count - 1).IndexOf("Page 1 of")
                If (StartPos > 0) Then
                    propFormID = TextLines(TextLines.Count - 1).Substring(0, StartPos - 1).Trim
                Else
                    ' Otherwise the first two lines are tried; StartPos must be at least 1 so that
                    ' StartPos - 1 is a valid length.
                    For i = 0 To Math.Min(1, TextLines.Count - 1)
                        StartPos = TextLines(i).IndexOf("Page 1 of")
                        If StartPos >= 1 Then
                            propFormID = TextLines(i).Substring(0, StartPos - 1).Trim
                            Exit For
                        End If
                    Next
                    'As last resort, check to see if a regex matches for the end of the form
                    If String.IsNullOrEmpty(propFormID) Then
                        ' Up to the last ten lines are scanned from the bottom up without
                        ' stopping, so the highest matching line among them wins.
                        For i = TextLines.Count - 1 To Math.Max(0, TextLines.Count - 10) Step -1
                            If FormIDTest.IsMatch(TextLines(i)) Then
                                propFormID = TextLines(i)
                            End If
                        Next
                    End If
                End If
            End If
            ParseStateDocTitle()
        ElseIf Not propPDFDocInfo Is Nothing Then
            ' Keywords 'FORM_ID ABC-123.2 OTHER' give 'ABC-123.2': the text after the seven-letter
            ' marker is trimmed and only its first word kept.
            If Not String.IsNullOrEmpty(propPDFDocInfo.Keywords.Trim) Then
                Dim StartPos As Integer
                StartPos = propPDFDocInfo.Keywords.IndexOf("FORM_ID")
                If StartPos > -1 Then
                    StartPos = StartPos + 7
                    propFormID = propPDFDocInfo.Keywords.Substring(StartPos, propPDFDocInfo.Keywords.Length - StartPos).Trim
                    Dim FormIDAry() As String
                    FormIDAry = propFormID.Split(New Char() {" "c})
                    propFormID = FormIDAry(0)
                Else
                    FormID = String.Empty
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(propFormID) Then
            'We do not need the revision value from the formid
            If propFormID.IndexOf(".") > 0 Then
                propFormID = propFormID.Substring(0, propFormID.IndexOf("."))
            End If
        End If
        ' Form fields come first; the text scan below runs only when they produced no accepted
        ' year.
        CheckFormFields()
        If propCaseYear = 0 Then
            For I = 0 To TextLines.Count - 1
                ' The pattern with required separators is tried first. A line is parsed only when
                ' it holds exactly one match, so lines with several candidates are skipped.
                If CaseNoTestSpaces.IsMatch(TextLines(I)) Then
                    Dim matches As MatchCollection
                    matches = CaseNoTestSpaces.Matches(TextLines(I))
                    If matches.Count = 1 Then
                        ParseCaseNumber(matches(0).ToString())
                    End If
                ElseIf CaseNoTest.IsMatch(TextLines(I)) Then
                    Dim matches As MatchCollection
                    matches = CaseNoTest.Matches(TextLines(I))
                    If matches.Count = 1 Then
                        ParseCaseNumber(matches(0).ToString())
                    End If
                End If
                ' Stops at the first line that yields an accepted case number.
                If propCaseYear > 0 Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws a filing stamp at the top right of one page: FILED or E-FILED, the date, an optional
    ''' time, the clerk, the county and an optional ID line.
    ''' </summary>
    Public Sub FileStampIt(ByVal SaveFile As Boolean, _
                            Optional ByVal StampDate As String = "", _
                            Optional ByVal StampTime As String = "", _
                            Optional ByVal StampID As String = "", _
                            Optional ByVal StampSource As String = "", _
                            Optional ByVal SourceID As String = "", _
                            Optional ByVal PageNum As Integer = 0)
        Dim Blue As PDFBrush
        Dim BigBold As PDFFont
        Dim MedBold As PDFFont
        Dim TinyBold As PDFFont
        Dim RegItalic As PDFFont
        Dim RegSmall As PDFFont
        Dim LineTop As Integer
        Dim dteStampDate As String
        Dim dteStampTime As String
        Dim ClerkName As String
        Dim strCounty As String
        Dim StampLine1 As String
        Dim StampLine2 As String

        Dim PageNumToStamp As Integer = PageNum
        ' PageNum is 1-based; 0 and 1 both stamp the first page.
        If PageNum > 0 Then
            PageNumToStamp = PageNum - 1
        End If

        Blue = New PDFBrush(New PDFRgbColor(Drawing.Color.Blue))
        BigBold = New PDFFont(PDFFontFace.Helvetica, 20)
        BigBold.Bold = True
        MedBold = New PDFFont(PDFFontFace.Helvetica, 12)
        MedBold.Bold = True
        RegItalic = New PDFFont(PDFFontFace.Courier, 10)
        RegItalic.Italic = True
        TinyBold = New PDFFont(PDFFontFace.Helvetica, 8)
        TinyBold.Bold = True
        RegSmall = New PDFFont(PDFFontFace.TimesRoman, 6)

        dteStampDate = Date.Today.ToString("MMM dd, yyyy").ToUpper
        dteStampTime = Now.ToShortTimeString
        If Not String.IsNullOrEmpty(StampDate) Then
            dteStampDate = StampDate
        End If
        ' The date string, given or default, is parsed back to a Date under the current culture
        ' and rewritten as 'MMM d yyyy', so StampDate must be parseable.
        dteStampDate = CType(dteStampDate, Date).ToString("MMM d yyyy")
        ' '0' drops the time line. A value ending in 'M' is taken as clock text, and any other
        ' non-empty value is converted to Integer and passed to GetIntlAsFormattedString. Empty
        ' keeps the current time.
        If StampTime <> "0" Then
            If Not String.IsNullOrEmpty(StampTime) Then
                If StampTime.EndsWith("M") Then
                    dteStampTime = StampTime
                Else
                    dteStampTime = GetIntlAsFormattedString(CType(StampTime, Integer), "hh:mmtt")
                End If
            End If
            dteStampTime = CType(dteStampTime, Date).ToString("hh:mmtt")
        Else
            dteStampTime = StampTime
        End If

        StampLine1 = "FILED"
        StampLine2 = ""
        ' Any StampID other than empty or '0' marks an electronic filing and builds the ID line.
        If Not String.IsNullOrEmpty(StampID) And StampID <> "0" Then
            StampLine1 = "E-FILED"
            If StampSource = "JUDICI" And SourceID = "efiling" Then
                StampLine2 = "Judici.com ID #" & StampID.ToString
            Else
                StampLine2 = StampSource & " ID #" & StampID.ToString
            End If
        End If

        Dim CrtSystem As New ARYSFT
        ' Each line is right-aligned at the first page's width minus RightMargin, even when a
        ' later page is stamped. With a time, lines sit at 15, 30 and 45, then the clerk at 65,
        ' the county at 75 and the ID at 90. Without a time, the last three move up by 15.
        LineTop = LineSpace
        '3 lines stamp
        pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(StampLine1, BigBold, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        LineTop = LineTop + LineSpace
        pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(dteStampDate, MedBold, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        If StampTime <> "0" Then
            LineTop = LineTop + LineSpace
            pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(dteStampTime, MedBold, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        End If

        ClerkName = CrtSystem.ClerkName
        ' Names over 23 characters drop the clerk font from 10 to 8.
        If ClerkName.Length > 23 Then RegItalic.Size = 8
        strCounty = CrtSystem.CountyName & " County, IL"

        LineTop = LineTop + 20
        pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(ClerkName, RegItalic, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        LineTop = LineTop + 10
        pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(strCounty, TinyBold, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        ' The ID line is drawn for any non-empty StampID.
        If Not String.IsNullOrEmpty(StampID) Then
            LineTop = LineTop + LineSpace
            pdfDoc.Pages(PageNumToStamp).Canvas.DrawText(StampLine2, RegSmall, Nothing, Blue, pdfDoc.Pages(0).Width - RightMargin, LineTop, 0, PDFTextAlign.TopRight)
        End If

        If SaveFile Then
            ' Saving writes over the source file; without SaveFile the stamp exists only in the
            ' open document.
            pdfDoc.Save(propDocPath)
        End If
    End Sub

    ''' <summary>
    ''' Opens the file and reads the first-page data. If opening fails, TextLines stays empty and
    ''' the flags stay false, so GetDocData then finds nothing to parse.
    ''' </summary>
    Public Sub New(ByVal prmDocPath As String)
        propDocTitle = String.Empty
        propHasText = False
        propHasFormFields = False
        ' Created before AnalyzePDF, which appends to it.
        TextLines = New List(Of String)

        propDocPath = prmDocPath
        ' Any attribute other than Normal, such as read-only, is cleared so that a later save can
        ' overwrite the file.
        If IO.File.GetAttributes(prmDocPath) <> IO.FileAttributes.Normal Then
            IO.File.SetAttributes(prmDocPath, IO.FileAttributes.Normal)
        End If
        Try
            pdfDoc = New PDFDocument(prmDocPath)
        Catch ex As Exception
            ' A file that can't be opened shows why and is left with neither text nor form fields.
            MsgBox(ex.Message)
            Return
        End Try

        'Now set the license key.
        pdfDoc.SerialNumber = PDF4NetActivationCode
        PDFFileInfo = New IO.FileInfo(propDocPath)
        propPDFDocInfo = pdfDoc.DocumentInformation
        ' Unanchored and lazy: two to four digits, an optional separator, one or two letters, an
        ' optional separator, then up to six digits, e.g. '21D123456' or '21-D-123456'.
        CaseNoTest = New Regex("\d{2,4}?[-. ]?[a-zA-Z]{1,2}?[-. ]?\d{1,6}")
        ' Same shape, but each separator is required and may have whitespace around it, e.g. '21 -
        ' D - 123456'.
        CaseNoTestSpaces = New Regex("\d{2,4}\s?[-. ]\s?[a-zA-Z]{1,2}\s?[-. ]\s?\d{1,6}")
        ' One to three capitals, a hyphen, one to three capitals, whitespace followed by a space,
        ' three or four digits, a dot and one or two digits.
        FormIDTest = New Regex("[A-Z]{1,3}[-][A-Z]{1,3}\s \d{3,4}[.]\d{1,2}")

        ' Used by ParseCaseNumber to accept or reject the parsed type.
        CaseTypeTest = New CaseTypes()
        AnalyzePDF()
    End Sub
    ''' <summary>
    ''' Subtracted from the first page's width to place the right end of each stamp line.
    ''' </summary>
    Const RightMargin = 65
    ''' <summary>
    ''' Vertical step between stamp lines.
    ''' </summary>
    Const LineSpace = 15 '.15 inches 15 twips   
    Const PDF4NetActivationCode As String = "PDF4NET-SERIAL-PLACEHOLDER"
    ''' <summary>
    ''' Compared with the start of the first text line when the author does not mark a state form.
    ''' </summary>
    Const StateFormText As String = "This form is approved by the Illinois Supreme Court"
    Const StateAuthor As String = "Commission on Access to Justice"
    ''' <summary>
    ''' After disposal pdfDoc is Nothing, as it is for a file that could not be opened, so the
    ''' object can no longer draw or save.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If pdfDoc IsNot Nothing Then pdfDoc.Dispose()
                pdfDoc = Nothing
                ' Clearing empties the same list that TextLines returned, so callers still holding
                ' it see it empty.
                TextLines.Clear()
            End If
            Me.disposedValue = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
End Class
