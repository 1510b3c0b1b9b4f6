Public Module NumericFunctions

    ''' <summary>
    ''' True when the text is one or more digits and nothing else.
    ''' </summary>
    Public Function IsNumber(ByVal prmText As String) As Boolean
        Return Not String.IsNullOrEmpty(prmText) AndAlso prmText.All(Function(c) Char.IsDigit(c))
    End Function

End Module
