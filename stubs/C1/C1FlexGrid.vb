' Stand-in replacement for the commercial ComponentOne FlexGrid (C1.Win.C1FlexGrid), which this
' build does not have. It is written anew on Windows Forms' DataGridView and holds only the members
' the program calls. Row indexes count the fixed (header) rows, as the program expects: with one
' fixed row, row 1 is the first data row. Columns come from ColumnInfo, one line per column:
' "Name|Caption|Width|text or check|true or false (visible)", after an optional "Fixed=n" line.
Namespace C1.Win.C1FlexGrid

    Public Enum DropModeEnum
        None
        Manual
    End Enum

    Public Enum HitTestTypeEnum
        None
        ColumnHeader
        Cell
    End Enum

    Public Enum NodeTypeEnum
        Root
        Parent
    End Enum

    Public Enum SelectionModeEnum
        Cell
        ListBox
    End Enum

    <Flags()> Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    <Flags()> Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        ButtonBar = 4
        Leaf = 8
        CompleteLeaf = Lines Or Symbols Or Leaf
    End Enum

    Public Enum VisualStyle
        Custom
    End Enum

    Public Enum AutoSizeFlags
        None
    End Enum

    ''' <summary>
    ''' What lies under a point of the grid: a data cell, a column header or nothing.
    ''' </summary>
    Public Class HitTestInfo
        Public Sub New(ByVal prmType As HitTestTypeEnum, ByVal prmRow As Integer, ByVal prmColumn As Integer)
            Type = prmType
            Row = prmRow
            Column = prmColumn
        End Sub

        Public ReadOnly Property Type As HitTestTypeEnum
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
    End Class

    Public Class CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer

        Public Sub New(ByVal prmR1 As Integer, ByVal prmC1 As Integer, ByVal prmR2 As Integer, ByVal prmC2 As Integer)
            r1 = prmR1
            c1 = prmC1
            r2 = prmR2
            c2 = prmC2
        End Sub

        Public ReadOnly Property TopRow() As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Public ReadOnly Property BottomRow() As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal prmNewRange As CellRange)
            NewRange = prmNewRange
        End Sub

        Public ReadOnly Property NewRange As CellRange
    End Class

    ''' <summary>
    ''' A row's place in the tree. The level is kept with the row, so it moves with it.
    ''' </summary>
    Public Class Node
        Private mGrid As C1FlexGrid
        Private mRow As DataGridViewRow

        Friend Sub New(ByVal prmGrid As C1FlexGrid, ByVal prmRow As DataGridViewRow)
            mGrid = prmGrid
            mRow = prmRow
        End Sub

        Public Property Level() As Integer
            Get
                Return C1FlexGrid.LevelOf(mRow)
            End Get
            Set(ByVal value As Integer)
                mRow.Tag = value
                mGrid.InvalidateRow(mRow.Index)
            End Set
        End Property
    End Class

    Public Class Row
        Private mGrid As C1FlexGrid
        Private mRow As DataGridViewRow

        Friend Sub New(ByVal prmGrid As C1FlexGrid, ByVal prmRow As DataGridViewRow)
            mGrid = prmGrid
            mRow = prmRow
        End Sub

        Public ReadOnly Property Node() As Node
            Get
                Return New Node(mGrid, mRow)
            End Get
        End Property

        ''' <summary>
        ''' A hidden row keeps its values. Hiding the current row first leaves no current cell,
        ''' since DataGridView cannot hide the row that holds it.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return mRow.Visible
            End Get
            Set(ByVal value As Boolean)
                If Not value AndAlso mGrid.CurrentCell IsNot Nothing AndAlso mGrid.CurrentCell.RowIndex = mRow.Index Then
                    mGrid.CurrentCell = Nothing
                End If
                mRow.Visible = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The grid's rows, fixed rows included: Count is the data rows plus Fixed.
    ''' </summary>
    Public Class RowCollection
        Private mGrid As C1FlexGrid

        Public Sub New(ByVal prmGrid As C1FlexGrid)
            mGrid = prmGrid
        End Sub

        Public Property Count() As Integer
            Get
                Return mGrid.DataRows.Count + mGrid.FixedRows
            End Get
            Set(ByVal value As Integer)
                mGrid.SetRowCount(value)
            End Set
        End Property

        Public Property Fixed() As Integer
            Get
                Return mGrid.FixedRows
            End Get
            Set(ByVal value As Integer)
                mGrid.FixedRows = value
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return mGrid.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                mGrid.RowTemplate.Height = value
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal prmIndex As Integer) As Row
            Get
                ' A fixed row cannot be reached here: an index below Fixed becomes a negative
                ' DataGridView row index, which throws. ComponentOne's grid gives the fixed row
                ' instead.
                Return New Row(mGrid, mGrid.DataRows(prmIndex - mGrid.FixedRows))
            End Get
        End Property

        Public Sub Remove(ByVal prmIndex As Integer)
            mGrid.DataRows.RemoveAt(prmIndex - mGrid.FixedRows)
        End Sub

        ''' <summary>
        ''' The selected rows, top to bottom.
        ''' </summary>
        Public ReadOnly Property Selected() As List(Of Row)
            Get
                Dim lstRows As New List(Of Row)
                For Each dgvRow As DataGridViewRow In mGrid.DataRows
                    If dgvRow.Selected Then lstRows.Add(New Row(mGrid, dgvRow))
                Next
                Return lstRows
            End Get
        End Property

        ''' <summary>
        ''' Moves prmCount rows starting at prmStart so that the first of them ends up at row
        ''' prmDestination. The moved rows stay selected, and the current row moves with them.
        ''' </summary>
        Public Sub MoveRange(ByVal prmStart As Integer, ByVal prmCount As Integer, ByVal prmDestination As Integer)
            Dim lstMoved As New List(Of DataGridViewRow)
            Dim dgvCurrent As DataGridViewRow = mGrid.CurrentRow
            Dim intColumn As Integer = If(mGrid.CurrentCell Is Nothing, mGrid.FirstVisibleColumn, mGrid.CurrentCell.ColumnIndex)
            Dim intTarget As Integer

            For intRow As Integer = prmStart To prmStart + prmCount - 1
                lstMoved.Add(mGrid.DataRows(intRow - mGrid.FixedRows))
            Next
            mGrid.CurrentCell = Nothing
            For Each dgvRow As DataGridViewRow In lstMoved
                mGrid.DataRows.Remove(dgvRow)
            Next
            intTarget = Math.Max(0, Math.Min(prmDestination - mGrid.FixedRows, mGrid.DataRows.Count))
            For intRow As Integer = 0 To lstMoved.Count - 1
                mGrid.DataRows.Insert(intTarget + intRow, lstMoved(intRow))
            Next

            If dgvCurrent IsNot Nothing AndAlso dgvCurrent.Index >= 0 Then
                mGrid.CurrentCell = dgvCurrent.Cells(intColumn)
            End If
            mGrid.ClearSelection()
            For Each dgvRow As DataGridViewRow In lstMoved
                dgvRow.Selected = True
            Next
        End Sub
    End Class

    Public Class GridTree
        Private mGrid As C1FlexGrid
        Private propColumn As Integer = -1

        Friend Sub New(ByVal prmGrid As C1FlexGrid)
            mGrid = prmGrid
        End Sub

        ''' <summary>
        ''' The column that shows the tree; its text is indented by level. -1 is no tree.
        ''' </summary>
        Public Property Column() As Integer
            Get
                Return propColumn
            End Get
            Set(ByVal value As Integer)
                propColumn = value
                mGrid.Invalidate()
            End Set
        End Property

        Public Property LineColor As Color = SystemColors.ButtonShadow

        ''' <summary>
        ''' Style is only stored in this stub and changes nothing drawn, unlike ComponentOne's grid,
        ''' where the flags pick the lines, symbols and button bar shown.
        ''' </summary>
        Public Property Style As TreeStyleFlags

        ''' <summary>
        ''' Sorts the nodes of level prmLevel among their siblings by the text of columns prmCol1
        ''' to prmCol2 (case-insensitive). Each node takes the rows below it (its children) along.
        ''' </summary>
        Public Sub Sort(ByVal prmLevel As Integer, ByVal prmFlags As SortFlags, ByVal prmCol1 As Integer, ByVal prmCol2 As Integer)
            mGrid.SortNodes(prmLevel, (prmFlags And SortFlags.Descending) = SortFlags.Descending, prmCol1, prmCol2)
        End Sub
    End Class

    Public Class C1FlexGrid
        Inherits DataGridView

        Private Const jmIndent As Integer = 12

        Private propColumnInfo As String = ""
        Private propSelectionMode As SelectionModeEnum
        Private propDropMode As DropModeEnum
        Private mFixed As Integer = 1
        Private mPendingRows As Integer = -1
        Private mMouseRow As Integer = -1
        Private mRows As RowCollection
        Private mTree As GridTree

        Public Event BeforeRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)

        Public Sub New()
            mRows = New RowCollection(Me)
            mTree = New GridTree(Me)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            AllowUserToOrderColumns = False
            RowHeadersVisible = False
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            MultiSelect = False
            MyBase.SelectionMode = DataGridViewSelectionMode.CellSelect
        End Sub

        Public Shadows ReadOnly Property Rows() As RowCollection
            Get
                Return mRows
            End Get
        End Property

        Public ReadOnly Property Tree() As GridTree
            Get
                Return mTree
            End Get
        End Property

        ''' <summary>
        ''' The DataGridView's own rows: data rows only, index = grid row - Fixed.
        ''' </summary>
        Friend ReadOnly Property DataRows() As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property

        Friend Property FixedRows() As Integer
            Get
                Return mFixed
            End Get
            Set(ByVal value As Integer)
                mFixed = value
                ' Any Fixed above zero shows a single header row, while ComponentOne's grid shows
                ' that many fixed rows. Indexes still shift by the full count: with Fixed=2, the
                ' first data row is row 2.
                ColumnHeadersVisible = value > 0
            End Set
        End Property

        Friend Shared Function LevelOf(ByVal prmRow As DataGridViewRow) As Integer
            If TypeOf prmRow.Tag Is Integer Then Return CInt(prmRow.Tag)
            Return 0
        End Function

        Friend ReadOnly Property FirstVisibleColumn() As Integer
            Get
                For Each dgvColumn As DataGridViewColumn In Columns
                    If dgvColumn.Visible Then Return dgvColumn.Index
                Next
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Builds the columns from the text described at the top of this file.
        ''' </summary>
        Public Property ColumnInfo() As String
            Get
                Return propColumnInfo
            End Get
            Set(ByVal value As String)
                Dim strParts() As String
                Dim dgvColumn As DataGridViewColumn

                propColumnInfo = If(value, "")
                Columns.Clear()
                For Each strLine As String In propColumnInfo.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    strLine = strLine.Trim
                    If strLine = "" Then Continue For
                    If strLine.StartsWith("Fixed=", StringComparison.OrdinalIgnoreCase) Then
                        FixedRows = CInt(strLine.Substring(6).Trim)
                        Continue For
                    End If
                    strParts = strLine.Split("|"c)
                    If strParts.Length > 3 AndAlso strParts(3).Trim.ToLower = "check" Then
                        dgvColumn = New DataGridViewCheckBoxColumn
                    Else
                        dgvColumn = New DataGridViewTextBoxColumn
                    End If
                    dgvColumn.Name = strParts(0).Trim
                    If strParts.Length > 1 Then dgvColumn.HeaderText = strParts(1).Trim
                    If strParts.Length > 2 AndAlso IsNumeric(strParts(2)) Then dgvColumn.Width = CInt(strParts(2))
                    If strParts.Length > 4 Then dgvColumn.Visible = strParts(4).Trim.ToLower <> "false"
                    dgvColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                    Columns.Add(dgvColumn)
                Next
                If mPendingRows >= 0 Then SetRowCount(mPendingRows)
            End Set
        End Property

        ''' <summary>
        ''' Kept as given; this stand-in draws its own plain style.
        ''' </summary>
        Public Property StyleInfo As String = ""

        ''' <summary>
        ''' VisualStyle and UseCompatibleTextRendering are only stored in this stub and change
        ''' nothing drawn. In ComponentOne's grid, VisualStyle sets the grid's look.
        ''' </summary>
        Public Property VisualStyle As VisualStyle
        Public Property UseCompatibleTextRendering As Boolean

        ''' <summary>
        ''' ListBox selects whole rows, several at a time; Cell selects one cell.
        ''' </summary>
        Public Shadows Property SelectionMode() As SelectionModeEnum
            Get
                Return propSelectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                propSelectionMode = value
                If value = SelectionModeEnum.ListBox Then
                    MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    MultiSelect = True
                Else
                    MultiSelect = False
                    MyBase.SelectionMode = DataGridViewSelectionMode.CellSelect
                End If
            End Set
        End Property

        ''' <summary>
        ''' Manual lets files be dropped on the grid; the form's DragOver and DragDrop handlers
        ''' decide what happens.
        ''' </summary>
        Public Property DropMode() As DropModeEnum
            Get
                Return propDropMode
            End Get
            Set(ByVal value As DropModeEnum)
                propDropMode = value
                AllowDrop = value <> DropModeEnum.None
            End Set
        End Property

        ''' <summary>
        ''' The current row, or -1. Setting it makes that row current (and selected).
        ''' </summary>
        Public Property Row() As Integer
            Get
                If CurrentCell Is Nothing Then Return -1
                Return CurrentCell.RowIndex + mFixed
            End Get
            Set(ByVal value As Integer)
                Dim intColumn As Integer

                If value < mFixed OrElse value >= mRows.Count Then
                    CurrentCell = Nothing
                    Exit Property
                End If
                If Not MyBase.Rows(value - mFixed).Visible Then Exit Property
                If CurrentCell IsNot Nothing AndAlso Columns(CurrentCell.ColumnIndex).Visible Then
                    intColumn = CurrentCell.ColumnIndex
                Else
                    intColumn = FirstVisibleColumn
                End If
                CurrentCell = MyBase.Rows(value - mFixed).Cells(intColumn)
            End Set
        End Property

        ''' <summary>
        ''' The row under the mouse when it last moved or was pressed over the grid, or -1.
        ''' </summary>
        Public ReadOnly Property MouseRow() As Integer
            Get
                Return mMouseRow
            End Get
        End Property

        Public ReadOnly Property Selection() As CellRange
            Get
                Dim intTop As Integer = -1
                Dim intBottom As Integer = -1
                Dim intColumn As Integer = If(CurrentCell Is Nothing, -1, CurrentCell.ColumnIndex)

                If propSelectionMode = SelectionModeEnum.ListBox Then
                    For Each dgvRow As DataGridViewRow In MyBase.Rows
                        If dgvRow.Selected Then
                            If intTop < 0 Then intTop = dgvRow.Index + mFixed
                            intBottom = dgvRow.Index + mFixed
                        End If
                    Next
                End If
                If intTop < 0 Then
                    intTop = Row
                    intBottom = Row
                End If
                Return New CellRange(intTop, intColumn, intBottom, intColumn)
            End Get
        End Property

        Public Overloads Function HitTest(ByVal prmPoint As Point) As Global.C1.Win.C1FlexGrid.HitTestInfo
            Dim dgvHit As DataGridView.HitTestInfo = MyBase.HitTest(prmPoint.X, prmPoint.Y)

            Select Case dgvHit.Type
                Case DataGridViewHitTestType.Cell
                    Return New Global.C1.Win.C1FlexGrid.HitTestInfo(HitTestTypeEnum.Cell, dgvHit.RowIndex + mFixed, dgvHit.ColumnIndex)
                Case DataGridViewHitTestType.ColumnHeader
                    Return New Global.C1.Win.C1FlexGrid.HitTestInfo(HitTestTypeEnum.ColumnHeader, 0, dgvHit.ColumnIndex)
                Case Else
                    Return New Global.C1.Win.C1FlexGrid.HitTestInfo(HitTestTypeEnum.None, -1, -1)
            End Select
        End Function

        ''' <summary>
        ''' Adds a row at the end whose columns are filled, in order, from the tab-separated text.
        ''' </summary>
        Public Sub AddItem(ByVal prmText As String)
            AddItem(prmText, mRows.Count)
        End Sub

        ''' <summary>
        ''' Inserts a row at prmIndex whose columns are filled from the tab-separated text.
        ''' </summary>
        Public Sub AddItem(ByVal prmText As String, ByVal prmIndex As Integer)
            Dim strValues() As String = If(prmText, "").Split(ControlChars.Tab)
            Dim intDataIndex As Integer = prmIndex - mFixed

            If intDataIndex >= MyBase.Rows.Count Then
                intDataIndex = MyBase.Rows.Add()
            Else
                MyBase.Rows.Insert(intDataIndex, 1)
            End If
            ClearChecks(MyBase.Rows(intDataIndex))
            For intColumn As Integer = 0 To Math.Min(strValues.Length, Columns.Count) - 1
                SetData(prmIndex, intColumn, strValues(intColumn))
            Next
        End Sub

        Public Sub RemoveItem(ByVal prmRow As Integer)
            MyBase.Rows.RemoveAt(prmRow - mFixed)
        End Sub

        ''' <summary>
        ''' A cell's value; a check box cell gives True or False.
        ''' </summary>
        Public Function GetData(ByVal prmRow As Integer, ByVal prmColumn As Integer) As Object
            ' A fixed row throws here, since its index becomes negative. ComponentOne's grid gives
            ' the fixed row's contents, such as a column caption.
            Dim objValue As Object = MyBase.Rows(prmRow - mFixed).Cells(prmColumn).Value

            If TypeOf Columns(prmColumn) Is DataGridViewCheckBoxColumn Then Return ToChecked(objValue)
            Return objValue
        End Function

        ''' <summary>
        ''' Sets a cell's value. A check box cell takes True for True, "True", "Y", "1" or "-1" and
        ''' False for anything else, the empty string included.
        ''' </summary>
        Public Sub SetData(ByVal prmRow As Integer, ByVal prmColumn As Integer, ByVal prmValue As Object)
            Dim dgvCell As DataGridViewCell = MyBase.Rows(prmRow - mFixed).Cells(prmColumn)

            If TypeOf Columns(prmColumn) Is DataGridViewCheckBoxColumn Then prmValue = ToChecked(prmValue)
            ' A cell being edited would show, and later keep, the editor's text instead.
            If IsCurrentCellInEditMode AndAlso dgvCell Is CurrentCell Then
                CancelEdit()
                EndEdit()
            End If
            dgvCell.Value = prmValue
        End Sub

        Private Shared Function ToChecked(ByVal prmValue As Object) As Boolean
            Dim strValue As String

            If prmValue Is Nothing OrElse IsDBNull(prmValue) Then Return False
            If TypeOf prmValue Is Boolean Then Return CBool(prmValue)
            strValue = prmValue.ToString.Trim.ToUpper
            Return strValue = "TRUE" OrElse strValue = "Y" OrElse strValue = "1" OrElse strValue = "-1"
        End Function

        Private Sub ClearChecks(ByVal prmRow As DataGridViewRow)
            For Each dgvColumn As DataGridViewColumn In Columns
                If TypeOf dgvColumn Is DataGridViewCheckBoxColumn Then prmRow.Cells(dgvColumn.Index).Value = False
            Next
        End Sub

        Friend Sub SetRowCount(ByVal prmCount As Integer)
            Dim intWanted As Integer = Math.Max(0, prmCount - mFixed)

            ' With no columns yet, the count is held in mPendingRows and applied when ColumnInfo
            ' builds the columns. ComponentOne's grid sets the row count at once, whatever the
            ' columns.
            If Columns.Count = 0 Then
                mPendingRows = prmCount
                Exit Sub
            End If
            mPendingRows = -1
            While MyBase.Rows.Count > intWanted
                MyBase.Rows.RemoveAt(MyBase.Rows.Count - 1)
            End While
            While MyBase.Rows.Count < intWanted
                ClearChecks(MyBase.Rows(MyBase.Rows.Add()))
            End While
        End Sub

        Public Sub BeginUpdate()
            ' SuspendLayout only pauses layout, so the grid still repaints between BeginUpdate and
            ' EndUpdate. ComponentOne's grid stops redrawing until EndUpdate.
            SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            ResumeLayout()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Scrolls the row into view when it is not displayed.
        ''' </summary>
        Public Sub ShowCell(ByVal prmRow As Integer, ByVal prmColumn As Integer)
            ' prmColumn is not used, and only the row is scrolled into view. ComponentOne's
            ' ShowCell also scrolls the column into view.
            Dim intDataIndex As Integer = prmRow - mFixed

            If intDataIndex < 0 OrElse intDataIndex >= MyBase.Rows.Count Then Exit Sub
            If MyBase.Rows(intDataIndex).Visible AndAlso Not MyBase.Rows(intDataIndex).Displayed Then
                FirstDisplayedScrollingRowIndex = intDataIndex
            End If
        End Sub

        Public Sub AutoSizeCols()
            AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        ''' <summary>
        ''' Fits rows prmRow1 to prmRow2 to their contents, plus prmExtra pixels.
        ''' </summary>
        Public Sub AutoSizeRows(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer, _
                                ByVal prmExtra As Integer, ByVal prmFlags As AutoSizeFlags)
            ' prmCol1, prmCol2 and prmFlags are ignored, and each row is fitted to all of its
            ' cells. ComponentOne's grid measures only the columns from prmCol1 to prmCol2.
            For intRow As Integer = Math.Max(prmRow1, mFixed) To prmRow2
                AutoResizeRow(intRow - mFixed, DataGridViewAutoSizeRowMode.AllCells)
                MyBase.Rows(intRow - mFixed).Height += prmExtra
            Next
        End Sub

        Friend Sub SortNodes(ByVal prmLevel As Integer, ByVal prmDescending As Boolean, ByVal prmCol1 As Integer, ByVal prmCol2 As Integer)
            Dim lstAll As New List(Of DataGridViewRow)(MyBase.Rows.Cast(Of DataGridViewRow))
            Dim lstResult As New List(Of DataGridViewRow)
            Dim lstBlocks As List(Of List(Of DataGridViewRow))
            Dim qrySorted As IOrderedEnumerable(Of List(Of DataGridViewRow))
            Dim cmpText As StringComparer = StringComparer.CurrentCultureIgnoreCase
            Dim intRow As Integer = 0

            While intRow < lstAll.Count
                If LevelOf(lstAll(intRow)) < prmLevel Then
                    lstResult.Add(lstAll(intRow))
                    intRow += 1
                    Continue While
                End If
                ' A run of siblings: each block is a node of prmLevel and the deeper rows under it.
                lstBlocks = New List(Of List(Of DataGridViewRow))
                While intRow < lstAll.Count AndAlso LevelOf(lstAll(intRow)) >= prmLevel
                    If LevelOf(lstAll(intRow)) = prmLevel Then
                        lstBlocks.Add(New List(Of DataGridViewRow) From {lstAll(intRow)})
                    ElseIf lstBlocks.Count = 0 Then
                        lstResult.Add(lstAll(intRow))
                    Else
                        lstBlocks(lstBlocks.Count - 1).Add(lstAll(intRow))
                    End If
                    intRow += 1
                End While
                If prmDescending Then
                    qrySorted = lstBlocks.OrderByDescending(Function(b) CellText(b(0), prmCol1), cmpText)
                Else
                    qrySorted = lstBlocks.OrderBy(Function(b) CellText(b(0), prmCol1), cmpText)
                End If
                For intColumn As Integer = prmCol1 + 1 To prmCol2
                    Dim intKey As Integer = intColumn
                    If prmDescending Then
                        qrySorted = qrySorted.ThenByDescending(Function(b) CellText(b(0), intKey), cmpText)
                    Else
                        qrySorted = qrySorted.ThenBy(Function(b) CellText(b(0), intKey), cmpText)
                    End If
                Next
                For Each lstBlock As List(Of DataGridViewRow) In qrySorted
                    lstResult.AddRange(lstBlock)
                Next
            End While

            If lstResult.SequenceEqual(lstAll) Then Exit Sub
            CurrentCell = Nothing
            MyBase.Rows.Clear()
            MyBase.Rows.AddRange(lstResult.ToArray)
        End Sub

        Private Shared Function CellText(ByVal prmRow As DataGridViewRow, ByVal prmColumn As Integer) As String
            Return Convert.ToString(prmRow.Cells(prmColumn).Value)
        End Function

        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, _
                                                               ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            If CurrentCell Is Nothing OrElse CurrentCell.RowIndex <> rowIndex OrElse CurrentCell.ColumnIndex <> columnIndex Then
                ' Handlers cannot stop the move in this stub, because RangeEventArgs carries only
                ' NewRange. In ComponentOne's grid, the arguments also carry OldRange and Cancel.
                RaiseEvent BeforeRowColChange(Me, New RangeEventArgs(New CellRange(rowIndex + mFixed, columnIndex, rowIndex + mFixed, columnIndex)))
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            mMouseRow = HitTest(e.Location).Row
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            mMouseRow = HitTest(e.Location).Row
            MyBase.OnMouseMove(e)
        End Sub

        ''' <summary>
        ''' Indents the tree column's text by the row's level.
        ''' </summary>
        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex = mTree.Column AndAlso e.RowIndex >= 0 Then
                e.CellStyle.Padding = New Padding(LevelOf(MyBase.Rows(e.RowIndex)) * jmIndent, 0, 0, 0)
            End If
            MyBase.OnCellFormatting(e)
        End Sub

        ''' <summary>
        ''' Draws the tree column's connector: a line from the parent's level to the row's own.
        ''' </summary>
        Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
            Dim intLevel As Integer
            Dim intX As Integer
            Dim intMid As Integer

            MyBase.OnCellPainting(e)
            If e.Handled OrElse mTree.Column < 0 OrElse e.ColumnIndex <> mTree.Column OrElse e.RowIndex < 0 Then Exit Sub
            intLevel = LevelOf(MyBase.Rows(e.RowIndex))
            If intLevel = 0 Then Exit Sub
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            intX = e.CellBounds.Left + (intLevel - 1) * jmIndent + jmIndent \ 2
            intMid = e.CellBounds.Top + e.CellBounds.Height \ 2
            Using penLine As New Pen(mTree.LineColor)
                e.Graphics.DrawLine(penLine, intX, e.CellBounds.Top, intX, intMid)
                e.Graphics.DrawLine(penLine, intX, intMid, intX + jmIndent \ 2, intMid)
            End Using
            e.Handled = True
        End Sub

        ''' <summary>
        ''' A click on a check box changes its value at once, not when the cell is left.
        ''' </summary>
        Protected Overrides Sub OnCurrentCellDirtyStateChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then
                CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

        Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            BackgroundColor = BackColor
        End Sub
    End Class

End Namespace
