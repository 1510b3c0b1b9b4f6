''' <summary>
''' A text box that takes letters, digits, spaces and punctuation such as - / ' &amp; ( ), but
''' periods only when AllowPeriods is set, and no symbols (+ = &lt; &gt; | ~ ^ $ and the like).
''' CharacterCasing and MaxLength are the text box's own. A FormatString, when set, is applied to
''' the text (as String.Format's format with the text as {0}) when the user leaves the box.
''' </summary>
Public Class OBVOTIXAlphamericBox
    Inherits TextBox

    Public Property AllowPeriods As Boolean
    Public Property FormatString As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal prmContainer As System.ComponentModel.IContainer)
        prmContainer.Add(Me)
    End Sub

    ''' <summary>True when the character may be typed into this box.</summary>
    Friend Function IsAllowed(ByVal prmChar As Char) As Boolean
        If prmChar = "."c Then Return AllowPeriods
        Return Char.IsLetterOrDigit(prmChar) OrElse prmChar = " "c OrElse Char.IsPunctuation(prmChar) OrElse Char.IsControl(prmChar)
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not IsAllowed(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        If Not String.IsNullOrEmpty(FormatString) AndAlso Me.Text <> "" Then
            Me.Text = String.Format(FormatString, Me.Text)
        End If
        MyBase.OnValidated(e)
    End Sub

End Class
