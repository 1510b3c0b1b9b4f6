' The program's own tab control (the OBVOTIX library's, not held by the first commit), written
' anew for this build on the C1DockingTab stand-in (stubs/C1).
Public Class OBVOTIXTab
    Inherits C1.Win.C1Command.C1DockingTab

    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

    Private propRememberLastTab As Boolean

    ''' <summary>
    ''' When set, each tab the user selects is saved in the settings (section "LastTab\" and the
    ''' form's name, key the control's name), and LoadLastTab selects it again.
    ''' </summary>
    Public Property RememberLastTab() As Boolean
        Get
            Return propRememberLastTab
        End Get
        Set(ByVal value As Boolean)
            propRememberLastTab = value
        End Set
    End Property

    Private ReadOnly Property SettingSection() As String
        Get
            Return "LastTab\" & If(FindForm() Is Nothing, "", FindForm().Name)
        End Get
    End Property

    ''' <summary>
    ''' Selects the tab saved last for this form, when RememberLastTab is set and that tab exists.
    ''' </summary>
    Public Sub LoadLastTab()
        Dim intTab As Integer

        If Not propRememberLastTab Then Exit Sub
        intTab = CInt(Val(RegistryFunctions.GetSetting(jmAppName, SettingSection, Name, CStr(SelectedIndex))))
        If intTab >= 0 AndAlso intTab < TabPages.Count Then SelectedIndex = intTab
    End Sub

    ''' <summary>
    ''' Saves only the user's choices on a shown control: not the designer's setting, and not the
    ''' changes made while the control is being disposed.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If propRememberLastTab AndAlso Created AndAlso Not Disposing AndAlso Not IsDisposed AndAlso SelectedIndex >= 0 Then
            RegistryFunctions.SaveSetting(jmAppName, SettingSection, Name, CStr(SelectedIndex))
        End If
    End Sub

End Class
