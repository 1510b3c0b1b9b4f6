Imports System.Reflection
Imports OBVOTIX

''' <summary>
''' Reading a dropped PDF to its case number, form ID and title (DropPDF.GetDocData), refusing a
''' PDF with neither text nor form fields, and the clerk's file stamp (DropPDF.FileStampIt).
''' </summary>
Public Class PdfTests

    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"
    Private Const jmNoTextMsg As String = "The dropped file does not have text or form fields"

    ''' <summary>A DropPDF of the file with GetDocData run, as Submission.DropFile does.</summary>
    Private Function ReadPdf(ByVal prmPath As String) As DropPDF
        Dim objPDF As New DropPDF(prmPath)
        objPDF.GetDocData()
        Return objPDF
    End Function

    Private Sub AssertCase(ByVal prmYear As Short, ByVal prmType As String, ByVal prmSeq As Integer, ByVal prmPDF As DropPDF)
        Assert.Equal(prmYear, prmPDF.CaseYear)
        Assert.Equal(prmType, prmPDF.CaseType)
        Assert.Equal(prmSeq, prmPDF.CaseSequence)
    End Sub

    <Theory>
    <InlineData("Case No. 2019-D-000123")>
    <InlineData("Case No. 19 D 123")>
    Public Sub GetDocData_ReadsTheCaseNumberFromThePageText(ByVal prmLine As String)
        Using objPDF As DropPDF = ReadPdf(PdfFiles.TextPdf("motion.pdf", {"IN THE CIRCUIT COURT", prmLine, "MOTION TO DISMISS"}, , "Motion to Dismiss"))
            Assert.True(objPDF.HasText)
            Assert.False(objPDF.HasFormFields)
            Assert.False(objPDF.StateForm)
            AssertCase(2019, "D", 123, objPDF)
            Assert.Equal("", objPDF.FormID)
            Assert.Equal("Motion to Dismiss", objPDF.DocTitle)
            Assert.Equal("motion", objPDF.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' The state form's ID comes before "Page 1 of" on its last line, without its revision. Its
    ''' title is cut after "approved" to the words up to the first holding a digit, without
    ''' parenthesised runs; when the first word already holds one, the title is kept whole.
    ''' </summary>
    <Theory>
    <InlineData("Illinois Standardized Forms approved 01/19 - Petition for Order (DV) 01/19", "Illinois Standardized Forms approved 01/19 - Petition for Order (DV) 01/19")>
    <InlineData("Illinois Standardized Forms approved - Petition for Order (DV) 01/19", " Petition for Order")>
    Public Sub GetDocData_StateForm_TakesTheFormIDFromTheLastLine_AndCutsTheTitle(ByVal prmTitle As String, ByVal prmDocTitle As String)
        Dim lines() As String = {"IN THE CIRCUIT COURT", "Case Number 2019-OP-000077", "PETITION FOR ORDER OF PROTECTION", "AB-CD 123.4 Page 1 of 2"}
        Using objPDF As DropPDF = ReadPdf(PdfFiles.TextPdf("petition.pdf", lines, "Commission on Access to Justice", prmTitle))
            Assert.True(objPDF.StateForm)
            Assert.Equal("AB-CD 123", objPDF.FormID)
            Assert.Equal(prmDocTitle, objPDF.DocTitle)
            AssertCase(2019, "OP", 77, objPDF)
        End Using
    End Sub

    <Fact>
    Public Sub GetDocData_OtherForm_TakesTheFirstWordAfterFORM_IDInKeywords()
        Using objPDF As DropPDF = ReadPdf(PdfFiles.TextPdf("order.pdf", {"ORDER", "2018-CF-004567"}, , , "FORM_ID XYZ12.3 other"))
            Assert.False(objPDF.StateForm)
            Assert.Equal("XYZ12", objPDF.FormID)
            AssertCase(2018, "CF", 4567, objPDF)
        End Using
    End Sub

    <Fact>
    Public Sub GetDocData_ReadsTheCaseNumberField_OfAFormWithoutText()
        Using objPDF As DropPDF = ReadPdf(PdfFiles.FormPdf("form.pdf", "", "Name", "Pat Doe", "casenumber", "2019-D-000123"))
            Assert.True(objPDF.HasFormFields)
            Assert.False(objPDF.HasText)
            AssertCase(2019, "D", 123, objPDF)
        End Using
    End Sub

    ''' <summary>
    ''' A field named "... case number" is passed over when the next field, here the last one, is
    ''' named so too, and neither is read; the page text's case number is taken instead.
    ''' </summary>
    <Fact>
    Public Sub GetDocData_PassesOverACaseNumberField_WhenTheLastFieldIsOneToo()
        Using objPDF As DropPDF = ReadPdf(PdfFiles.FormPdf("twofields.pdf", "Case No. 2020-F-000456",
                                                            "Plaintiff Case Number", "2019-D-000123", "Defendant Case Number", "2019-D-000123"))
            AssertCase(2020, "F", 456, objPDF)
        End Using
    End Sub

    ''' <summary>ParseCaseNumber's rules, called on a fresh reading of a blank page.</summary>
    <Theory>
    <InlineData("2019-D-000123", 2019, "D", 123)>
    <InlineData("19-dv-123.", 2019, "DV", 123)>
    <InlineData("99-D-123", 1999, "D", 123)>
    <InlineData("19 D 123", 2019, "D", 123)>
    <InlineData("2019  D  000123", 2019, "D", 123)>
    <InlineData("2019D000123", 2019, "D", 123)>
    <InlineData("2099-D-000123", 0, "", 0)>
    <InlineData("2019-ZZ-000123", 0, "", 0)>
    <InlineData("2019D1234567", 0, "", 0)>
    <InlineData("Case No. 19 D 123", 2019, "D", 123)>
    <InlineData("2019-CF", 0, Nothing, 0)>
    <InlineData("05-D-123", 2005, "D", 123)>
    <InlineData("05D000123", 2005, "D", 123)>
    Public Sub ParseCaseNumber_FollowsItsRules(ByVal prmCaseNum As String, ByVal prmYear As Short, ByVal prmType As String, ByVal prmSeq As Integer)
        Using objPDF As New DropPDF(PdfFiles.TextPdf("blank.pdf", {}))
            GetType(DropPDF).GetMethod("ParseCaseNumber", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objPDF, {prmCaseNum})
            AssertCase(prmYear, prmType, prmSeq, objPDF)
        End Using
    End Sub

    ''' <summary>
    ''' Dropped alone (the command line, frmDnD's one-by-one send): refused with a message box, or
    ''' with the reason returned when messages are suppressed.
    ''' </summary>
    <Fact>
    Public Sub DroppedFile_RefusesAPdfWithNeitherTextNorFormFields()
        Dim strBlank As String = PdfFiles.TextPdf("blank.pdf", {})
        Dim strSaved As String = RegistryFunctions.GetSetting(jmAppName, "Config", "REPOSITORYPATH", "")
        Try
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", IO.Path.GetDirectoryName(strBlank) & IO.Path.DirectorySeparatorChar)
            Using TestSupport.AnswerDialogs("OK")
                Assert.False(DropFile.DroppedFile(strBlank, False, "", False, False))
                Assert.Contains(TestSupport.SeenDialogs, Function(s) s.Contains(jmNoTextMsg))
            End Using
            Dim strReason As String = ""
            Assert.False(DropFile.DroppedFile(strBlank, True, strReason, False, False))
            Assert.Equal(jmNoTextMsg, strReason)
            Assert.True(File.Exists(strBlank))

            ' A page of blank lines holds no text, and a damaged file is refused after its reason.
            Dim strDamaged As String = PdfFiles.NewPath("damaged.pdf")
            File.WriteAllText(strDamaged, "not a pdf")
            For Each strFile As String In {PdfFiles.TextPdf("spaces.pdf", {"   ", "   "}), strDamaged}
                strReason = ""
                Using TestSupport.AnswerDialogs("OK")
                    Assert.False(DropFile.DroppedFile(strFile, True, strReason, False, False))
                End Using
                Assert.Equal(jmNoTextMsg, strReason)
            Next
        Finally
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strSaved)
        End Try
    End Sub

    ''' <summary>
    ''' Dropped with others (frmDnD's multi-document send goes through DropFile.DropFiles to
    ''' Submission.DropFiles): one such file refuses the whole batch and nothing is deleted.
    ''' </summary>
    <Fact>
    Public Sub DropFiles_RefusesTheBatch_WhenOneFileHasNeitherTextNorFormFields()
        Dim docs As New Collection
        Dim strLead As String = PdfFiles.TextPdf("lead.pdf", {"Case No. 2019-D-000123"})
        Dim strBlank As String = PdfFiles.TextPdf("blank.pdf", {})
        docs.Add(New EFileDocs With {.OrigLocation = strBlank, .Secured = "N"})
        docs.Add(New EFileDocs With {.OrigLocation = strLead, .Secured = "N"})
        Dim strReason As String = ""
        Using objSubmit As New Submission
            CourtDatabase.SignInSubmission(objSubmit)
            Using TestSupport.AnswerDialogs("Cancel")
                Assert.False(objSubmit.DropFiles(docs, "CLERK", False, strReason))
            End Using
        End Using
        Assert.Equal("One of the files does not have text or form fields", strReason)
        Assert.True(File.Exists(strLead))
        Assert.True(File.Exists(strBlank))
    End Sub

    ''' <summary>
    ''' An e-filing's stamp: E-FILED, the date, the time, the clerk, the county and the source ID
    ''' line, top right on the first page, saved over the file.
    ''' </summary>
    <Fact>
    Public Sub FileStampIt_StampsAnEFilingAndSavesOverTheFile()
        CourtDatabase.SignIn()
        Dim strPath As String = PdfFiles.TextPdf("efiled.pdf", {"MOTION TO DISMISS"}, , "Motion to Dismiss")
        Using objPDF As New DropPDF(strPath)
            objPDF.FileStampIt(True, "2024-03-05", "1430", "98765", "JUDICI", "efiling")
        End Using
        Using objPDF As New DropPDF(strPath)
            Assert.Equal({"E-FILED", "Mar 5 2024", "02:30PM", "MARY SAMPLE, CIRCUIT CLERK", "PRAIRIE County, IL",
                          "Judici.com ID #98765", "MOTION TO DISMISS"}, objPDF.TextLines.ToArray)
            Assert.Equal("Motion to Dismiss", objPDF.DocTitle)
        End Using
    End Sub

    ''' <summary>A filing made at the counter: FILED and the date, with time "0" no time line.</summary>
    <Fact>
    Public Sub FileStampIt_StampsFILED_WithoutATimeLine()
        CourtDatabase.SignIn()
        Dim strPath As String = PdfFiles.TextPdf("filed.pdf", {"ORDER"})
        Using objPDF As New DropPDF(strPath)
            objPDF.FileStampIt(True, "2024-03-05", "0")
        End Using
        Using objPDF As New DropPDF(strPath)
            Assert.Equal({"FILED", "Mar 5 2024", "MARY SAMPLE, CIRCUIT CLERK", "PRAIRIE County, IL", "ORDER"}, objPDF.TextLines.ToArray)
        End Using
    End Sub

End Class
