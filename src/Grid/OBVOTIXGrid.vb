' The program's own grid control (the OBVOTIX library's, not held by the first commit), written
' anew for this build on the C1FlexGrid stand-in (stubs/C1). Columns are named by the form's
' ColumnInfo; every member that takes a column takes its name (case-insensitive) or its index.
Public Class OBVOTIXGrid
    Inherits C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' Raised with the current row just before the grid's pop-up menu opens, so the form can
    ''' enable the menu's items for that row. With no data row current the menu does not open.
    ''' </summary>
    Public Event ContextMenuOpening(ByVal sender As Object, ByVal e As Grid.ContextMenuEventArgs)

    Private Const jmProtected As Integer = 1
    Private Const jmDead As Integer = 2

    Private mRows As GridRowCollection
    Private mDeadStyle As DataGridViewCellStyle
    Private mWarningStyle As DataGridViewCellStyle
    Private mMenu As ContextMenuStrip

    ''' <summary>
    ''' The grid's rows, with Delete added to the stand-in's row collection.
    ''' </summary>
    Public Class GridRowCollection
        Inherits C1.Win.C1FlexGrid.RowCollection

        Public Sub New(ByVal prmGrid As OBVOTIXGrid)
            MyBase.New(prmGrid)
        End Sub

        ''' <summary>
        ''' Removes the row. prmRecord names the record the row stood for (the program passes
        ''' "OLDRCD"); the grid keeps nothing of it.
        ''' </summary>
        Public Sub Delete(ByVal prmRow As Integer, ByVal prmRecord As String)
            Remove(prmRow)
        End Sub
    End Class

    Public Shadows ReadOnly Property Rows() As GridRowCollection
        Get
            If mRows Is Nothing Then mRows = New GridRowCollection(Me)
            Return mRows
        End Get
    End Property

    ''' <summary>
    ''' Greyed and not editable, whatever the cell's protection.
    ''' </summary>
    Public ReadOnly Property DeadStyle() As DataGridViewCellStyle
        Get
            If mDeadStyle Is Nothing Then
                mDeadStyle = New DataGridViewCellStyle
                mDeadStyle.BackColor = SystemColors.Control
                mDeadStyle.ForeColor = SystemColors.GrayText
            End If
            Return mDeadStyle
        End Get
    End Property

    ''' <summary>
    ''' Marks a cell that needs the user's attention, such as a file that failed to send.
    ''' </summary>
    Public ReadOnly Property WarningStyle() As DataGridViewCellStyle
        Get
            If mWarningStyle Is Nothing Then
                mWarningStyle = New DataGridViewCellStyle
                mWarningStyle.BackColor = Color.MistyRose
                mWarningStyle.ForeColor = Color.DarkRed
            End If
            Return mWarningStyle
        End Get
    End Property

    ''' <summary>
    ''' The index of a column given by index or by name (case-insensitive).
    ''' </summary>
    Friend Function ColumnIndex(ByVal prmColumn As Object) As Integer
        If TypeOf prmColumn Is String Then
            For Each dgvColumn As DataGridViewColumn In Columns
                If String.Equals(dgvColumn.Name, CStr(prmColumn), StringComparison.OrdinalIgnoreCase) Then Return dgvColumn.Index
            Next
            Throw New ArgumentException("The grid " & Name & " has no column " & CStr(prmColumn) & ".")
        End If
        Return CInt(prmColumn)
    End Function

    Private Function Cell(ByVal prmRow As Integer, ByVal prmColumn As Object) As DataGridViewCell
        Return DirectCast(Me, DataGridView).Rows(prmRow - Rows.Fixed).Cells(ColumnIndex(prmColumn))
    End Function

#Region "Values"
    Public Property ItemString(ByVal prmRow As Integer, ByVal prmColumn As Object) As String
        Get
            Return Convert.ToString(GetData(prmRow, ColumnIndex(prmColumn)))
        End Get
        Set(ByVal value As String)
            SetData(prmRow, ColumnIndex(prmColumn), value)
        End Set
    End Property

    ''' <summary>
    ''' An empty cell reads as 0.
    ''' </summary>
    Public Property ItemShort(ByVal prmRow As Integer, ByVal prmColumn As Object) As Short
        Get
            Dim strValue As String = ItemString(prmRow, prmColumn).Trim
            If strValue = "" Then Return 0
            Return CShort(strValue)
        End Get
        Set(ByVal value As Short)
            SetData(prmRow, ColumnIndex(prmColumn), value)
        End Set
    End Property

    ''' <summary>
    ''' An empty cell reads as 0.
    ''' </summary>
    Public Property ItemInteger(ByVal prmRow As Integer, ByVal prmColumn As Object) As Integer
        Get
            Dim strValue As String = ItemString(prmRow, prmColumn).Trim
            If strValue = "" Then Return 0
            Return CInt(strValue)
        End Get
        Set(ByVal value As Integer)
            SetData(prmRow, ColumnIndex(prmColumn), value)
        End Set
    End Property

    ''' <summary>
    ''' Whether a check box cell is ticked.
    ''' </summary>
    Public Property CellCheckedBoolean(ByVal prmRow As Integer, ByVal prmColumn As Object) As Boolean
        Get
            Dim objValue As Object = GetData(prmRow, ColumnIndex(prmColumn))
            If TypeOf objValue Is Boolean Then Return CBool(objValue)
            Return False
        End Get
        Set(ByVal value As Boolean)
            SetData(prmRow, ColumnIndex(prmColumn), value)
        End Set
    End Property

    ''' <summary>
    ''' "Y" for a ticked check box cell, otherwise "N".
    ''' </summary>
    Public ReadOnly Property CellCheckedYN(ByVal prmRow As Integer, ByVal prmColumn As Object) As String
        Get
            Return If(CellCheckedBoolean(prmRow, prmColumn), "Y", "N")
        End Get
    End Property

    ''' <summary>
    ''' Removes every row but the fixed ones.
    ''' </summary>
    Public Sub RemoveNonFixedRows()
        CurrentCell = Nothing
        Rows.Count = Rows.Fixed
    End Sub

    ''' <summary>
    ''' The first data row whose cell in prmColumn holds prmText, or -1. prmMatchCase compares
    ''' case and all; prmPartial finds the text anywhere in the cell; prmFromCurrentRow starts
    ''' below the current row instead of at the first data row.
    ''' </summary>
    Public Function FindRow(ByVal prmText As String, ByVal prmColumn As Object, ByVal prmMatchCase As Boolean, _
                            ByVal prmPartial As Boolean, ByVal prmFromCurrentRow As Boolean) As Integer
        Dim intColumn As Integer = ColumnIndex(prmColumn)
        Dim intStart As Integer = Rows.Fixed
        Dim cmpText As StringComparison = If(prmMatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        Dim strCell As String

        If prmFromCurrentRow AndAlso Row >= Rows.Fixed Then intStart = Row + 1
        For intRow As Integer = intStart To Rows.Count - 1
            strCell = Convert.ToString(GetData(intRow, intColumn))
            If prmPartial Then
                If strCell.IndexOf(prmText, cmpText) >= 0 Then Return intRow
            ElseIf String.Equals(strCell, prmText, cmpText) Then
                Return intRow
            End If
        Next
        Return -1
    End Function
#End Region

#Region "Protection and styles"
    Private Sub SetCellState(ByVal prmCell As DataGridViewCell, ByVal prmFlag As Integer, ByVal prmOn As Boolean)
        Dim intState As Integer = If(TypeOf prmCell.Tag Is Integer, CInt(prmCell.Tag), 0)

        If prmOn Then
            intState = intState Or prmFlag
        Else
            intState = intState And Not prmFlag
        End If
        prmCell.Tag = intState
        prmCell.ReadOnly = intState <> 0
    End Sub

    ''' <summary>
    ''' Makes one cell read-only.
    ''' </summary>
    Public Sub ProtectCell(ByVal prmRow As Integer, ByVal prmColumn As Object)
        SetCellState(Cell(prmRow, prmColumn), jmProtected, True)
    End Sub

    ''' <summary>
    ''' Makes rows prmRow1 to prmRow2, columns prmCol1 to prmCol2 (names or indexes), read-only.
    ''' </summary>
    Public Sub ProtectCellRange(ByVal prmRow1 As Integer, ByVal prmCol1 As Object, ByVal prmRow2 As Integer, ByVal prmCol2 As Object)
        For intRow As Integer = prmRow1 To prmRow2
            For intColumn As Integer = ColumnIndex(prmCol1) To ColumnIndex(prmCol2)
                ProtectCell(intRow, intColumn)
            Next
        Next
    End Sub

    Public Sub ProtectRow(ByVal prmRow As Integer)
        ProtectCellRange(prmRow, 0, prmRow, Columns.Count - 1)
    End Sub

    ''' <summary>
    ''' Makes every cell of the rows now in the grid read-only. Rows added later are open until
    ''' protected themselves.
    ''' </summary>
    Public Sub ProtectGrid()
        If Rows.Count > Rows.Fixed Then ProtectCellRange(Rows.Fixed, 0, Rows.Count - 1, Columns.Count - 1)
    End Sub

    ''' <summary>
    ''' Lifts the protection from a column's cells in every row; dead cells stay dead.
    ''' </summary>
    Public Sub UnprotectCol(ByVal prmColumn As Object)
        For intRow As Integer = Rows.Fixed To Rows.Count - 1
            SetCellState(Cell(intRow, prmColumn), jmProtected, False)
        Next
    End Sub

    ''' <summary>
    ''' Gives a cell a style (a copy of it). DeadStyle also makes the cell read-only until
    ''' ClearCellStyle.
    ''' </summary>
    Public Sub SetCellStyle(ByVal prmRow As Integer, ByVal prmColumn As Object, ByVal prmStyle As DataGridViewCellStyle)
        Dim dgvCell As DataGridViewCell = Cell(prmRow, prmColumn)

        dgvCell.Style = New DataGridViewCellStyle(prmStyle)
        SetCellState(dgvCell, jmDead, prmStyle Is DeadStyle)
    End Sub

    ''' <summary>
    ''' Back to the grid's plain style; a dead cell becomes editable again unless protected.
    ''' </summary>
    Public Sub ClearCellStyle(ByVal prmRow As Integer, ByVal prmColumn As Object)
        Dim dgvCell As DataGridViewCell = Cell(prmRow, prmColumn)

        dgvCell.Style = New DataGridViewCellStyle
        SetCellState(dgvCell, jmDead, False)
    End Sub

    ''' <summary>
    ''' Makes the cell current and scrolls to it, then shows the message with the caption.
    ''' prmMarkCell also gives the cell WarningStyle, so the fault stays marked.
    ''' </summary>
    Public Sub DisplayErrorMessage(ByVal prmRow As Integer, ByVal prmColumn As Object, ByVal prmMessage As String, _
                                   ByVal prmCaption As String, ByVal prmMarkCell As Boolean)
        Dim dgvCell As DataGridViewCell = Cell(prmRow, prmColumn)

        If prmMarkCell Then SetCellStyle(prmRow, prmColumn, WarningStyle)
        ShowCell(prmRow, dgvCell.ColumnIndex)
        If dgvCell.Visible Then CurrentCell = dgvCell
        Focus()
        MessageBox.Show(prmMessage, prmCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
#End Region

#Region "Pop-up menu"
    Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
        If mMenu IsNot Nothing Then RemoveHandler mMenu.Opening, AddressOf Menu_Opening
        mMenu = ContextMenuStrip
        If mMenu IsNot Nothing Then AddHandler mMenu.Opening, AddressOf Menu_Opening
        MyBase.OnContextMenuStripChanged(e)
    End Sub

    ''' <summary>
    ''' One menu may serve two grids (frmDnD), so only the grid it opens over answers.
    ''' </summary>
    Private Sub Menu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If mMenu.SourceControl IsNot Nothing AndAlso mMenu.SourceControl IsNot Me Then Exit Sub
        If Row < Rows.Fixed Then
            e.Cancel = True
            Exit Sub
        End If
        RaiseEvent ContextMenuOpening(Me, New Grid.ContextMenuEventArgs(Row))
    End Sub
#End Region

End Class
