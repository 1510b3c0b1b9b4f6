''' <summary>
''' Collects PDF paths dropped from the file system into two grids and sends them on through
''' DropFile. The individual grid sends each file separately. The multi-document grid sends its
''' files as one set, headed by a lead document in row 1. Drops fill rows in order after a
''' last-filled-row counter for each grid, and deletes, sends and resets keep that counter in step.
''' Before any send, ErrorinFields checks every row for a PDF extension, a file not in use, a filled
''' lead and duplicate paths. In the multi grid, moving rows up or down recomputes levels and
''' captions so that whichever row is first becomes the lead, while the assign-judge tick stays on
''' row 1.
''' </summary>
Public Class frmDnD
    ''' <summary>
    ''' Grid levels in the multi-document grid: the lead row sits at level 0 and every other row at
    ''' level 1.
    ''' </summary>
    Private Const jmLeadDocLevel As Integer = 0
    Private Const jmDocLevel As Integer = 1
    ''' <summary>
    ''' Compared with the selected tab's TabIndex to decide whether the shared pop-up Delete acts on
    ''' the individual grid or the multi-document grid.
    ''' </summary>
    Private Const jmTabIndividual As Integer = 0

    ''' <summary>
    ''' Placeholder captions. Rows that still hold them count as unfilled, and ErrorinFields and the
    ''' multi send compare DROPFILES against these exact strings.
    ''' </summary>
    Private Const jmCaptionLeadDoc As String = "Lead Document"
    Private Const jmCaptionAddDoc As String = "Additional Document"

    ''' <summary>
    ''' Row 1's ASSIGN tick, read just before a move so that UpdateGridLevels can restore it after
    ''' clearing row 1.
    ''' </summary>
    Private AssignJudge As Boolean

    ''' <summary>
    ''' Index of the last filled row in each grid. A value of 0 means nothing has been dropped yet,
    ''' so the next drop starts at row 1.
    ''' </summary>
    Private LastDropRow As Integer
    Private LastMultiDropRow As Integer

    ''' <summary>
    ''' The caller may set UserID before the form loads; if it is still empty at Load, the Windows
    ''' login ID is used instead. Only the multi-document send passes it on.
    ''' </summary>
    Private propUserID As String
    Property UserID() As String
        Get
            Return propUserID
        End Get
        Set(ByVal Value As String)
            propUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the multi grid as one lead placeholder followed by nine additional placeholders
    ''' (the loop runs 2 to 10), and sets LastMultiDropRow back to 0 so the next drop lands in the
    ''' lead row. The lead protects only its file column and keeps ASSIGN live; the others protect
    ''' columns 0 and 1 and grey out ASSIGN.
    ''' </summary>
    Private Sub ResetMultiDocGrid()
        Dim IntCntr As Integer

        grdMultiDoc.RemoveNonFixedRows()
        LastMultiDropRow = 0

        grdMultiDoc.AddItem(jmCaptionLeadDoc & vbTab & False & vbTab & False & vbTab & vbTab & False, grdMultiDoc.Rows.Count, jmLeadDocLevel, True)
        grdMultiDoc.ProtectCell(grdMultiDoc.Rows.Count - 1, 0)
        For IntCntr = 2 To 10
            grdMultiDoc.AddItem(jmCaptionAddDoc & vbTab & False & vbTab & vbTab & vbTab & False, grdMultiDoc.Rows.Count, jmDocLevel, True)
            grdMultiDoc.ProtectCellRange(grdMultiDoc.Rows.Count - 1, 0, grdMultiDoc.Rows.Count - 1, 1)
            grdMultiDoc.SetCellStyle(grdMultiDoc.Rows.Count - 1, "ASSIGN", grdMultiDoc.DeadStyle)
        Next IntCntr

        ' Sending stays off until a drop puts a file into the grid.
        btnSendToInboxMultiple.Enabled = False
    End Sub

    ''' <summary>
    ''' Pads the individual grid back out after a delete or a send. The loop runs from the current count to 20
    ''' inclusive, so with 18 rows it adds three.
    ''' </summary>
    Private Sub ResetSingleGrid()
        If grd.Rows.Count < 20 Then
            For intCtr = grd.Rows.Count To 20
                grd.AddItem("")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the lead and additional roles by position after a row move. Row 1 gets level 0, a
    ''' live unticked ASSIGN cell, and the lead caption if it held the additional caption. Every
    ''' other row gets level 1, a greyed and blanked ASSIGN cell, and the additional caption in
    ''' place of the lead caption. Real file paths are never renamed.
    ''' </summary>
    Private Sub UpdateGridLevels()
        Dim IntCntr As Integer

        For IntCntr = grdMultiDoc.Rows.Fixed To grdMultiDoc.Rows.Count - 1
            If IntCntr = 1 Then
                grdMultiDoc.Rows(IntCntr).Node.Level = jmLeadDocLevel
                grdMultiDoc.ClearCellStyle(1, "ASSIGN")
                grdMultiDoc.CellCheckedBoolean(1, "ASSIGN") = False
                If grdMultiDoc.ItemString(1, "DROPFILES") = jmCaptionAddDoc Then
                    grdMultiDoc.ItemString(1, "DROPFILES") = jmCaptionLeadDoc
                Else
                    '   do nothing
                End If
            Else
                grdMultiDoc.Rows(IntCntr).Node.Level = jmDocLevel
                grdMultiDoc.SetCellStyle(IntCntr, "ASSIGN", grdMultiDoc.DeadStyle)
                grdMultiDoc.ItemString(IntCntr, "ASSIGN") = String.Empty
                If grdMultiDoc.ItemString(IntCntr, "DROPFILES") = jmCaptionLeadDoc Then
                    grdMultiDoc.ItemString(IntCntr, "DROPFILES") = jmCaptionAddDoc
                Else
                    '   do nothing
                End If
            End If
        Next IntCntr

        ' Runs after the loop because the loop unticks row 1. Restoring the tick here keeps the
        ' judge choice with the lead position rather than with the document that moved.
        If AssignJudge Then
            '   this code must be here:   see defect 749
            grdMultiDoc.CellCheckedBoolean(1, "ASSIGN") = True
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the grid must not be sent. Rows are scanned top down, and blank rows and
    ''' additional placeholders are skipped. The first row with a non-PDF extension, a file in use,
    ''' or the unfilled lead caption shows an error on that cell and returns at once. Duplicates do
    ''' not stop the scan: every row whose path appears on another row gets the duplicate REASON,
    ''' and a single message follows at the end.
    ''' </summary>
    Private Function ErrorinFields(ByVal prmGrid As OBVOTIXGrid) As Boolean
        Dim intRowGridScan As Integer
        Dim intRowGridCompare As Integer
        Dim strErrDroppedfile As String
        Dim blnDisplayDuplicateMsg As Boolean

        blnDisplayDuplicateMsg = False

        For intRowGridScan = prmGrid.Rows.Fixed To prmGrid.Rows.Count - 1
            If Not String.IsNullOrEmpty(prmGrid.ItemString(intRowGridScan, "DROPFILES").Trim) Then
                strErrDroppedfile = prmGrid.ItemString(intRowGridScan, "DROPFILES").Trim

                If Not strErrDroppedfile = jmCaptionLeadDoc Then
                    If Not strErrDroppedfile = jmCaptionAddDoc Then
                        ' The extension is tested on the lower-cased path, so "A.PDF" passes; a
                        ' path with no extension yields an empty string and fails.
                        If Not System.IO.Path.GetExtension(strErrDroppedfile.ToLower) = ".pdf" Then
                            prmGrid.DisplayErrorMessage(intRowGridScan, "DROPFILES", "The dropped file must be a PDF.", "Error", True)
                            prmGrid.ItemString(intRowGridScan, "REASON") = "The file must be a PDF."
                            Return True
                        Else
                            If DropBoxSubs.FileInUse(strErrDroppedfile) Then
                                prmGrid.DisplayErrorMessage(intRowGridScan, "DROPFILES", "File is in use.", "Error", True)
                                prmGrid.ItemString(intRowGridScan, "REASON") = "File is in use."
                                Return True
                            Else
                                '   double-check for duplicates
                                For intRowGridCompare = prmGrid.Rows.Fixed To prmGrid.Rows.Count - 1
                                    ' Compares against every other row, not just later ones, so
                                    ' both copies of a duplicate pair get the REASON. The match is
                                    ' on trimmed text and is case-sensitive.
                                    If Not intRowGridScan = intRowGridCompare Then
                                        If Not String.IsNullOrEmpty(prmGrid.ItemString(intRowGridCompare, "DROPFILES").Trim) Then
                                            If strErrDroppedfile = prmGrid.ItemString(intRowGridCompare, "DROPFILES").Trim Then
                                                prmGrid.ItemString(intRowGridScan, "REASON") = "Duplicate named file."
                                                blnDisplayDuplicateMsg = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next intRowGridCompare
                            End If
                        End If
                    End If
                Else
                    ' Reached only when the trimmed path equals the lead caption, meaning the lead
                    ' placeholder was never filled. This stops the send without writing any REASON
                    ' text.
                    prmGrid.DisplayErrorMessage(intRowGridScan, "DROPFILES", "A Lead Document is needed.", "Error", True)
                    Return True
                End If
            End If
        Next intRowGridScan

        ' Example: rows 2 and 4 hold the same path. Both get "Duplicate named file.", the message
        ' is shown once, and True is returned.
        If blnDisplayDuplicateMsg = True Then
            GiveErrorMessage(prmGrid, "There are duplicate named files.")
        End If
        Return blnDisplayDuplicateMsg
    End Function

#Region "Pop-up Menu logic"
    ''' <summary>
    ''' One context menu serves both tabs; the grid's MouseDown handler has already moved the
    ''' current row to the row that was clicked.
    ''' </summary>
    Private Sub mnuPopUpDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDelete.Click
        If tabDD.SelectedTab.TabIndex = jmTabIndividual Then
            If grd.Row > 0 Then
                ' Keeps the counter on the last filled row. With LastDropRow 3, deleting row 2
                ' leaves files in rows 1 and 2, so the counter drops to 2 and the next drop fills
                ' row 3.
                If grd.Row <= LastDropRow Then LastDropRow -= 1
                grd.Rows.Remove(grd.Row)
                ' Pads only when the last row holds text, that is, when no blank row is left at
                ' the bottom to drop into.
                If Not grd.ItemString(grd.Rows.Count - 1, 0) = "" Then
                    ResetSingleGrid()
                End If
            End If
        Else
            If grdMultiDoc.Row > 0 Then
                Dim intDeletedRow As Integer
                intDeletedRow = grdMultiDoc.Row
                ' Same counter rule as the individual grid, checked against the row index saved
                ' before the removal.
                If intDeletedRow <= LastMultiDropRow Then LastMultiDropRow -= 1
                grdMultiDoc.Rows.Remove(grdMultiDoc.Row)
                ' Deleting the lead promotes the next row to level 0 and renames it if it is a
                ' placeholder. After any delete a placeholder row is appended when the grid no
                ' longer ends in one.
                If intDeletedRow = 1 Then
                    grdMultiDoc.Rows(1).Node.Level = jmLeadDocLevel
                    If grdMultiDoc.ItemString(1, 0) = jmCaptionAddDoc Then
                        grdMultiDoc.ItemString(1, 0) = jmCaptionLeadDoc
                    End If
                End If
                If Not grdMultiDoc.ItemString(grdMultiDoc.Rows.Count - 1, 0) = jmCaptionAddDoc Then
                    grdMultiDoc.AddItem(jmCaptionAddDoc, grdMultiDoc.Rows.Count, jmDocLevel, True)
                    grdMultiDoc.ProtectCellRange(grdMultiDoc.Rows.Count - 1, 0, grdMultiDoc.Rows.Count - 1, 1)
                End If
            End If
        End If
    End Sub
#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '   handles the moving of the lead-additional documents moving UP
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        ' Saved before the move because UpdateGridLevels clears row 1's tick and then restores it
        ' from this flag.
        AssignJudge = grdMultiDoc.CellCheckedBoolean(1, "ASSIGN")

        ' Example with one fixed row: a current row of 1 gives 0, which is below Fixed, so the
        ' lead cannot move up. A current row of 3 moves the selected block so that it starts at
        ' row 2.
        If grdMultiDoc.Row - 1 >= grdMultiDoc.Rows.Fixed And _
           grdMultiDoc.Row - 1 < grdMultiDoc.Rows.Count - 1 Then
            grdMultiDoc.Rows.MoveRange(grdMultiDoc.Selection.TopRow, _
                                       grdMultiDoc.Rows.Selected.Count, _
                                       grdMultiDoc.Row - 1)
            UpdateGridLevels()
            grdMultiDoc.ShowCell(grdMultiDoc.Row, 0)
        End If
    End Sub

    '   handles the moving of the lead-additional documents moving DOWN
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        AssignJudge = grdMultiDoc.CellCheckedBoolean(1, "ASSIGN")

        If grdMultiDoc.Row + 1 > grdMultiDoc.Rows.Fixed And _
           grdMultiDoc.Row + 1 <= grdMultiDoc.Rows.Count - 1 Then
            ' Moves the block down only if it does not already end on the last row. With 11 rows,
            ' a 2-row selection starting at row 9 gives 11, which is not below 11, so nothing
            ' moves.
            If grdMultiDoc.Selection.TopRow + grdMultiDoc.Rows.Selected.Count < grdMultiDoc.Rows.Count Then
                grdMultiDoc.Rows.MoveRange(grdMultiDoc.Selection.TopRow, _
                                           grdMultiDoc.Rows.Selected.Count, _
                                           grdMultiDoc.Row + 1)
                UpdateGridLevels()
                grdMultiDoc.ShowCell(grdMultiDoc.Row, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates first; on any error nothing is sent and the button stays enabled. Otherwise each
    ''' non-blank row not yet marked FAIL is sent on its own through DropFile.DroppedFile with its
    ''' ASSIGN and SECURE ticks. Its path is then prefixed with the outcome.
    ''' </summary>
    Private Sub btnSendInboxIndividual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendInboxIndividual.Click
        Dim intCntr As Integer
        Dim strReason As String

        If ErrorinFields(grd) Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        btnSendInboxIndividual.Enabled = False

        For intCntr = grd.Rows.Fixed To grd.Rows.Count - 1
            strReason = ""

            ' Rows that failed on an earlier send keep FAIL ticked and are skipped here, so they
            ' are not sent again.
            If Not grd.CellCheckedBoolean(intCntr, "FAIL") Then
                If Not String.IsNullOrEmpty(grd.ItemString(intCntr, "DROPFILES").Trim) Then
                    '   call repository import
                    If DropFile.DroppedFile(grd.ItemString(intCntr, "DROPFILES").Trim, True, strReason, _
                                            grd.CellCheckedBoolean(intCntr, "ASSIGN"), grd.CellCheckedBoolean(intCntr, "SECURE")) Then
                        ' Successful rows have FAIL unticked, so the removal pass below drops
                        ' them.
                        grd.ItemString(intCntr, "DROPFILES") = "COMPLETED -" & grd.ItemString(intCntr, "DROPFILES")
                    Else
                        ' strReason is reset to empty for each row, and whatever text the call
                        ' leaves in it becomes the row's REASON.
                        grd.ItemString(intCntr, "DROPFILES") = "FAILED -" & grd.ItemString(intCntr, "DROPFILES")
                        grd.SetCellStyle(intCntr, "DROPFILES", grd.WarningStyle)
                        grd.ItemString(intCntr, "REASON") = strReason
                        grd.CellCheckedBoolean(intCntr, "FAIL") = True
                    End If
                End If
            End If
        Next intCntr

        '   again, all successful rows will be removed, regardless.
        For intCntr = grd.Rows.Count - 1 To grd.Rows.Fixed Step -1
            ' Walks backward so that removing a row does not shift the rows still to be checked.
            ' Blank rows also have FAIL unchecked, so they are removed along with the sent ones,
            ' and the grid is padded again below the failed rows that stay.
            If Not grd.CellCheckedBoolean(intCntr, "FAIL") Then
                grd.RemoveItem(intCntr)
            End If
        Next intCntr
        ' The next drop continues right after the failed rows that stay. With two failed rows
        ' left, this becomes 2 and new files fill from row 3.
        LastDropRow = grd.Rows.Count - 1
        ResetSingleGrid()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Validates, then gathers every row except additional placeholders, in grid order, into one
    ''' collection so the lead goes first. Each item carries the path and the SECURE tick as Y/N.
    ''' The judge flag comes only from row 1, and the user ID comes from UserID. On success the grid
    ''' is rebuilt empty. On failure the whole set is flagged on row 1, since the call returns a
    ''' single outcome for the set.
    ''' </summary>
    Private Sub btnSendToInboxMultiple_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendToInboxMultiple.Click
        Dim intCntr As Integer
        Dim strReason As String = ""
        Dim objResubmitItem As EFileDocs
        Dim colResubmit As New Collection
        Dim blnAssignJudge As Boolean = False

        If ErrorinFields(grdMultiDoc) Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Turned back on only by a later drop.
        btnSendToInboxMultiple.Enabled = False

        For intCntr = grdMultiDoc.Rows.Fixed To grdMultiDoc.Rows.Count - 1
            ' ErrorinFields has already rejected an unfilled lead caption, so every row reaching
            ' this point holds a dropped path.
            If grdMultiDoc.ItemString(intCntr, "DROPFILES").Trim <> jmCaptionAddDoc Then
                If intCntr = 1 Then
                    blnAssignJudge = grdMultiDoc.CellCheckedBoolean(intCntr, "ASSIGN")
                End If

                objResubmitItem = New EFileDocs

                objResubmitItem.OrigLocation = grdMultiDoc.ItemString(intCntr, "DROPFILES")
                objResubmitItem.Secured = grdMultiDoc.CellCheckedYN(intCntr, "SECURE")

                colResubmit.Add(objResubmitItem)
            End If
        Next intCntr

        If DropFile.DropFiles(colResubmit, propUserID, blnAssignJudge, strReason) Then
            Call ResetMultiDocGrid()
        Else
            '   if there's an error that is thrown in DropFiles, then assume that
            '   the ENTIRE multi-doc communciation has failed.
            grdMultiDoc.ItemString(1, "DROPFILES") = "FAILED -" & grdMultiDoc.ItemString(1, "DROPFILES")
            grdMultiDoc.SetCellStyle(1, "DROPFILES", grdMultiDoc.WarningStyle)
            grdMultiDoc.CellCheckedBoolean(1, "FAIL") = True
        End If

        colResubmit.Clear()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A right-click on a data row makes that row current so the pop-up Delete acts on it. Delete
    ''' is enabled only when the row has text in DROPFILES.
    ''' </summary>
    Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grd.MouseDown
        If grd.MouseRow >= grd.Rows.Fixed And e.Button = Windows.Forms.MouseButtons.Right Then
            grd.Row = grd.MouseRow
            mnuPopUpDelete.Enabled = False
            If Not String.IsNullOrEmpty(grd.ItemString(grd.Row, "DROPFILES")) Then
                mnuPopUpDelete.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Files are placed in order after LastDropRow, whatever cell the pointer is over; the hit test
    ''' only decides whether the drop is accepted. Example: with LastDropRow 2 and three files, they
    ''' fill rows 3, 4 and 5. Each path cell is protected from editing.
    ''' </summary>
    Private Sub GridDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim objList As Object()
        Dim objItem As Object

        If grd.Rows.Count > 0 Then
            If grd.HitTest(grd.PointToClient(New Point(e.X, e.Y))).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
                objList = CType(e.Data.GetData(DataFormats.FileDrop), Object())

                For Each objItem In objList
                    LastDropRow += 1

                    ' Once every row is filled, each file adds a row for itself.
                    If LastDropRow >= grd.Rows.Count Then
                        grd.AddItem("")
                    End If

                    grd.ItemString(LastDropRow, 0) = objItem.ToString
                    grd.ProtectCell(LastDropRow, 0)
                Next

                e.Data.SetData("")
                Array.Clear(objList, 0, objList.Length)

                ' A drop is what turns sending back on after a send has disabled it.
                btnSendInboxIndividual.Enabled = True
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows a link cursor for file-drop data over a cell and no effect elsewhere; other data
    ''' leaves the effect unchanged.
    ''' </summary>
    Private Sub GridDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim objFiles As Object = e.Data.GetData(DataFormats.FileDrop)

        If objFiles IsNot Nothing Then
            If grd.HitTest(grd.PointToClient(New Point(e.X, e.Y))).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
                e.Effect = DragDropEffects.Link
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same right-click rule as the individual grid, applied to the multi-document grid.
    ''' </summary>
    Private Sub grdMultiDoc_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdMultiDoc.MouseDown
        If grdMultiDoc.MouseRow >= grdMultiDoc.Rows.Fixed And e.Button = Windows.Forms.MouseButtons.Right Then
            grdMultiDoc.Row = grdMultiDoc.MouseRow
            mnuPopUpDelete.Enabled = False
            If Not String.IsNullOrEmpty(grdMultiDoc.ItemString(grdMultiDoc.Row, "DROPFILES")) Then
                mnuPopUpDelete.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills rows in order after LastMultiDropRow, so the first file after a reset becomes the lead
    ''' in row 1. Rows at level 1 get a greyed ASSIGN cell, leaving the judge tick usable only on
    ''' the lead.
    ''' </summary>
    Private Sub GridMultiDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim objList As Object()
        Dim objItem As Object

        If grdMultiDoc.HitTest(grdMultiDoc.PointToClient(New Point(e.X, e.Y))).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
            objList = CType(e.Data.GetData(DataFormats.FileDrop), Object())

            For Each objItem In objList
                LastMultiDropRow += 1

                grdMultiDoc.ItemString(LastMultiDropRow, 0) = objItem.ToString
                grdMultiDoc.ProtectCell(LastMultiDropRow, 0)
                If grdMultiDoc.Rows(LastMultiDropRow).Node.Level = jmDocLevel Then
                    grdMultiDoc.SetCellStyle(LastMultiDropRow, "ASSIGN", grdMultiDoc.DeadStyle)
                End If

                ' Once the last row is filled, each file appends another "Additional Document"
                ' placeholder at level 1, so an empty row is always left to drop into.
                If LastMultiDropRow >= grdMultiDoc.Rows.Count - 1 Then
                    ' Example after a reset: rows 1 to 10 exist and the row count is 11. The tenth
                    ' file lands in row 10, which equals 10, so row 11 is appended.
                    grdMultiDoc.AddItem(jmCaptionAddDoc, grdMultiDoc.Rows.Count, jmDocLevel, True)
                    grdMultiDoc.ProtectCellRange(grdMultiDoc.Rows.Count - 1, 0, grdMultiDoc.Rows.Count - 1, 1)
                End If
            Next

            e.Data.SetData("")
            Array.Clear(objList, 0, objList.Length)

            btnSendToInboxMultiple.Enabled = True
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mirrors GridDragOver, testing against the multi-document grid.
    ''' </summary>
    Private Sub GridMultiDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim objFiles As Object = e.Data.GetData(DataFormats.FileDrop)

        If objFiles IsNot Nothing Then
            If grdMultiDoc.HitTest(grdMultiDoc.PointToClient(New Point(e.X, e.Y))).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
                e.Effect = DragDropEffects.Link
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs CheckScreenPos and reloads the last used tab once the form is visible; SaveScreenPos
    ''' stores the position again when the form closes.
    ''' </summary>
    Private Sub frmDnD_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        CheckScreenPos(Me, False, True, True, True)
        tabDD.LoadLastTab()
    End Sub

    ''' <summary>
    ''' When CheckRepository returns False, the form closes before any grid is set up. Otherwise the
    ''' drop handlers are wired here, and the multi grid is built with its placeholder rows.
    ''' </summary>
    Private Sub frmDnD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If CheckRepository() Then
            '       if usid was passed in from connection class, use it;
            '       otherwise, get Windows Login
            If String.IsNullOrEmpty(propUserID) Then
                propUserID = GetUserWinID()
            End If

            LastDropRow = 0
            ' Manual mode leaves drops to the DragDrop and DragOver handlers added below.
            grd.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
            AddHandler grd.DragDrop, AddressOf GridDragDrop
            AddHandler grd.DragOver, AddressOf GridDragOver

            grdMultiDoc.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
            AddHandler grdMultiDoc.DragDrop, AddressOf GridMultiDragDrop
            AddHandler grdMultiDoc.DragOver, AddressOf GridMultiDragOver

            btnSendInboxIndividual.Enabled = False
            Call ResetMultiDocGrid()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Saves the screen position on every close, including the close from Load when CheckRepository
    ''' returns False.
    ''' </summary>
    Private Sub frmDnD_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveScreenPos(Me)
    End Sub
End Class
