Imports OBVOTIX.Connection
Imports OBVOTIX.IMGFORMIDS
''' <summary>
''' Adds or edits one form ID and name under a filing code, scoped to the user's group.
''' </summary>
Friend Class frmEditFormIDs
    Private ado As DataReader
    Private FormIDs As IMGFORMIDS
    Private propFilingCode As String
    Private propFormID As String
    Private propIMGFCID As Integer
    Private propDocName As String
    Private propFormIDModified As Boolean

    ' EditMode denotes if we are adding or editing a record. If
    ' we are editing, only one record is passed to this form.
    Private EditMode As Boolean
    Private OldFormID As String

    Public Sub New()
        ' Call is required by Windows Form designer
        InitializeComponent()
        ' Add code after InitializeComponent() here
    End Sub

    Public Property FilingCode() As String
        Get
            Return propFilingCode
        End Get
        Set(ByVal Value As String)
            propFilingCode = Value
        End Set
    End Property

    Public Property FormID() As String
        Get
            Return propFormID
        End Get
        Set(ByVal Value As String)
            propFormID = Value
        End Set
    End Property

    Public Property IMGFCID() As Integer
        Get
            Return propIMGFCID
        End Get
        Set(ByVal Value As Integer)
            propIMGFCID = Value
        End Set
    End Property

    Public Property DocName() As String
        Get
            Return propDocName
        End Get
        Set(ByVal Value As String)
            propDocName = Value
        End Set
    End Property

    Public ReadOnly Property FormIDModified() As Boolean
        Get
            Return propFormIDModified
        End Get
    End Property

    ' Only unique form IDs at the filing type level.
    Private Function IsFormIDUnique(ByVal prmFormID As String) As Boolean
        Dim Unique As Boolean = True
        Dim BaseFormID As String = prmFormID
        ' The base ID is the part before the first period, so "AB.2" gives "AB"; a leading period
        ' keeps the whole ID as the base.
        Dim dotPos As Integer = prmFormID.IndexOf(".")
        If dotPos > 0 Then BaseFormID = prmFormID.Substring(0, dotPos)
        ' LIKE only narrows the rows and the loop decides. The record's own IMGFCID is excluded,
        ' and single quotes are doubled to fit the SQL literal.
        ado.Connect("Select FORMID from GALIMG.IMGFORMIDS where GRPID = '" & Replace(DropBoxSubs.UserGrp, "'", "''") & "' and IMGFCID <> " & CStr(propIMGFCID) & " and FORMID LIKE '%" & Replace(BaseFormID, "'", "''") & "%'")
        If ado.HasRows Then
            While ado.Read()
                Dim FormID As String = ado.GetString("FORMID")
                ' A conflict is an exact match or a stored ID whose base matches, so "AB.2"
                ' clashes with a stored "AB.1" or "AB", while a stored "XAB" found by LIKE does not.
                If FormID = prmFormID Then
                    Unique = False
                    Exit While
                End If
                dotPos = FormID.IndexOf(".")
                If dotPos > 0 Then
                    FormID = FormID.Substring(0, dotPos)
                End If
                If FormID = BaseFormID Then
                    Unique = False
                    Exit While
                End If
            End While
        End If
        Return Unique
    End Function

    Private Function ErrorInFields() As Boolean
        Dim strFormID As String = txtFormID.Text

        ' Uniqueness is checked first, so only one error is reported at a time.
        If Not IsFormIDUnique(strFormID) Then
            ' Check the new form ID against the existing ones.
            FormFunctions.GiveErrorMessage(txtFormID, "Another filing type already uses this form ID")
            Return True
        ElseIf String.IsNullOrEmpty(txtDocName.Text.Trim) Then
            FormFunctions.GiveErrorMessage(txtDocName, "Form name cannot be blank")
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not ErrorInFields() Then
            ' Save is disabled before Close, since the Closing handler passes this button to
            ' QuerySave, whose result can cancel the close.
            btnSave.Enabled = False
            propFormID = txtFormID.Text
            propDocName = txtDocName.Text
            If EditMode Then
                ' OldFormID is passed along with the new value because the form ID itself may have
                ' been edited.
                FormIDs.Update(propFormID, propDocName, OldFormID, DropBoxSubs.UserGrp)
            Else
                FormIDs.Insert(propIMGFCID, propFormID, propDocName, DropBoxSubs.UserGrp)
            End If
            Close()
        End If
    End Sub

    Private Sub txtFormID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormID.TextChanged
        propFormIDModified = True
        btnSave.Enabled = True
    End Sub

    Private Sub txtDocName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDocName.TextChanged
        propFormIDModified = True
        btnSave.Enabled = True
    End Sub

    Private Sub frmEditFormIDs_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmEditFormIDs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ado = New OBVOTIX.Connection.DataReader()
        FormIDs = New IMGFORMIDS()
        EditMode = False

        dlblFilingType.Text = propFilingCode

        ' Edit mode applies only when the caller set FormID before the form loaded; Nothing or
        ' empty means a new record.
        If Not String.IsNullOrEmpty(propFormID) Then
            EditMode = True
            txtFormID.Text = propFormID
            txtDocName.Text = propDocName
            OldFormID = propFormID
        End If

        ' This has to follow the text assignments, which raise TextChanged, set FormIDModified
        ' and enable Save, or an edited record would open modified with Save already enabled.
        propFormIDModified = False
        btnSave.Enabled = False
    End Sub

    Private Sub frmEditFormIDs_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = FormFunctions.QuerySave(btnSave)
    End Sub

    Private Sub frmEditFormIDs_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ado.Dispose()
        FormIDs.Dispose()
        ScreenPos.SaveScreenPos(Me)
    End Sub

End Class
