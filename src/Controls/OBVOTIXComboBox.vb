''' <summary>
''' A drop-down list whose items each have a display text and a value. Items come from AddItem
''' (tab-separated columns) or from LoadFromRecordSource; DisplayField and ValueField give the
''' column positions of the text and the value.
''' </summary>
Public Class OBVOTIXComboBox
    Inherits ComboBox

    Private Class ComboItem
        Public Text As String
        Public Value As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Property DisplayField As String = "0"
    Public Property ValueField As String = "0"

    ' Kept as set; the plain drop-down has no grid to apply them to.
    Public Property GridXML As String
    Public Property MaxRecords As Integer
    Public Property ColumnHeaders As Boolean
    Public Property MinCharsToActivate As Integer

    Public Sub New()
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    ''' <summary>Adds an item from tab-separated columns, e.g. "CIRCUIT CLERK" &amp; vbTab &amp; 1.</summary>
    Public Sub AddItem(ByVal prmItem As String)
        AddColumns(prmItem.Split(ControlChars.Tab))
    End Sub

    ''' <summary>
    ''' Adds one item per row the query returns. prmClear empties the list first.
    ''' </summary>
    Public Sub LoadFromRecordSource(ByVal prmSQL As String, ByVal prmClear As Boolean)
        If prmClear Then Me.Items.Clear()

        ' Read by column position, which Connection.DataReader does not offer, on the same
        ' signed-in session it uses.
        Using cmd As New Odbc.OdbcCommand(prmSQL, Connection.Database.Current)
            Using rdr As Odbc.OdbcDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    Dim Columns(rdr.FieldCount - 1) As String
                    For i As Integer = 0 To rdr.FieldCount - 1
                        Columns(i) = rdr.GetValue(i).ToString().Trim()
                    Next
                    AddColumns(Columns)
                End While
            End Using
        End Using
    End Sub

    Private Sub AddColumns(ByVal prmColumns() As String)
        Dim Item As New ComboItem()
        Item.Text = ColumnAt(prmColumns, DisplayField)
        Item.Value = ColumnAt(prmColumns, ValueField)
        Me.Items.Add(Item)
    End Sub

    Private Function ColumnAt(ByVal prmColumns() As String, ByVal prmField As String) As String
        Dim Index As Integer = CInt(Val(prmField))
        If Index < prmColumns.Length Then Return prmColumns(Index)
        Return ""
    End Function

    ''' <summary>
    ''' The selected item's value, Nothing when none is selected. Setting it selects the item with
    ''' that value, or none when no item has it.
    ''' </summary>
    Public Property Value As Object
        Get
            If Me.SelectedItem Is Nothing Then Return Nothing
            Return CType(Me.SelectedItem, ComboItem).Value
        End Get
        Set(ByVal prmValue As Object)
            Dim Wanted As String = If(prmValue Is Nothing, "", prmValue.ToString().Trim())
            For i As Integer = 0 To Me.Items.Count - 1
                If CType(Me.Items(i), ComboItem).Value = Wanted Then
                    Me.SelectedIndex = i
                    Return
                End If
            Next
            Me.SelectedIndex = -1
        End Set
    End Property

    ''' <summary>The selected item's value as a number, 0 when none is selected.</summary>
    Public ReadOnly Property ValueShort As Short
        Get
            Return CShort(Val(ValueString))
        End Get
    End Property

    ''' <summary>The selected item's value, "" when none is selected.</summary>
    Public ReadOnly Property ValueString As String
        Get
            If Me.SelectedItem Is Nothing Then Return ""
            Return CType(Me.SelectedItem, ComboItem).Value
        End Get
    End Property

End Class
