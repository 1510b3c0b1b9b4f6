<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows a test passes through, as a user would: while the answerer lives, a
''' timer looks for each open modal window (a message box or a dialog form), notes its caption and
''' texts in SeenDialogs, and clicks the first button whose text is one of the answers given.
''' </summary>
Public Module TestSupport

    Public ReadOnly SeenDialogs As New List(Of String)

    Public Function AnswerDialogs(ParamArray prmButtonTexts() As String) As IDisposable
        SeenDialogs.Clear()
        Return New DialogAnswerer(prmButtonTexts)
    End Function

    ''' <summary>
    ''' A window's caption, the text of its controls and, for a message box that draws its text
    ''' itself, the strings it holds.
    ''' </summary>
    Public Function DialogText(ByVal frm As Form) As String
        Dim texts As New List(Of String) From {frm.Text}
        Dim pending As New Stack(Of Control)(frm.Controls.Cast(Of Control))
        Do While pending.Count > 0
            Dim ctl As Control = pending.Pop()
            If Not TypeOf ctl Is Button AndAlso Not String.IsNullOrEmpty(ctl.Text) Then texts.Add(ctl.Text)
            For Each child As Control In ctl.Controls
                pending.Push(child)
            Next
        Loop
        If frm.GetType.Assembly Is GetType(Form).Assembly Then
            For Each fld As Reflection.FieldInfo In frm.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                If fld.FieldType Is GetType(String) AndAlso Not String.IsNullOrEmpty(CStr(fld.GetValue(frm))) Then texts.Add(CStr(fld.GetValue(frm)))
            Next
        End If
        Return String.Join(" | ", texts)
    End Function

    Private Class DialogAnswerer
        Implements IDisposable

        Private WithEvents tmrAnswer As New Timer With {.Interval = 150}
        Private ReadOnly answers() As String

        Public Sub New(ByVal prmAnswers() As String)
            answers = prmAnswers
            tmrAnswer.Start()
        End Sub

        Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
            For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                If frm.Modal AndAlso frm.Visible Then
                    SeenDialogs.Add(DialogText(frm))
                    Dim buttons As List(Of Button) = AllButtons(frm)
                    Dim target As Button = (From answer In answers
                                            From btn In buttons
                                            Where btn.Text.Replace("&", "") = answer
                                            Select btn).FirstOrDefault
                    If target IsNot Nothing Then target.PerformClick() Else frm.Close()
                    Return
                End If
            Next
        End Sub

        Private Function AllButtons(ByVal ctl As Control) As List(Of Button)
            Dim found As New List(Of Button)
            For Each child As Control In ctl.Controls
                If TypeOf child Is Button Then found.Add(CType(child, Button))
                found.AddRange(AllButtons(child))
            Next
            Return found
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            tmrAnswer.Stop()
            tmrAnswer.Dispose()
        End Sub

    End Class

End Module
