' Turns one submission into an XML audit document and a row in the GALQUE.SUBMIT queue, and copies
' each attached document into the GALTEMP folder under the configured repository path. The caller
' sets the Submit* properties and fills EFileDocs, then calls CreateSubmission. CreateSubmission
' first moves the filing date to a working day and picks the time, then draws one key that it uses
' as the XML XIDs, the Filing ID and SBMKEY. It then gives each document a sequence ID, saves the
' files, and finally inserts the queue row through WriteToGALQUE. The XmlDocument built in New
' holds a single Submission root, so each instance supports one CreateSubmission call, because
' XmlDocument rejects a second root element.
Imports System.Xml
Imports OBVOTIX.Connection

Friend Class EFile
    Implements IDisposable

    ''' <summary>
    ''' Holds the XML declaration added in New plus the Submission tree built by CreateSubmission,
    ''' and WriteToGALQUE stores its InnerXml as SBMXML.
    ''' </summary>
    Private XmlDoc As XmlDocument
    Private Storage As ImageStorage
    ''' <summary>
    ''' Used only for the queue insert in WriteToGALQUE, and released in Dispose.
    ''' </summary>
    Private adoSUBMIT As New DataReader
    Private adoSUBMITKEY As DataReader

    ''' <summary>
    ''' Relative folder appended to the registry repository path, after a backslash is ensured, to
    ''' form the document target directory.
    ''' </summary>
    Private Const jmEFileLocation As String = "GALTEMP\"

    ''' <summary>
    ''' These values are written as plain integers into SBMREQTYP, and the numbering has gaps and is
    ''' out of order (jmCase is 17, jmLitigant is 20), so any new member needs an unused number.
    ''' </summary>
    Public Enum SubmissionTypes
        jmRemoveAttorney = 1
        jmPTRRequest = 2
        jmAttorney = 3
        jmCase = 17
        jmCharge = 5
        jmChargeAmend = 6
        jmDisposition = 7
        jmEvent = 8
        jmFine = 9
        jmHearing = 10
        jmIncident = 11
        jmLitigant = 20
        jmLitigantAddress = 13
        jmPayment = 14
        jmSentence = 15
        jmCustody = 16
        jmFiling = 18
        jmProposed = 19
        jmSubmitSignature = 21
        jmSubmitDocument = 22
        jmSubmitECitation = 23
        jmSubmitAR = 24
        jmSubmitEService = 25
        jmSubmitProposedSentence = 26
    End Enum

    ''' <summary>
    ''' Written as an integer into SBMSRC through FilingSourceID, and the number 11 is not assigned.
    ''' </summary>
    Public Enum EFilingSource
        jmUnknown = 0
        jmClerk = 1
        jmProsecutor = 2
        jmProbation = 3
        jmPublicDefender = 4
        jmImaging = 5
        jmJudici = 6
        jmi2File = 7
        jmDigiTicket = 8
        jmAPS = 9
        jmECourtFiling = 10
        jmDropBox = 12
    End Enum

    ''' <summary>
    ''' Written as an integer into SBMSTS, but a non-empty assignment always turns the status into
    ''' jmUnderReview inside WriteToGALQUE.
    ''' </summary>
    Public Enum EFileStatus
        jmNew = 1
        jmLocked = 2
        jmUnderReview = 3
        jmCompleted = 4
        jmClerkReview = 5
    End Enum

    Public Enum EFileProcessing
        jmUnknown = 0
        jmFile = 1
        jmAssign = 2
        jmAssignFile = 3
        jmPrintOnly = 4
        jmJudgeAction = 5
        jmJudgeAssign = 6
    End Enum

    Public Enum EFileResultStatus
        jmNone = 0
        jmClerkAccept = 1
        jmPartial = 2
        jmReject = 3
        jmJudgeProcessed = 4
        jmError = 5
        jmWithdrawn = 6
    End Enum

    Public Enum EFilingProcessResultStatus
        jmCancel = 0
        jmProcessed = 1
        jmFailed = 2
        jmPartial = 3
        jmImgCompleted = 4
    End Enum

    Private propSubmitCaseYear As Short
    Public Property SubmitCaseYear() As Short
        Get
            Return propSubmitCaseYear
        End Get
        Set(ByVal Value As Short)
            propSubmitCaseYear = Value
        End Set
    End Property
    Private propSubmitCaseType As String
    Public Property SubmitCaseType() As String
        Get
            Return propSubmitCaseType
        End Get
        Set(ByVal Value As String)
            propSubmitCaseType = Value
        End Set
    End Property
    Private propSubmitCaseSequence As Integer
    Public Property SubmitCaseSequence() As Integer
        Get
            Return propSubmitCaseSequence
        End Get
        Set(ByVal Value As Integer)
            propSubmitCaseSequence = Value
        End Set
    End Property
    Private propSubmitCaseLitigantType As String
    Public Property SubmitCaseLitigantType() As String
        Get
            Return propSubmitCaseLitigantType
        End Get
        Set(ByVal Value As String)
            propSubmitCaseLitigantType = Value
        End Set
    End Property
    Private propSubmitCaseLitigantSequence As Short
    Public Property SubmitCaseLitigantSequence() As Short
        Get
            Return propSubmitCaseLitigantSequence
        End Get
        Set(ByVal Value As Short)
            propSubmitCaseLitigantSequence = Value
        End Set
    End Property

    Private propSubmitLitName As String
    Public Property SubmitLitName() As String
        Get
            Return propSubmitLitName
        End Get
        Set(ByVal Value As String)
            propSubmitLitName = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the filing day as a yyyyMMdd integer, and CalculateFilingDateTime overwrites it with
    ''' the next working day during CreateSubmission.
    ''' </summary>
    Private propSubmitDate As Integer
    Public Property OriginalSubmitDate() As Integer
        Get
            Return propSubmitDate
        End Get
        Set(ByVal Value As Integer)
            propSubmitDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds either a digit string built from GetFilingTime (9:05 is stored as "905") or text that
    ''' already ends in AM or PM, and WriteToGALQUE inserts it through CInt, so AM/PM text there
    ''' would fail the insert.
    ''' </summary>
    Private propSubmitTime As String
    Public Property OriginalSubmitTime() As String
        Get
            ' Text already ending in AM or PM is returned as is, and other digit strings are
            ' formatted. Reading this property before any value is set throws, because EndsWith is
            ' called on Nothing.
            If propSubmitTime.EndsWith("AM") Or propSubmitTime.EndsWith("PM") Then
                Return propSubmitTime
            ElseIf propSubmitTime <> "0000" Then
                Return GetIntlAsFormattedString(CInt(propSubmitTime), "hh:mmtt")
            Else
                Return "12:00 AM"
            End If
        End Get
        Set(ByVal Value As String)
            propSubmitTime = Value
        End Set
    End Property

    Private propSubmissionType As SubmissionTypes
    Public Property SubmissionType() As SubmissionTypes
        Get
            Return propSubmissionType
        End Get
        Set(ByVal Value As SubmissionTypes)
            propSubmissionType = Value
        End Set
    End Property
    Private propFilingSourceID As EFilingSource
    Public Property FilingSourceID() As EFilingSource
        Get
            Return propFilingSourceID
        End Get
        Set(ByVal Value As EFilingSource)
            propFilingSourceID = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string so that SBMMSG is never given Nothing when the caller leaves the
    ''' message unset.
    ''' </summary>
    Private propSubmitMessage As String = ""
    Public Property SubmitMessage() As String
        Get
            Return propSubmitMessage
        End Get
        Set(ByVal Value As String)
            propSubmitMessage = Value
        End Set
    End Property

    Private propUserID As String
    Public Property UserID() As String
        Get
            Return propUserID
        End Get
        Set(ByVal Value As String)
            propUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds EFileDocs items and is read by 1-based index, as Collection requires. A collection
    ''' assigned through the setter is the same object that Dispose later clears.
    ''' </summary>
    Private propEFileDocs As New Collection
    Public Property EFileDocs() As Collection
        Get
            Return propEFileDocs
        End Get
        Set(ByVal Value As Collection)
            propEFileDocs = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the path as repository, then GALTEMP, then the ID with ".gal"; a repository of
    ''' "D:\Repo" and the ID "I42" give "D:\Repo\GALTEMP\I42.gal". It returns False without saving
    ''' when the REPOSITORYPATH setting is blank, and it returns True only when SaveDocument returns
    ''' a non-empty string.
    ''' </summary>
    Private Function SaveFilingDocToGALTEMP(ByVal prmDocLocation As String, ByVal prmDocID As String) As Boolean

        Dim strDestination As String

        SaveFilingDocToGALTEMP = False

        strDestination = RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", "Config", "REPOSITORYPATH", "")

        If Not String.IsNullOrEmpty(strDestination.Trim()) Then

            If Not strDestination.EndsWith("\") Then
                strDestination = strDestination & "\"
            End If

            strDestination = strDestination & jmEFileLocation

            SaveFilingDocToGALTEMP = Not String.IsNullOrEmpty(Storage.SaveDocument(prmDocLocation, strDestination & prmDocID & ".gal", False))

        End If

    End Function

    ''' <summary>
    ''' Hands out the next SBMKEY from the single-row GALQUE.SUBMITKEY counter. A locked row is
    ''' retried up to 50 more times; if every try is locked out, or the table has no row, the result
    ''' stays 0.
    ''' </summary>
    Private Function GetNextSubmitKey() As Integer

        Dim intTries As Integer
        Dim intKey As Integer
        Dim objAdo As New DataReader

        GetNextSubmitKey = 0

        Try
            Do

                Try

                    ' IfNull makes a NULL counter start at key 1. FOR UPDATE holds the row lock
                    ' until the Commit, so two clients cannot read the same value before the update.
                    objAdo.Connect("Begin")
                    objAdo.Connect("Select IfNull(KEYNUM,0) As MAXKEYNUM From GALQUE.SUBMITKEY For Update Of KEYNUM")
                    If objAdo.Read Then
                        intKey = objAdo.GetInteger("MAXKEYNUM") + 1
                        GetNextSubmitKey = intKey
                        ' RRN 1 addresses the table's first physical row, which is the single
                        ' counter row that was locked by the read above.
                        objAdo.Connect("Update GALQUE.SUBMITKEY Set KEYNUM=? Where RRN(GALQUE.SUBMITKEY)=1", intKey)
                    End If
                    ' Any value over 50 ends the loop, so this is the exit once the counter was read,
                    ' or found to have no row.
                    intTries = 51

                Catch ex As RecordLockException
                    ' Only record-lock failures are retried. Any other exception runs the Commit
                    ' and the disposal, then leaves the method.
                    intTries += 1
                Finally
                    ' Runs after every attempt, including a locked one, so each retry starts a
                    ' fresh Begin rather than nesting inside an open transaction.
                    objAdo.Connect("Commit")
                End Try

            Loop Until intTries > 50

        Finally
            If Not objAdo Is Nothing Then
                objAdo.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Starts from the AS400 date and moves forward until it finds a weekday with no STPDAT row of
    ''' type "H". For example, a Saturday start jumps two days to Monday; if Monday is listed, the
    ''' loop moves to Tuesday and checks it again. Because the weekend test repeats each pass, a
    ''' holiday that lands on a Friday carries over to Monday.
    ''' </summary>
    Private Sub CalculateFilingDateTime(Optional ByRef prmDateChange As Boolean = False)

        Dim objAdo As New DataReader
        Dim blnFound As Boolean
        Dim dteOriginal As DateTime
        Dim lngTime As Short
        Dim dteSubmit As DateTime

        blnFound = False

        lngTime = 0
        dteOriginal = GetAS400DateModule.GetAS400Date
        dteSubmit = dteOriginal

        Do Until blnFound = True

            Select Case dteSubmit.DayOfWeek()
                Case DayOfWeek.Sunday
                    dteSubmit = dteSubmit.AddDays(1)
                Case DayOfWeek.Saturday
                    dteSubmit = dteSubmit.AddDays(2)
            End Select

            objAdo.Connect("Select STPCDT From GALCRT.STPDAT Where STPRTP=? and STPCDT = ?", "H", GetDateAsInteger(dteSubmit, "yyyyMMdd"))
            If objAdo.HasRows Then
                blnFound = False
                dteSubmit = dteSubmit.AddDays(1)
            Else
                blnFound = True
            End If

        Loop

        objAdo.Close()
        objAdo.Dispose()
        objAdo = Nothing

        ' A moved date gets time 0, the start of the business day, and sets prmDateChange. The
        ' current time is used only when the filing day is today.
        If dteSubmit <> dteOriginal Then
            lngTime = 0
            prmDateChange = True
        Else
            lngTime = GetFilingTime()
        End If

        propSubmitDate = GetDateAsInteger(dteSubmit, "yyyyMMdd")
        ' The Short becomes an unpadded digit string, so 905 is stored as "905", not "0905".
        propSubmitTime = lngTime

    End Sub

    Private Function GetFilingTime() As Short
        Dim lngHour As Integer
        Dim lngMinute As Integer

        Dim dteCurrTime As DateTime = GetAS400TimeStamp(Nothing)
        lngHour = dteCurrTime.Hour()
        lngMinute = dteCurrTime.Minute()

        ' The hour is not padded but the minute is padded to two digits: 14:30 gives 1430, 9:05
        ' gives 905, and 0:07 gives "007", which becomes 7.
        Return CShort(lngHour.ToString & String.Format("{0:D2}", lngMinute))

    End Function

    ''' <summary>
    ''' Inserts the queue row and returns its key. A prmNewKey of 0 draws a fresh key. A failed
    ''' insert returns 0. Callers treat a result above 0 as success.
    ''' </summary>
    Private Function WriteToGALQUE(ByVal prmStatus As EFileStatus, Optional ByVal prmNewKey As Integer = 0, Optional ByVal prmAssignment As String = "") As Integer

        Dim strXMLDoc As String

        WriteToGALQUE = 0

        Try

            ' CreateSubmission passes the key it already wrote into the XML, so the row and the
            ' document share the same SBMKEY.
            WriteToGALQUE = prmNewKey

            If WriteToGALQUE = 0 Then
                WriteToGALQUE = GetNextSubmitKey()
            End If

            strXMLDoc = XmlDoc.InnerXml

            ' Any non-empty assignment overrides the caller's status with jmUnderReview, which
            ' matches the Approved="N" attribute set by CreateSubmission.
            If Not String.IsNullOrEmpty(prmAssignment) Then
                prmStatus = EFileStatus.jmUnderReview
            End If

            ' The 28 values fill the result, due date, parent key, hearing and archive columns
            ' with zeros, empty strings and "N". The change date and time use today's clock, while
            ' SBMDAT and SBMTIM carry the filing date, which may already have been moved to a
            ' later working day.
            adoSUBMIT.Connect("Insert Into GALQUE.SUBMIT(SBMKEY,SBMREQTYP,SBMSRC,SBMSTS,SBMUSR," &
            "SBMDAT,SBMTIM,SBMYER,SBMTYP,SBMSEQ,SBMLTP,SBMLIT,SBMMSG,SBMXML,SBMRES,SBMRTNMSG,SBMRTNXML," &
            "SBMASGUSR,SBMDUEDAT,SBMRESDAT,SBMPARKEY,SBMHRGDTS,SBMHRGTMS,SBMACVFLG,SBMACVDAT,SBMCHGUSR," &
            "SBMCHGDAT,SBMCHGTIM) Values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
            WriteToGALQUE, CInt(propSubmissionType), CInt(propFilingSourceID), CInt(prmStatus), propUserID,
            propSubmitDate, CInt(propSubmitTime), propSubmitCaseYear, propSubmitCaseType, propSubmitCaseSequence,
            propSubmitCaseLitigantType, propSubmitCaseLitigantSequence, propSubmitMessage, strXMLDoc,
            0, "", "", prmAssignment, 0, 0, 0, 0, 0, "N", 0, propUserID, GetDateAsInteger(Date.Today, "yyyyMMdd"), GetFilingTime())

        Catch ex As Exception
            ' Any failure, including one while drawing the key, makes the caller see 0 and treat
            ' the submission as not written.
            WriteToGALQUE = 0
        End Try

    End Function

    ''' <summary>
    ''' Create the in house audit trail and the submit file for the e-filing process and routine
    ''' </summary>
    ''' <param name="prmSubmitType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateSubmission(ByVal prmSubmitType As SubmissionTypes, Optional ByVal prmDescription As String = "", Optional ByVal prmAssignment As String = "") As Boolean

        Dim xmlSBM, xmlCaseElement, xmlFiling, xmlLitRS, xmlrsn, xmlDocElement As XmlElement
        Dim objGenSeq As GENSEQ
        Dim intNextEDocKey As Integer
        Dim strDocID As String
        Dim intDocCount As Integer
        Dim objDoc As EFileDocs
        Dim strComputerName As String
        Dim blnDateChange As Boolean

        blnDateChange = False
        ' Must run first, because it sets propSubmitDate and propSubmitTime, which the
        ' RecordSheet, the Filing attributes and the queue insert all read.
        CalculateFilingDateTime(blnDateChange)

        ' This single key appears as the Case and Litigant XID, the Filing ID and, through
        ' WriteToGALQUE, as SBMKEY.
        intNextEDocKey = GetNextSubmitKey()

        xmlSBM = XmlDoc.CreateElement("Submission")

        If prmDescription <> "" Then
            xmlSBM.SetAttribute("Description", prmDescription)
        End If

        xmlSBM.SetAttribute("Type", "SUBMIT_FILING")

        ' The Approved and Processing attributes appear only when an assignment is given, and the
        ' same assignment later forces the queue status to jmUnderReview.
        If Not String.IsNullOrEmpty(prmAssignment) Then
            xmlSBM.SetAttribute("Approved", "N")
            xmlSBM.SetAttribute("Processing", EFileProcessing.jmAssign)
        End If

        strComputerName = DropBoxSubs.CleanUpString(System.Environment.MachineName)

        xmlSBM.SetAttribute("ComputerName", strComputerName)
        xmlSBM.SetAttribute("WindowsID", WindowsUser.GetUserID)

        ' Becomes the document element after the declaration. The tree below it nests as Case,
        ' then Litigant, and under Litigant the RecordSheets followed by Filing with one Document
        ' per file.
        XmlDoc.AppendChild(xmlSBM)

        xmlCaseElement = XmlDoc.CreateElement("Case")
        xmlCaseElement.SetAttribute("XID", intNextEDocKey.ToString())
        xmlCaseElement.SetAttribute("MASYER", propSubmitCaseYear.ToString())
        xmlCaseElement.SetAttribute("MASTYP", propSubmitCaseType)
        xmlCaseElement.SetAttribute("MASSEQ", propSubmitCaseSequence.ToString())


        xmlSBM.AppendChild(xmlCaseElement)

        xmlLitRS = XmlDoc.CreateElement("Litigant")
        xmlLitRS.SetAttribute("XID", intNextEDocKey.ToString())
        xmlLitRS.SetAttribute("MASLTP", propSubmitCaseLitigantType)
        xmlLitRS.SetAttribute("MASLIT", propSubmitCaseLitigantSequence.ToString())
        xmlLitRS.SetAttribute("MASNAM", propSubmitLitName)
        xmlCaseElement.AppendChild(xmlLitRS)

        ' Only a jmFiling submission gets record-sheet entries, one per document, with RECAUT set
        ' to the document's FilingType when it is positive and "0" otherwise, and RECRES always
        ' "4".
        If prmSubmitType = SubmissionTypes.jmFiling Then

            For intDocCount = 1 To propEFileDocs.Count

                objDoc = propEFileDocs.Item(intDocCount)

                xmlrsn = XmlDoc.CreateElement("RecordSheet")

                xmlrsn.SetAttribute("RECLDT", propSubmitDate.ToString())
                xmlrsn.SetAttribute("RECTXT", objDoc.DocDesc & " Filed")
                If objDoc.FilingType > 0 Then
                    xmlrsn.SetAttribute("RECAUT", objDoc.FilingType.ToString())
                Else
                    xmlrsn.SetAttribute("RECAUT", "0")
                End If
                xmlrsn.SetAttribute("RECRES", "4")

                xmlLitRS.AppendChild(xmlrsn)

            Next

        End If

        ' Supplies the EDOCID numbers for the document IDs below, and is disposed once the queue
        ' row has been written.
        objGenSeq = New GENSEQ()

        xmlFiling = XmlDoc.CreateElement("Filing")

        xmlFiling.SetAttribute("ID", intNextEDocKey.ToString())

        ''The fields needed when submitting a document.
        ''
        ''WARNING::::
        ''Do not remove these fields please
        xmlFiling.SetAttribute("FromARN", "0")
        xmlFiling.SetAttribute("Date", propSubmitDate.ToString())
        xmlFiling.SetAttribute("Time", propSubmitTime)
        xmlLitRS.AppendChild(xmlFiling)

        For intDocCount = 1 To propEFileDocs.Count()

            ' Each document draws its own sequence number, so sequence 42 gives "I42", which is
            ' used both as the Document XID and as the saved file name.
            strDocID = "I" & objGenSeq.GetNextSequence("EDOCID").ToString()

            objDoc = propEFileDocs.Item(intDocCount)

            xmlDocElement = XmlDoc.CreateElement("Document")
            xmlDocElement.SetAttribute("XID", strDocID)
            xmlDocElement.SetAttribute("Title", objDoc.DocDesc)
            xmlDocElement.SetAttribute("Secured", objDoc.Secured)
            xmlFiling.AppendChild(xmlDocElement)
            ' The first failed save ends the method with False before any queue row is written,
            ' and files saved earlier in the loop stay in GALTEMP.
            If Not SaveFilingDocToGALTEMP(objDoc.OrigLocation(), strDocID) Then
                Return False
            End If

        Next

        ''Puts in e-File information so it can be put in the database.
        Dim blnReturn As Boolean = WriteToGALQUE(EFileStatus.jmNew, intNextEDocKey, prmAssignment) > 0

        objGenSeq.Dispose()

        Return blnReturn

    End Function

    ''' <summary>
    ''' The declaration must be appended before CreateSubmission adds the Submission root, so that
    ''' it comes first in InnerXml. Storage is created here because SaveFilingDocToGALTEMP needs it,
    ''' and Dispose releases it.
    ''' </summary>
    Public Sub New()
        Storage = New ImageStorage()
        XmlDoc = New XmlDocument()
        XmlDoc.AppendChild(XmlDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8"""))
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set even when disposing is False, so any later call skips all cleanup,
        ' whichever way the first call came in.
        If Not Me.disposedValue Then
            If disposing Then
                adoSUBMIT.Dispose()
                If propEFileDocs IsNot Nothing Then
                    ' This clears the same Collection object the caller reached through EFileDocs,
                    ' so that caller's reference is emptied too.
                    propEFileDocs.Clear()
                    propEFileDocs = Nothing
                End If
                Storage.Dispose()
                Storage = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
