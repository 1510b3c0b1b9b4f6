' Shows the PDF files in a repository drop folder as a tree grid, grouped under their case and
' litigants, and lets the user open, file-stamp, delete, re-link or send them. On load the form
' builds the folder path and fills the grid through LoadGrid, which passes each file to AddRow. It
' then starts a timer and wires manual drag-and-drop handlers, which copy dropped PDFs into the
' same folder and also go through AddRow. Row changes and context-menu opening call
' EnablePopUpMenuItems, which sets the menu items from the row's level, its STATUS and its case
' year. A shared lock store marks documents that are open; OpenDocument sets and clears it, and
' the timer's CheckForLocks copies it into each document row's STATUS.
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports OBVOTIX.Grid
Imports OBVOTIX.OBVOTIX_ScanningNET
Imports OBVOTIX.DropBoxSubs
Imports OBVOTIX.Connection
Imports OBVOTIX.AppLogger

Friend Class frmSigQueue
    ''' <summary>
    ''' Set once in Load to the repository root followed by DropBoxDir. LoadGrid reads its files,
    ''' and dropped files are copied into it.
    ''' </summary>
    Private RepositoryPath As String
    ''' <summary>
    ''' Comes from the constructor. It is passed to the lock store, to frmDocTabs and to DropFiles
    ''' as the acting user.
    ''' </summary>
    Private UserID As String

    ''' <summary>
    ''' These match Node.Level: a case row, its litigant rows and its document rows.
    ''' </summary>
    Private Const jmCaseLevel As Integer = 0
    Private Const jmLitigantLevel As Integer = 1
    Private Const jmDocLevel As Integer = 2

    ''' <summary>
    ''' STATUS values. Only jmUnlock rows can be opened by double-click or get Delete and File
    ''' Stamp. jmFail is written only when a send fails.
    ''' </summary>
    Private Const jmUnlock As String = "Unlocked"
    Private Const jmLock As String = "Locked"
    Private Const jmFail As String = "Failed Send"

    ''' <summary>
    ''' Rebuilds the grid from scratch. Every non-fixed row is removed first, so a reload never
    ''' leaves duplicate entries from an earlier load.
    ''' </summary>
    Private Sub LoadGrid()
        grd.RemoveNonFixedRows()

        ' Suspends repainting while rows are added one file at a time; EndUpdate shows the result
        ' once.
        grd.BeginUpdate()

        Dim oFileDirectory As IO.DirectoryInfo
        Dim oFileInfo As IO.FileInfo
        Dim oaFilesAry As IO.FileInfo()
        oFileDirectory = New IO.DirectoryInfo(RepositoryPath)

        ' GetFiles with no arguments lists only the folder's own files, not those in subfolders.
        oaFilesAry = oFileDirectory.GetFiles()
        If oaFilesAry.Length > 0 Then
            For Each oFileInfo In oaFilesAry
                AddRow(oFileInfo.FullName)
            Next
        End If

        grd.EndUpdate()
    End Sub


    ''' <summary>
    ''' Builds the tree: level 0 is the case, level 1 a litigant, level 2 a document. New rows are
    ''' appended at the end, so grd.Rows.Count - 1 is the row just added. The ".pdf" extension is
    ''' compared in lowercase, as the drop handler compares it.
    ''' </summary>
    Private Sub AddRow(ByVal prmFilePath As String)

        ' Files that are not PDFs add no rows, but the autosize and protect steps at the end still
        ' run.
        If IO.Path.GetExtension(prmFilePath).ToLower = ".pdf" Then

            Dim oDropPdf As New DropPDF(prmFilePath)
            Dim sFileName As String = oDropPdf.FileName

            'Get Doc Data
            oDropPdf.GetDocData()

            'Find Rcd
            If oDropPdf.CaseYear > 0 Then
                Dim lRow As Integer
                Dim oCase As JIMSCase

                oCase = New JIMSCase(oDropPdf.CaseYear, oDropPdf.CaseType, oDropPdf.CaseSequence)

                If oCase.JIMSCaseExist Then
                    ' A result above 0 means a row for this case number already exists, so the
                    ' document joins that case instead of repeating its litigants.
                    lRow = grd.FindRow(oDropPdf.CaseNo, "CASENUM", True, False, False)
                    Dim oLitigant As JIMSLitigants
                    If lRow > 0 Then
                        'load docs to existing case
                        Dim lLastChildRow As Integer
                        ' The insert index comes after the case's current children, so the
                        ' document row lands there and is then addressed by that same index.
                        lLastChildRow = grd.GetLastChildRowForAdd(lRow, False)
                        grd.AddItem(vbTab & vbTab & sFileName & vbTab & vbTab & prmFilePath, lLastChildRow, jmDocLevel, True, Nothing) 'Add the doc to the current case.
                        grd.ItemString(lLastChildRow, "FORMID") = oDropPdf.FormID
                        grd.ItemString(lLastChildRow, "STATUS") = jmUnlock
                        grd.CellCheckedBoolean(lLastChildRow, "SECURE") = False
                    Else
                        'Add a new case
                        grd.AddItem(vbTab & oDropPdf.CaseNo, grd.Rows.Count, jmCaseLevel, True, Nothing)
                        ' AddItem at Rows.Count appends, so Rows.Count - 1 is the new case row.
                        ' Its year, type and sequence are what later lookups of the root row read.
                        grd.ItemShort(grd.Rows.Count - 1, "CASEYEAR") = oDropPdf.CaseYear
                        grd.ItemString(grd.Rows.Count - 1, "CASETYPE") = oDropPdf.CaseType
                        grd.ItemInteger(grd.Rows.Count - 1, "CASESEQ") = oDropPdf.CaseSequence
                        ' One litigant row per litigant, in collection order, then the document
                        ' row after them.
                        For i As Integer = 0 To oCase.Litigants.Count - 1
                            oLitigant = oCase.Litigants(i)
                            grd.AddItem(vbTab & oLitigant.LitigantType & CStr(oLitigant.LitigantNum) & " " & oLitigant.LitName, grd.Rows.Count, jmLitigantLevel, True, Nothing)
                        Next
                        grd.AddItem(vbTab & vbTab & sFileName & vbTab & vbTab & prmFilePath, grd.Rows.Count, jmDocLevel, True, Nothing) 'Add the doc to the current case.
                        grd.ItemString(grd.Rows.Count - 1, "FORMID") = oDropPdf.FormID
                        grd.ItemString(grd.Rows.Count - 1, "STATUS") = jmUnlock
                        grd.CellCheckedBoolean(grd.Rows.Count - 1, "SECURE") = False
                    End If
                Else
                    ' Case number read but the case does not exist: a placeholder litigant row is
                    ' added, and no CASEYEAR is written to this case row, unlike the branch above.
                    grd.AddItem(vbTab & oDropPdf.CaseNo, grd.Rows.Count, jmCaseLevel, True, Nothing)
                    grd.AddItem(vbTab & "CASE NOT IN GARROVAN", grd.Rows.Count, jmLitigantLevel, True, Nothing)
                    grd.AddItem(vbTab & vbTab & sFileName & vbTab & vbTab & prmFilePath, grd.Rows.Count, jmDocLevel, True, Nothing) 'Add the doc to the current case.
                    grd.ItemString(grd.Rows.Count - 1, "FORMID") = oDropPdf.FormID
                    grd.ItemString(grd.Rows.Count - 1, "STATUS") = jmUnlock
                End If
                ' The case object is disposed on both the found and not-found paths once its
                ' litigants have been read.
                oCase.Dispose()
            Else
                ' No case year could be read. The case row gets whatever CaseNo holds, and the
                ' file's name and path go on a litigant-level row with no FORMID or STATUS.
                grd.AddItem(vbTab & oDropPdf.CaseNo, grd.Rows.Count, jmCaseLevel, True, Nothing)
                grd.AddItem(vbTab & "Litigant" & vbTab & sFileName & vbTab & vbTab & prmFilePath, grd.Rows.Count, jmLitigantLevel, True, Nothing)

            End If
            oDropPdf.Dispose()
        End If
        ' Resizes only column 2 of the last row, which is the name cell of the row just appended.
        grd.AutoSizeRows(grd.Rows.Count - 1, 2, grd.Rows.Count - 1, 2, 0, AutoSizeFlags.None)
        ' Protection is reapplied after every add, leaving only the SECURE checkbox column
        ' editable.
        grd.ProtectGrid()
        grd.UnprotectCol("SECURE")
    End Sub

    ''' <summary>
    ''' All four items are turned off first, then enabled by row level. Litigant rows leave every
    ''' item off.
    ''' </summary>
    Private Sub EnablePopUpMenuItems(ByVal prmRow As Integer)
        mnuPopUpGridDelete.Enabled = False
        mnuPopUpGridEditCase.Enabled = False
        mnuPopUpGridFileStamp.Enabled = False
        mnuPopUpGridSendInbox.Enabled = False

        Select Case grd.Rows(prmRow).Node.Level
            Case jmCaseLevel
                mnuPopUpGridEditCase.Enabled = True
                ' Send to inbox needs a case year above 0, which the found-case branch of AddRow
                ' stores.
                If grd.ItemShort(prmRow, "CASEYEAR") > 0 Then
                    mnuPopUpGridSendInbox.Enabled = True
                End If

            Case jmLitigantLevel
            Case jmDocLevel
                If grd.ItemString(prmRow, "STATUS") = jmUnlock Then
                    mnuPopUpGridDelete.Enabled = True
                    ' File Stamp reads CASEYEAR from the document's root case row. For example, a
                    ' document under a case that was not found gets only Delete.
                    If grd.ItemShort(grd.GetNodeRow(prmRow, NodeTypeEnum.Root), "CASEYEAR") > 0 Then
                        mnuPopUpGridFileStamp.Enabled = True
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The shared lock is taken before the modal form opens and released only after ShowDialog
    ''' returns, or fails, so other users see the document as locked while it is open.
    ''' </summary>
    Private Sub OpenDocument(ByVal prmRow As Integer)
        Dim oForm As frmDocTabs

        'docpath is fullly qualified path and file name.
        'docname is name displayed on screen.

        Dim lDocRow As Integer = prmRow

        ' Rows without a DOCPATH, such as case and litigant rows, do nothing.
        If lDocRow >= 0 AndAlso Not String.IsNullOrEmpty(grd.ItemString(lDocRow, "DOCPATH")) Then
            ' The lock is checked and then taken as two separate calls on the shared store.
            If LockQ.IsLockedSigQ(grd.ItemString(lDocRow, "DOCPATH")) = False Then
                LockQ.LockSigQ(grd.ItemString(lDocRow, "DOCPATH"), UserID)
                grd.ItemString(lDocRow, "STATUS") = jmLock

                Try
                    ' The case keys come from the root row, so the tab form opens for the
                    ' document's own case.
                    oForm = New frmDocTabs(UserID, grd.ItemShort(grd.GetNodeRow(prmRow, NodeTypeEnum.Root), "CASEYEAR"), grd.ItemString(grd.GetNodeRow(prmRow, NodeTypeEnum.Root), "CASETYPE"), grd.ItemInteger(grd.GetNodeRow(prmRow, NodeTypeEnum.Root), "CASESEQ"))
                    oForm.AddDoc(grd.ItemString(lDocRow, "DOCPATH"), grd.ItemString(lDocRow, "DOCNAME"))
                    oForm.ShowDialog()
                    oForm.Dispose()
                Finally
                    ' Runs even if the form throws, so the shared lock and the grid STATUS are
                    ' never left set after this user's session.
                    LockQ.UnlockSigQ(grd.ItemString(lDocRow, "DOCPATH"), UserID)
                    grd.ItemString(lDocRow, "STATUS") = jmUnlock
                End Try
            Else
                MessageBox.Show("This document is locked by another user.", "Locked Document", System.Windows.Forms.MessageBoxButtons.OK)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on each timer tick. Every document row's STATUS is reset from the store, so a Failed
    ''' Send value on a document row is replaced as well.
    ''' </summary>
    Private Sub CheckForLocks()
        For i As Integer = grd.Rows.Fixed To grd.Rows.Count - 1
            If grd.Rows(i).Node.Level = jmDocLevel Then
                If LockQ.IsLockedSigQ(grd.ItemString(i, "DOCPATH")) = True Then
                    'Mark the doc as locked to indicate the doc can not be opened by the user.
                    grd.ItemString(i, "STATUS") = jmLock
                Else
                    grd.ItemString(i, "STATUS") = jmUnlock
                End If
            End If
        Next i
    End Sub
    Private Sub RemoveCaseFromGrid(ByVal DocRow As Integer)
        Dim CaseRow As Integer
        CaseRow = grd.GetNodeRow(DocRow, NodeTypeEnum.Root)
        ' Walks upward from DocRow to its case row, so each delete leaves the indexes still to
        ' visit unchanged. For example, with a case at 5, a litigant at 6 and documents at 7 and
        ' 8, DocRow 8 deletes the files for rows 8 and 7, then rows 8, 7, 6 and 5. Rows below
        ' DocRow are not visited.
        For i As Integer = DocRow To CaseRow Step -1
            If grd.Rows(i).Node.Level = jmDocLevel Then
                DeleteFile(grd.ItemString(i, "DOCPATH"))
            End If

            grd.Rows.Delete(i, "OLDRCD")
        Next
    End Sub
    ''' <summary>
    ''' Edit Case is enabled only on case rows. Row lRow + 1 is the first litigant row, which gets
    ''' the litigant's name, type and number.
    ''' </summary>
    Private Sub mnuPopUpGridEditCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpGridEditCase.Click
        Dim iYear As Short
        Dim sType As String
        Dim lNumber As Integer
        Dim sLitigantType As String
        Dim iLitigantNum As Short
        Dim sLitigantName As String
        ' Only reachable from a case row, so grd.Row is the case row.
        Dim lRow As Integer = grd.Row

        iYear = grd.ItemShort(grd.Row, "CASEYEAR")
        sType = grd.ItemString(grd.Row, "CASETYPE")
        lNumber = grd.ItemInteger(grd.Row, "CASESEQ")

        sLitigantType = String.Empty
        sLitigantName = String.Empty

        ' The case and litigant variables are read back after the call, which fills them when it
        ' returns True.
        If OpenForms.CaseAndLitigant(iYear, sType, lNumber, sLitigantType, iLitigantNum, sLitigantName, grd.ItemString(lRow, "DOCNAME"), True) = True Then
            Dim sCaseNum As String = FormatGALNumbers.FormatCaseNumber(iYear, sType, lNumber, Nothing, 0, True)
            grd.ItemString(lRow, "CASENUM") = sCaseNum
            ' AddItem puts both the case number and the litigant label in the first cell after one
            ' tab, so the litigant row's label also sits in CASENUM.
            grd.ItemString(lRow + 1, "CASENUM") = sLitigantName & " " & sLitigantType & "-" & CStr(iLitigantNum)
            'Make associations for future.
            grd.ItemShort(grd.Row, "CASEYEAR") = iYear
            grd.ItemString(grd.Row, "CASETYPE") = sType
            grd.ItemInteger(grd.Row, "CASESEQ") = lNumber


        Else
            iYear = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Only enabled on unlocked document rows.
    ''' </summary>
    Private Sub mnuPopUpGridDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpGridDelete.Click
        Dim lDocRow As Integer

        lDocRow = grd.Row
        DeleteFile(grd.ItemString(lDocRow, "DOCPATH"))
        ' The document is alone in its case when neither neighbour is a document row; then the
        ' whole case is removed. For example, with a case at 5, a litigant at 6, a document at 7
        ' and another case at 8, rows 6 and 8 are not level 2, so rows 7 down to 5 go. The bound
        ' check keeps row + 1 inside the grid.
        If grd.Rows(lDocRow - 1).Node.Level = jmDocLevel OrElse (lDocRow + 1 < grd.Rows.Count AndAlso grd.Rows(lDocRow + 1).Node.Level = jmDocLevel) Then
            DeleteFile(grd.ItemString(lDocRow, "DOCPATH"))
            grd.Rows.Delete(lDocRow, "OLDRCD")
        Else
            Call RemoveCaseFromGrid(lDocRow)
        End If
    End Sub

    Private Sub mnuPopUpGridFileStamp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpGridFileStamp.Click
        Dim oDropPdf As DropPDF

        oDropPdf = New DropPDF(grd.ItemString(grd.Row, "DOCPATH"))
        ' Stamps the current short date and time onto the PDF, disposes the DropPDF, then opens
        ' the document.
        oDropPdf.FileStampIt(True, Now.ToShortDateString, Now.ToShortTimeString, "", "", "", 0)

        oDropPdf.Dispose()

        Call OpenDocument(grd.Row)
    End Sub

    ''' <summary>
    ''' Only enabled on a case row with a year above 0, so grd.Row is that case row.
    ''' </summary>
    Private Sub mnuPopUpGridSendInbox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpGridSendInbox.Click
        Dim lParentRow As Integer
        Dim lChildRow As Integer
        Dim lDocRow As Integer

        Dim oEDoc As EFileDocs
        Dim oDocs As Microsoft.VisualBasic.Collection
        Dim iDocCnt As Integer = 0

        lParentRow = grd.Row
        oDocs = New Microsoft.VisualBasic.Collection

        ' Scans forward until the next case row. Each document row adds an EFileDocs with its path
        ' and SECURE flag, and lDocRow ends as the last document row.
        For lChildRow = lParentRow + 1 To grd.Rows.Count - 1
            Select Case grd.Rows(lChildRow).Node.Level
                Case jmCaseLevel
                    Exit For
                Case jmDocLevel
                    iDocCnt += 1
                    oEDoc = New EFileDocs
                    oEDoc.OrigLocation = grd.ItemString(lChildRow, "DOCPATH")
                    oEDoc.Secured = grd.CellCheckedYN(lChildRow, "SECURE")
                    oDocs.Add(oEDoc)
                    lDocRow = lChildRow
            End Select
        Next lChildRow

        Dim sRetMsg As String

        ' A single document goes through DroppedFile with its own SECURE value; more than one go
        ' as a collection through DropFiles.
        If iDocCnt = 1 Then
            Dim sSourceFile As String
            sSourceFile = grd.ItemString(lDocRow, "DOCPATH").Trim
            sRetMsg = ""
            'Legacy ListDrop will create ALL files in the drop directory.
            If DropFile.DroppedFile(sSourceFile, False, sRetMsg, False, grd.CellCheckedBoolean(lDocRow, "SECURE")) = True Then
                'ListDrop will successfully move the dropped file to the proper case folder.
                RemoveCaseFromGrid(lDocRow)
            Else
                'ListDrop failed to move the file, so it stays in the Drop Q
                grd.ItemString(grd.Row, "STATUS") = jmFail
            End If
        Else
            ' Also reached when the scan found no document rows, with an empty collection.
            sRetMsg = ""
            'Legacy ListDrop will create ALL files in the drop directory.
            If DropFile.DropFiles(oDocs, UserID, False, sRetMsg) = True Then
                'ListDrop will successfully move the dropped file to the proper case folder.
                RemoveCaseFromGrid(lDocRow)
            Else
                'ListDrop failed to move the file, so it stays in the Drop Q
                grd.ItemString(grd.Row, "STATUS") = jmFail
            End If
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub grd_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grd.BeforeRowColChange
        ' Fixed header rows are skipped, so menu state always follows a data row about to become
        ' current.
        If e.NewRange.r1 >= grd.Rows.Fixed Then
            EnablePopUpMenuItems(e.NewRange.r1)
        End If
    End Sub

    Private Sub grd_ContextMenuOpening(ByVal sender As Object, ByVal e As OBVOTIX.Grid.ContextMenuEventArgs) Handles grd.ContextMenuOpening
        EnablePopUpMenuItems(e.Row)
    End Sub

    Private Sub grd_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grd.DoubleClick
        ' STATUS is written only on document rows and on a case row after a failed send, so only
        ' unlocked document rows open here.
        If grd.ItemString(grd.Row, "STATUS") = jmUnlock Then
            Call OpenDocument(grd.Row)
        End If
    End Sub

    Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grd.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            'reset selection to the row with the right mouse click so the mnuPopUpGrid processing works
            ' only reset selection if only one row is selected
            If grd.Selection.TopRow = grd.Selection.BottomRow Then
                ' Moves the current row to the clicked row only when a single row is selected, so
                ' the menu handlers that use grd.Row act on it.
                grd.Row = grd.MouseRow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attached in Load after DropMode is set to Manual, so drops are handled here rather than by
    ''' the grid.
    ''' </summary>
    Private Sub GridDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim oDroppedFile() As Object
        Dim oFile As IO.FileInfo
        Dim oArg As Object
        Dim oHt As C1.Win.C1FlexGrid.HitTestInfo

        If grd.Rows.Count > 0 Then
            oHt = grd.HitTest(grd.PointToClient(New Point(e.X, e.Y)))
            ' Only drops on a cell are processed, matching the Link effect that GridDragOver shows
            ' over cells.
            Select Case oHt.Type
                Case C1.Win.C1FlexGrid.HitTestTypeEnum.Cell
                    oDroppedFile = CType(e.Data.GetData(Windows.Forms.DataFormats.FileDrop), Object())
                    For Each oArg In oDroppedFile
                        oFile = New IO.FileInfo(oArg.ToString)
                        If oFile.Extension.ToLower = ".pdf" Then
                            Dim sFileName As String
                            Dim sFullFilePath As String
                            Dim sGARROVANFilePath As String

                            sFullFilePath = oFile.FullName
                            sFileName = oFile.Name

                            ' The copy keeps the original name. A name already in the folder is
                            ' refused rather than overwritten, so each file keeps a single grid
                            ' row.
                            sGARROVANFilePath = RepositoryPath & "\" & sFileName

                            If Not IO.File.Exists(sGARROVANFilePath) Then
                                DropBoxSubs.CopyFile(sFullFilePath, sGARROVANFilePath)
                                AddRow(sGARROVANFilePath)
                            Else
                                MessageBox.Show("A file with that name already exists in the Signature Queue.", "Error", System.Windows.Forms.MessageBoxButtons.OK)
                            End If
                        Else
                            MessageBox.Show("A file must be a PDF.", "Error", System.Windows.Forms.MessageBoxButtons.OK)

                        End If

                    Next
                    e.Data.SetData("")
                    Array.Clear(oDroppedFile, 0, oDroppedFile.Length)
            End Select
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub GridDragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim oHt As C1.Win.C1FlexGrid.HitTestInfo

        ' Only file-list drags are considered; the effect is Link over cells and None anywhere
        ' else.
        If Not e.Data.GetData(Windows.Forms.DataFormats.FileDrop) Is Nothing Then
            oHt = grd.HitTest(grd.PointToClient(New Point(e.X, e.Y)))
            Select Case oHt.Type
                Case C1.Win.C1FlexGrid.HitTestTypeEnum.Cell
                    e.Effect = DragDropEffects.Link
                Case Else
                    e.Effect = DragDropEffects.None
            End Select
        End If
    End Sub

    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' Skipped when only the fixed rows remain.
        If grd.Rows.Count > grd.Rows.Fixed Then
            CheckForLocks()
        End If
    End Sub

    Private Sub frmSigQueue_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmSigQueue_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The timer stays off until the grid has been loaded, and it is never started when the
        ' repository check fails.
        tmr.Enabled = False
        If CheckRepository() = True Then
            ' DropBoxDir is appended directly, so GetRepositoryPath must return a value ending in
            ' a separator, as in "X:\Repo\" giving "X:\Repo\DROP_BOX".
            RepositoryPath = GetRepositoryPath() & DropBoxDir
            LoadGrid()
            tmr.Enabled = True
            grd.DropMode = DropModeEnum.Manual
            AddHandler grd.DragDrop, AddressOf GridDragDrop
            AddHandler grd.DragOver, AddressOf GridDragOver
        Else
            MessageBox.Show("SOLREVEL Drop Box could not connect to the Imaging server.", "Error", System.Windows.Forms.MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Stores the user for locking and sending; the grid is filled later, in Load.
    ''' </summary>
    Public Sub New(ByVal prmUserID As String)
        InitializeComponent()
        UserID = prmUserID
    End Sub

    Private Sub frmSigQueue_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Saves the window position that CheckScreenPos checks when the form is shown.
        ScreenPos.SaveScreenPos(Me)
    End Sub

End Class
