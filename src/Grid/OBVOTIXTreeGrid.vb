' The program's own tree grid (the OBVOTIX library's, not held by the first commit), written anew
' for this build. Rows are nodes at a level; a node's children are the deeper rows right below it.
Public Class OBVOTIXTreeGrid
    Inherits OBVOTIXGrid

    ''' <summary>
    ''' Inserts a row at prmIndex from tab-separated text, as a node of prmLevel. With prmIsNode
    ''' False the row is a plain row at level 0. The program passes Nothing for prmImage; no image
    ''' is shown.
    ''' </summary>
    Public Overloads Sub AddItem(ByVal prmText As String, ByVal prmIndex As Integer, ByVal prmLevel As Integer, _
                                 ByVal prmIsNode As Boolean, Optional ByVal prmImage As Image = Nothing)
        MyBase.AddItem(prmText, prmIndex)
        Rows(prmIndex).Node.Level = If(prmIsNode, prmLevel, 0)
    End Sub

    ''' <summary>
    ''' Root: the level-0 row the row belongs to (the row itself at level 0). Parent: the nearest
    ''' row above with a lower level, or -1 for a level-0 row.
    ''' </summary>
    Public Function GetNodeRow(ByVal prmRow As Integer, ByVal prmType As C1.Win.C1FlexGrid.NodeTypeEnum) As Integer
        Dim intLevel As Integer = Rows(prmRow).Node.Level
        Dim intRow As Integer = prmRow

        If prmType = C1.Win.C1FlexGrid.NodeTypeEnum.Root Then
            While intRow > Rows.Fixed AndAlso Rows(intRow).Node.Level > 0
                intRow -= 1
            End While
            Return intRow
        End If
        For intRow = prmRow - 1 To Rows.Fixed Step -1
            If Rows(intRow).Node.Level < intLevel Then Return intRow
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The row index at which a new child of prmRow goes: below all of prmRow's descendants, or
    ''' right below prmRow when prmAsFirstChild.
    ''' </summary>
    Public Function GetLastChildRowForAdd(ByVal prmRow As Integer, ByVal prmAsFirstChild As Boolean) As Integer
        Dim intLevel As Integer = Rows(prmRow).Node.Level
        Dim intRow As Integer = prmRow + 1

        If prmAsFirstChild Then Return intRow
        While intRow < Rows.Count AndAlso Rows(intRow).Node.Level > intLevel
            intRow += 1
        End While
        Return intRow
    End Function

End Class
