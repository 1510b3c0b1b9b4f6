''' <summary>
''' Inserts, renames and deletes rows of the GALIMG.IMGFORMIDS table, which link a form ID and form
''' name to a group and an IMGFCID. All calls go through one data reader created with the object and
''' released on disposal, and each method passes its arguments to Connect in the order of its
''' statement's ? markers.
''' </summary>
Friend Class IMGFORMIDS
    Implements IDisposable
    Private disposedValue As Boolean
    Private adoIMGFORMIDS As OBVOTIX.Connection.DataReader
    ''' <summary>
    ''' FORMID and FORMNAME change for every row with the old FORMID in the group, whatever its
    ''' IMGFCID.
    ''' </summary>
    Private Const jmSQLUpdate As String = _
        "Update GALIMG.IMGFORMIDS " & _
        "SET FORMID = ?, FORMNAME = ? " & _
        "Where FORMID = ? AND GRPID = ?"
    Private Const jmSQLInsert As String = _
        "Insert into GALIMG.IMGFORMIDS (FORMID,GRPID,IMGFCID,FORMNAME) " & _
        "VALUES (?,?,?,?)"
    Private Const jmSQLDelete As String = _
        "Delete from GALIMG.IMGFORMIDS " & _
        "WHERE FORMID = ? AND GRPID = ? AND IMGFCID = ?"

    Public Sub Insert(ByVal prmIMGFCID As Integer, _
                      ByVal prmFORMID As String, _
                      ByVal prmFormName As String, _
                      ByVal prmGRPID As String)
        ' Arguments follow the SQL column list, not the method's own parameter order.
        adoIMGFORMIDS.Connect(jmSQLInsert, _
                     prmFORMID, _
                     prmGRPID, _
                     prmIMGFCID, _
                     prmFormName)
    End Sub

    Public Sub Update(ByVal prmNewFORMID As String, _
                      ByVal prmFormName As String, _
                      ByVal prmOldFormID As String, _
                      ByVal prmGRPID As String)
        adoIMGFORMIDS.Connect(jmSQLUpdate, _
                         prmNewFORMID, _
                         prmFormName, _
                         prmOldFormID, _
                         prmGRPID)
    End Sub
    ''' <summary>True when a row was removed.</summary>
    Public Function Delete(ByVal prmIMGFCID As Integer, _
                      ByVal prmFORMID As String, _
                      ByVal prmGRPID As String) As Boolean
        ' All three keys must match for a row to be removed.
        adoIMGFORMIDS.Connect(jmSQLDelete, _
                         prmFORMID, _
                         prmGRPID, _
                         prmIMGFCID)
        ' RecordsAffected is read from the same reader right after the statement runs.
        Return adoIMGFORMIDS.RecordsAffected > 0
    End Function
    Public Sub New()
        adoIMGFORMIDS = New Connection.DataReader
    End Sub
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                adoIMGFORMIDS.Dispose()
            End If
            Me.disposedValue = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
End Class
