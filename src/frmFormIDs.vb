''' <summary>
''' Lists active e-filing file codes as top-level rows of a tree grid, each with its form IDs as
''' child rows, and lets the user add, edit or delete form IDs from a popup menu or by double-click.
''' LoadGrid fills the grid from a left join of file codes to the form IDs of the circuit clerk
''' group and the user's group, and tags each file-code row as civil, criminal or both.
''' ShowHideCaseTypes then hides the rows that don't match the chosen view. Load reads the view into
''' LastView before the grid is filled, and FormClosing writes it back.
''' </summary>
Friend Class frmFormIDs
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created in Load, reused by LoadGrid and disposed in FormClosed, so LoadGrid must not run
    ''' after the form has closed.
    ''' </summary>
    Private ado As Connection.DataReader
    ''' <summary>
    ''' Tree node levels: 0 is a file-code row and 1 is a form-ID child row.
    ''' </summary>
    Private Const jmIDLevel As Int16 = 0
    Private Const jmFormLevel As Int16 = 1
    ''' <summary>
    ''' Values kept in the CASETYPE column of file-code rows; they share numbers with the level
    ''' constants but are a separate set.
    ''' </summary>
    Private Const jmCrmType As Int16 = 0
    Private Const jmCivType As Int16 = 1
    Private Const jmBothType As Int16 = 2

    Private LastView As Int16

    Private Enum EditMode
        jmAdd
        jmEdit
    End Enum

    Private Enum ViewMode
        jmAll
        jmCivil
        jmCriminal
    End Enum

    ''' <summary>
    ''' A file code with no form ID still gets a row, because the left join returns it once with a
    ''' null FORMID.
    ''' </summary>
    Private Sub LoadGrid()
        ' Starts at 0, so the first result row with a nonzero IMGFCID always opens a new file-code
        ' row.
        Dim intLastIMGFCID As Integer
        If UserGrp = "CIRCUIT CLERK" Then
            ado.Connect("Select IC.FCDESC,IC.IMGFCID,IC.CASETYPES,IF.FORMID,IF.FORMNAME " &
                        "From GALIMG.IMGFILECODES AS IC Left Join " &
                        "(SELECT * FROM GALIMG.IMGFORMIDS WHERE GRPID = 'CIRCUIT CLERK') AS IF On IC.IMGFCID=IF.IMGFCID Where IC.ACTIVEFLG='Y' And IC.EFILECODE > 0  " &
                        "Order By IC.FCDESC")
        Else
            ado.Connect("Select IC.FCDESC,IC.IMGFCID,IC.CASETYPES,IF.FORMID,IF.FORMNAME " &
                        "From GALIMG.IMGFILECODES AS IC Left Join " &
                        "(SELECT * FROM GALIMG.IMGFORMIDS WHERE GRPID IN ('CIRCUIT CLERK','" & Replace(UserGrp, "'", "''") & "')) AS IF On IC.IMGFCID=IF.IMGFCID Where IC.ACTIVEFLG='Y' And IC.EFILECODE > 0  " &
                        "Order By IC.FCDESC")
        End If
        Do Until ado.Read = False
            ' A file code with three form IDs comes back as three joined rows; only the first adds
            ' the parent, and each adds one child.
            If intLastIMGFCID <> ado.GetInteger("IMGFCID") Then
                intLastIMGFCID = ado.GetInteger("IMGFCID")
                ' The tab-separated text fills the FCDESC and IMGFCID columns, which OpenEdit and
                ' the delete handler read back from the parent row.
                grd.AddItem(ado.GetString("FCDESC").Trim & vbTab & ado.GetInteger("IMGFCID"), grd.Rows.Count, jmIDLevel, True, Nothing)
                grd.ItemShort(grd.Rows.Count - 1, "CASETYPE") = GetFileCodeCaseType(ado.GetString("CASETYPES"))
            End If
            If Not ado.IsDBNull("FORMID") Then
                ' A child row keeps its form ID in the FCDESC column, which OpenEdit and the
                ' delete handler read as the form ID.
                grd.AddItem(ado.GetString("FORMID"), grd.Rows.Count, jmFormLevel, True, Nothing)
                grd.ItemString(grd.Rows.Count - 1, "DOCNAME") = ado.GetString("FORMNAME")
            End If
        Loop
        grd.AutoSizeCols()
        grd.ProtectGrid()
        grd.Tree.Sort(jmIDLevel, C1.Win.C1FlexGrid.SortFlags.Ascending, 0, 0) 'alphabetize in each group
    End Sub

    Private Function GetFileCodeCaseType(prmCaseTypes As String) As Int16
        Dim tmpArray() As String
        Dim i As Integer
        Dim intRTVal As TypeOfCase.CourtCaseType
        Dim intCurrentCT As TypeOfCase.CourtCaseType

        ' Each type in the comma list is mapped, and any type that differs from the first makes
        ' the result jmBothType. For example, a civil type followed by a criminal one gives
        ' jmBothType.
        tmpArray = prmCaseTypes.Split(","c)
        For i = 0 To tmpArray.GetUpperBound(0)
            intCurrentCT = TypeOfCase.GetTypeOfCase(tmpArray(i))
            If i = 0 Then intRTVal = intCurrentCT
            If intRTVal <> intCurrentCT Then
                GetFileCodeCaseType = jmBothType
                Exit For
            End If
        Next
        ' Reached with all types equal, so the last mapped type decides. Any type other than Civil
        ' counts as criminal.
        If GetFileCodeCaseType <> jmBothType Then
            If intCurrentCT = TypeOfCase.CourtCaseType.Civil Then
                GetFileCodeCaseType = jmCivType
            Else
                GetFileCodeCaseType = jmCrmType
            End If
        End If
    End Function

    Private Sub ShowHideCaseTypes(prmView As ViewMode)
        Dim i As Integer
        ' Header rows are skipped, and the loop covers both levels in a single pass.
        For i = grd.Rows.Fixed To grd.Rows.Count - 1
            Select Case prmView
                Case ViewMode.jmAll
                    grd.Rows(i).Visible = True
                Case ViewMode.jmCivil
                    If grd.Rows(i).Node.Level = jmIDLevel Then
                        If grd.ItemShort(i, "CASETYPE") = jmCivType Or grd.ItemShort(i, "CASETYPE") = jmBothType Then
                            grd.Rows(i).Visible = True
                        Else
                            grd.Rows(i).Visible = False
                        End If
                    Else
                        'Form
                        If grd.ItemShort(grd.GetNodeRow(i, C1.Win.C1FlexGrid.NodeTypeEnum.Parent), "CASETYPE") = jmCivType Or grd.ItemShort(grd.GetNodeRow(i, C1.Win.C1FlexGrid.NodeTypeEnum.Parent), "CASETYPE") = jmBothType Then
                            grd.Rows(i).Visible = True
                        Else
                            grd.Rows(i).Visible = False
                        End If
                    End If
                Case ViewMode.jmCriminal
                    If grd.Rows(i).Node.Level = jmIDLevel Then
                        If grd.ItemShort(i, "CASETYPE") = jmCrmType Or grd.ItemShort(i, "CASETYPE") = jmBothType Then
                            grd.Rows(i).Visible = True
                        Else
                            grd.Rows(i).Visible = False
                        End If
                    Else
                        'Form
                        If grd.ItemShort(grd.GetNodeRow(i, C1.Win.C1FlexGrid.NodeTypeEnum.Parent), "CASETYPE") = jmCrmType Or grd.ItemShort(grd.GetNodeRow(i, C1.Win.C1FlexGrid.NodeTypeEnum.Parent), "CASETYPE") = jmBothType Then
                            grd.Rows(i).Visible = True
                        Else
                            grd.Rows(i).Visible = False
                        End If
                    End If
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Add mode needs prmRow to be a file-code row and edit mode a form row, which the context
    ''' menu's enabling rules and the double-click level check provide.
    ''' </summary>
    Private Sub OpenEdit(prmRow As Integer, EditMode As EditMode)
        Dim frmE As frmEditFormIDs
        Dim intIDRow As Integer

        If EditMode = EditMode.jmAdd Then
            intIDRow = prmRow
        Else
            intIDRow = grd.GetNodeRow(prmRow, C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
        End If

        frmE = New frmEditFormIDs
        frmE.IMGFCID = grd.ItemInteger(intIDRow, "IMGFCID")
        frmE.FilingCode = grd.ItemString(intIDRow, "FCDESC")

        ' Only edit mode fills the dialog with the current form ID and document name; add mode
        ' opens it blank for that file code.
        If EditMode = EditMode.jmEdit Then
            frmE.FormID = grd.ItemString(prmRow, "FCDESC")
            frmE.DocName = grd.ItemString(prmRow, "DOCNAME")
        End If

        frmE.ShowDialog()
        If frmE.FormIDModified Then
            If EditMode = EditMode.jmAdd Then
                Dim intChildRow As Integer
                ' The new child goes at the row the grid returns for the file code's children.
                ' ProtectRow is needed because ProtectGrid ran only at load and doesn't cover rows
                ' added later.
                intChildRow = grd.GetLastChildRowForAdd(intIDRow, False)
                grd.AddItem(frmE.FormID, intChildRow, jmFormLevel, True, Nothing)
                grd.ItemString(intChildRow, "DOCNAME") = frmE.DocName
                grd.ProtectRow(intChildRow)
            Else
                grd.ItemString(prmRow, "FCDESC") = frmE.FormID
                grd.ItemString(prmRow, "DOCNAME") = frmE.DocName
            End If
        End If
        ' The dialog's properties are read before it is disposed.
        frmE.Dispose()
    End Sub
    Private Sub SetViewMenus(MenuSetting As ViewMode)
        ' Exactly one view item ends up checked.
        mnuViewAll.Checked = MenuSetting = ViewMode.jmAll
        mnuViewCivil.Checked = MenuSetting = ViewMode.jmCivil
        mnuViewCriminal.Checked = MenuSetting = ViewMode.jmCriminal
    End Sub
    Private Sub mnuViewAll_Click(sender As Object, e As EventArgs) Handles mnuViewAll.Click
        SetViewMenus(ViewMode.jmAll)
        ShowHideCaseTypes(ViewMode.jmAll)
        ' LastView keeps the ViewMode as its number, which is saved on closing and read back in
        ' Load.
        LastView = ViewMode.jmAll
    End Sub

    Private Sub mnuViewCivil_Click(sender As Object, e As EventArgs) Handles mnuViewCivil.Click
        SetViewMenus(ViewMode.jmCivil)
        ShowHideCaseTypes(ViewMode.jmCivil)
        LastView = ViewMode.jmCivil
    End Sub

    Private Sub mnuViewCriminal_Click(sender As Object, e As EventArgs) Handles mnuViewCriminal.Click
        SetViewMenus(ViewMode.jmCriminal)
        ShowHideCaseTypes(ViewMode.jmCriminal)
        LastView = ViewMode.jmCriminal
    End Sub

    Private Sub mnuFileExit_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click
        ' Exit goes through the Cancel button, so both close the form the same way.
        btnCancel.PerformClick()
    End Sub

    Private Sub mnuPopUpAdd_Click(sender As Object, e As EventArgs) Handles mnuPopUpAdd.Click
        ' The guard keeps the fixed header rows from being passed to OpenEdit.
        If grd.Row >= grd.Rows.Fixed Then OpenEdit(grd.Row, EditMode.jmAdd)
    End Sub

    Private Sub mnuPopUpEdit_Click(sender As Object, e As EventArgs) Handles mnuPopUpEdit.Click
        If grd.Row >= grd.Rows.Fixed Then OpenEdit(grd.Row, EditMode.jmEdit)
    End Sub

    Private Sub mnuPopUpDelete_Click(sender As Object, e As EventArgs) Handles mnuPopUpDelete.Click
        Dim imgFID As IMGFORMIDS
        Dim intIDRow As Integer

        If grd.Row >= grd.Rows.Fixed Then
            imgFID = New IMGFORMIDS
            ' The selected row is a form row, and its parent supplies the file code's IMGFCID.
            intIDRow = grd.GetNodeRow(grd.Row, C1.Win.C1FlexGrid.NodeTypeEnum.Parent)
            ' The delete is keyed by the parent's IMGFCID, the form ID text and the user's group.
            ' The grid row is removed only when the delete removed the record, so another group's
            ' form ID stays listed.
            If imgFID.Delete(grd.ItemInteger(intIDRow, "IMGFCID"), grd.ItemString(grd.Row, "FCDESC"), UserGrp) Then
                grd.RemoveItem(grd.Row)
            End If
            imgFID.Dispose()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub grd_ContextMenuOpening(sender As Object, e As Grid.ContextMenuEventArgs) Handles grd.ContextMenuOpening
        ' Add is offered only on file-code rows, and Edit and Delete only on form rows, matching
        ' what OpenEdit and the delete handler expect of the row.
        If grd.Rows(e.Row).Node.Level = jmIDLevel Then
            mnuPopUpAdd.Enabled = True
            mnuPopUpDelete.Enabled = False
            mnuPopUpEdit.Enabled = False
        Else
            mnuPopUpDelete.Enabled = True
            mnuPopUpEdit.Enabled = True
            mnuPopUpAdd.Enabled = False
        End If
    End Sub

    Private Sub grd_DoubleClick(sender As Object, e As EventArgs) Handles grd.DoubleClick
        If grd.Row > grd.Rows.Fixed Then
            ' Only form rows open the edit dialog; double-clicking a file-code row does nothing.
            If grd.Rows(grd.Row).Node.Level = jmFormLevel Then
                OpenEdit(grd.Row, EditMode.jmEdit)
            End If
        End If
    End Sub

    Private Sub grd_MouseDown(sender As Object, e As MouseEventArgs) Handles grd.MouseDown
        If e.Button = MouseButtons.Right Then
            ' A right click moves the current row under the mouse so the popup acts on that row,
            ' but only when a single row is selected, so a multi-row selection is kept.
            If grd.Selection.TopRow = grd.Selection.BottomRow Then grd.Row = grd.MouseRow
        End If
    End Sub

    Private Sub frmFormIDs_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CheckScreenPos(Me, False, True, True, True)
    End Sub
    Private Sub frmFormIDs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ado = New Connection.DataReader
        ' The settings section is the form name without its first three characters. The default
        ' "0" is ViewMode.jmAll.
        LastView = CShort(RegistryFunctions.GetSetting(DropBoxPath, Me.Name.Remove(0, 3), "LASTVIEW", "0"))
        SetViewMenus(LastView)
        LoadGrid()
        ' Runs after LoadGrid because it needs the rows to exist and reads their CASETYPE values.
        ShowHideCaseTypes(LastView)
    End Sub

    Private Sub frmFormIDs_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        RegistryFunctions.SaveSetting(DropBoxPath, Me.Name.Remove(0, 3), "LASTVIEW", LastView)
    End Sub

    Private Sub frmFormIDs_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ado.Dispose()
        ' The reader is disposed here, after FormClosing has already saved LastView.
        SaveScreenPos(Me)
    End Sub
End Class
