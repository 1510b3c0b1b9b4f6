Imports System.Reflection
Imports OBVOTIX
Imports OBVOTIX.Connection

''' <summary>
''' The main window's sign-in and session, System Config, the Edit Form ID dialog, About and the
''' case-and-litigant dialog, through their own handlers; then the rules of the controls they use.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Drives the program's forms through their own event handlers, pumps the message loop with
    ''' Application.DoEvents, and checks the dialog texts that TestSupport records while
    ''' AnswerDialogs is in force. Handle reaches private handlers by reflection, AssertSaw checks
    ''' the recorded dialogs in order, and ShowMain, SignedInMain and AssertSignedOut build the main
    ''' window or check its signed-out state. Several tests sign in to the sample database through
    ''' CourtDatabase before opening a form, because the forms query it while they load or validate.
    ''' The settings under jmAppName live in the registry, and the System Config test puts back the
    ''' values it changes.
    ''' </summary>
    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

    ''' <summary>Runs a form's (usually private) event handler as its event would.</summary>
    Private Shared Sub Handle(ByVal prmForm As Object, ByVal prmHandler As String, Optional ByVal prmArgs As EventArgs = Nothing)
        ' GetMethod searches both public and non-public instance methods, so private handlers are
        ' found; the form itself is the sender and EventArgs.Empty stands in when no args are
        ' given. A misspelled name makes GetMethod return Nothing, so the call fails with a
        ' NullReferenceException.
        prmForm.GetType.GetMethod(prmHandler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
            .Invoke(prmForm, New Object() {prmForm, If(prmArgs, EventArgs.Empty)})
        ' Lets messages posted by the handler, such as a close, run before the caller looks at the
        ' form.
        Application.DoEvents()
    End Sub

    ''' <summary>The answered dialogs held these messages, one each, in this order.</summary>
    Private Shared Sub AssertSaw(ParamArray prmMessages() As String)
        ' The count is checked first, so an extra or missing dialog fails even when every expected
        ' text matches. Each expected message need only be contained in its dialog's text.
        Assert.Equal(prmMessages.Length, TestSupport.SeenDialogs.Count)
        For i As Integer = 0 To prmMessages.Length - 1
            Assert.Contains(prmMessages(i), TestSupport.SeenDialogs(i))
        Next
    End Sub

    Private Shared Function ShowMain() As frmMain
        Dim frm As New frmMain
        frm.Show()
        ' Gives Load and the first paint a chance to run before the form is used.
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' The main window signed in as the sample user behind the licence check: its own connection
    ''' opens for real, then the state Login_Login sets once the check passes is set here.
    ''' </summary>
    Private Shared Function SignedInMain() As frmMain
        Dim frm As frmMain = ShowMain()
        ' The sample server has to be selected before the connection below is opened.
        CourtDatabase.UseSampleServer()
        ' Reads frmMain's private AS400 field to get the Database the window would use itself.
        Dim db As Database = CType(GetType(frmMain).GetField("AS400", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), Database)
        Assert.True(db.Open(CourtDatabase.SampleUser, CourtDatabase.SamplePassword, False))
        ' Sets by hand what a passed licence check would set, because Licenses.CheckLicenseStatus
        ' as shown always returns False.
        frm.SessionInfo.Database = db
        frm.SessionInfo.Visible = True
        frm.Login.Visible = False
        For Each item As ToolStripMenuItem In {frm.mnuFileLogOut, frm.mnuTechnicalOtherPassword, frm.mnuTechnicalFilingCodes, frm.mnuTechnicalSysConfig, frm.mnuAppDD, frm.mnuAppDocQ}
            item.Enabled = True
        Next
        frm.mnuTechnicalOtherServerSetting.Enabled = False
        Return frm
    End Function

    Private Shared Sub AssertSignedOut(ByVal frm As frmMain)
        Assert.True(frm.Login.Visible)
        Assert.False(frm.SessionInfo.Visible)
        Assert.True(frm.mnuTechnicalOtherServerSetting.Enabled)
        ' Or evaluates every item, so any one of these menus left enabled fails the check.
        Assert.False(frm.mnuFileLogOut.Enabled Or frm.mnuTechnicalSysConfig.Enabled Or frm.mnuTechnicalFilingCodes.Enabled Or frm.mnuTechnicalOtherPassword.Enabled Or frm.mnuAppDD.Enabled)
    End Sub

    <Fact>
    Public Sub Start_ShowsTheSignInPanel_WithOnlyServerSettingEnabled()
        Using frm As frmMain = ShowMain()
            AssertSignedOut(frm)
            Assert.StartsWith("PCJIMS Drop Box ", frm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Start_ReopensWhereTheWindowWasClosed()
        ' The saved bounds start with the left and top, so the window should reopen at (40, 60).
        RegistryFunctions.SaveSetting(jmAppName, "ScreenPos\frmMain", "BOUNDS", "40,60,594,790")
        Using frm As frmMain = ShowMain()
            Assert.Equal(New Point(40, 60), frm.Location)
        End Using
    End Sub

    <Fact>
    Public Sub SignIn_LicenceCheckRefuses_AndAWrongPasswordIsRefusedByTheDatabase()
        CourtDatabase.UseSampleServer()
        Using frm As frmMain = ShowMain()
            frm.Login.txtUserID.Text = CourtDatabase.SampleUser
            frm.Login.txtPassword.Text = "wrong"
            ' With a wrong password the database refuses the sign-in before the licence check is
            ' reached.
            Using TestSupport.AnswerDialogs("OK")
                frm.Login.btnLogin.PerformClick()
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("The user ID or password is not correct."))
            AssertSignedOut(frm)

            frm.Login.txtPassword.Text = CourtDatabase.SamplePassword
            ' With the right password the sign-in gets as far as the licence check, which refuses,
            ' so the window stays signed out.
            Using TestSupport.AnswerDialogs("OK")
                frm.Login.btnLogin.PerformClick()
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("No licence is available for PCJIMS Drop Box.exe"))
            AssertSignedOut(frm)
            Handle(frm, "mnuFileLogOut_Click")
        End Using
    End Sub

    <Fact>
    Public Sub SignedIn_ShowsTheSession_AndLogOutReturnsToSignedOut()
        Using frm As frmMain = SignedInMain()
            ' The session text sits in the first child of the panel's first child.
            Dim strSession As String = frm.SessionInfo.Controls(0).Controls(0).Text
            Assert.Contains("Signed in as:  " & CourtDatabase.SampleUser, strSession)
            Assert.Contains("port " & CourtDatabase.Port(), strSession)
            Assert.Contains("Since:  " & Now.ToString("d"), strSession)

            Handle(frm, "mnuFileLogOut_Click")
            AssertSignedOut(frm)
            Assert.Equal("", frm.Login.UserID)
        End Using
    End Sub

    <Fact>
    Public Sub SignedIn_InactivityTimeOutClosesTheMainWindow()
        Dim frm As frmMain = SignedInMain()
        ' With a time-out of 15 minutes, for example, the last activity is set 14 minutes back,
        ' still inside the limit.
        Dim dblMinutes As Double = frm.SessionInfo.TimeOutMinutes()
        ' Key and mouse messages restart the idle clock; the time-out comes only after the set time.
        frm.SessionInfo.LastActivity = Now.AddMinutes(1 - dblMinutes)
        ' &H200 is the Windows mouse-move message; the filter should restart the idle clock at the
        ' current time.
        CType(frm.SessionInfo, IMessageFilter).PreFilterMessage(Message.Create(IntPtr.Zero, &H200, IntPtr.Zero, IntPtr.Zero))
        Assert.InRange(frm.SessionInfo.LastActivity, Now.AddSeconds(-5), Now)
        frm.SessionInfo.LastActivity = Now.AddMinutes(1 - dblMinutes)
        frm.SessionInfo.CheckIdle()
        Assert.False(frm.IsDisposed)

        ' Now 16 minutes back in the same example, past the limit, so CheckIdle closes the window.
        ' No Using block wraps this form, because the time-out disposes of it.
        frm.SessionInfo.LastActivity = Now.AddMinutes(-1 - dblMinutes)
        frm.SessionInfo.CheckIdle()
        Application.DoEvents()
        Assert.True(frm.IsDisposed)
        ' The private InactivityShutdown flag records that the window closed because of the
        ' time-out.
        Assert.True(CBool(GetType(frmMain).GetField("InactivityShutdown", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm)))
    End Sub

    <Fact>
    Public Sub SystemConfig_ChecksOfficeAndPath_BrowsesAndSavesBoth()
        ' The user's own values are kept here and restored in Finally, so the test leaves the
        ' registry as it found it.
        Dim strPath As String = RegistryFunctions.GetSetting(jmAppName, "Config", "REPOSITORYPATH", "")
        Dim strOffice As String = RegistryFunctions.GetSetting(jmAppName, "Config", "OFFICE", "0")
        Dim strRepo As String = Path.GetTempPath()
        Try
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", "")
            RegistryFunctions.SaveSetting(jmAppName, "Config", "OFFICE", "0")
            ' The three saves fail in turn: no office chosen, then office 3 with a blank path,
            ' then a folder that cannot exist because its name carries a new GUID.
            Using frm As New frmSystemConfig, answerer As IDisposable = TestSupport.AnswerDialogs("OK")
                frm.Show()
                Handle(frm, "btnSave_Click")
                frm.cboOffice.Value = 3
                Handle(frm, "btnSave_Click")
                frm.txtDefaultPath.Text = Path.Combine(strRepo, "nowhere" & Guid.NewGuid.ToString("N"))
                Handle(frm, "btnSave_Click")
                AssertSaw("An office must be selected.", "Reposistory path cannot be blank.", "Reposistory path for this machine is invalid.")

                ' Browse opens the folder dialog, and its title is among the recorded texts.
                Handle(frm, "btnOpenDefault_Click")
                Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("PCJIMS Imaging Repository Path"))
                frm.txtDefaultPath.Text = strRepo
                ' A folder that exists passes every check, so Save writes the settings and closes
                ' the form.
                Handle(frm, "btnSave_Click")
                Assert.True(frm.IsDisposed)
            End Using
            Assert.Equal("3", RegistryFunctions.GetSetting(jmAppName, "Config", "OFFICE", ""))
            Using frm As New frmSystemConfig
                frm.Show()
                Assert.Equal("PROBATION", frm.cboOffice.Text)
                ' The path is reloaded with exactly one trailing backslash, so a temp path that
                ' ends in "\" compares equal once it is trimmed and the backslash is put back.
                Assert.Equal(strRepo.TrimEnd("\"c) & "\", frm.txtDefaultPath.Text)
            End Using
        Finally
            RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strPath)
            RegistryFunctions.SaveSetting(jmAppName, "Config", "OFFICE", strOffice)
        End Try
    End Sub

    <Fact>
    Public Sub EditFormID_RefusesATakenIDAndABlankName_AndAsksBeforeDiscarding()
        ' The form checks form IDs against the database and reads the user group, so both are set
        ' before it opens.
        CourtDatabase.SignIn()
        DropBoxSubs.UserGrp = "CIRCUIT CLERK"
        Using frm As New frmEditFormIDs With {.IMGFCID = 4, .FilingCode = "APPEARANCE"}, answerer As IDisposable = TestSupport.AnswerDialogs("OK", "Cancel")
            frm.Show()
            Assert.Equal("APPEARANCE", frm.dlblFilingType.Text)
            frm.txtFormID.Text = "CR-102.2"
            frm.txtDocName.Text = "Amended Motion"
            ' CR-102.2 is already taken, then a name of only spaces counts as blank.
            Handle(frm, "btnSave_Click")
            frm.txtFormID.Text = "CR-150"
            frm.txtDocName.Text = "  "
            Handle(frm, "btnSave_Click")
            frm.Close()
            Application.DoEvents()
            AssertSaw("Another filing type already uses this form ID", "Form name cannot be blank", "Do you want to save your changes?")
            ' Once the save question has been answered, the form is still open.
            Assert.False(frm.IsDisposed)
            ' With Save disabled, the second Close is expected to go through without asking.
            frm.btnSave.Enabled = False
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsTheProgramAndSystem_AndOffersEMailAndOnlineSupport()
        Using main As frmMain = ShowMain()
            Handle(main, "mnuHelpAbout_Click")
            ' About opens as a form of its own; Single also proves that only one copy was opened.
            Dim frm As frmAbout = Application.OpenForms.OfType(Of frmAbout).Single
            Assert.StartsWith("About ", frm.Text)
            Assert.Contains("Copyright © " & Now.Year, frm.ObvotixSysInfo1.Disclaimer)
            Assert.Contains("Runtime: ", OBVOTIXSysInfo.SystemDescription())
            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "mnuAppEmail_Click")
                ' Both menu items show a dialog carrying their address, which the test reads back
                ' from the recorded texts.
                Handle(frm, "mnuAppOnlineSupport_Click")
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("mailto:"))
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("http://www.contososystems.example"))
            Handle(frm, "mnuAppFileExit_Click")
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub CaseLitigant_LooksUpATypedCaseNumber_AndRefusesAnUnknownOne()
        CourtDatabase.SignIn()
        ' SuppressMsg is set on the form before it is shown.
        Using frm As New frmCaseLitigant With {.SuppressMsg = True}
            frm.Show()
            frm.CaseNum.Focus()
            frm.CaseNum.CaseYear = 2023
            frm.CaseNum.CaseType = "CM"
            frm.CaseNum.CaseSequence = 45
            ' Leaving the control raises its Validating, which looks the case up.
            frm.btnCancel.Focus()
            Application.DoEvents()
            ' Rows 1 and 2 hold the two litigants and are compared in sorted order, so the order
            ' the database returns them in does not matter. Row 0 is not read.
            Assert.Equal(3, frm.grd.Rows.Count)
            Assert.Equal({"ROE MARY", "ROE RICHARD"}, {frm.grd.ItemString(1, "LITIGANTNAME"), frm.grd.ItemString(2, "LITIGANTNAME")}.OrderBy(Function(n) n))
            Assert.True(frm.btnSave.Enabled)
            Assert.False(frm.CaseNum.Enabled)
        End Using
        Using frm As New frmCaseLitigant With {.SuppressMsg = True}, answerer As IDisposable = TestSupport.AnswerDialogs("OK")
            frm.Show()
            frm.CaseNum.Focus()
            frm.CaseNum.CaseYear = 2023
            frm.CaseNum.CaseType = "CF"
            frm.CaseNum.CaseSequence = 999
            frm.btnCancel.Focus()
            Application.DoEvents()
            ' An unknown sequence is refused with a message, and Save stays disabled.
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("The case number does not exist in PCJIMS. Please enter a valid case number."))
            Assert.False(frm.btnSave.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Login_MeetsRequirementsOnlyWhenTheScreenHoldsTheWindow()
        ' No screen is 20000 pixels square, so the check fails and names the size it needs; 100 by
        ' 100 then passes.
        Using frm As New Form With {.MinimumSize = New Size(20000, 20000)}, login As New OBVOTIXLogin
            frm.Controls.Add(login)
            Using TestSupport.AnswerDialogs("OK")
                Assert.False(login.MeetsRequirements(True, True))
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("at least 20000 x 20000 pixels"))
            frm.MinimumSize = New Size(100, 100)
            Assert.True(login.MeetsRequirements(True, True))
        End Using
    End Sub

    <Fact>
    Public Sub ComboBox_ValueSelectsByValue_FromAddItemOrARecordSource()
        ' Each item is its text, a tab, then its value. ValueField "1" makes the value the part
        ' after the tab.
        Using cbo As New OBVOTIXComboBox With {.ValueField = "1"}
            cbo.AddItem("CIRCUIT CLERK" & vbTab & 1)
            cbo.AddItem("PROBATION" & vbTab & 3)
            ' With nothing selected the value reads as 0 and "".
            Assert.Equal(0, cbo.ValueShort)
            Assert.Equal("", cbo.ValueString)
            cbo.Value = "3"
            Assert.Equal("PROBATION", cbo.Text)
            Assert.Equal(3S, cbo.ValueShort)
            ' A value that is in no item leaves nothing selected.
            cbo.Value = 7
            Assert.Equal("", cbo.ValueString)

            CourtDatabase.SignIn()
            ' LoadNCICCombo fills the combo from the database. A count of 3 shows that the two
            ' items added earlier are no longer there.
            Call New ARYCTY().LoadNCICCombo(cbo)
            cbo.Value = "016"
            Assert.Equal("COOK", cbo.Text)
            Assert.Equal(3, cbo.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AlphamericBox_TakesPeriodsOnlyWhenAllowed_AndNoSymbols()
        Using txt As New OBVOTIXAlphamericBox
            ' Letters, digits, space, hyphen and slash are always taken; a period is taken only
            ' once AllowPeriods is set.
            Assert.True({"A"c, "7"c, " "c, "-"c, "/"c}.All(Function(c) txt.IsAllowed(c)))
            Assert.False(txt.IsAllowed("."c) Or txt.IsAllowed("+"c) Or txt.IsAllowed("$"c))
            txt.AllowPeriods = True
            Assert.True(txt.IsAllowed("."c))
        End Using
    End Sub

    <Fact>
    Public Sub CaseNumber_ReadsAndSetsYearTypeAndSequence()
        Using cn As New OBVOTIXCaseNumberControls.OBVOTIXCaseNumber
            Assert.Equal({0, 0}, {CInt(cn.CaseYear), cn.CaseSequence})
            cn.CaseYear = 2024
            cn.CaseType = "tr "
            cn.CaseSequence = 777
            ' The type is upper-cased and trimmed, and the sequence is zero-padded to six digits,
            ' so 777 shows as 000777.
            Assert.Equal("2024-TR-000777", String.Join("-", cn.Controls.OfType(Of TextBox).Select(Function(t) t.Text)))
            Assert.Equal({2024, 777}, {CInt(cn.CaseYear), cn.CaseSequence})
            Assert.Equal("TR", cn.CaseType)
        End Using
    End Sub

End Class
