''' <summary>
''' Each form's position, size and window state are saved when it closes and restored when it is
''' shown again, kept on a screen that is still there.
''' </summary>
Public Module ScreenPos

    Private Const jmAppName As String = "Talrazo Associates, Ltd\PCJIMSDropBox"

    ''' <summary>
    ''' prmState restores a maximized window (without it, saved bounds are restored in the normal
    ''' state, whatever state the designer gives); prmLocation and prmSize restore the saved bounds;
    ''' prmKeepOnScreen moves the form back onto the nearest screen's working area.
    ''' </summary>
    Public Sub CheckScreenPos(ByVal prmForm As Form, ByVal prmState As Boolean, ByVal prmLocation As Boolean, _
                              ByVal prmSize As Boolean, ByVal prmKeepOnScreen As Boolean)
        Dim strSection As String = "ScreenPos\" & prmForm.Name
        Dim strBounds As String = RegistryFunctions.GetSetting(jmAppName, strSection, "BOUNDS", "")

        If strBounds <> "" AndAlso (Not prmState OrElse prmForm.WindowState = FormWindowState.Normal) Then
            Dim aryBounds() As String = strBounds.Split(","c)
            prmForm.WindowState = FormWindowState.Normal
            If prmLocation Then prmForm.Location = New Point(CInt(aryBounds(0)), CInt(aryBounds(1)))
            If prmSize AndAlso prmForm.FormBorderStyle = FormBorderStyle.Sizable Then
                prmForm.Size = New Size(CInt(aryBounds(2)), CInt(aryBounds(3)))
            End If
        End If
        If prmState AndAlso RegistryFunctions.GetSetting(jmAppName, strSection, "STATE", "") = FormWindowState.Maximized.ToString Then
            prmForm.WindowState = FormWindowState.Maximized
        End If

        If prmKeepOnScreen AndAlso prmForm.WindowState = FormWindowState.Normal Then
            Dim rctArea As Rectangle = Screen.FromRectangle(prmForm.Bounds).WorkingArea
            Dim intLeft As Integer = Math.Max(rctArea.Left, Math.Min(prmForm.Left, rctArea.Right - prmForm.Width))
            Dim intTop As Integer = Math.Max(rctArea.Top, Math.Min(prmForm.Top, rctArea.Bottom - prmForm.Height))
            prmForm.Location = New Point(intLeft, intTop)
        End If
    End Sub

    Public Sub SaveScreenPos(ByVal prmForm As Form)
        Dim strSection As String = "ScreenPos\" & prmForm.Name
        Dim rctBounds As Rectangle = If(prmForm.WindowState = FormWindowState.Normal, prmForm.Bounds, prmForm.RestoreBounds)

        RegistryFunctions.SaveSetting(jmAppName, strSection, "BOUNDS", String.Join(",", rctBounds.X, rctBounds.Y, rctBounds.Width, rctBounds.Height))
        RegistryFunctions.SaveSetting(jmAppName, strSection, "STATE", prmForm.WindowState.ToString)
    End Sub

End Module
