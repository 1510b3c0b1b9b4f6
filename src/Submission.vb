' Submits dropped PDF documents to the court as e-filings. For each document it works out the case
' and litigant, from data read out of the PDF, from a criminal case's single litigant, or by
' asking the user through OpenForms.CaseAndLitigant. It then names and classifies the document,
' first by its form ID and, failing that, by matching its title against file code keywords. It can
' also find the judge, and finally builds an EFile holding EFileDocs and calls CreateSubmission.
' The fields DocumentName, FileCode and FileSecure are shared scratch state: ValidateFormID,
' LookUpFilingType and GetDocumentName write them, and the Drop methods read them straight after,
' so GetDocumentName must run for each document before those fields are copied. The database
' connection is opened lazily on the first drop and closed in Dispose.
Imports OBVOTIX.Database.Database
''' <summary>
''' One instance owns one database connection, so reusing an instance across drops avoids logging in
''' and checking the license again.
''' </summary>
Friend Class Submission
    Implements IDisposable
    Dim disposedValue As Boolean
    ''' <summary>
    ''' Created unopened in New, opened by CheckLoggedIn and closed and released in Dispose.
    ''' </summary>
    Dim AS400 As OBVOTIX.Connection.Database
    ''' <summary>
    ''' Caches a successful login together with the license check, so later calls skip both.
    ''' </summary>
    Dim LoggedIn As Boolean
    ''' <summary>
    ''' Set from FORMNAME, FCDESC or the PDF file name, and always passed through
    ''' DropBoxSubs.CleanUpString by GetDocumentName at the end.
    ''' </summary>
    Dim DocumentName As String
    ''' <summary>
    ''' EVTCOD of the matched file code, or 0 when neither the form ID nor the title matched.
    ''' </summary>
    Dim FileCode As Integer
    ''' <summary>
    ''' SECURE of the matched file code. It is "N" when the form ID did not match, and the Drop
    ''' methods raise "N" to "I" when the caller marks the document secured.
    ''' </summary>
    Dim FileSecure As String

    ''' <summary>
    ''' Returns True only when the connection opened and DropBoxSubs.HasLicense accepted it. If the
    ''' open fails, LoggedIn stays False and the next call tries again.
    ''' </summary>
    Private Function CheckLoggedIn() As Boolean
        If Not LoggedIn Then
            If AS400.Open("YOUR_DB_USER", "YOUR_DB_PASSWORD", False) Then
                LoggedIn = True
                ' The login only counts when the license check also passes; otherwise the next
                ' call reopens and checks again.
                LoggedIn = DropBoxSubs.HasLicense(AS400)
            End If
        End If
        Return LoggedIn
    End Function

    ''' <summary>
    ''' Turns a title into search terms: lowercase, split on spaces, then blank out numeric tokens
    ''' and stop words. For example, "Motion to Dismiss 2 Filed" gives motion, to, dismiss, 2,
    ''' filed; "to", "2" and "filed" are blanked, so the result is {"motion", "dismiss"}.
    ''' </summary>
    Private Function FilterOutWords(prmInput As String) As String()
        ' The first entry carries a leading space; the comparison below trims both sides, so it
        ' still matches "a".
        Dim strWordList As String = " a/an/and/as/at/but/by/filed/for/from/if/in/into/is/nor/of/off/on/once/onto/or/over/past/said/so/the/than/that/till/to/up/upon/with/when/yet"
        Dim aryWordsToFilterOut() As String
        Dim i, n As Integer
        Dim strInput As String = prmInput
        ' Splitting on a single space turns runs of spaces into empty entries, which the final
        ' filter drops.
        Dim aryParts() As String = strInput.Trim.ToLower.Split(" ")
        strInput = String.Empty
        If aryParts.Count > 0 Then
            aryWordsToFilterOut = strWordList.Split("/")
            For i = 0 To aryParts.Count - 1
                strInput = aryParts(i).Trim
                ' IsNumeric removes case numbers, years and counts, since they are not file code
                ' keywords.
                If IsNumeric(strInput) Then
                    aryParts(i) = ""
                ElseIf strInput = "filed" Then
                    aryParts(i) = ""
                Else
                    For n = 0 To aryWordsToFilterOut.Count - 1
                        If strInput.Trim = aryWordsToFilterOut(n).Trim Then
                            aryParts(i) = ""
                            Exit For
                        End If
                    Next
                End If
            Next
            Array.Clear(aryWordsToFilterOut, 0, aryWordsToFilterOut.GetUpperBound(0))
            ' Keeps only the entries not blanked above, in their original order.
            Return (From w As String In aryParts Where Not String.IsNullOrWhiteSpace(w)).ToArray
        End If
        Return aryParts
    End Function

    ''' <summary>
    ''' Returns True when an active e-file code in this office's image group has a form ID equal to
    ''' prmFormID once the stored ID is cut at its first dot. On a match it sets FileCode,
    ''' FileSecure and DocumentName.
    ''' </summary>
    Private Function ValidateFormID(prmFormID As String) As Boolean
        Dim rdr As OBVOTIX.Connection.DataReader
        Dim blnValid As Boolean
        Dim strFormID As String
        Dim strGrpID As String

        blnValid = False
        ' The group comes from the OFFICE setting, with "0" when the setting is absent.
        strGrpID = DropBoxSubs.GetImgGrp(CShort(RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "OFFICE", "0")))

        rdr = New OBVOTIX.Connection.DataReader()
        ' LIKE prefix narrows the rows in SQL; the exact check below then rejects longer IDs, so
        ' "AB12" matches the stored "AB12.1" but not "AB123".
        rdr.Connect("Select IFC.EVTCOD,IFC.SECURE, IF.FORMID,IF.FORMNAME from GALIMG.IMGFILECODES as IFC Join GALIMG.IMGFORMIDS AS IF ON IFC.IMGFCID = IF.IMGFCID Where IFC.ACTIVEFLG = 'Y' AND IFC.EFILECODE > 0 AND IF.GRPID = ? AND IF.FORMID LIKE ? ORDER BY FCDESC",
                    strGrpID, prmFormID & "%")
        While rdr.Read
            strFormID = rdr.GetString("FORMID")
            ' A dot at position 0 is kept, so only a suffix after a real ID is removed.
            If strFormID.IndexOf(".") > 0 Then
                strFormID = strFormID.Substring(0, strFormID.IndexOf("."))
            End If
            ' Every matching row overwrites the fields, so the last match in FCDESC order wins.
            If strFormID = prmFormID Then
                blnValid = True
                FileCode = rdr.GetInteger("EVTCOD")
                FileSecure = rdr.GetString("SECURE")
                DocumentName = rdr.GetString("FORMNAME")
            End If
        End While
        rdr.Dispose()
        Return blnValid
    End Function

    ''' <summary>
    ''' Returns the FCDESC of a file code whose KEYWORDS fit the cleaned title and whose CASETYPES
    ''' contains prmCaseType. It sets FileCode and FileSecure for that code, or returns an empty
    ''' string and leaves them untouched. Titles of four characters or fewer are not searched.
    ''' </summary>
    Private Function LookUpFilingType(prmTextToFind As String, prmCaseType As String) As String
        Dim strSql, strNewWords As String
        Dim strFilingtypeFound As String
        Dim aryTextToFind As String()
        Dim aryKeyWords As String()
        Dim rdr As OBVOTIX.Connection.DataReader
        Dim i, x, y, FoundCnt As Integer
        Dim InnerFoundCnt As Integer
        Dim lstParms As List(Of Object)

        strFilingtypeFound = String.Empty
        If prmTextToFind.Length > 4 Then
            rdr = New OBVOTIX.Connection.DataReader
            strNewWords = DropBoxSubs.CleanUpString(prmTextToFind)
            If Not String.IsNullOrEmpty(strNewWords.Trim) Then
                aryTextToFind = FilterOutWords(strNewWords)
                If aryTextToFind.Count = 0 Then
                    ' If every word was filtered out, splitting on a null character normally
                    ' yields a one-element array holding the whole cleaned text, so the
                    ' single-term search below runs on it.
                    aryTextToFind = strNewWords.Split(ChrW(0))
                End If
                Try
                    ' A single term is looked up as an exact KEYWORDS value first, then as a
                    ' KEYWORDS prefix.
                    If aryTextToFind.Count = 1 Then
                        'Try to find exact text
                        rdr.Connect("Select FCDESC,EVTCOD,SECURE,RSENTRY,KEYWORDS from GALIMG.IMGFILECODES Where ACTIVEFLG = 'Y' AND EFILECODE > 0 And CASETYPES LIKE ? AND KEYWORDS = ? ORDER BY FCDESC",
                                    "%" & prmCaseType & "%", aryTextToFind(0).Trim)
                        If Not rdr.HasRows Then
                            'Try to find partial text
                            rdr.Connect("Select FCDESC,EVTCOD,SECURE,RSENTRY,KEYWORDS from GALIMG.IMGFILECODES Where ACTIVEFLG = 'Y' AND EFILECODE > 0 And CASETYPES LIKE ? AND KEYWORDS like ? ORDER BY FCDESC",
                                        "%" & prmCaseType & "%", aryTextToFind(0).Trim & "%")
                        End If
                    Else
                        ' Several terms build one "KEYWORDS like ?" clause per term, each with a
                        ' matching %term% parameter, ANDed together. For motion and dismiss this
                        ' gives "And CASETYPES LIKE ? And KEYWORDS like ? and KEYWORDS like ?".
                        strSql = " And CASETYPES LIKE ? And"
                        lstParms = New List(Of Object) From {"%" & prmCaseType & "%"}
                        For i = 0 To aryTextToFind.GetUpperBound(0)
                            If Not String.IsNullOrEmpty(aryTextToFind(i).Trim) Then
                                strSql &= " KEYWORDS like ? and"
                                lstParms.Add("%" & aryTextToFind(i).Trim & "%")
                            End If
                        Next
                        ' Removes the trailing "and" that the loop leaves after the last term;
                        ' Trim then drops the space before it.
                        strSql = strSql.Substring(0, strSql.Length - 3).Trim
                        rdr.Connect("Select FCDESC,EVTCOD,SECURE,RSENTRY,KEYWORDS from GALIMG.IMGFILECODES Where ACTIVEFLG = 'Y' AND EFILECODE > 0 " & strSql & " Order by FCDESC", lstParms.ToArray)
                        ' When no row has all the terms, the search is retried accepting rows that
                        ' contain any one of them.
                        If Not rdr.HasRows Then
                            strSql = " And CASETYPES LIKE ? And ("
                            lstParms = New List(Of Object) From {"%" & prmCaseType & "%"}
                            For i = 0 To aryTextToFind.GetUpperBound(0)
                                If Not String.IsNullOrEmpty(aryTextToFind(i).Trim) Then
                                    strSql &= " KEYWORDS like ? or"
                                    lstParms.Add("%" & aryTextToFind(i).Trim & "%")
                                End If
                            Next
                            ' Drops the trailing "or". The OR terms are parenthesised, so the
                            ' active, e-file and case type filters hold for each of them.
                            strSql = strSql.Substring(0, strSql.Length - 2).Trim & ")"
                            rdr.Connect("Select FCDESC,EVTCOD,SECURE,RSENTRY,KEYWORDS from GALIMG.IMGFILECODES Where ACTIVEFLG = 'Y' AND EFILECODE > 0 " & strSql & " Order by FCDESC", lstParms.ToArray)
                        End If
                    End If
                    ' Because FoundCnt starts at 0 and InnerFoundCnt is never negative, the first
                    ' row in FCDESC order whose first "/" keyword equals the first search term is
                    ' accepted. Rows with any other first keyword are passed over.
                    If rdr.HasRows Then
                        FoundCnt = 0
                        While rdr.Read
                            ' KEYWORDS is stored as a "/" separated list, for example
                            ' "motion/dismiss".
                            aryKeyWords = rdr.GetString("KEYWORDS").Split("/")
                            If aryKeyWords(0) = aryTextToFind(0) Then
                                If FoundCnt < aryKeyWords.Count Then
                                    InnerFoundCnt = 0
                                    For y = 0 To aryTextToFind.Count - 1
                                        ' Counts the pairs of search term and keyword that are
                                        ' equal after trimming.
                                        For x = 0 To aryKeyWords.Count - 1
                                            If aryTextToFind(y).Trim = aryKeyWords(x).Trim Then
                                                InnerFoundCnt += 1
                                            End If
                                        Next
                                    Next
                                End If
                                If InnerFoundCnt >= FoundCnt Then
                                    If String.IsNullOrEmpty(strFilingtypeFound.Trim) Then
                                        strFilingtypeFound = rdr.GetString("FCDESC")
                                    End If
                                    FileCode = rdr.GetInteger("EVTCOD")
                                    FileSecure = rdr.GetString("SECURE")
                                    Exit While
                                End If
                            End If
                            If InnerFoundCnt > FoundCnt Then
                                FoundCnt = InnerFoundCnt
                            End If
                        End While
                    End If
                Catch ex As Exception

                End Try
                ' Clears the search terms before the reader is disposed.
                Array.Clear(aryTextToFind, 0, aryTextToFind.Length)
            End If
            rdr.Dispose()
        End If
        Return strFilingtypeFound
    End Function

    ''' <summary>
    ''' Sets DocumentName, FileCode and FileSecure for one PDF. Priority goes to a form ID match,
    ''' then a title keyword match within the case type, and then the PDF file name.
    ''' </summary>
    Private Sub GetDocumentName(prmPDF As DropPDF, prmCaseType As String)
        Dim blnFoundFormID As Boolean = False
        Dim strFiling As String = String.Empty

        If Not String.IsNullOrEmpty(prmPDF.FormID) Then
            blnFoundFormID = ValidateFormID(prmPDF.FormID)
            If blnFoundFormID Then
                strFiling = DocumentName
            End If
        End If
        If Not blnFoundFormID Then
            ' These defaults apply when no form ID matched, because LookUpFilingType leaves the
            ' fields alone when it finds nothing.
            FileCode = 0
            FileSecure = "N"
            If Not String.IsNullOrEmpty(prmPDF.DocTitle) Then
                strFiling = LookUpFilingType(prmPDF.DocTitle, prmCaseType)
            End If
        End If

        ' An empty result from both lookups falls back to the cleaned PDF file name, so
        ' DocumentName is never taken from a stale earlier document.
        If String.IsNullOrEmpty(strFiling) Then
            DocumentName = DropBoxSubs.CleanUpString(prmPDF.FileName)
        Else
            DocumentName = DropBoxSubs.CleanUpString(strFiling)
        End If

    End Sub

    ''' <summary>
    ''' Returns the JDGUSR of the judge for a case and litigant. It prefers the earliest hearing
    ''' dated today or later with a judge who has a user ID, and otherwise uses the assigned judge
    ''' from the criminal or civil case master. It returns an empty string when neither has one.
    ''' </summary>
    Private Function GetJudge(prmCaseYear As Short, prmCaseType As String, prmCaseSequence As Integer, prmLitType As String, prmLitNum As Short) As String
        Dim strCurrentJudge As String
        Dim lngEffectiveDate As Integer
        Dim rdr As OBVOTIX.Connection.DataReader

        strCurrentJudge = String.Empty
        ' Today is turned into a yyyyMMdd integer so it compares numerically with HRGHDT.
        lngEffectiveDate = DateTimeFunctions.GetDateAsInteger(Now().ToShortDateString, Nothing, "yyyyMMdd")

        rdr = New OBVOTIX.Connection.DataReader
        ' Ordering by HRGHDT makes the first row read the nearest upcoming hearing.
        rdr.Connect("Select HRGJDG,HRGHDT,JDGUSR from GALCRT.HRGDTA JOIN GALCRT.ARYJDG ON HRGJDG = JDGNAM WHERE HRGYER = ? AND HRGTYP = ? AND HRGSEQ = ? AND HRGLTP = ? AND HRGLIT = ? AND HRGHDT >= ? AND JDGUSR > '' Order by HRGHDT",
                    prmCaseYear, prmCaseType, prmCaseSequence, prmLitType, prmLitNum, lngEffectiveDate)
        If rdr.HasRows Then
            rdr.Read()
            strCurrentJudge = rdr.GetString("JDGUSR")
        Else
            ' The case type decides which master table holds the assigned judge; anything that is
            ' not criminal intake reads the civil table.
            If TypeOfCase.GetTypeOfCase(prmCaseType) = TypeOfCase.CourtCaseType.ctClerkIntakeCriminal Then
                rdr.Connect("Select MASASGJDG,JDGUSR from GALCRT.MASCRM JOIN GALCRT.ARYJDG ON MASASGJDG = JDGNAM WHERE MASYER = ? AND MASTYP = ? AND MASSEQ = ? AND MASLTP = ? AND MASLIT = ? And JDGUSR > ''",
                            prmCaseYear, prmCaseType, prmCaseSequence, prmLitType, prmLitNum)
            Else
                rdr.Connect("Select MASASGJDG,JDGUSR from GALCRT.MASCIV JOIN GALCRT.ARYJDG ON MASASGJDG = JDGNAM  WHERE MASYER = ? AND MASTYP = ? AND MASSEQ = ? AND MASLTP = ? AND MASLIT = ? AND JDGUSR > ''",
                            prmCaseYear, prmCaseType, prmCaseSequence, prmLitType, prmLitNum)
            End If
            If rdr.HasRows Then
                rdr.Read()
                strCurrentJudge = rdr.GetString("JDGUSR")
            End If
        End If
        rdr.Dispose()
        Return strCurrentJudge
    End Function

    ''' <summary>
    ''' A positive OFFICE setting is used as the filing source value itself; for example, "3" gives
    ''' EFilingSource 3. Zero or a missing setting gives jmDropBox.
    ''' </summary>
    Private Function GetFilingSource() As EFile.EFilingSource
        Dim eSource As EFile.EFilingSource
        Dim strOffice As String

        eSource = EFile.EFilingSource.jmDropBox
        strOffice = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "OFFICE", "0")
        If CShort(strOffice) > 0 Then
            eSource = CInt(strOffice)
        End If
        Return eSource
    End Function

    ''' <summary>
    ''' Submits several documents as one filing on a single case. The case and litigant come only
    ''' from the first document, and each later document is just named, classified and added. It
    ''' returns True only when CreateSubmission succeeds; otherwise prmReturnMsg explains the
    ''' failure, or stays as it was when the user cancelled or login failed.
    ''' </summary>
    Public Function DropFiles(prmDocs As Collection, prmUserID As String, prmAssign As Boolean, ByRef prmReturnMsg As String) As Boolean
        Dim intYear As Short
        Dim strCaseType As String
        Dim intSeq As Integer
        Dim strLitType As String
        Dim intLitNum As Short
        Dim strLitigant As String
        Dim objJIMSCase As JIMSCase
        Dim strAssignedJudge As String
        Dim efNewFiling As EFile
        Dim efNewSubDocument As EFileDocs
        Dim blnGood As Boolean = False
        Dim lstDroppedFiles As New List(Of String)

        If CheckLoggedIn() Then
            strLitType = String.Empty
            strLitigant = String.Empty
            strCaseType = String.Empty
            efNewFiling = New EFile()
            ' prmDocs is a VB Collection, so it is indexed from 1.
            For x As Integer = 1 To prmDocs.Count
                efNewSubDocument = CType(prmDocs(x), EFileDocs)
                Dim strFileName As String = IO.Path.GetFileName(efNewSubDocument.OrigLocation)
                Dim strTempLoc As String = DropBoxSubs.GetTempLocation & strFileName
                ' The original path is recorded before OrigLocation is repointed at the temp copy,
                ' so both can be deleted after success.
                lstDroppedFiles.Add(efNewSubDocument.OrigLocation)
                If IO.File.Exists(efNewSubDocument.OrigLocation) Then
                    ' Working on a temp copy leaves the dropped file untouched until the
                    ' submission has gone through.
                    IO.File.Copy(efNewSubDocument.OrigLocation, strTempLoc, True)
                    efNewSubDocument.OrigLocation = strTempLoc
                End If
                Dim objPDF = New DropPDF(efNewSubDocument.OrigLocation)
                ' A single unreadable document stops the whole batch before anything is submitted.
                If Not objPDF.HasFormFields And Not objPDF.HasText Then
                    prmReturnMsg = "One of the files does not have text or form fields"
                    objPDF.Dispose()
                    Return blnGood

                End If
                objPDF.GetDocData()
                ' Case and litigant are settled once, from the first document, and reused for the
                ' rest.
                If x = 1 Then
                    ' A CaseYear of 0 means the PDF carried no case number, so the user is asked
                    ' for it.
                    If objPDF.CaseYear = 0 Then
                        If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, efNewSubDocument.OrigLocation, False) Then
                            objPDF.Dispose()
                            Return blnGood
                        End If
                    Else
                        intYear = objPDF.CaseYear
                        strCaseType = objPDF.CaseType
                        intSeq = objPDF.CaseSequence
                        objJIMSCase = New JIMSCase(intYear, strCaseType, intSeq)
                        If Not objJIMSCase.JIMSCaseExist Then
                            If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, efNewSubDocument.OrigLocation, False) Then
                                objPDF.Dispose()
                                objJIMSCase.Dispose()
                                Return blnGood
                            End If
                        Else
                            ' Only a criminal intake case with a single litigant is taken without
                            ' asking; several litigants, or any other case type, go to the form to
                            ' pick the litigant.
                            If TypeOfCase.GetTypeOfCase(strCaseType) = TypeOfCase.CourtCaseType.ctClerkIntakeCriminal Then
                                If objJIMSCase.Litigants.Count > 1 Then
                                    If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, efNewSubDocument.OrigLocation, False) Then
                                        objPDF.Dispose()
                                        objJIMSCase.Dispose()
                                        Return blnGood
                                    End If
                                Else
                                    strLitType = objJIMSCase.Litigants(0).LitigantType
                                    intLitNum = objJIMSCase.Litigants(0).LitigantNum
                                    strLitigant = objJIMSCase.Litigants(0).LitName
                                End If
                            Else
                                If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, efNewSubDocument.OrigLocation, False) Then
                                    objPDF.Dispose()
                                    objJIMSCase.Dispose()
                                    Return blnGood
                                End If
                            End If

                        End If
                        objJIMSCase.Dispose()
                    End If
                    ' strAssignedJudge is only looked up when prmAssign is set.
                    If prmAssign Then
                        strAssignedJudge = GetJudge(intYear, strCaseType, intSeq, strLitType, intLitNum)
                    End If

                    With efNewFiling
                        .SubmissionType = EFile.SubmissionTypes.jmFiling
                        ' GetFilingSource reads the OFFICE setting again for the source ID.
                        .FilingSourceID = GetFilingSource()
                        .UserID = prmUserID
                        .SubmitCaseYear = intYear
                        .SubmitCaseType = strCaseType
                        .SubmitCaseSequence = intSeq
                        .SubmitCaseLitigantType = strLitType
                        .SubmitCaseLitigantSequence = intLitNum
                        .SubmitLitName = strLitigant
                    End With
                End If
                Me.DocumentName = ""
                ' Sets the shared fields that the next lines copy onto this document.
                GetDocumentName(objPDF, strCaseType)
                efNewSubDocument.DocDesc = Me.DocumentName

                ' A document the caller marked "Y" is never submitted as unsecured; it gets "I"
                ' instead of the code's "N".
                If Me.FileSecure = "N" And efNewSubDocument.Secured = "Y" Then
                    Me.FileSecure = "I"
                End If

                efNewSubDocument.Secured = Me.FileSecure
                efNewSubDocument.FilingType = Me.FileCode

                efNewFiling.EFileDocs.Add(efNewSubDocument)
                objPDF.Dispose()
            Next

            ' Source files, the dropped ones and their temp copies, are deleted only after a
            ' successful submission, so a failed batch can be dropped again.
            If efNewFiling.CreateSubmission(EFile.SubmissionTypes.jmFiling, "Drag drop filing", strAssignedJudge) Then
                blnGood = True
                prmReturnMsg = "The filing has been submitted to the Circuit Clerk"
                For x As Integer = 1 To prmDocs.Count
                    efNewSubDocument = CType(prmDocs(x), EFileDocs)
                    DropBoxSubs.DeleteFile(efNewSubDocument.OrigLocation)
                    ' lstDroppedFiles is 0-based while the collection is 1-based, hence x - 1.
                    DropBoxSubs.DeleteFile(lstDroppedFiles(x - 1))
                Next
            Else
                prmReturnMsg = "The filing FAILED to be submitted to the Circuit Clerk"
            End If
        End If
        Return blnGood
    End Function

    ''' <summary>
    ''' Submits one PDF as a one-document filing and returns True on success. It reports the outcome
    ''' in a message box, or through prmReturnMsg when prmSuppressMessage is set. If the user
    ''' cancels the case form, nothing is submitted and no message is given.
    ''' </summary>
    Public Function DropFile(prmPDF As DropPDF, prmPath As String, prmUserID As String, prmSuppressMessage As Boolean, prmAssign As Boolean, ByRef prmReturnMsg As String, prmSecured As Boolean) As Boolean
        Dim intYear As Short
        Dim strCaseType As String
        Dim intSeq As Integer
        Dim strLitType As String
        Dim intLitNum As Short
        Dim strLitigant As String
        Dim objJIMSCase As JIMSCase
        Dim efNewSubDocument As EFileDocs
        Dim efNewFiling As EFile
        Dim strAssignedJudge As String
        Dim blnGood As Boolean = False

        strAssignedJudge = String.Empty
        If CheckLoggedIn() Then
            strLitType = String.Empty
            strLitigant = String.Empty
            strCaseType = String.Empty

            prmPDF.GetDocData()
            ' intYear doubles as the success flag: it is set to 0 whenever the case form is
            ' cancelled, which skips the submission below.
            If prmPDF.CaseYear = 0 Then
                If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, prmPath, False) Then
                    intYear = 0
                End If
            Else
                intYear = prmPDF.CaseYear
                ' The case type is trimmed here, unlike in DropFiles.
                strCaseType = prmPDF.CaseType.Trim
                intSeq = prmPDF.CaseSequence
                objJIMSCase = New JIMSCase(intYear, strCaseType, intSeq)
                If Not objJIMSCase.JIMSCaseExist Then
                    If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, prmPath, False) Then
                        intYear = 0
                    End If
                Else
                    If TypeOfCase.GetTypeOfCase(strCaseType) = TypeOfCase.CourtCaseType.ctClerkIntakeCriminal Then
                        If objJIMSCase.Litigants.Count > 1 Then
                            If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, prmPath, False) Then
                                intYear = 0
                            End If
                        Else
                            strLitType = objJIMSCase.Litigants(0).LitigantType
                            intLitNum = objJIMSCase.Litigants(0).LitigantNum
                            strLitigant = objJIMSCase.Litigants(0).LitName
                        End If
                    Else
                        If Not OpenForms.CaseAndLitigant(intYear, strCaseType, intSeq, strLitType, intLitNum, strLitigant, prmPath, False) Then
                            intYear = 0
                        End If
                    End If
                End If
                objJIMSCase.Dispose()
            End If
            If intYear > 0 Then
                GetDocumentName(prmPDF, strCaseType)
                If prmAssign Then
                    strAssignedJudge = GetJudge(intYear, strCaseType, intSeq, strLitType, intLitNum)
                End If

                efNewSubDocument = New EFileDocs
                With efNewSubDocument
                    .OrigLocation = prmPDF.DocPath
                    .DocDesc = DocumentName
                    ' A secured drop raises an unsecured file code to "I"; a code already marked
                    ' otherwise is kept.
                    If Me.FileSecure = "N" And prmSecured Then
                        Me.FileSecure = "I"
                    End If
                    .Secured = Me.FileSecure
                    .FilingType = Me.FileCode
                End With

                efNewFiling = New EFile()
                With efNewFiling
                    .SubmissionType = EFile.SubmissionTypes.jmFiling
                    .FilingSourceID = GetFilingSource()
                    .UserID = prmUserID
                    .SubmitCaseYear = intYear
                    .SubmitCaseType = strCaseType
                    .SubmitCaseSequence = intSeq
                    .SubmitCaseLitigantType = strLitType
                    .SubmitCaseLitigantSequence = intLitNum
                    .SubmitLitName = strLitigant
                    .EFileDocs.Add(efNewSubDocument)
                End With
                ' prmPDF is disposed only when a case was found. When login fails or the form is
                ' cancelled, the caller still holds it.
                prmPDF.Dispose()
                If efNewFiling.CreateSubmission(EFile.SubmissionTypes.jmFiling, "Drag drop filing", strAssignedJudge) Then
                    blnGood = True
                    If Not prmSuppressMessage Then
                        MessageBox.Show("The filing has been submitted to the Circuit Clerk", "Success", MessageBoxButtons.OK)
                    Else
                        prmReturnMsg = "The filing has been submitted to the Circuit Clerk"
                    End If
                    ' Only the dropped file at prmPath is deleted, and only after a successful
                    ' submission.
                    DropBoxSubs.DeleteFile(prmPath)
                Else
                    If Not prmSuppressMessage Then
                        MessageBox.Show("The filing FAILED to be submitted to the Circuit Clerk", "Failed", MessageBoxButtons.OK)
                    Else
                        prmReturnMsg = "The filing FAILED to be submitted to the Circuit Clerk"
                    End If

                End If
            End If
        End If
        Return blnGood
    End Function


    ''' <summary>
    ''' The connection is created but not opened; CheckLoggedIn opens it on the first drop.
    ''' </summary>
    Public Sub New()
        AS400 = New OBVOTIX.Connection.Database(True)
    End Sub
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated Dispose calls do nothing after the first.
        If Not disposedValue Then
            If disposing Then
                If AS400 IsNot Nothing Then
                    ' The connection is closed and released only on an explicit Dispose, not from
                    ' a finalizer.
                    AS400.Close()
                    AS400 = Nothing
                End If
            End If

            disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
