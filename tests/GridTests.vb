Imports System.Reflection
Imports OBVOTIX
Imports C1.Win.C1FlexGrid

''' <summary>
''' The windows built on the grids and tabs, driven through their own handlers, then the grid rules
''' those windows rest on.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' Registry application key under which UseNewRepository saves the repository path, and under
    ''' which Tab_RemembersTheLastTabPerForm reads the tab that frmDnD stored.
    ''' </summary>
    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

#Region "Helpers"
    ''' <summary>
    ''' Calls a non-public instance method by name through reflection, so a window's event handlers
    ''' run without real mouse or keyboard input.
    ''' </summary>
    Private Shared Sub Handle(ByVal prmForm As Object, ByVal prmName As String, ParamArray prmArgs() As Object)
        ' With no arguments given, it passes a Nothing sender and EventArgs.Empty, which fits the
        ' usual (sender, e) handler signature.
        If prmArgs.Length = 0 Then prmArgs = {Nothing, EventArgs.Empty}
        ' GetMethod returns Nothing for an unknown name, so a misspelt handler fails here with a
        ' NullReferenceException. An exception thrown inside the handler reaches the test wrapped
        ' in a TargetInvocationException.
        prmForm.GetType.GetMethod(prmName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(prmForm, prmArgs)
    End Sub

    Private Shared Function Shown(Of T As Form)(ByVal prmForm As T) As T
        prmForm.Show()
        ' Pumps pending messages so the Load and Shown work is done before the test reads the
        ' window. The same form is returned, so the call can sit inside a Using.
        Application.DoEvents()
        Return prmForm
    End Function

    ''' <summary>A fresh repository folder, saved as this machine's repository path.</summary>
    Private Shared Function UseNewRepository() As String
        ' The GUID suffix gives each call its own folder. The trailing "/" lets callers append
        ' subfolder names directly, as the SigQueue test does with "DROP_BOX/".
        Dim strRepo As String = Path.Combine(Path.GetTempPath(), "gridrepo" & Guid.NewGuid.ToString("N")) & "/"
        ' CreateDirectory also creates the repository folder itself, since it is the parent of
        ' DROP_BOX.
        Directory.CreateDirectory(strRepo & "DROP_BOX")
        RegistryFunctions.SaveSetting(jmAppName, "Config", "REPOSITORYPATH", strRepo)
        Return strRepo
    End Function

    ''' <summary>Drops files on the grid's first cell through the form's own DragDrop handler.</summary>
    Private Shared Sub DropOn(ByVal prmForm As Form, ByVal prmGrid As OBVOTIXGrid, ByVal prmHandler As String, ParamArray prmFiles() As String)
        ' DataGridView row 0 is the grid's first row below the fixed rows, so this targets the
        ' first body cell. The point is moved 4 pixels inside the cell's corner, off its border,
        ' and converted to screen coordinates because DragEventArgs carries screen X and Y.
        Dim pt As Point = prmGrid.PointToScreen(prmGrid.GetCellDisplayRectangle(0, 0, False).Location + New Size(4, 4))
        ' Builds a FileDrop DataObject holding the paths, as a drag from the file explorer does.
        ' It passes the grid as sender, with no key state and Link as both the allowed and the
        ' current effect.
        Handle(prmForm, prmHandler, prmGrid, New DragEventArgs(New DataObject(DataFormats.FileDrop, prmFiles), 0, pt.X, pt.Y,
                                                                DragDropEffects.Link, DragDropEffects.Link))
    End Sub

    ''' <summary>Opens the grid's pop-up menu at the row, as a right-click does, and closes it.</summary>
    Private Shared Function MenuOpenedAt(ByVal prmGrid As OBVOTIXGrid, ByVal prmRow As Integer) As ToolStripItemCollection
        ' The current row is set first because the grid raises ContextMenuOpening with the current
        ' row. ContextMenu_RaisedWithTheCurrentRow_AndNotOpenedWithoutOne shows that row -1 raises
        ' nothing.
        prmGrid.Row = prmRow
        ' Showing the menu runs its opening handlers, which set each item's Enabled state. Closing
        ' it at once leaves those states in place for the caller to read.
        prmGrid.ContextMenuStrip.Show(prmGrid, New Point(5, 5))
        prmGrid.ContextMenuStrip.Close()
        Return prmGrid.ContextMenuStrip.Items
    End Function

    Private Shared Function Locked(ByVal prmGrid As OBVOTIXGrid, ByVal prmRow As Integer, ByVal prmColumn As Integer) As Boolean
        ' Maps a grid row to a DataGridView row by subtracting the fixed row count. With Fixed=1,
        ' grid row 2 is DataGridView row 1.
        Return DirectCast(prmGrid, DataGridView).Rows(prmRow - prmGrid.Rows.Fixed).Cells(prmColumn).ReadOnly
    End Function

    Private Shared Function Sample(ByVal prmName As String, ByVal prmLine As String, Optional ByVal prmFormID As String = "") As String
        ' The page text is "MOTION" followed by prmLine. The keywords hold "FORM_ID " and the ID;
        ' PdfTests shows that the first word after FORM_ID becomes the form ID without its
        ' revision, so "CR-102.1" is listed as "CR-102".
        Return PdfFiles.TextPdf(prmName, {"MOTION", prmLine}, prmKeywords:="FORM_ID " & prmFormID)
    End Function

    ''' <summary>
    ''' While it lives, runs prmAction once on each modal window that opens; the action must close it.
    ''' </summary>
    Private Class OnModal
        Implements IDisposable

        ''' <summary>
        ''' Tick fires on the UI thread, and it also fires inside a ShowDialog message loop, so the
        ''' action can work on the modal window. It polls every 150 ms.
        ''' </summary>
        Private WithEvents tmrLook As New Timer With {.Interval = 150}
        Private ReadOnly actDialog As Action(Of Form)

        Public Sub New(ByVal prmAction As Action(Of Form))
            actDialog = prmAction
            tmrLook.Start()
        End Sub

        Private Sub tmrLook_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrLook.Tick
            ' Takes the first open form that is both modal and visible. The window under test was
            ' opened with Show, not ShowDialog, so it never matches.
            Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
            If frm Is Nothing Then Exit Sub
            ' The timer is stopped while the action runs, so a tick cannot re-enter while the
            ' dialog is still closing. It is restarted afterwards so that a later dialog in the
            ' same Using block is handled too.
            tmrLook.Stop()
            actDialog(frm)
            tmrLook.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the timer stops its ticks, so dialogs opened after End Using are left
            ' alone.
            tmrLook.Dispose()
        End Sub
    End Class
#End Region

#Region "Jobs"
    <Fact>
    Public Sub DragDrop_Individual_RefusesWrongFiles_SendMarksFailures_DeleteKeepsBlankRows()
        UseNewRepository()
        Dim strPdf As String = Sample("Brief.PDF", "Case No. 2023-CF-123")
        Dim strText As String = Path.ChangeExtension(PdfFiles.NewPath("notes"), ".txt")
        File.WriteAllText(strText, "not a pdf")
        CourtDatabase.UseSampleServer()
        Using frm As frmDnD = Shown(New frmDnD)
            frm.tabDD.SelectedIndex = 0
            ' Files fill rows 1 to 3 in drop order, the same PDF twice, and a drop onto column 0
            ' keeps the path as given.
            DropOn(frm, frm.grd, "GridDragDrop", strText, strPdf, strPdf)
            Assert.Equal({strText, strPdf, strPdf}, {frm.grd.ItemString(1, 0), frm.grd.ItemString(2, 0), frm.grd.ItemString(3, 0)})
            Assert.True(frm.btnSendInboxIndividual.Enabled)

            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "btnSendInboxIndividual_Click")
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("The dropped file must be a PDF."))
            ' Only row 1, the text file, gets a REASON; the PDFs are not marked at this step.
            Assert.Equal("The file must be a PDF.", frm.grd.ItemString(1, "REASON"))

            ' Delete on the pop-up removes the row; a blank last row means no rows are added back.
            frm.grd.Row = 1
            ' Deletes row 1, the text file, which leaves the two copies of the same PDF in rows 1
            ' and 2.
            Handle(frm, "mnuPopUpDelete_Click")
            Assert.Equal(19, frm.grd.Rows.Count)
            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "btnSendInboxIndividual_Click")
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("There are duplicate named files."))
            ' "reason" in lower case finds the REASON column, because column names match in any
            ' case.
            Assert.Equal("Duplicate named file.", frm.grd.ItemString(2, "reason"))

            frm.grd.Row = 2
            Handle(frm, "mnuPopUpDelete_Click")
            ' FileShare.None keeps the PDF open with no sharing while the send runs; the handle is
            ' released at End Using, before the next send.
            Using holder As New FileStream(strPdf, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                Using TestSupport.AnswerDialogs("OK")
                    Handle(frm, "btnSendInboxIndividual_Click")
                End Using
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("File is in use."))

            ' The licence check refuses the send: the row is marked failed and stays; the blank rows
            ' are laid out again below it.
            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "btnSendInboxIndividual_Click")
            End Using
            Assert.Equal("FAILED -" & strPdf, frm.grd.ItemString(1, "DROPFILES"))
            Assert.True(frm.grd.CellCheckedBoolean(1, "FAIL"))
            ' The row count goes back up, which fits the existing comment that the blank rows are
            ' laid out again below the failed row.
            Assert.Equal(21, frm.grd.Rows.Count)
            Assert.False(frm.btnSendInboxIndividual.Enabled)

            ' Later drops follow the failed row, and more files than blank rows add rows.
            DropOn(frm, frm.grd, "GridDragDrop", Enumerable.Repeat(strPdf, 21).ToArray)
            Assert.Equal({strPdf, strPdf}, {frm.grd.ItemString(2, 0), frm.grd.ItemString(22, 0)})
            Assert.Equal(23, frm.grd.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DragDrop_MultipleDocuments_MovesKeepAssignOnTheLead_DeletingTheLeadPromotes_SendIsOneFiling()
        UseNewRepository()
        CourtDatabase.UseSampleServer()
        Dim strFiles() As String = {Sample("A.pdf", "2023-CF-123"), Sample("B.pdf", "2023-CF-123"), Sample("C.pdf", "2023-CF-123")}
        Using frm As frmDnD = Shown(New frmDnD)
            Dim grd As OBVOTIXTreeGrid = frm.grdMultiDoc
            ' The 11 rows are the fixed row, row 1 for the lead document at level 0 and rows 2 to
            ' 10 for the additional documents; rows 2 and 10 are shown at level 1.
            Assert.Equal(11, grd.Rows.Count)
            Assert.Equal({0, 1, 1}, {grd.Rows(1).Node.Level, grd.Rows(2).Node.Level, grd.Rows(10).Node.Level})
            DropOn(frm, grd, "GridMultiDragDrop", CType(strFiles.Clone, String()))
            ' Ticks ASSIGN on the lead row before any move, so the moves below can show where the
            ' tick goes.
            grd.CellCheckedBoolean(1, "ASSIGN") = True

            grd.Row = 3
            ' Two Up presses take C from row 3 to row 1, giving C, A, B. The moved file becomes
            ' the level 0 lead and stays the current row.
            Handle(frm, "btnUp_Click")
            Handle(frm, "btnUp_Click")
            Assert.Equal({strFiles(2), strFiles(0), strFiles(1)}, {grd.ItemString(1, 0), grd.ItemString(2, 0), grd.ItemString(3, 0)})
            Assert.Equal({0, 1}, {grd.Rows(1).Node.Level, grd.Rows(2).Node.Level})
            ' ASSIGN belongs to row 1, the lead position: it does not travel with A down to row 2.
            Assert.True(grd.CellCheckedBoolean(1, "ASSIGN"))
            Assert.Equal(1, grd.Row)

            ' Down swaps rows 1 and 2 back, so A is the lead again. The tick stays on row 1 and
            ' row 2 (now C) has none.
            Handle(frm, "btnDown_Click")
            Assert.Equal(strFiles(0), grd.ItemString(1, 0))
            Assert.True(grd.CellCheckedBoolean(1, "ASSIGN"))
            Assert.False(grd.CellCheckedBoolean(2, "ASSIGN"))

            ' Selects the multi-document tab so the shared pop-up Delete acts on this grid rather
            ' than on frm.grd.
            frm.tabDD.SelectedIndex = 1
            grd.Row = 1
            ' Deleting lead A promotes C, the next row, to row 1 at level 0.
            Handle(frm, "mnuPopUpDelete_Click")
            Assert.Equal(strFiles(2), grd.ItemString(1, 0))
            Assert.Equal(0, grd.Rows(1).Node.Level)

            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "btnSendToInboxMultiple_Click")
            End Using
            ' Exactly one licence message shows that the lead and its additional documents go out
            ' as one filing.
            Assert.Single(TestSupport.SeenDialogs, Function(t) t.Contains("No licence"))
            Assert.Equal("FAILED -" & strFiles(2), grd.ItemString(1, "DROPFILES"))
            Assert.True(grd.CellCheckedBoolean(1, "FAIL"))

            ' After deleting an additional document, drops fill the rows from there on and more
            ' files than placeholders add rows.
            grd.Row = 2
            Handle(frm, "mnuPopUpDelete_Click")
            ' After row 2 is deleted, the nine copies fill rows 2 to 10, and row 11 still holds
            ' the "Additional Document" placeholder.
            DropOn(frm, grd, "GridMultiDragDrop", Enumerable.Repeat(strFiles(0), 9).ToArray)
            Assert.Equal({strFiles(0), strFiles(0), "Additional Document"}, {grd.ItemString(2, 0), grd.ItemString(10, 0), grd.ItemString(11, 0)})
        End Using
    End Sub

    <Fact>
    Public Sub FormIDs_TreeForTheOfficeAndClerk_ViewRemembered_PopUpByLevel()
        CourtDatabase.SignIn()
        DropBoxSubs.UserGrp = "PROSECUTOR"
        ' Writes the remembered view under the drop box's own registry key before the window
        ' opens. With "1" stored, the window opens on the civil view.
        RegistryFunctions.SaveSetting("Talrazo Associates, Ltd\PCJ Drop Box", "FormIDs", "LASTVIEW", "1")
        Using frm As frmFormIDs = Shown(New frmFormIDs)
            Dim grd As OBVOTIXTreeGrid = frm.grd
            ' The first flag stops a match between different letter cases, since
            ' Values_ByNameInAnyCaseOrIndex_ChecksFromText shows "B" finding "b" only when it is
            ' False.
            Dim intForm As Integer = grd.FindRow("SA-201", "FCDESC", True, False, False)
            ' The form ID's parent node is its code row, whose FCDESC holds the description.
            Dim intCode As Integer = grd.GetNodeRow(intForm, NodeTypeEnum.Parent)
            Assert.Equal("MOTION FOR CONTINUANCE", grd.ItemString(intCode, "FCDESC"))
            Assert.True(grd.FindRow("CR-101", 0, True, False, False) > 0)
            ' Civil view: a criminal-only code is hidden with its form IDs.
            Assert.True(frm.mnuViewCivil.Checked)
            ' Or makes the assert fail if either the code row or its form row is visible.
            Assert.False(grd.Rows(intCode).Visible Or grd.Rows(intForm).Visible)

            Handle(frm, "mnuViewCriminal_Click")
            Assert.True(grd.Rows(intForm).Visible)
            MenuOpenedAt(grd, intCode)
            ' Pop-up items are enabled by level: a code row allows Add only, and a form ID row
            ' allows Edit and Delete.
            Assert.Equal({True, False, False}, {frm.mnuPopUpAdd.Enabled, frm.mnuPopUpEdit.Enabled, frm.mnuPopUpDelete.Enabled})
            MenuOpenedAt(grd, intForm)
            Assert.Equal({False, True, True}, {frm.mnuPopUpAdd.Enabled, frm.mnuPopUpEdit.Enabled, frm.mnuPopUpDelete.Enabled})
            frm.Close()
        End Using
        ' After Criminal was chosen, the stored view reads "2", where the "1" written before
        ' opening gave Civil.
        Assert.Equal("2", RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJ Drop Box", "FormIDs", "LASTVIEW", ""))
    End Sub

    <Fact>
    Public Sub FormIDs_AddEditDelete_UpdateTheTreeAndTheTable()
        CourtDatabase.SignIn()
        DropBoxSubs.UserGrp = "PROSECUTOR"
        Dim strName As String = "SAMPLE FORM"
        ' The lambda reads strName each time it runs, so changing strName later changes what the
        ' Edit dialog saves. Save must close the dialog, as OnModal requires.
        Dim fill As Action(Of Form) = Sub(dlg)
                                          Dim frmE As frmEditFormIDs = CType(dlg, frmEditFormIDs)
                                          frmE.txtFormID.Text = "SA900"
                                          frmE.txtDocName.Text = strName
                                          frmE.btnSave.PerformClick()
                                      End Sub
        Using frm As frmFormIDs = Shown(New frmFormIDs)
            Dim grd As OBVOTIXTreeGrid = frm.grd
            Dim intCode As Integer = grd.FindRow("MOTION", "FCDESC", True, False, False)
            grd.Row = intCode
            ' OnModal is alive only around the handler call, so it answers just the dialog that
            ' mnuPopUpAdd_Click opens.
            Using New OnModal(fill)
                Handle(frm, "mnuPopUpAdd_Click")
            End Using
            Dim intForm As Integer = grd.FindRow("SA900", "FCDESC", False, True, False)
            ' The new form ID is added as a child of the selected code row, one level down.
            Assert.Equal(intCode, grd.GetNodeRow(intForm, NodeTypeEnum.Parent))
            Assert.Equal(1, grd.Rows(intForm).Node.Level)

            strName = "SAMPLE FORM TWO"
            grd.Row = intForm
            Using New OnModal(fill)
                Handle(frm, "mnuPopUpEdit_Click")
            End Using
            Assert.Equal(strName, grd.ItemString(intForm, "DOCNAME"))
            Using ado As New Connection.DataReader
                ' Checks the table row for the PROSECUTOR group and the code's IMGFCID, using the
                ' same values the tree shows.
                ado.Connect("Select FORMNAME from GALIMG.IMGFORMIDS where GRPID = ? and IMGFCID = ?", "PROSECUTOR", grd.ItemInteger(intCode, "IMGFCID"))
                Assert.True(ado.Read())
                ' Trim removes any padding around the stored name before the comparison.
                Assert.Equal(strName, ado.GetString("FORMNAME").Trim)
            End Using

            ' grd.Row is still the edited form ID row, so that row is the one deleted.
            Handle(frm, "mnuPopUpDelete_Click")
            Assert.Equal(-1, grd.FindRow("SA900", "FCDESC", False, True, False))
            Using ado As New Connection.DataReader
                ado.Connect("Select FORMID from GALIMG.IMGFORMIDS where GRPID = ? and IMGFCID = ?", "PROSECUTOR", grd.ItemInteger(intCode, "IMGFCID"))
                ' No row is left for this group and code, so the delete reached the table as well
                ' as the tree.
                Assert.False(ado.HasRows)
            End Using

            ' The clerk's form ID is listed for the office, which can't delete it: it stays listed.
            grd.Row = grd.FindRow("CR-101", "FCDESC", False, False, False)
            Handle(frm, "mnuPopUpDelete_Click")
            Assert.True(grd.FindRow("CR-101", "FCDESC", False, False, False) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub SigQueue_ListsByCase_TakesDrops_OpensLocked_PopUpByRow_Deletes()
        ' The drop folder made by UseNewRepository; the trailing "/" from that function lets the
        ' file name be appended.
        Dim strDrop As String = UseNewRepository() & "DROP_BOX/"
        CourtDatabase.SignIn()
        ' The file is copied in before the window opens, so it is listed when the window loads.
        File.Copy(Sample("Motion.pdf", "Case No. 2023-CF-123", "CR-102.1"), strDrop & "Motion.pdf")
        Using frm As frmSigQueue = Shown(New frmSigQueue("CLERK"))
            Dim grd As OBVOTIXTreeGrid = frm.grd
            ' The window lists a three-level tree: the case, with "123" padded to six digits, then
            ' the litigant, then the document named after its file without the extension. The
            ' FORMID is shown without the ".1" revision.
            Assert.Equal({"2023-CF-000123", "DF1 DOE JOHN", "Motion", "CR-102"},
                         {grd.ItemString(1, "CASENUM"), grd.ItemString(2, "CASENUM"), grd.ItemString(3, "DOCNAME"), grd.ItemString(3, "FORMID")})
            Assert.Equal({0, 1, 2}, {grd.Rows(1).Node.Level, grd.Rows(2).Node.Level, grd.Rows(3).Node.Level})

            ' A second document of the same case goes under it, whatever the extension's case; a
            ' non-PDF is refused.
            Using TestSupport.AnswerDialogs("OK")
                ' The .txt path is never created; it is refused on its extension, while Order.PDF
                ' is accepted even though its extension is upper case.
                DropOn(frm, grd, "GridDragDrop", Sample("Order.PDF", "Case No. 2023-CF-123"), PdfFiles.NewPath("x.txt"))
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("A file must be a PDF."))
            Assert.True(File.Exists(strDrop & "Order.PDF"))
            ' Order becomes row 4 under the same case, giving five rows.
            Assert.Equal({"Order", 5}, {grd.ItemString(4, "DOCNAME"), grd.Rows.Count})

            MenuOpenedAt(grd, 1)
            ' On a case row only the first and last of the four items are enabled; on a document
            ' row only the middle two are.
            Assert.Equal({True, False, False, True}, frm.mnuPopUpGrid.Items.Cast(Of ToolStripItem).Select(Function(i) i.Enabled).ToArray)
            MenuOpenedAt(grd, 3)
            Assert.Equal({False, True, True, False}, frm.mnuPopUpGrid.Items.Cast(Of ToolStripItem).Select(Function(i) i.Enabled).ToArray)

            ' Double-click opens the document in the tabs window, locked while it is open.
            Dim blnLockedWhileOpen As Boolean
            grd.Row = 3
            Using New OnModal(Sub(dlg)
                                  ' The result is stored in a flag and asserted afterwards,
                                  ' because this check runs inside a timer tick rather than on the
                                  ' test's own call path.
                                  blnLockedWhileOpen = TypeOf dlg Is frmDocTabs AndAlso LockQ.IsLockedSigQ(grd.ItemString(3, "DOCPATH")) AndAlso grd.ItemString(3, "STATUS") = "Locked"
                                  dlg.Close()
                              End Sub)
                Handle(frm, "grd_DoubleClick")
            End Using
            Assert.True(blnLockedWhileOpen)
            ' Closing the tabs window releases the lock.
            Assert.False(LockQ.IsLockedSigQ(grd.ItemString(3, "DOCPATH")))

            ' The timer shows another user's lock.
            LockQ.LockSigQ(grd.ItemString(4, "DOCPATH"), "OTHER")
            ' The tick reads the other user's lock into STATUS. The lock is released right after,
            ' but STATUS keeps what that tick read.
            Handle(frm, "tmr_Tick")
            LockQ.UnlockSigQ(grd.ItemString(4, "DOCPATH"), "OTHER")
            Assert.Equal({"Unlocked", "Locked"}, {grd.ItemString(3, "STATUS"), grd.ItemString(4, "STATUS")})

            ' A document with a sibling goes alone; the last one takes its case along.
            grd.Row = 4
            ' Row 4 has a sibling, so only that document goes.
            Handle(frm, "mnuPopUpGridDelete_Click")
            grd.Row = 3
            ' Row 3 is then the case's last document, so its litigant and case rows go with it,
            ' leaving only the fixed row. The empty folder shows the files are deleted from disk
            ' too.
            Handle(frm, "mnuPopUpGridDelete_Click")
            Assert.Equal(1, grd.Rows.Count)
            Assert.Empty(Directory.GetFiles(strDrop))
        End Using
    End Sub

    <Fact>
    Public Sub CaseLitigant_TickIsTheOnlyEditableCell_SaveReturnsTheFirstTicked()
        CourtDatabase.SignIn()
        ' Case year, type and sequence are set before the window is shown, so loading it reads
        ' this case.
        Using frm As New frmCaseLitigant With {.CaseYear = 2023, .CaseType = "CM", .CaseSequence = 45}
            Shown(frm)
            Dim grd As OBVOTIXGrid = frm.grd
            ' Two litigants are listed under the fixed row.
            Assert.Equal(3, grd.Rows.Count)
            Assert.False(Locked(grd, 1, 0))
            Assert.True(Locked(grd, 1, 1) And Locked(grd, 2, 3))

            Using TestSupport.AnswerDialogs("OK")
                Handle(frm, "btnSave_Click")
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("A litigant must be selected"))
            ' With nothing ticked, saving shows the message and the window stays open.
            Assert.True(frm.Visible)

            grd.CellCheckedBoolean(2, "SELECT") = True
            ' Row 2 is ticked before row 1, yet row 1's litigant is returned: the first ticked row
            ' in grid order wins, not the first tick.
            grd.CellCheckedBoolean(1, "SELECT") = True
            Handle(frm, "btnSave_Click")
            Assert.Equal({"DF", "1", "ROE RICHARD"}, {frm.LitigantType.Trim, CStr(frm.LitigantNum), frm.LitigantName.Trim})
        End Using
    End Sub

    <Fact>
    Public Sub DocTabs_OneClosablePagePerDocument_EachHoldingAViewer()
        Using frm As New frmDocTabs("CLERK", 2023, "CF", 123)
            ' Pages are added before the window is shown; each AddDoc gives one page titled with
            ' its second argument.
            frm.AddDoc("/tmp/a.pdf", "First")
            frm.AddDoc("/tmp/b.pdf", "Second")
            Dim tabs As OBVOTIXTab = Shown(frm).tabViewer
            Assert.Equal({"First", "Second"}, tabs.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray)
            Assert.All(tabs.TabPages.Cast(Of TabPage), Sub(p) Assert.IsType(Of OBVOTIXControls.JIMASPDFViewer)(p.Controls(0)))
            ' The page added last is the one shown.
            Assert.Equal(1, tabs.SelectedIndex)

            ' A click on the first tab's x closes that page; the shown page stays.
            Dim rctTab As Rectangle = tabs.GetTabRect(0)
            ' A point 9 pixels left of tab 0's right edge, halfway down, lands on its close mark.
            Dim pt As New Point(rctTab.Right - 9, rctTab.Top + rctTab.Height \ 2)
            ' OnMouseUp is called directly with a left click at that point, as a real click would
            ' raise it.
            Handle(tabs, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
            Assert.Equal("Second", tabs.SelectedTab.Text)
            Assert.Equal(1, tabs.TabPages.Count)
        End Using
    End Sub
#End Region

#Region "Grid rules"
    Private Shared Function NewGrid() As OBVOTIXTreeGrid
        Dim grd As New OBVOTIXTreeGrid
        ' A "Fixed=1" line, then one line per column giving its name, caption, width, kind and a
        ' flag. NUM has an empty caption.
        grd.ColumnInfo = "Fixed=1" & vbCrLf & "NAME|Name|100|text|true" & vbLf & "PICK|Pick|40|check|true" & vbLf & "NUM||40|text|false"
        ' Tree levels are drawn in column 0, NAME.
        grd.Tree.Column = 0
        Return grd
    End Function

    <Fact>
    Public Sub Values_ByNameInAnyCaseOrIndex_ChecksFromText()
        Using grd As OBVOTIXTreeGrid = NewGrid()
            ' A tab-separated row appended below the fixed row: NAME "b", PICK "True", NUM "7".
            grd.AddItem("b" & vbTab & "True" & vbTab & "7")
            ' Inserted at row 1 with level 0, so "a" comes before "b".
            grd.AddItem("a" & vbTab & "" & vbTab & "", 1, 0, True)
            Assert.Equal({"a", "b"}, {grd.ItemString(1, "name"), grd.ItemString(2, 0)})
            ' Text "True" reads as a tick ("Y"), and empty text reads as no tick ("N").
            Assert.Equal({"N", "Y"}, {grd.CellCheckedYN(1, "Pick"), grd.CellCheckedYN(2, 1)})
            ' An empty cell reads as 0.
            Assert.Equal({0S, 7S}, {grd.ItemShort(1, "NUM"), grd.ItemShort(2, "NUM")})
            grd.ItemString(2, "PICK") = String.Empty
            Assert.False(grd.CellCheckedBoolean(2, "PICK"))
            ' An unknown column name throws instead of returning an empty value.
            Assert.Throws(Of ArgumentException)(Function() grd.ItemString(1, "NOSUCH"))
            ' "B" finds "b" at row 2 with the first flag False, and finds nothing with it True.
            ' "A" by index 0 finds row 1.
            Assert.Equal({2, -1, 1}, {grd.FindRow("B", "NAME", False, False, False), grd.FindRow("B", "NAME", True, False, False), grd.FindRow("A", 0, False, True, False)})
            grd.RemoveNonFixedRows()
            Assert.Equal(1, grd.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Protection_LeavesOpenOnlyWhatTheCodeOpens_DeadCellsLockUntilCleared()
        Using grd As OBVOTIXTreeGrid = NewGrid()
            ' Gives the fixed row and two body rows.
            grd.Rows.Count = 3
            grd.ProtectGrid()
            grd.UnprotectCol("PICK")
            ' After protecting the grid, only the PICK column was reopened, so NAME and NUM stay
            ' locked.
            Assert.Equal({True, False, True}, {Locked(grd, 1, 0), Locked(grd, 2, 1), Locked(grd, 2, 2)})
            grd.AddItem("new")
            ' A row added after ProtectGrid is not locked.
            Assert.False(Locked(grd, 3, 0))

            grd.SetCellStyle(2, "PICK", grd.DeadStyle)
            grd.UnprotectCol("PICK")
            ' A cell in DeadStyle stays locked even when its column is reopened, until
            ' ClearCellStyle unlocks it.
            Assert.True(Locked(grd, 2, 1))
            grd.ClearCellStyle(2, "PICK")
            Assert.False(Locked(grd, 2, 1))
            grd.ProtectCellRange(3, "NAME", 3, "PICK")
            grd.ClearCellStyle(3, "PICK")
            ' Clearing the style does not unlock a cell that ProtectCellRange locked.
            Assert.True(Locked(grd, 3, 1))

            Using TestSupport.AnswerDialogs("OK")
                grd.DisplayErrorMessage(1, "NAME", "Wrong here", "Error", True)
            End Using
            Assert.Contains(TestSupport.SeenDialogs, Function(t) t.Contains("Wrong here"))
            ' Besides the message, the cell at grid row 1, which is DataGridView row 0, takes
            ' WarningStyle's back colour.
            Assert.Equal(grd.WarningStyle.BackColor, DirectCast(grd, DataGridView).Rows(0).Cells(0).Style.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub Tree_SortKeepsChildrenUnderTheirNodes_LookUpsFollowTheLevels()
        Using grd As OBVOTIXTreeGrid = NewGrid()
            For Each strRow As String In {"0 Zeta", "1 z-form", "2 z-doc", "0 alpha", "1 a2", "1 a1", "0 Mid"}
                ' Each entry is a level digit, a space and the text, appended at the end. This
                ' builds Zeta with z-form and z-doc, alpha with a2 and a1, and Mid.
                grd.AddItem(strRow.Substring(2), grd.Rows.Count, CInt(strRow.Substring(0, 1)), True)
            Next
            ' Sorting level 0 orders alpha, Mid, Zeta without regard to case, and moves each
            ' node's children with it in their own order (a2 before a1).
            grd.Tree.Sort(0, SortFlags.Ascending, 0, 0)
            Assert.Equal("alpha a2 a1 Mid Zeta z-form z-doc", String.Join(" ", Enumerable.Range(1, 7).Select(Function(r) grd.ItemString(r, 0))))
            ' Rows are now 1 alpha, 2 a2, 3 a1, 4 Mid, 5 Zeta, 6 z-form, 7 z-doc. So z-doc's
            ' parent is 6, z-form's is 5, and level 0 Zeta has none (-1).
            Assert.Equal({6, 5, -1}, {grd.GetNodeRow(7, NodeTypeEnum.Parent), grd.GetNodeRow(6, NodeTypeEnum.Parent), grd.GetNodeRow(5, NodeTypeEnum.Parent)})
            Assert.Equal({5, 1}, {grd.GetNodeRow(7, NodeTypeEnum.Root), grd.GetNodeRow(3, NodeTypeEnum.Root)})
            ' Without the flag, the add row is the one after a node's whole subtree: Zeta ends at
            ' 7 giving 8, alpha ends at 3 giving 4, and childless Mid gives 5. With the flag, row
            ' 1 gives 2.
            Assert.Equal({8, 4, 5, 2}, {grd.GetLastChildRowForAdd(5, False), grd.GetLastChildRowForAdd(1, False),
                                        grd.GetLastChildRowForAdd(4, False), grd.GetLastChildRowForAdd(1, True)})
            grd.Tree.Sort(1, SortFlags.Ascending, 0, 0)
            ' Sorting level 1 reorders only alpha's children.
            Assert.Equal({"a1", "a2"}, {grd.ItemString(2, 0), grd.ItemString(3, 0)})
            grd.Rows.Delete(6, "OLDRCD")
            ' Only row 6 is deleted, and its child z-doc moves up into row 6.
            Assert.Equal("z-doc", grd.ItemString(6, 0))
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_RaisedWithTheCurrentRow_AndNotOpenedWithoutOne()
        Using frm As New Form, grd As OBVOTIXTreeGrid = NewGrid()
            Dim lstRows As New List(Of Integer)
            grd.ContextMenuStrip = New ContextMenuStrip
            grd.ContextMenuStrip.Items.Add("Item")
            AddHandler grd.ContextMenuOpening, Sub(s, e) lstRows.Add(e.Row)
            frm.Controls.Add(grd)
            ' The grid is placed on a shown form so its menu can open.
            Shown(frm)
            grd.Rows.Count = 3
            MenuOpenedAt(grd, 2)
            MenuOpenedAt(grd, -1)
            ' Only the opening at row 2 raised the event; the attempt with current row -1 raised
            ' nothing.
            Assert.Equal({2}, lstRows)
        End Using
    End Sub

    <Fact>
    Public Sub Tab_RemembersTheLastTabPerForm()
        UseNewRepository()
        Using frm As frmDnD = Shown(New frmDnD)
            frm.tabDD.SelectedIndex = 0
        End Using
        ' Closing the window stores the selected index under LastTab\frmDnD, in a value named
        ' after the tab control.
        Assert.Equal("0", RegistryFunctions.GetSetting(jmAppName, "LastTab\frmDnD", "tabDD", ""))
        Using frm As frmDnD = Shown(New frmDnD)
            ' The next window opens on the stored tab, and the following one on the 1 chosen here.
            Assert.Equal(0, frm.tabDD.SelectedIndex)
            frm.tabDD.SelectedIndex = 1
        End Using
        Using frm As frmDnD = Shown(New frmDnD)
            Assert.Equal(1, frm.tabDD.SelectedIndex)
        End Using
    End Sub
#End Region

End Class
