' Entry points for submitting dropped files: DropFiles passes a collection straight to a
' Submission, while DroppedFile checks a single path before doing so. DroppedFile accepts only
' PDFs that can be opened, requires a valid repository through CheckRepository, and copies the
' file into the private temp folder from GetTempLocation. It then rejects PDFs with neither text
' nor form fields before handing the copy to Submission.DropFile.
Imports System.IO
Imports OBVOTIX.Configuration
Imports OBVOTIX.Imaging.DropBox.Classes
Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.Graphics.Fonts

Friend Module DropFile

    Public Function DropFiles(ByVal prmDoc As Collection, ByVal prmUserID As String, ByVal prmAssign As Boolean, ByRef prmReturnMsg As String) As Boolean
        Dim objSubmit As Submission
        Dim retVal As Boolean

        objSubmit = New Submission
        retVal = objSubmit.DropFiles(prmDoc, prmUserID, prmAssign, prmReturnMsg)
        objSubmit.Dispose()

        Return retVal
    End Function

    Public Function DroppedFile(ByVal prmPath As String, Optional ByVal prmSuppressMsg As Boolean = False, Optional ByRef prmReturnMsg As String = "", Optional ByVal prmAssign As Boolean = False, Optional ByVal prmSecured As Boolean = False) As Boolean
        Dim TempPath As String
        Dim retVal As Boolean = False
        Dim objPDF As DropPDF
        Dim UsrWinID As String
        Dim FileName As String
        Dim objSubmit As Submission

        ' The extension test ignores case, so Report.PDF passes. These first two checks show a
        ' message box even when prmSuppressMsg is True.
        If (Path.GetExtension(prmPath.ToLower()) <> ".pdf") Then
            MsgBox("The dropped file must be a PDF.", , "Wrong file type")

            Return retVal
        ElseIf (FileInUse(prmPath)) Then
            MsgBox("The dropped file is in use and cannot be sent to the Inbox.", , "File in use")

            Return retVal
        ElseIf (Not CheckRepository()) Then
            Return retVal
        Else
            UsrWinID = GetUserWinID()
            'What is the file name unclean, with the correct extension
            FileName = Path.GetFileName(prmPath)

            'Get the path to the temp folder
            TempPath = GetTempLocation() & FileName

            'Create a copy in the temp folder if it is different from what was dropped
            If (File.Exists(prmPath)) And prmPath <> TempPath Then
                ' Overwriting is allowed, so a repeat drop of the same name replaces the earlier
                ' copy; e.g. C:\Scans\Report.pdf is copied to Report.pdf in the temp drop box
                ' subfolder, and a file dropped from that subfolder is used in place.
                File.Copy(prmPath, TempPath, True)
            End If

            objPDF = New DropPDF(TempPath)

            If (Not objPDF.HasFormFields And Not objPDF.HasText) Then
                If (Not prmSuppressMsg) Then
                    MessageBox.Show("The dropped file does not have text or form fields")

                    Return retVal
                Else
                    prmReturnMsg = "The dropped file does not have text or form fields"

                    Return retVal
                End If
            End If

            objSubmit = New Submission

            retVal = objSubmit.DropFile(objPDF, TempPath, UsrWinID, prmSuppressMsg, prmAssign, prmReturnMsg, prmSecured)

            objSubmit.Dispose()

            Return retVal
        End If
    End Function

End Module
