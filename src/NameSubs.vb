' Splits and rebuilds personal names written as "Last, First Middle Suffix". ParseName first cuts
' off any alias marker through RemoveAKAIfFound and takes everything before the first comma as the
' last name. It then walks the words after the comma, using GetNameSuffix to spot a generational
' suffix and filling the first and middle names from the other words in order. NameString joins
' the four parts back into the same comma form.
Imports System

Module NameSubs

    ''' <summary>
    ''' Worked example: "SMITH, JOHN A JR" takes its last name from "SMITH", then the words after
    ''' the comma give John to FirstName, A to MiddleName and Jr to NameSuffix. A name without a
    ''' comma becomes all last name, and any words past the middle name are dropped. FullName is
    ''' ByVal, so the alias trimming does not change the caller's string.
    ''' </summary>
    Public Sub ParseName(ByVal FullName As String, ByRef LastName As String, ByRef FirstName As String, _
                        ByRef MiddleName As String, ByRef NameSuffix As String)

        ' Assume Instantiated

        Dim intLoop As Integer
        Dim strTestWord() As String

        FirstName = String.Empty
        MiddleName = String.Empty
        NameSuffix = String.Empty

        RemoveAKAIfFound(FullName)

        ' Parse strFullName into LastName, FirstName, MiddleName
        intLoop = FullName.IndexOf(",")

        If intLoop = -1 Then

            LastName = FullName.ToProperCase.Trim

        Else

            LastName = FullName.Substring(0, intLoop).ToProperCase.Trim
            FirstName = FullName.Substring(intLoop + 1).Trim.ToProperCase

            strTestWord = FirstName.Split(" ")
            FirstName = String.Empty

            For intLoop = 0 To strTestWord.GetUpperBound(0)

                strTestWord(intLoop) = strTestWord(intLoop).Trim
                ' NameSuffix is reset on every word, so a suffix survives only when it is the last
                ' word. The value GetNameSuffix returns is only a test here; the stored suffix is
                ' the word itself passed through ToProperCase.
                NameSuffix = GetNameSuffix(strTestWord(intLoop)).Trim

                If Not String.IsNullOrEmpty(NameSuffix.Trim) Then
                    NameSuffix = strTestWord(intLoop).ToProperCase.Trim
                    strTestWord(intLoop) = ""
                End If

                If String.IsNullOrEmpty(FirstName) Then
                    If String.IsNullOrEmpty(NameSuffix.Trim) Then FirstName = strTestWord(intLoop)
                Else
                    If String.IsNullOrEmpty(MiddleName) And Not String.IsNullOrEmpty(FirstName) Then
                        If String.IsNullOrEmpty(NameSuffix.Trim) Then MiddleName = strTestWord(intLoop)
                    End If
                End If

            Next

            ' Left at Middle name to this time

        End If

    End Sub

    ''' <summary>
    ''' Tries each marker in list order and cuts the name at the first one found, trimming the rest;
    ''' "X, Y AKA Z" becomes "X, Y". The markers include spaces or separators so they match only as
    ''' separate tokens. A match at index 0 is not cut, because only positions above zero count.
    ''' </summary>
    Public Sub RemoveAKAIfFound(ByRef FullName As String)

        Dim intLoop As Integer
        Dim intFound As Integer
        Dim strSearches As String = " AKA | AKA/|A K A|A/K/A|A-K-A| NKA | NKA/|N K A|N/K/A|N-K-A| NDA | NDA/|N D A|N/D/A|N-D-A| DBA | DBA/|D B A|D/B/A|D-B-A"
        Dim strSearchFor() As String = strSearches.Split("|")

        For intLoop = 0 To strSearchFor.GetUpperBound(0)
            intFound = FullName.ToUpper.IndexOf(strSearchFor(intLoop))
            If intFound > 0 Then
                FullName = FullName.Substring(0, intFound).Trim
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns a normalised suffix for a recognised word, or an empty string otherwise: "JUNIOR"
    ''' gives "Jr", and "3RD", "3" and "111" all give "III". A lone "V" or "X" hits a case with no
    ''' body and so returns empty, while "5TH" and "10TH" do map to them.
    ''' </summary>
    Public Function GetNameSuffix(ByVal TestWord As String) As String

        Dim strReturn As String = String.Empty
        Dim strTestWord As String = TestWord.ToUpper

        Select Case strTestWord

            Case "JR", "SR"

                strReturn = TestWord.ToProperCase

            Case "JUNIOR"

                strReturn = "Jr"

            Case "SENIOR"

                strReturn = "Sr"

            Case "V", "X"


            Case "I", "II", "III", "IV", "VI", "VII", "VIII", "IX"

                strReturn = TestWord.ToUpper

            Case "1ST", "1"
                strReturn = "I"
            Case "2ND", "11", "2"
                strReturn = "II"
            Case "3RD", "3"
                strReturn = "III"
            Case "4TH", "4"
                strReturn = "IV"
            Case "5TH", "5"
                strReturn = "V"
            Case "6TH"
                strReturn = "VI"
            Case "7TH"
                strReturn = "VII"
            Case "8TH"
                strReturn = "VIII"
            Case "9TH"
                strReturn = "IX"
            Case "10TH"
                strReturn = "X"
            Case "111"
                strReturn = "III"
            Case "1111"
                strReturn = "IV"
            Case "1V"
                strReturn = "IV"

        End Select

        Return strReturn

    End Function

    ''' <summary>
    ''' Builds "Last, First Middle Suffix" and leaves out empty parts; ("Smith","John","","Jr")
    ''' gives "Smith, John Jr". An empty LastName yields an empty string whatever the other parts
    ''' hold. The other three must not be Nothing, because Trim is called on them.
    ''' </summary>
    Public Function NameString(ByVal LastName As String, ByVal FirstName As String, _
                            ByVal MiddleName As String, ByVal NameSuffix As String) As String

        Dim strReturn As String = String.Empty

        If Not String.IsNullOrEmpty(LastName) Then

            strReturn = LastName.Trim

            If Not String.IsNullOrEmpty(FirstName.Trim) Then strReturn &= ", " & FirstName.Trim
            If Not String.IsNullOrEmpty(MiddleName.Trim) Then strReturn &= " " & MiddleName.Trim
            If Not String.IsNullOrEmpty(NameSuffix.Trim) Then strReturn &= " " & NameSuffix.Trim

        End If

        Return strReturn

    End Function

End Module
