Public Module FormatGALNumbers

    ''' <summary>
    ''' The case number as the court writes it: 2019, "D", 123 gives "2019-D-000123", or
    ''' "2019D000123" without prmSeparators. A litigant type adds the litigant: "2019-D-000123-D01".
    ''' </summary>
    Public Function FormatCaseNumber(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, _
                                     ByVal prmLitType As String, ByVal prmLitNum As Short, ByVal prmSeparators As Boolean) As String
        Dim strSep As String = If(prmSeparators, "-", "")
        Dim strCaseNum As String = prmCaseYear.ToString("0000") & strSep & If(prmCaseType, "").Trim & strSep & prmCaseSequence.ToString("000000")
        If Not String.IsNullOrEmpty(prmLitType) Then strCaseNum &= strSep & prmLitType.Trim & prmLitNum.ToString("00")
        Return strCaseNum
    End Function

End Module
