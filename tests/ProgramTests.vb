Imports OBVOTIX

''' <summary>
''' The program's own rules that need no database: case types, file names, offices, the repository
''' and the error report.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Registry application key where the program keeps its settings; the repository test reads and
    ''' writes its Config section under this key.
    ''' </summary>
    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

    <Fact>
    Public Sub VerifyCaseType_KnowsTheCourtsTypesOnly()
        Dim types As New CaseTypes
        Assert.True(types.VerifyCaseType("CF"))
        Assert.True(types.VerifyCaseType("D"))
        ' Matching is case-sensitive: "CF" passes but "cf" on the next line fails.
        Assert.False(types.VerifyCaseType("ZZ"))
        Assert.False(types.VerifyCaseType("cf"))
    End Sub

    <Fact>
    Public Sub CleanUpString_BlanksPunctuationOneForOne_AndKeepsTheSheriffsApostrophe()
        ' Each punctuation mark becomes exactly one space, so the length is kept: "Report-1.pdf"
        ' (12 characters) becomes "Report 1 pdf" (12).
        Assert.Equal("Report 1 pdf", DropBoxSubs.CleanUpString("Report-1.pdf"))
        ' The apostrophe, "(" and ")" each turn into a space, which gives two spaces before
        ' "Motion" and one trailing space.
        Assert.Equal("O Brien  Motion ", DropBoxSubs.CleanUpString("O'Brien (Motion)"))
        ' The apostrophe in "SHERIFF'S" survives, but the colon becomes a space, leaving two
        ' spaces before "RETURN".
        Assert.Equal("SHERIFF'S OFFICE  RETURN", DropBoxSubs.CleanUpString("SHERIFF'S OFFICE: RETURN"))
    End Sub

    <Fact>
    Public Sub GetImgGrp_MapsTheSystemConfigOffices()
        Assert.Equal("CIRCUIT CLERK", DropBoxSubs.GetImgGrp(1))
        Assert.Equal("PROSECUTOR", DropBoxSubs.GetImgGrp(2))
        Assert.Equal("PROBATION", DropBoxSubs.GetImgGrp(3))
        Assert.Equal("PUBLIC DEFENDER", DropBoxSubs.GetImgGrp(4))
        ' Office 0 has no group and yields an empty string.
        Assert.Equal("", DropBoxSubs.GetImgGrp(0))
    End Sub

    <Fact>
    Public Sub GetUserWinID_IsTheWindowsUserCutToTen()
        Dim strUser As String = Environment.UserName.ToUpper
        ' The expected ID is upper-cased and cut to ten characters; Math.Min keeps Substring from
        ' failing on shorter names.
        Assert.Equal(strUser.Substring(0, Math.Min(10, strUser.Length)), DropBoxSubs.GetUserWinID())
    End Sub

    <Fact>
    Public Sub FileInUse_TrueOnlyWhileAnotherHolderHasTheFile()
        ' GetTempFileName creates an empty, closed file, so the first check sees nothing holding
        ' it.
        Dim strFile As String = Path.GetTempFileName()
        Assert.False(DropBoxSubs.FileInUse(strFile))
        ' FileShare.None makes any other open fail while holder is alive.
        Using holder As New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.True(DropBoxSubs.FileInUse(strFile))
        End Using
        File.Delete(strFile)
        ' Once the file is deleted, it still counts as not in use.
        Assert.False(DropBoxSubs.FileInUse(strFile))
    End Sub

    <Fact>
    Public Sub CheckRepository_CreatesTheDropBox_OrOpensSystemConfigForABadPath()
        ' A GUID-named folder keeps runs from colliding with each other.
        Dim strRepo As String = Path.Combine(Path.GetTempPath(), "repo" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strRepo)
        ' The test changes the machine's real setting, so the old value is saved here and restored
        ' in Finally.
        Dim strSaved As String = RegistryFunctions.GetSetting(jmAppName, "Config", "REPOSITORYPATH", "")
        Try
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strRepo & "\")
            Assert.True(DropBoxSubs.CheckRepository())
            ' With a valid path, CheckRepository creates DROP_BOX beneath it.
            Assert.True(Directory.Exists(Path.Combine(strRepo, "DROP_BOX")))

            ' Appending "missing\" points to a sibling folder that does not exist.
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strRepo & "missing\")
            ' The answerer clicks OK on the error message and Cancel on the System Config window,
            ' so the call returns without a user.
            Using answerer As IDisposable = TestSupport.AnswerDialogs("OK", "Cancel")
                DropBoxSubs.CheckRepository()
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("Reposistory path For this machine Is invalid."))
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.StartsWith("System Config"))
        Finally
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strSaved)
        End Try
    End Sub

    <Fact>
    Public Sub EFileDocs_SecuredTextBecomesAFlagAndAReason()
        Dim doc As New EFileDocs("1", "motion", "NONE", "", "", "")
        Assert.Equal("N", doc.Secured)
        Assert.Equal("", doc.SecuredReason)
        doc = New EFileDocs("1", "motion", "S", "", "", "")
        Assert.Equal("S", doc.Secured)
        doc = New EFileDocs("1", "motion", "SEALED BY ORDER", "", "", "")
        Assert.Equal("Y", doc.Secured)
        Assert.Equal("SEALED BY ORDER", doc.SecuredReason)
        Assert.Equal("MOTION", doc.DocDesc)
    End Sub

    <Fact>
    Public Sub JIMSCase_CaseSQLPicksTheCaseInItsMasterFile()
        Dim courtCase As New JIMSCase
        ' CF cases are read from MASCRM, and this query leaves out litigant types GL, ID, IP and
        ' NL.
        Assert.Equal("Select MASYER,MASTYP,MASSEQ,MASLTP,MASLIT,MASNAM,MASSUB,MASIMP,MASSUP,MASATY,MASCDT,MASFDT From GALCRT.MASCRM Where MASYER = 2019 And MASTYP = 'CF' And MASSEQ = 123 and MASLTP NOT IN('GL','ID','IP','NL')",
                     courtCase.GetJIMSAllCaseLitigantsSQL(2019, "CF", 123))
        ' D cases come from MASCIV; StartsWith only checks the prefix, so the rest of the query is
        ' not compared.
        Assert.StartsWith("Select MASYER,MASTYP,MASSEQ,MASLTP,MASLIT,MASNAM,MASSUB,MASIMP,MASSUP,MASATY,MASCDT,MASFDT From GALCRT.MASCIV Where MASYER = 2020 And MASTYP = 'D' And MASSEQ = 7",
                          courtCase.GetJIMSAllCaseLitigantsSQL(2020, "D", 7))
    End Sub

    <Fact>
    Public Sub EFile_SubmitTimeIsShownAsAClockTime()
        Dim filing As New EFile
        ' propSubmitTime is private and holds raw HHMM digits, so reflection sets it directly.
        filing.GetType.GetField("propSubmitTime", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(filing, "905")
        ' The three-digit "905" is padded to "09:05AM", and "1430" shows as "02:30PM" on a 12-hour
        ' clock.
        Assert.Equal("09:05AM", filing.OriginalSubmitTime)
        filing.GetType.GetField("propSubmitTime", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(filing, "1430")
        Assert.Equal("02:30PM", filing.OriginalSubmitTime)
    End Sub

    <Fact>
    Public Sub ReportError_WritesErrorLogAndA24HourDump()
        Dim strLog As String = App.Path & "\Error.log"
        Dim dteBefore As Date = Now
        ' The answerer clicks OK and No on whatever dialogs ReportError opens.
        Using answerer As IDisposable = TestSupport.AnswerDialogs("OK", "No")
            ErrorLog.ReportError(New Exception("Disk on fire"), "CLERK1", "")
        End Using
        Assert.Contains("Error description: Disk on fire", File.ReadAllText(strLog))
        Assert.Contains("PCJIMS Drop Box User ID: CLERK1", File.ReadAllText(strLog))
        Dim strDumps As String = Path.Combine(FolderFunctions.GetSpecialFolder(Environment.SpecialFolder.DesktopDirectory), "PCJIMS Drop Box Dump Files")
        ' Earlier runs leave dumps behind, so the newest file by write time is the one to check.
        Dim dump As String = Directory.GetFiles(strDumps, "OBVOTIXDump_*.txt").OrderBy(Function(f) File.GetLastWriteTime(f)).Last
        Assert.Contains("Error description: Disk on fire", File.ReadAllText(dump))
        Dim strStamp As String = Path.GetFileNameWithoutExtension(dump).Substring("OBVOTIXDump_".Length)
        Dim dteStamp As Date = Date.ParseExact(strStamp, "yyyyMMdd_HHmmss", Globalization.CultureInfo.InvariantCulture)
        ' The stamp uses 24-hour HH, so a 12-hour stamp from an afternoon run would fall outside
        ' this range; the one-second margin covers the stamp's whole-second precision.
        Assert.InRange(dteStamp, dteBefore.AddSeconds(-1), Now)
        ' A .jpg with the dump's name sits beside it, and a nonzero width shows it loads as an
        ' image.
        Using img As Image = Image.FromFile(IO.Path.ChangeExtension(dump, ".jpg"))
            Assert.True(img.Width > 0)
        End Using
    End Sub

End Class
