Public Module StringExtensions

    ''' <summary>
    ''' "JOHN SMITH" gives "John Smith".
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToProperCase(ByVal prmText As String) As String
        Return StrConv(prmText, VbStrConv.ProperCase)
    End Function

End Module
