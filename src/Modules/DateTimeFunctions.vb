Public Module DateTimeFunctions

    ''' <summary>
    ''' The date written in a numeric format, as a number: 2019-01-15 with "yyyyMMdd" gives 20190115.
    ''' </summary>
    Public Function AsInteger(ByVal prmDate As Date, ByVal prmFormat As String) As Integer
        Return CInt(prmDate.ToString(prmFormat))
    End Function

    Public Function GetDateAsInteger(ByVal prmDate As Date, ByVal prmFormat As String) As Integer
        Return AsInteger(prmDate, prmFormat)
    End Function

    ''' <summary>
    ''' prmInputFormat names the text's format; Nothing reads it as the culture writes dates.
    ''' </summary>
    Public Function GetDateAsInteger(ByVal prmDate As String, ByVal prmInputFormat As String, ByVal prmFormat As String) As Integer
        If String.IsNullOrEmpty(prmInputFormat) Then Return AsInteger(CDate(prmDate), prmFormat)
        Return AsInteger(Date.ParseExact(prmDate, prmInputFormat, Globalization.CultureInfo.CurrentCulture), prmFormat)
    End Function

    ''' <summary>
    ''' A stored date number laid out with prmMask ("####/##/##" turns 20190115 into 2019/01/15) and
    ''' written in prmFormat. Zero, or a number that is no date, gives an empty string unless
    ''' prmRaiseErrors asks for the error.
    ''' </summary>
    Public Function GetIntegerAsDate(ByVal prmDate As Integer, ByVal prmMask As String, ByVal prmFormat As String, ByVal prmRaiseErrors As Boolean) As String
        Dim dteValue As Date
        If Date.TryParseExact(Format(prmDate, prmMask), prmMask.Replace("####", "yyyy").Replace("##/##", "MM/dd"), _
                              Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dteValue) Then
            Return dteValue.ToString(prmFormat)
        End If
        If prmRaiseErrors Then Throw New GALException("Invalid date: " & prmDate)
        Return String.Empty
    End Function

    ''' <summary>
    ''' The time as an HHmm number: 09:05 gives 905 and 14:30 gives 1430.
    ''' </summary>
    Public Function GetTimeShortIntl(ByVal prmTime As DateTime) As Short
        Return CShort(prmTime.Hour * 100 + prmTime.Minute)
    End Function

    ''' <summary>
    ''' An HHmm number written as a time: 905 with "hh:mmtt" gives "09:05AM".
    ''' </summary>
    Public Function GetIntlAsFormattedString(ByVal prmTime As Integer, ByVal prmFormat As String) As String
        Return New DateTime(1, 1, 1, prmTime \ 100, prmTime Mod 100, 0).ToString(prmFormat)
    End Function

End Module
