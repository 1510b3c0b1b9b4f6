''' <summary>
''' Reaching the program's support: the address or page goes to the desktop's own opener. Where the
''' machine has none, the user is told where to turn instead.
''' </summary>
Public Module Contact

    Public Const SupportEMail As String = "support@brightwater.example"

    Public Sub SendEMail()
        OpenWithDesktop("mailto:" & SupportEMail, "Please e-mail " & SupportEMail & ".")
    End Sub

    Public Sub GotoWeb(ByVal prmURL As String)
        OpenWithDesktop(prmURL, "Please visit " & prmURL & ".")
    End Sub

    Private Sub OpenWithDesktop(ByVal prmTarget As String, ByVal prmInstead As String)
        Try
            Process.Start(prmTarget)
        Catch ex As Exception
            MessageBox.Show("This computer has no program to open " & prmTarget & "." & vbNewLine & prmInstead, _
                            "PCJIMS Drop Box", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Module
