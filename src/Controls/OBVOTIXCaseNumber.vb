Namespace OBVOTIXCaseNumberControls

    ''' <summary>
    ''' A case number typed in one control: the year (four digits), the case type (letters) and the
    ''' sequence (up to six digits), each in its own box. Validating is raised on the control when
    ''' the user leaves it.
    ''' </summary>
    Public Class OBVOTIXCaseNumber
        Inherits UserControl

        Private WithEvents txtYear As TextBox
        Private WithEvents txtType As TextBox
        Private WithEvents txtSequence As TextBox

        ''' <summary>Kept as set: this build's control has no litigant boxes.</summary>
        Public Property ShowLitigantFields As Boolean

        Public Sub New()
            txtYear = New TextBox()
            txtType = New TextBox()
            txtSequence = New TextBox()

            txtYear.MaxLength = 4
            txtType.MaxLength = 2
            txtType.CharacterCasing = CharacterCasing.Upper
            txtSequence.MaxLength = 6
            For Each t As TextBox In New TextBox() {txtYear, txtType, txtSequence}
                t.BorderStyle = BorderStyle.None
                t.TextAlign = HorizontalAlignment.Center
            Next
            txtYear.SetBounds(2, 2, 40, 14)
            txtType.SetBounds(50, 2, 30, 14)
            txtSequence.SetBounds(88, 2, 60, 14)

            Me.Controls.AddRange(New Control() {txtYear, NewDash(42), txtType, NewDash(80), txtSequence})
            Me.BorderStyle = BorderStyle.Fixed3D
            Me.Size = New Size(155, 20)
        End Sub

        Private Function NewDash(ByVal prmLeft As Integer) As Label
            Dim Dash As New Label()
            Dash.Text = "-"
            Dash.TextAlign = ContentAlignment.MiddleCenter
            Dash.SetBounds(prmLeft, 1, 8, 14)
            Return Dash
        End Function

        Public Property CaseYear As Short
            Get
                Return CShort(Val(txtYear.Text))
            End Get
            Set(ByVal value As Short)
                txtYear.Text = If(value > 0, value.ToString(), "")
            End Set
        End Property

        Public Property CaseType As String
            Get
                Return txtType.Text.Trim()
            End Get
            Set(ByVal value As String)
                txtType.Text = If(value, "").Trim().ToUpper()
            End Set
        End Property

        Public Property CaseSequence As Integer
            Get
                Return CInt(Val(txtSequence.Text))
            End Get
            Set(ByVal value As Integer)
                txtSequence.Text = If(value > 0, value.ToString("000000"), "")
            End Set
        End Property

        ''' <summary>The back colour of the three boxes.</summary>
        Public Property TextBackColor As Color
            Get
                Return txtYear.BackColor
            End Get
            Set(ByVal value As Color)
                For Each t As TextBox In New TextBox() {txtYear, txtType, txtSequence}
                    t.BackColor = value
                Next
                Me.BackColor = value
            End Set
        End Property

        ' Year and sequence take digits only, the type letters only.
        Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtYear.KeyPress, txtSequence.KeyPress
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then e.Handled = True
        End Sub

        Private Sub txtType_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtType.KeyPress
            If Not (Char.IsLetter(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then e.Handled = True
        End Sub

        ' A full year moves on to the type, as typing the number straight through expects.
        Private Sub txtYear_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtYear.TextChanged
            If txtYear.Focused AndAlso txtYear.TextLength = txtYear.MaxLength Then txtType.Select()
        End Sub

    End Class

End Namespace
