' Shows one case's documents, each in its own tab that hosts a PDF viewer. The constructor stores
' the user and case identity. Load appends the formatted case number to the caption and builds Tag
' from the case parts. Each AddDoc call adds one new tab and selects it.
Imports OBVOTIXControls

Friend Class frmDocTabs
    Private CaseYear As Short
    Private CaseType As String
    Private CaseSequence As Integer
    Private UserID As String

    Public Function AddDoc(ByVal prmDocPath As String, ByVal prmDocName As String) As Boolean
        AddTab(prmDocPath, prmDocName)

        ' Returns True unconditionally, so any failure in AddTab surfaces as an exception, not
        ' False.
        Return True
    End Function

    Private Sub AddTab(ByVal DocPath As String, ByVal DocName As String)
        Dim NewTab As New C1.Win.C1Command.C1DockingTabPage

        NewTab.CaptionText = DocName
        NewTab.Text = NewTab.CaptionText
        tabViewer.TabPages.Add(NewTab)

        ' The viewer is later added to SelectedTab, so without this it would land in whichever tab
        ' was selected before.
        tabViewer.SelectedIndex = tabViewer.TabPages.Count - 1

        Dim NewViewer As New JIMASPDFViewer

        NewViewer.DocumentName = DocPath
        NewViewer.DocumentDisplayName = DocName
        NewViewer.UserID = UserID

        NewViewer.IsImagingDoc = False
        NewViewer.AllowFormFill = True
        NewViewer.AllowSave = True
        NewViewer.AllowOpen = False
        NewViewer.AllowPrint = True
        NewViewer.AllowEmail = False

        ' The signature is preloaded only when no signature login is needed for this user.
        If Not DropBoxSubs.SignatureLoginNeeded(UserID) Then
            Using mySig As New SignatureStore
                NewViewer.SignatureFile = mySig.GetSignature(UserID)
            End Using
        End If

        tabViewer.SelectedTab.Controls.Add(NewViewer)
        ' Item(0) is the viewer just added, since the new page starts empty.
        tabViewer.SelectedTab.Controls.Item(0).Dock = DockStyle.Fill
    End Sub

    Private Sub frmDocTabs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = Me.Text & FormatGALNumbers.FormatCaseNumber(CaseYear, CaseType, CaseSequence, Nothing, 0, True)

        ' Example: year 12, type "AB", sequence 7 gives "12AB7".
        Me.Tag = CaseYear.ToString & CaseType & CaseSequence.ToString
    End Sub

    Public Sub New(ByVal prmUserID As String, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UserID = prmUserID
        CaseYear = prmCaseYear
        CaseType = prmCaseType
        CaseSequence = prmCaseSequence

    End Sub

    Private Sub frmDocTabs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmDocTabs_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ScreenPos.SaveScreenPos(Me)
    End Sub
End Class
