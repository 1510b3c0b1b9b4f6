Imports System.Data.Odbc
Imports System.Reflection
Imports System.Xml.Linq
Imports OBVOTIX
Imports OBVOTIX.Connection

''' <summary>
''' The program's jobs against the sample court database (tests/data/court.sql): sign-in, filing a
''' dropped PDF, filing-code and judge look-ups, case reading, filing dates, signature-queue locks,
''' form IDs and stored signatures.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Registry application key under which these tests read and write the program's Config and
    ''' Server settings; the port and repository tests depend on writes under this key changing what
    ''' the program itself reads.
    ''' </summary>
    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"
    ''' <summary>
    ''' Lets the reflection helpers below reach private instance methods and fields of Submission
    ''' and EFile, which the tests call directly.
    ''' </summary>
    Private Const jmFlags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Looks up a private method by name alone. Arguments are passed to Invoke as they are, with no
    ''' Visual Basic conversion, so their runtime types must fit the parameters. An exception thrown
    ''' inside the method reaches the test wrapped in TargetInvocationException.
    ''' </summary>
    Private Function CallPrivate(ByVal prmObject As Object, ByVal prmName As String, ByVal ParamArray prmArgs() As Object) As Object
        Return prmObject.GetType().GetMethod(prmName, jmFlags).Invoke(prmObject, prmArgs)
    End Function

    ''' <summary>Column N of the first row of a query, run on the signed-in session.</summary>
    Private Function Scalar(ByVal prmSQL As String, ByVal ParamArray prmValues() As Object) As Object
        ' A DataReader created with no Database runs on whichever session is current. Callers
        ' therefore sign in first.
        Using dr As New DataReader
            ' The values in prmValues fill the query's ? markers in order.
            dr.Connect(prmSQL, prmValues)
            ' The query must name its result column N. With no row the result is Nothing, which is
            ' what the Delete at the end of the WriteToGALQUE test gets back and ignores.
            Return If(dr.Read(), dr("N"), Nothing)
        End Using
    End Function

    ''' <summary>
    ''' SignIn is called first so the Server settings point at the sample database before the fresh
    ''' Database below tries to open.
    ''' </summary>
    <Fact>
    Public Sub Open_SignsInWithTheRightPassword_AndTellsWhyNot()
        CourtDatabase.SignIn()
        Dim db As New Database(True)
        Using TestSupport.AnswerDialogs("OK")
            Assert.False(db.Open(CourtDatabase.SampleUser, "not-the-password", False))
            Assert.Contains(TestSupport.SeenDialogs, Function(s) s.Contains("The user ID or password is not correct."))
            ' Port 1 sends Open to a port where the test expects no database server. This makes
            ' Open fail for a connection reason rather than a password one, and the two messages
            ' must differ.
            RegistryFunctions.SaveSetting(jmAppName, "Server", "PORT", "1")
            Assert.False(db.Open(CourtDatabase.SampleUser, CourtDatabase.SamplePassword, False))
            Assert.Contains(TestSupport.SeenDialogs, Function(s) s.Contains("The court database server could not be reached."))
        End Using
        ' Writes the Server settings again, taking the port from PCJIMS_DB_PORT, so the last Open
        ' reaches the real server.
        CourtDatabase.UseSampleServer()
        Assert.True(db.Open(CourtDatabase.SampleUser, CourtDatabase.SamplePassword, False))
        Using dr As New DataReader
            ' This reader is given no Database, so CURRENT_USER proves the session just opened by
            ' db is the one in use.
            dr.Connect("Select CURRENT_USER As WHO")
            dr.Read()
            Assert.Equal(CourtDatabase.SampleUser, dr.GetString("WHO"))
        End Using
        ' SignIn opens a new session whenever Database.Current is Nothing. Later tests therefore
        ' do not depend on what Close leaves current.
        db.Close()
    End Sub

    ''' <summary>
    ''' Files through a Submission signed in behind the licence check, with prmRepo (given a GALTEMP
    ''' folder) as office 1's repository; the user's settings are put back afterwards. No dialog may
    ''' open. Returns the newest GALQUE.SUBMIT row's reader, on the sample user's session.
    ''' </summary>
    Private Function FileInRepository(ByVal prmRepo As String, ByVal prmFile As Func(Of Submission, Boolean)) As DataReader
        ' The filing writes its encrypted copy under GALTEMP, so the folder must exist before the
        ' drop.
        Directory.CreateDirectory(IO.Path.Combine(prmRepo, "GALTEMP"))
        ' Unset settings are read as "" and "0". The Finally block writes those defaults back
        ' rather than removing the keys.
        Dim strSaved() As String = {RegistryFunctions.GetSetting(jmAppName, "Config", "REPOSITORYPATH", ""), RegistryFunctions.GetSetting(jmAppName, "Config", "OFFICE", "0")}
        Try
            ' The repository path is stored with a trailing separator, the form the program is
            ' given here.
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", prmRepo & IO.Path.DirectorySeparatorChar)
            RegistryFunctions.SaveSetting(jmAppName, "Config", "OFFICE", "1")
            ' AnswerDialogs with no answers records any dialog that opens. The Submission is
            ' disposed before the Finally block restores the user's settings.
            Using objSubmit As New Submission, ans As IDisposable = TestSupport.AnswerDialogs()
                ' The Submission signs in on its own Database as a second user. This is why SignIn
                ' is called again below, before the queue is read.
                CourtDatabase.SignInSubmission(objSubmit)
                Assert.True(prmFile(objSubmit))
                Assert.Empty(TestSupport.SeenDialogs)
            End Using
        Finally
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strSaved(0))
            RegistryFunctions.SaveSetting(jmAppName, "Config", "OFFICE", strSaved(1))
        End Try
        ' Makes the sample user's session current again, so the reader below runs on it.
        CourtDatabase.SignIn()
        Dim dr As New DataReader
        ' The highest SBMKEY is taken as the row just filed, which relies on keys counting up. The
        ' caller owns and disposes the reader. Read's result is not checked, so an empty queue
        ' fails at the first column access.
        dr.Connect("Select * From GALQUE.SUBMIT Order By SBMKEY Desc")
        dr.Read()
        Return dr
    End Function

    ''' <summary>
    ''' A criminal case with one litigant is filed without asking: the queue row holds the case,
    ''' the litigant, the judge of the coming hearing and the filing code of the form ID, and the
    ''' encrypted copy in GALTEMP decrypts back to the PDF.
    ''' </summary>
    <Fact>
    Public Sub DropFile_FilesACriminalCaseWithOneLitigant_WithoutADialog()
        ' The third argument is the PDF's title and the fourth a FORM_ID keyword. The queue row
        ' asserted below records the filing code 501.
        Dim strPdf As String = PdfFiles.TextPdf("motion.pdf", {"IN THE CIRCUIT COURT", "Case No. 2023-CF-000123", "MOTION TO DISMISS"}, ,
                                                "Motion to Dismiss", "FORM_ID CR-102.1")
        ' The repository is the PDF's own folder, so the search for the .gal file below covers
        ' where the filing put it.
        Dim strRepo As String = IO.Path.GetDirectoryName(strPdf)
        ' The bytes are read before the drop because a successful drop removes the original, as
        ' the last assertion checks.
        Dim bytPdf() As Byte = File.ReadAllBytes(strPdf)
        Dim strMsg As String = ""
        ' strMsg comes back holding the message shown for the filing.
        Using dr As DataReader = FileInRepository(strRepo, Function(objSubmit) objSubmit.DropFile(New DropPDF(strPdf), strPdf, "clerk", True, True, strMsg, False))
            Assert.Equal("The filing has been submitted to the Circuit Clerk", strMsg)
            ' Worked example: "Case No. 2023-CF-000123" becomes year 2023, type CF and sequence
            ' 123, with the leading zeros gone, and the single litigant becomes DF 1.
            Assert.Equal("2023 CF 123 DF 1", String.Join(" ", dr("SBMYER"), dr("SBMTYP"), dr("SBMSEQ"), dr("SBMLTP"), dr("SBMLIT")))
            ' The assigned user is the judge GetJudge returns for 2023 CF 123, litigant DF 1.
            Assert.Equal("RSMITH", dr.GetString("SBMASGUSR"))
            Assert.Equal(CInt(EFile.EFileStatus.jmUnderReview), dr.GetInteger("SBMSTS"))
            Dim xml As XDocument = XDocument.Parse(dr.GetString("SBMXML"))
            Assert.Equal("DOE JOHN", xml...<Litigant>.@MASNAM)
            Assert.Equal("501", xml...<RecordSheet>.@RECAUT)
            Assert.Equal("Motion to Dismiss Charges", xml...<Document>.@Title)
            ' The encrypted copy is named after the document's XID and may sit in any subfolder.
            ' Single fails if none or more than one matches.
            Dim strGal As String = Directory.GetFiles(strRepo, "*" & xml...<Document>.@XID & ".gal", SearchOption.AllDirectories).Single
            Dim strBack As String = IO.Path.Combine(strRepo, "back.pdf")
            Using objStorage As New ImageStorage
                ' This DecryptDoc overload writes the plain file to the given path. A
                ' byte-for-byte match proves the copy round-trips.
                objStorage.DecryptDoc(strGal, strBack)
            End Using
            Assert.Equal(bytPdf, File.ReadAllBytes(strBack))
        End Using
        ' A successful drop removes the original PDF from where it was dropped.
        Assert.False(File.Exists(strPdf))
    End Sub

    ''' <summary>
    ''' Several documents as one filing with Assign Judge ticked on the lead: the one queue row goes
    ''' to the judge of the case's coming hearing (as GetJudge gives it), under review.
    ''' </summary>
    <Fact>
    Public Sub DropFiles_AssignsTheJudgeToTheOneSubmission()
        Dim strLead As String = PdfFiles.TextPdf("lead.pdf", {"Case No. 2023-CF-000123", "MOTION TO DISMISS"}, , "Motion to Dismiss")
        Dim docs As New Collection
        ' Secured "N" marks each document as not sealed. The first document added to the
        ' collection is the lead.
        docs.Add(New EFileDocs With {.OrigLocation = strLead, .Secured = "N"})
        docs.Add(New EFileDocs With {.OrigLocation = PdfFiles.TextPdf("more.pdf", {"APPEARANCE"}, , "Appearance"), .Secured = "N"})
        Using dr As DataReader = FileInRepository(IO.Path.GetDirectoryName(strLead), Function(objSubmit) objSubmit.DropFiles(docs, "clerk", True, ""))
            ' Both documents land in the XML of a single queue row rather than one row each.
            Assert.Equal(2, XDocument.Parse(dr.GetString("SBMXML"))...<Document>.Count)
            Assert.Equal("RSMITH", dr.GetString("SBMASGUSR"))
            Assert.Equal(CInt(EFile.EFileStatus.jmUnderReview), dr.GetInteger("SBMSTS"))
        End Using
        ' Only the lead's removal is checked here.
        Assert.False(File.Exists(strLead))
    End Sub

    ''' <summary>
    ''' One word must equal a code's keywords; several must all appear, or failing that any one,
    ''' and the code taken is the first whose first keyword is the first word.
    ''' </summary>
    <Theory>
    <InlineData("Appearance", "CF", "APPEARANCE", 300)>
    <InlineData("Motion to Dismiss 2", "CF", "MOTION TO DISMISS", 501)>
    <InlineData("Motion Hearing", "CM", "MOTION", 500)>
    <InlineData("Subpoena", "CF", "", 0)>
    <InlineData("Evaluation - Psychological", "CM", "", 0)>
    Public Sub LookUpFilingType_FindsTheCodeByTheTitlesWords(ByVal prmTitle As String, ByVal prmCaseType As String, ByVal prmDesc As String, ByVal prmCode As Integer)
        ' Worked example: "Motion Hearing" on CM has no code whose keywords all appear, so any
        ' matching word counts. MOTION (500) is the first code whose first keyword is the title's
        ' first word. "Subpoena" on CF matches nothing and gives "" with FileCode left at 0.
        CourtDatabase.SignIn()
        Using objSubmit As New Submission
            ' Besides returning the code's description, LookUpFilingType records the code in the
            ' private FileCode field, which the next line reads.
            Assert.Equal(prmDesc, CallPrivate(objSubmit, "LookUpFilingType", prmTitle, prmCaseType))
            Assert.Equal(prmCode, GetType(Submission).GetField("FileCode", jmFlags).GetValue(objSubmit))
        End Using
    End Sub

    ''' <summary>
    ''' The three rows cover a case with a coming hearing, a case that falls back to its assigned
    ''' judge, and a case with neither, which gives "".
    ''' </summary>
    <Theory>
    <InlineData(2023, "CF", 123, "RSMITH")>
    <InlineData(2023, "L", 88, "AJONES")>
    <InlineData(2024, "TR", 777, "")>
    Public Sub GetJudge_TakesTheComingHearing_ThenTheAssignedJudge(ByVal prmYear As Short, ByVal prmType As String, ByVal prmSeq As Integer, ByVal prmJudge As String)
        CourtDatabase.SignIn()
        Using objSubmit As New Submission
            ' CShort makes the litigant number a Short. Invoke's default binder will not narrow an
            ' Integer to fit the parameter.
            Assert.Equal(prmJudge, CallPrivate(objSubmit, "GetJudge", prmYear, prmType, prmSeq, "DF", CShort(1)))
        End Using
    End Sub

    ''' <summary>
    ''' Each expected string lists litigant type, number and name, joined by "|" in the order
    ''' JIMSCase returns them. A case number with no record gives "".
    ''' </summary>
    <Theory>
    <InlineData(2024, "D", 12, "PE 1 GREEN ANN|RE 1 GREEN TOM")>
    <InlineData(2023, "CM", 45, "DF 1 ROE RICHARD|DF 2 ROE MARY")>
    <InlineData(2023, "W", 9, "TE 1 OLD HENRY")>
    <InlineData(2023, "CF", 999, "")>
    Public Sub JIMSCase_ReadsTheLitigantsFromTheCasesMasterFile(ByVal prmYear As Short, ByVal prmType As String, ByVal prmSeq As Integer, ByVal prmLitigants As String)
        CourtDatabase.SignIn()
        Using objCase As New JIMSCase(prmYear, prmType, prmSeq)
            ' The case exists exactly when it has litigants in this sample data.
            Assert.Equal(prmLitigants <> "", objCase.JIMSCaseExist)
            Assert.Equal(prmLitigants, String.Join("|", objCase.Litigants.Select(Function(l) l.LitigantType & " " & l.LitigantNum & " " & l.LitName)))
        End Using
        ' Juvenile case 2023 JD 5 checks two other fields: the state's attorney, and the filed
        ' date in MM/dd/yyyy form.
        Using objJuvenile As New JIMSCase(2023, "JD", 5)
            Assert.Equal("KELLY", objJuvenile.StatesAttorney)
            Assert.Equal("06/01/2023", objJuvenile.FiledDate)
        End Using
    End Sub

    ''' <summary>A filing on a holiday moves to the next working day, stamped at midnight.</summary>
    <Fact>
    Public Sub CalculateFilingDateTime_MovesAHolidayForward()
        CourtDatabase.SignIn()
        ' Today is taken from the server's date via GetAS400Date, not the local clock, and made a
        ' yyyyMMdd integer, the form STPCDT stores.
        Dim intToday As Integer = DateTimeFunctions.AsInteger(GetAS400DateModule.GetAS400Date, "yyyyMMdd")
        ' Counting first means the test adds a holiday row only when today has none, and deletes
        ' only the row it added.
        Dim intHolidays As Integer = CInt(Scalar("Select Count(*) As N From GALCRT.STPDAT Where STPRTP = 'H' And STPCDT = ?", intToday))
        Using dr As New DataReader
            ' Inserting a holiday row makes today a holiday, so a filing made now must move
            ' forward.
            If intHolidays = 0 Then dr.Connect("Insert Into GALCRT.STPDAT (STPRTP, STPCDT) Values ('H', ?)", intToday)
            Try
                ' Worked example: if today is a Friday holiday and Monday has no row, the loop
                ' skips Saturday and Sunday and expects Monday.
                Dim dteNext As Date = GetAS400DateModule.GetAS400Date.AddDays(1)
                Do While dteNext.DayOfWeek = DayOfWeek.Saturday OrElse dteNext.DayOfWeek = DayOfWeek.Sunday OrElse
                         CInt(Scalar("Select Count(*) As N From GALCRT.STPDAT Where STPRTP = 'H' And STPCDT = ?", DateTimeFunctions.AsInteger(dteNext, "yyyyMMdd"))) > 0
                    dteNext = dteNext.AddDays(1)
                Loop
                Using objEFile As New EFile
                    ' CalculateFilingDateTime's Boolean parameter is ByRef. Invoke writes the
                    ' value the method set back into args(0).
                    Dim args() As Object = {False}
                    objEFile.GetType().GetMethod("CalculateFilingDateTime", jmFlags).Invoke(objEFile, args)
                    Assert.True(CBool(args(0)))
                    Assert.Equal(DateTimeFunctions.AsInteger(dteNext, "yyyyMMdd"), objEFile.OriginalSubmitDate)
                    ' A filing moved to a later day is stamped at midnight, written as "12:00AM".
                    Assert.Equal("12:00AM", objEFile.OriginalSubmitTime)
                End Using
            Finally
                ' Runs even when an assertion fails, so the sample data keeps no extra holiday.
                If intHolidays = 0 Then dr.Connect("Delete From GALCRT.STPDAT Where STPRTP = 'H' And STPCDT = ?", intToday)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The counter hands out consecutive keys; while another session holds its row, reading it for
    ''' update fails with RecordLockException.
    ''' </summary>
    <Fact>
    Public Sub GetNextSubmitKey_CountsUp_AndALockedCounterRaisesRecordLockException()
        CourtDatabase.SignIn()
        Using objEFile As New EFile
            ' Two calls in a row must hand out consecutive keys. The counter row then holds the
            ' last key handed out.
            Dim intKey As Integer = CInt(CallPrivate(objEFile, "GetNextSubmitKey"))
            Assert.Equal(intKey + 1, CInt(CallPrivate(objEFile, "GetNextSubmitKey")))
            Assert.Equal(intKey + 1, CInt(Scalar("Select KEYNUM As N From GALQUE.SUBMITKEY")))
        End Using
        ' A separate ODBC connection with the same credentials plays the other session, outside
        ' the program's Database.
        Using other As New OdbcConnection(Database.ConnectionString(CourtDatabase.SampleUser, CourtDatabase.SamplePassword))
            other.Open()
            Using tx As OdbcTransaction = other.BeginTransaction(), cmd As New OdbcCommand("Select KEYNUM From GALQUE.SUBMITKEY For Update", other, tx)
                ' Select For Update inside the open transaction holds the counter row's lock until
                ' the rollback below.
                cmd.ExecuteScalar()
                Using dr As New DataReader
                    ' The program's own For Update read of the held row must surface the lock as
                    ' RecordLockException.
                    Assert.Throws(Of RecordLockException)(Sub() dr.Connect("Select IfNull(KEYNUM,0) As MAXKEYNUM From GALQUE.SUBMITKEY For Update Of KEYNUM"))
                End Using
                ' Rolling back releases the row and leaves the counter unchanged.
                tx.Rollback()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LockQ_LocksForEveryone_UnlocksOwnLock_AndClearsOldLocks()
        CourtDatabase.SignIn()
        ' A fresh GUID in the path keeps this run's locks apart from any other rows in the lock
        ' table.
        Dim strDoc As String = "Q\" & Guid.NewGuid.ToString("N") & ".pdf"
        LockQ.LockSigQ(strDoc, "clerk")
        Dim objOther As New Database(True)
        ' A second user's session is open while the lock is checked. The lock must still show
        ' while that session exists.
        Assert.True(objOther.Open("YOUR_DB_USER", "YOUR_DB_PASSWORD", False))
        Assert.True(LockQ.IsLockedSigQ(strDoc))
        ' An unlock by a user other than the owner leaves the lock in place.
        LockQ.UnlockSigQ(strDoc, "other")
        Assert.True(LockQ.IsLockedSigQ(strDoc))
        objOther.Close()
        LockQ.UnlockSigQ(strDoc, "clerk")
        Assert.False(LockQ.IsLockedSigQ(strDoc))

        LockQ.LockSigQ(strDoc, "clerk")
        Using dr As New DataReader
            ' An old lock for the same user, dated 20000101, is added beside today's lock.
            ' ClearUserSigQLocks must then remove only the old one.
            dr.Connect("Insert into GALIMG.IMGDBLCK (DOCPATH, USERID, LOCKDATE, LOCKTIME) VALUES (?, 'clerk', '20000101', 900)", strDoc & ".old")
        End Using
        LockQ.ClearUserSigQLocks("clerk")
        Assert.False(LockQ.IsLockedSigQ(strDoc & ".old"))
        Assert.True(LockQ.IsLockedSigQ(strDoc))
        ' Releases the lock this test left in place.
        LockQ.UnlockSigQ(strDoc, "clerk")
    End Sub

    <Fact>
    Public Sub IMGFORMIDS_InsertsUpdatesAndDeletesAFormID()
        CourtDatabase.SignIn()
        ' The count matches FORMID, group, IMGFCID and FORMNAME together, so each step checks the
        ' whole row and not just the ID.
        Const jmCount As String = "Select Count(*) As N From GALIMG.IMGFORMIDS Where FORMID = ? And GRPID = 'PROSECUTOR' And IMGFCID = 2 And FORMNAME = ?"
        Using objFormIDs As New IMGFORMIDS
            objFormIDs.Insert(2, "TST-1", "Test Motion", "PROSECUTOR")
            Assert.Equal(1, CInt(Scalar(jmCount, "TST-1", "Test Motion")))
            ' Update's arguments are the new ID, the new name, the old ID and the group. The old
            ' row must be gone afterwards and the new one present.
            objFormIDs.Update("TST-2", "Test Motion 2", "TST-1", "PROSECUTOR")
            Assert.Equal(0, CInt(Scalar(jmCount, "TST-1", "Test Motion")))
            Assert.Equal(1, CInt(Scalar(jmCount, "TST-2", "Test Motion 2")))
            objFormIDs.Delete(2, "TST-2", "PROSECUTOR")
            Assert.Equal(0, CInt(Scalar(jmCount, "TST-2", "Test Motion 2")))
        End Using
    End Sub

    ''' <summary>
    ''' Save refuses a form ID another filing code of the office uses, exactly or by its base before
    ''' the ".", and inserts one that only resembles them.
    ''' </summary>
    <Fact>
    Public Sub frmEditFormIDs_Save_RefusesAFormIDAnotherFilingCodeUses()
        CourtDatabase.SignIn()
        ' Save files the form ID under this group, which the count after the form closes looks up.
        DropBoxSubs.UserGrp = "CIRCUIT CLERK"
        Using frm As New frmEditFormIDs With {.IMGFCID = 2, .FilingCode = "MOTION"}
            frm.Show()
            frm.txtDocName.Text = "Test Motion"
            ' Worked example: "CR-102.5" has base "CR-102", the base of CR-102.1, which another
            ' filing code already uses. "CR-101.3" is refused through its base "CR-101", and
            ' "CR-101" exactly.
            For Each strTaken As String In {"CR-101", "CR-102.5", "CR-101.3"}
                frm.txtFormID.Text = strTaken
                Using TestSupport.AnswerDialogs("OK")
                    frm.btnSave.PerformClick()
                    Assert.Contains(TestSupport.SeenDialogs, Function(s) s.Contains("Another filing type already uses this form ID"))
                End Using
            Next
            ' "CR-10" only shares a prefix with the taken IDs, so it is accepted.
            frm.txtFormID.Text = "CR-10"
            frm.btnSave.PerformClick()
            ' A successful save hides the form.
            Assert.False(frm.Visible)
        End Using
        ' Checks the row was saved under the group set above, then deletes it so the sample data
        ' is left as found.
        Assert.Equal(1, CInt(Scalar("Select Count(*) As N From GALIMG.IMGFORMIDS Where FORMID = 'CR-10' And IMGFCID = 2 And GRPID = 'CIRCUIT CLERK'")))
        Using objFormIDs As New IMGFORMIDS
            objFormIDs.Delete(2, "CR-10", "CIRCUIT CLERK")
        End Using
    End Sub

    <Fact>
    Public Sub SignatureStore_GetSignature_ReturnsTheStoredImage()
        CourtDatabase.SignIn()
        Using objStore As New SignatureStore
            ' The stored signature for clerk decodes to a 48 by 16 image.
            Using img As Image = Image.FromStream(objStore.GetSignature("clerk"))
                Assert.Equal(New Size(48, 16), img.Size)
            End Using
            ' A user with no stored signature gives Nothing rather than an empty stream.
            Assert.Null(objStore.GetSignature("nobody"))
        End Using
    End Sub

    <Fact>
    Public Sub ARYCTY_GetNCICDescFromCode_GivesBlankForACodeWithNoCounty()
        CourtDatabase.SignIn()
        Assert.Equal("Cook", New ARYCTY().GetNCICDescFromCode("016"))
        ' A code with no county gives a blank description and no exception.
        Assert.Equal("", New ARYCTY().GetNCICDescFromCode("099"))
    End Sub

    ''' <summary>A queue row whose insert fails (its key is taken) gives 0, not the key.</summary>
    <Fact>
    Public Sub WriteToGALQUE_GivesZeroWhenTheInsertFails()
        CourtDatabase.SignIn()
        ' These fields are set so that the queue insert has the values it writes.
        Using objEFile As New EFile With {.SubmitCaseType = "CF", .SubmitCaseLitigantType = "DF", .UserID = "clerk", .OriginalSubmitTime = "0"}
            ' Passed a key of 0, WriteToGALQUE returns the new row's key.
            Dim intKey As Integer = CInt(CallPrivate(objEFile, "WriteToGALQUE", EFile.EFileStatus.jmNew, 0, ""))
            Try
                Assert.True(intKey > 0)
                ' Passing the key just used makes the insert collide with the existing row.
                Assert.Equal(0, CInt(CallPrivate(objEFile, "WriteToGALQUE", EFile.EFileStatus.jmNew, intKey, "")))
            Finally
                ' Scalar is used only to run the Delete; its Nothing result is ignored.
                Scalar("Delete From GALQUE.SUBMIT Where SBMKEY = ?", intKey)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Another client that takes a counter between this client's read and its write (its table
    ''' lock queued while a third session holds the row) gets the next number, not the same.
    ''' </summary>
    <Theory>
    <InlineData("GALGEN.GENSEQ", "SEQNUM", " Where SEQDSC = 'EDOCID'")>
    <InlineData("GALQUE.SUBMITKEY", "KEYNUM", "")>
    Public Sub Counters_GiveTwoClientsDifferentNumbers(ByVal prmTable As String, ByVal prmColumn As String, ByVal prmWhere As String)
        ' The rows test two counters: GENSEQ's EDOCID sequence, and the GALQUE.SUBMITKEY counter
        ' that prmWhere "" selects.
        CourtDatabase.SignIn()
        Dim cs As String = Database.ConnectionString(CourtDatabase.SampleUser, CourtDatabase.SamplePassword)
        Using holder As New OdbcConnection(cs), other As New OdbcConnection(cs)
            holder.Open() : other.Open()
            Dim txHolder As OdbcTransaction = holder.BeginTransaction(), txOther As OdbcTransaction = other.BeginTransaction()
            Dim run = Function(tx As OdbcTransaction, sql As String) New OdbcCommand(sql, tx.Connection, tx).ExecuteScalar()
            ' The holder locks the counter row, so the program's call on thrMine waits for it.
            run(txHolder, "Select " & prmColumn & " From " & prmTable & prmWhere & " For Update")
            Dim intMine As Integer
            Dim thrMine As New Threading.Thread(Sub() intMine = If(prmWhere = "", CInt(CallPrivate(New EFile, "GetNextSubmitKey")), New GENSEQ().GetNextSequence("EDOCID")))
            ' The 400 ms pauses let thrMine block on the held row, and the table lock queue behind
            ' it, before the holder lets go.
            thrMine.Start() : Threading.Thread.Sleep(400)
            Dim thrLock As New Threading.Thread(Sub() run(txOther, "Lock Table " & prmTable & " In Access Exclusive Mode"))
            thrLock.Start() : Threading.Thread.Sleep(400)
            ' After the rollback, Join waits until the other session has its table lock.
            txHolder.Rollback() : thrLock.Join()
            ' The other session increments the counter itself and returns the value it wrote.
            ' thrMine's number must differ from it.
            Dim intOther As Integer = CInt(run(txOther, "Update " & prmTable & " Set " & prmColumn & " = " & prmColumn & " + 1" & prmWhere & " Returning " & prmColumn))
            txOther.Commit() : thrMine.Join()
            Assert.NotEqual(intOther, intMine)
        End Using
    End Sub

    ''' <summary>
    ''' A file that is not encrypted does not decrypt: both DecryptDocs give no path and leave no
    ''' file. A repository path set with or without a trailing separator finds the 4-digit folders.
    ''' </summary>
    <Fact>
    Public Sub ImageStorage_GivesNoPathForAFailedDecrypt_AndFindsTheFourDigitFolders()
        ' A unique temp folder gives the test its own repository and temp location.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(IO.Path.Combine(strDir, "T"))
        ' The folders 0000, 0000, 0012 are where GetDocumentPath is expected to find document 12.
        Directory.CreateDirectory(IO.Path.Combine(strDir, "0000", "0000", "0012"))
        File.WriteAllText(IO.Path.Combine(strDir, "plain.gal"), "not encrypted")
        Dim strSaved As String = RegistryFunctions.GetSetting(jmAppName, "Config", "REPOSITORYPATH", "")
        Using objStorage As New ImageStorage With {.TempLocation = IO.Path.Combine(strDir, "T") & IO.Path.DirectorySeparatorChar}
            Using TestSupport.AnswerDialogs("OK")
                ' The overload given True returns a path to a decrypted copy, or "" when
                ' decryption fails, as it does here for plain text.
                Assert.Equal("", objStorage.DecryptDoc(IO.Path.Combine(strDir, "plain.gal"), True))
                Assert.Equal("", objStorage.DecryptDoc(IO.Path.Combine(strDir, "plain.gal"), IO.Path.Combine(strDir, "T", "back.pdf")))
            End Using
            ' A failed decrypt must leave no partial file in the temp location.
            Assert.Empty(Directory.GetFiles(IO.Path.Combine(strDir, "T")))
            Try
                For Each strRepo As String In {strDir, strDir & IO.Path.DirectorySeparatorChar}
                    RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strRepo)
                    ' Worked example: document 12 maps to 0000\0000\0012\12.gal under the
                    ' repository, whether or not the stored path ends in a separator. Forward
                    ' slashes are turned into backslashes before the comparison.
                    Assert.EndsWith("0000\0000\0012\12.gal", objStorage.GetDocumentPath(12, False).Replace("/", "\"))
                Next
            Finally
                ' Puts back the user's repository path even when an assertion fails.
                RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strSaved)
            End Try
        End Using
    End Sub

End Class
