' Helpers around the application's forms. They find and raise an already open window by name, and
' they show the configuration and case-and-litigant dialogs modally, then read the results back
' for the caller.
Imports System
Imports System.Windows.Forms

Module OpenForms

    ''' <summary>
    ''' Compares each form's Name property, restores any minimized match and brings it to the front.
    ''' Every form sharing the name is raised, and True means at least one was found.
    ''' </summary>
    Public Function IsFormOpen(ByVal frmName As String) As Boolean

        Dim bolReturn As Boolean = False

        For Each frm As Form In Application.OpenForms

            If frm.Name = frmName Then
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.BringToFront()
                bolReturn = True
            End If

        Next

        Return bolReturn

    End Function

    ''' <summary>
    ''' The result comes from the stored repository path setting after the dialog closes, not from
    ''' how the dialog was closed. A path saved earlier still yields True even if the dialog is
    ''' cancelled.
    ''' </summary>
    Public Function OpenSystemConfig() As Boolean

        Dim frmSysConfig As New frmSystemConfig

        frmSysConfig.ShowDialog()
        frmSysConfig.Dispose()

        Return (RegistryFunctions.GetSetting("Talrazo Associates, Ltd\PCJIMSDropBox", _
                                                                   "Config", _
                                                                   "REPOSITORYPATH", _
                                                                   "") <> "")

    End Function

    ''' <summary>
    ''' The ByRef values seed the dialog and are overwritten with its results even when the function
    ''' returns False. True requires a positive year, sequence and litigant number plus non-blank
    ''' case and litigant types. And evaluates every operand, so the dialog must hand back
    ''' non-Nothing strings.
    ''' </summary>
    Public Function CaseAndLitigant(ByRef prmCaseYear As Short, ByRef prmCaseType As String, _
                                    ByRef prmCaseSequence As Integer, _
                                    ByRef prmLitigantType As String, _
                                    ByRef prmLitigantNum As Short, _
                                    ByRef prmLitigantName As String, _
                                    ByVal prmDocName As String, _
                                    Optional ByVal prmSuppressMsg As Boolean = False) As Boolean

        Dim bolReturn As Boolean = False
        Dim frmCL As frmCaseLitigant = New frmCaseLitigant

        frmCL.CaseYear = prmCaseYear
        frmCL.CaseType = prmCaseType
        frmCL.CaseSequence = prmCaseSequence
        frmCL.DocumentName = prmDocName
        frmCL.SuppressMsg = prmSuppressMsg

        frmCL.ShowDialog()

        prmCaseYear = frmCL.CaseYear
        prmCaseType = frmCL.CaseType
        prmCaseSequence = frmCL.CaseSequence
        prmLitigantType = frmCL.LitigantType
        prmLitigantNum = frmCL.LitigantNum
        prmLitigantName = frmCL.LitigantName
        frmCL.Dispose()

        If prmCaseYear > 0 And prmCaseType.Trim <> "" And prmCaseSequence > 0 And _
            prmLitigantNum > 0 And prmLitigantType.Trim <> "" Then
            bolReturn = True
        End If
        
        Return bolReturn

    End Function


    End Module
