' Lets the user pick one litigant of a court case, with the case number either passed in by the
' caller or typed into CaseNum, and hands the choice back through the public properties. The
' caller sets the properties before showing the form. Load fills CaseNum and calls LoadCase, or,
' when no case year was given, waits for CaseNum_Validating to call it. LoadCase fills the grid
' from the case's litigants. Save copies the first checked row into the litigant properties, while
' Cancel zeroes the case fields, so after closing the caller can read either the chosen litigant
' or a case year of 0.
Imports C1.Win.C1FlexGrid
Imports OBVOTIX.OBVOTIXLibrary
Imports OBVOTIX.OBVOTIXLibrary.DefaultSettings
Imports OBVOTIX.OBVOTIXLibrary.OBVOTIXGlobalFunctions
Imports OBVOTIX.OBVOTIXLibrary.JIMSData
Imports OBVOTIX.OBVOTIXLibrary.OrderDatabaseServer
Friend Class frmCaseLitigant

#Region "Declarations"
    ''' <summary>
    ''' Backing fields for the public properties; they carry the input in and the result out, and
    ''' the case fields are overwritten with CaseNum's values once a case is found.
    ''' </summary>
    Dim propCaseYear As Short
    Dim propCaseType As String
    Dim propCaseSequence As Integer
    Dim propLitigantType As String
    Dim propLitigantNum As Short
    Dim propLitigantName As String
    Dim propDocumentName As String
    Dim propSuppressMsg As Boolean
    ''' <summary>
    ''' Case read by LoadCase; the previous one is disposed before each reload, and the last one is
    ''' disposed on close.
    ''' </summary>
    Dim CourtCase As JIMSCase
    Public Property CaseYear() As Short
        Get
            CaseYear = propCaseYear
        End Get
        Set(ByVal value As Short)
            propCaseYear = value
        End Set
    End Property
    Public Property CaseType() As String
        Get
            CaseType = propCaseType
        End Get
        Set(ByVal value As String)
            propCaseType = value
        End Set
    End Property
    Public Property CaseSequence() As Integer
        Get
            CaseSequence = propCaseSequence
        End Get
        Set(ByVal value As Integer)
            propCaseSequence = value
        End Set
    End Property
    Public Property LitigantType() As String
        Get
            LitigantType = propLitigantType
        End Get
        Set(ByVal value As String)
            propLitigantType = value
        End Set
    End Property
    Public Property LitigantNum() As Short
        Get
            LitigantNum = propLitigantNum
        End Get
        Set(ByVal value As Short)
            propLitigantNum = value
        End Set
    End Property
    Public Property LitigantName() As String
        Get
            LitigantName = propLitigantName
        End Get
        Set(ByVal value As String)
            propLitigantName = value
        End Set
    End Property
    Public Property DocumentName() As String
        Get
            DocumentName = propDocumentName
        End Get
        Set(ByVal value As String)
            propDocumentName = value
        End Set
    End Property
    Public Property SuppressMsg() As Boolean
     Get
      SuppressMsg = propSuppressMsg
     End Get
     Set (ByVal Value As Boolean)
      propSuppressMsg = Value
     End Set
    End Property
#End Region
    ''' <summary>
    ''' Builds the case from the three case fields. When it exists, the fields take CaseNum's values
    ''' and CaseNum is locked, so the grid rows always belong to the stored case number.
    ''' </summary>
    Private Sub LoadCase()
        If CourtCase IsNot Nothing Then CourtCase.Dispose()
        CourtCase = New JIMSCase(propCaseYear, propCaseType, propCaseSequence)
        If CourtCase.JIMSCaseExist Then
            propCaseYear = CaseNum.CaseYear
            propCaseType = CaseNum.CaseType
            propCaseSequence = CaseNum.CaseSequence
            CaseNum.Enabled = False
            ' Each litigant becomes a row with an unchecked SELECT cell followed by type, number
            ' and name.
            For Each Litigant As JIMSLitigants In CourtCase.Litigants
                grd.AddItem(False & vbTab &
                            Litigant.LitigantType & vbTab &
                            Litigant.LitigantNum.ToString & vbTab &
                            Litigant.LitName)
                ' Protects the type-to-name cells of the new row, so only its SELECT box can be
                ' changed.
                grd.ProtectCellRange(grd.Rows.Count - 1, "LITTYPE", grd.Rows.Count - 1, "LitigantName")
            Next
            ' A Torrens case with exactly one litigant gets that row checked and locked, so Save
            ' works without a user pick.
            If TypeOfCase.GetTypeOfCase(propCaseType) = TypeOfCase.CourtCaseType.TorrensCase AndAlso
                CourtCase.Litigants.Count = 1 Then
                grd.CellCheckedBoolean(grd.Rows.Count - 1, "SELECT") = True
                grd.ProtectCell(grd.Rows.Count - 1, "SELECT")
            End If
            ' The grid and Save appear only when at least one data row follows the fixed header
            ' rows; a case with no litigants leaves both hidden.
            If grd.Rows.Count > grd.Rows.Fixed Then
                grd.Visible = True
                btnSave.Enabled = True
            End If
        Else
            MessageBox.Show("The case number does not exist in PCJIMS. Please enter a valid case number.", "Case number not found in PCJIMS.", MessageBoxButtons.OK)
            btnSave.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True and shows a message when no case is loaded (case year 0) or when no grid row is
    ''' checked, which stops btnSave_Click before it reads the grid.
    ''' </summary>
    Private Function ErrorInFields() As Boolean
        If CourtCase.CaseYear = 0 Then
            GiveErrorMessage(CaseNum, "The case number does not exist in PCJIMS.")
            Return True
        Else
            Dim Selected As Boolean = False
            For i = grd.Rows.Fixed To grd.Rows.Count - 1
                If grd.CellCheckedBoolean(i, "SELECT") Then
                    Selected = True
                    Exit For
                End If
            Next
            If Not Selected Then
                grd.DisplayErrorMessage(1,
                                        0,
                                        "A litigant must be selected",
                                        "Error",
                                        False)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Zeroing the case number lets the caller tell a cancel from a save; the litigant fields keep
    ''' whatever they held.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        propCaseYear = 0
        propCaseType = ""
        propCaseSequence = 0
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If ErrorInFields() Then Exit Sub
        ' Only the first checked row is taken, even if several are checked; the loop then stops.
        For i = grd.Rows.Fixed To grd.Rows.Count - 1
            If grd.CellCheckedBoolean(i, "SELECT") Then
                propLitigantType = grd.ItemString(i, "LITTYPE")
                propLitigantNum = grd.ItemShort(i, "LITNUM")
                propLitigantName = grd.ItemString(i, "LITIGANTNAME")
                Exit For
            End If
        Next
        btnSave.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the case only once year, type and sequence are all filled in, then moves focus to the
    ''' grid for the pick.
    ''' </summary>
    Private Sub CaseNum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CaseNum.Validating
        If CaseNum.CaseYear > 0 And CaseNum.CaseType <> "" And CaseNum.CaseSequence > 0 Then
            propCaseYear = CaseNum.CaseYear
            propCaseType = CaseNum.CaseType
            propCaseSequence = CaseNum.CaseSequence
            LoadCase()
            grd.Focus()
        End If
    End Sub

    Private Sub frmCaseLitigant_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    ''' <summary>
    ''' Runs before the form is first shown, so the case passed in is loaded before the user sees
    ''' it.
    ''' </summary>
    Private Sub frmCaseLitigant_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDocPath.Text = propDocumentName
        grd.Visible = False
        ' A litigant type with no litigant number is dropped, so the two input values stay
        ' consistent.
        If propLitigantNum = 0 Then propLitigantType = String.Empty
        If propCaseYear > 0 Then
            lblCaseNum.Text = "Case number:"
            CaseNum.CaseYear = propCaseYear
            CaseNum.CaseType = propCaseType
            CaseNum.CaseSequence = propCaseSequence
            LoadCase()
        Else
            ' SuppressMsg lets the caller skip the prompt while still requiring a typed case
            ' number, as Save stays disabled.
            If Not propSuppressMsg Then
                MessageBox.Show("A case number was not found in the document. Please enter the case number.",
                                "Case number not found in document.",
                                MessageBoxButtons.OK)
            End If
            btnSave.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the form's position, and then disposes the case, which is still set if any LoadCase
    ''' call ran.
    ''' </summary>
    Private Sub frmCaseLitigant_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ScreenPos.SaveScreenPos(Me)
        If CourtCase Is Nothing Then Exit Sub
        CourtCase.Dispose()
    End Sub
End Class
