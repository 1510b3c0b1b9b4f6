Public Module SQLFixes

    ''' <summary>
    ''' The where clause that picks one case, and one litigant when prmLitType is given, from a
    ''' table whose columns start with prmPrefix: ("MAS", 2019, "D", 123, Nothing, 0) gives
    ''' " Where MASYER = 2019 And MASTYP = 'D' And MASSEQ = 123". Callers append " and ..." to it.
    ''' </summary>
    Public Function GetCaseNumberSQL(ByVal prmPrefix As String, ByVal prmCaseYear As Short, ByVal prmCaseType As String, _
                                     ByVal prmCaseSequence As Integer, ByVal prmLitType As String, ByVal prmLitNum As Short) As String
        Dim strSQL As String = " Where " & prmPrefix & "YER = " & prmCaseYear & " And " & _
                               prmPrefix & "TYP = '" & prmCaseType.Replace("'", "''") & "' And " & _
                               prmPrefix & "SEQ = " & prmCaseSequence
        If Not String.IsNullOrEmpty(prmLitType) Then
            strSQL &= " And " & prmPrefix & "LTP = '" & prmLitType.Replace("'", "''") & "' And " & prmPrefix & "LIT = " & prmLitNum
        End If
        Return strSQL
    End Function

End Module
