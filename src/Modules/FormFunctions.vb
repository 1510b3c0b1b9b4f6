Public Module FormFunctions

    ''' <summary>
    ''' Tells the user what is wrong, then puts the focus on the control that holds the fault.
    ''' </summary>
    Public Sub GiveErrorMessage(ByVal prmControl As Control, ByVal prmMessage As String)
        MessageBox.Show(prmMessage, "PCJIMS Drop Box", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        prmControl.Focus()
        If TypeOf prmControl Is TextBoxBase Then CType(prmControl, TextBoxBase).SelectAll()
    End Sub

    ''' <summary>
    ''' Asked while a form closes. An enabled Save button means unsaved changes: Yes saves through
    ''' the button, No discards them, Cancel keeps the form open. Returns True when the close must be
    ''' cancelled, which is also the case when saving failed and left the button enabled.
    ''' </summary>
    Public Function QuerySave(ByVal prmSaveButton As Button) As Boolean
        If Not prmSaveButton.Enabled Then Return False
        Select Case MessageBox.Show("Do you want to save your changes?", "PCJIMS Drop Box", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                prmSaveButton.PerformClick()
                Return prmSaveButton.Enabled
            Case DialogResult.No
                Return False
            Case Else
                Return True
        End Select
    End Function

End Module
