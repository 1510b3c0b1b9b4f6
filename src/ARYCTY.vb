Imports OBVOTIX.Connection

Friend Class ARYCTY
    Private Const jmSQLSelectARYCTY As String = "Select Upper(CTYNAM),CTYNCI From GALCRT.ARYCTY"
    Public Function GetNCICDescFromCode(prmNCICCode As String) As String
        Dim returnValue As String = String.Empty
        ' Codes shorter than two characters skip the query and return an empty string, and a
        ' Nothing code throws on Length.
        If prmNCICCode.Length > 1 Then
            Dim dr As DataReader = New DataReader()
            dr.Connect("Select CTYNAM From GALCRT.ARYCTY Where CTYNCI = ?", prmNCICCode)
            ' Only the first matching row is read, and when no row matches the result stays empty.
            If dr.Read() Then returnValue = dr.Item("CTYNAM").ToString
            dr.Close()
            dr.Dispose()
        End If
        Return returnValue
    End Function

    Public Sub LoadNCICCombo(prmComboBox As OBVOTIXComboBox)
        prmComboBox.MaxRecords = 120
        prmComboBox.ColumnHeaders = False
        prmComboBox.MinCharsToActivate = 0
        ' These are column ordinals into the select, so the combo shows column 0 (the upper-cased
        ' name) and returns column 1 (the code).
        prmComboBox.DisplayField = "0"
        prmComboBox.ValueField = "1"
        prmComboBox.LoadFromRecordSource(jmSQLSelectARYCTY, True)
    End Sub
End Class
