''' <summary>
''' Sorts case types into the court's kinds of case. Criminal and traffic cases are taken in by the
''' clerk and kept in the criminal master file GALCRT.MASCRM; every other case is in GALCRT.MASCIV.
''' Juvenile cases are civil-filed but carry the state's attorney (MASSA).
''' </summary>
Public Module TypeOfCase

    Public Enum CourtCaseType
        Civil
        ctCircuitCourt
        ctClerkIntakeCriminal
        TorrensCase
    End Enum

    Public Function GetTypeOfCase(ByVal prmCaseType As String) As CourtCaseType
        Select Case prmCaseType.Trim.ToUpper
            Case "CF", "CM", "CC", "DT", "MT", "TR", "T", "OV", "QC", "MX", "CV"
                Return CourtCaseType.ctClerkIntakeCriminal
            Case "J", "JA", "JD", "JV"
                Return CourtCaseType.ctCircuitCourt
            Case "LR"
                Return CourtCaseType.TorrensCase
            Case Else
                Return CourtCaseType.Civil
        End Select
    End Function

    Public Function MasterFileName(ByVal prmCaseType As String) As String
        If GetTypeOfCase(prmCaseType) = CourtCaseType.ctClerkIntakeCriminal Then Return "MASCRM"
        Return "MASCIV"
    End Function

End Module
