Option Strict Off
Imports OBVOTIX.Connection

''' <summary>
''' Loads one court case's parties in its constructor, one JIMSLitigants per row read. Case-level
''' fields such as close date, filed date, subtype and state's attorney come from those same rows.
''' Type "W" cases read the TESTAT table. Every other type reads the master table chosen by
''' TypeOfCase, using the SQL built by GetSQLSelect and GetJIMSAllCaseLitigantsSQL.
''' </summary>
Class JIMSCase
    Implements IDisposable

    Private DisposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' One reader shared by the constructor and both CaseExists overloads. Dispose closes and
    ''' releases it.
    ''' </summary>
    Private adoMASTER As New DataReader
    Private propCaseYear As Short
    Private propCaseType As String
    Private propCaseSequence As Integer
    ''' <summary>
    ''' When set, replaces the default column list but still gets the From clause appended by
    ''' GetSQLSelect.
    ''' </summary>
    Private propSelectStmt As String
    ''' <summary>
    ''' When set, replaces both the case-number filter and the litigant-type exclusion, and is
    ''' appended with no separator.
    ''' </summary>
    Private propWhereClause As String
    Private propOrderByClause As String
    Private propSubType As Short
    Private propCloseDate As String
    Private propStatesAttorney As String
    ''' <summary>
    ''' Set True by the constructor as soon as one row is read. Stays False when the case has no
    ''' rows.
    ''' </summary>
    Private propJIMSCaseExist As Boolean = False

    Private propLitigants As List(Of JIMSLitigants)
    Private propFiledDate As String
    Private propSubSecFlg As String
    Private propSubImp As String

    ''' <summary>
    ''' Has no From clause. GetSQLSelect adds ",MASSA" for circuit-court cases and then the table
    ''' name.
    ''' </summary>
    Const jmSQLSelectJIMSCase As String = "Select MASYER,MASTYP,MASSEQ,MASLTP,MASLIT,MASNAM,MASSUB,MASIMP,MASSUP,MASATY,MASCDT,MASFDT"
    ''' <summary>
    ''' The three ? markers are bound in order to year, type and sequence by the constructor.
    ''' </summary>
    Const jmSQLSelectWillsCase As String = "Select TESYER,TESTYP,TESSEQ,TESLTP,TESLIT,TESTOR,TESIMGCAS From GALCRT.TESTAT WHERE TESYER = ? And TESTYP = ? And TESSEQ = ?"

    Public Property CaseYear As Short
        Get
            Return propCaseYear
        End Get
        Set(value As Short)
            propCaseYear = value
        End Set
    End Property

    Public Property CaseType As String
        Get
            Return propCaseType
        End Get
        Set(value As String)
            propCaseType = value
        End Set
    End Property

    Public Property CaseSequence As Integer
        Get
            Return propCaseSequence
        End Get
        Set(value As Integer)
            propCaseSequence = value
        End Set
    End Property

    Public Property SelectStmt As String
        Get
            Return propSelectStmt
        End Get
        Set(value As String)
            propSelectStmt = value
        End Set
    End Property

    Public Property WhereClause As String
        Get
            Return propWhereClause
        End Get
        Set(value As String)
            propWhereClause = value
        End Set
    End Property

    Public Property OrderByClause As String
        Get
            Return propOrderByClause
        End Get
        Set(value As String)
            propOrderByClause = value
        End Set
    End Property

    Public Property SubType As Short
        Get
            Return propSubType
        End Get
        Set(value As Short)
            propSubType = value
        End Set
    End Property

    Public Property CloseDate As String
        Get
            Return propCloseDate
        End Get
        Set(value As String)
            propCloseDate = value
        End Set
    End Property

    Public Property StatesAttorney As String
        Get
            Return propStatesAttorney
        End Get
        Set(value As String)
            ' Trims on assignment, so assigning Nothing raises an error.
            propStatesAttorney = value.Trim
        End Set
    End Property

    Public Property JIMSCaseExist As Boolean
        Get
            Return propJIMSCaseExist
        End Get
        Set(value As Boolean)
            propJIMSCaseExist = value
        End Set
    End Property

    Public Property Litigants As List(Of JIMSLitigants)
        Get
            Return propLitigants
        End Get
        Set(value As List(Of JIMSLitigants))
            propLitigants = value
        End Set
    End Property

    Public Property FiledDate As String
        Get
            Return propFiledDate
        End Get
        Set(value As String)
            propFiledDate = value
        End Set
    End Property

    Public ReadOnly Property SubSecFlg As String
        Get
            Return propSubSecFlg
        End Get
    End Property

    Public ReadOnly Property SubImp As String
        Get
            Return propSubImp
        End Get
    End Property

#Region " IDisposable Support "

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) below.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Both the circuit-court column and the table name depend on propCaseType, so it must be set
    ''' before this is called. A custom SelectStmt skips the ",MASSA" column.
    ''' </summary>
    Private Function GetSQLSelect() As String
        Dim strSQLSelect As String
        If String.IsNullOrEmpty(propSelectStmt) Then
            strSQLSelect = jmSQLSelectJIMSCase
            If TypeOfCase.GetTypeOfCase(propCaseType) = TypeOfCase.CourtCaseType.ctCircuitCourt Then strSQLSelect &= ",MASSA"
        Else
            strSQLSelect = propSelectStmt
        End If
        strSQLSelect &= " From GALCRT." & TypeOfCase.MasterFileName(propCaseType)
        GetSQLSelect = strSQLSelect
    End Function

    ''' <summary>
    ''' Builds the party query from the instance's properties. With no WhereClause it filters on the
    ''' case number and leaves out litigant types GL, ID, IP and NL. OrderByClause is appended as
    ''' written, so it needs its own leading space.
    ''' </summary>
    Public Function GetJIMSAllCaseLitigantsSQL() As String
        Dim strSQL As String = GetSQLSelect()
        If String.IsNullOrEmpty(propWhereClause) Then
            strSQL &= SQLFixes.GetCaseNumberSQL("MAS", propCaseYear, propCaseType, propCaseSequence, Nothing, 0)
            strSQL &= " and MASLTP NOT IN('GL','ID','IP','NL')"
        Else
            strSQL &= propWhereClause
        End If
        If String.IsNullOrEmpty(propOrderByClause) = False Then strSQL &= propOrderByClause
        GetJIMSAllCaseLitigantsSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets propCaseType because GetSQLSelect reads it; the case year and sequence properties are
    ''' left unchanged. The where and order clauses work as in the overload above.
    ''' </summary>
    Public Function GetJIMSAllCaseLitigantsSQL(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, Optional ByVal prmWhereClause As String = "", Optional ByVal prmOrderByClause As String = "") As String
        propCaseType = prmCaseType
        Dim strSQL As String = GetSQLSelect()
        If String.IsNullOrEmpty(prmWhereClause) Then
            strSQL &= SQLFixes.GetCaseNumberSQL("MAS", prmCaseYear, prmCaseType, prmCaseSequence, Nothing, 0)
            strSQL &= " and MASLTP NOT IN('GL','ID','IP','NL')"
        Else
            strSQL &= prmWhereClause
        End If
        If String.IsNullOrEmpty(prmOrderByClause) = False Then strSQL &= prmOrderByClause
        GetJIMSAllCaseLitigantsSQL = strSQL
    End Function

    ''' <summary>
    ''' True when the master table has at least one row for the case number. The shared reader stays
    ''' connected to that query.
    ''' </summary>
    Public Function CaseExists(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer) As Boolean
        Dim strCaseNumberSQL As String = "Select MASYER,MASTYP,MASSEQ From GALCRT." & TypeOfCase.MasterFileName(prmCaseType) & " " & SQLFixes.GetCaseNumberSQL("MAS", prmCaseYear, prmCaseType, prmCaseSequence, Nothing, 0)
        adoMASTER.Connect(strCaseNumberSQL)
        CaseExists = adoMASTER.HasRows
    End Function

    ''' <summary>
    ''' Narrows the check to a single party by passing the litigant type and sequence into the
    ''' case-number filter.
    ''' </summary>
    Public Function CaseExists(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmLitigantType As String, ByVal prmLitigantSequence As Short) As Boolean
        Dim strCaseNumberSQL As String = "Select MASYER,MASTYP,MASSEQ From GALCRT." & TypeOfCase.MasterFileName(prmCaseType) & " " & SQLFixes.GetCaseNumberSQL("MAS", prmCaseYear, prmCaseType, prmCaseSequence, prmLitigantType, prmLitigantSequence)
        adoMASTER.Connect(strCaseNumberSQL)
        CaseExists = adoMASTER.HasRows
    End Function

    ''' <summary>
    ''' Leaves Litigants as Nothing and runs no query.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Runs the query at construction. A case with no rows leaves an empty Litigants list and
    ''' JIMSCaseExist False.
    ''' </summary>
    Public Sub New(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer)
        propLitigants = New List(Of JIMSLitigants)
        propCaseYear = prmCaseYear
        propCaseType = prmCaseType
        propCaseSequence = prmCaseSequence

        If propCaseType = "W" Then
            adoMASTER.Connect(jmSQLSelectWillsCase, propCaseYear, propCaseType, propCaseSequence)
        Else
            adoMASTER.Connect(Me.GetJIMSAllCaseLitigantsSQL())
        End If
        ' Each row adds one litigant. Case-level fields are overwritten on every row, so they end
        ' up holding the last row's values.
        Do Until adoMASTER.Read = False    'Build picklist of parties from JIMS 
            propJIMSCaseExist = True  '11/17/2010 To identify JIMS case existing 
            Dim objNewLitigant As JIMSLitigants
            If propCaseType = "W" Then
                ' Wills rows have no attorney, suppress or impound columns, so empty strings are
                ' passed for them.
                objNewLitigant = New JIMSLitigants(prmCaseYear, prmCaseType, prmCaseSequence, adoMASTER.GetString("TESLTP"), adoMASTER.GetShort("TESLIT"), adoMASTER.GetString("TESTOR"), "", "", "")
                propLitigants.Add(objNewLitigant)
            Else
                ' CInt on the raw column value means a null date column raises an error here.
                propCloseDate = DateTimeFunctions.GetIntegerAsDate(CInt(adoMASTER("MASCDT")), "####/##/##", "MM/dd/yyyy", False)  '====================================  '4/15/2008 Special for Judges
                propFiledDate = DateTimeFunctions.GetIntegerAsDate(CInt(adoMASTER("MASFDT")), "####/##/##", "MM/dd/yyyy", False)  '====================================  '4/15/2008 Special for Judges
                propSubType = adoMASTER.GetShort("MASSUB")
                ' Reads MASSA only for circuit-court cases, matching the column GetSQLSelect adds
                ' only for them.
                If TypeOfCase.GetTypeOfCase(prmCaseType) = TypeOfCase.CourtCaseType.ctCircuitCourt Then
                    propStatesAttorney = adoMASTER.GetString("MASSA")
                End If
                objNewLitigant = New JIMSLitigants(prmCaseYear, prmCaseType, prmCaseSequence, adoMASTER.GetString("MASLTP"), adoMASTER.GetShort("MASLIT"), adoMASTER.GetString("MASNAM"), adoMASTER.GetString("MASATY"), adoMASTER.GetString("MASSUP"), adoMASTER.GetString("MASIMP"))
                propLitigants.Add(objNewLitigant)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Disposes every litigant before the list is dropped, because each one holds its own reader.
    ''' Then closes the shared reader.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                If propLitigants IsNot Nothing Then
                    For i As Integer = 0 To propLitigants.Count - 1
                        propLitigants(i).Dispose()
                        propLitigants(i) = Nothing
                    Next
                    propLitigants.Clear()
                    propLitigants = Nothing
                End If

                adoMASTER.Close()
                adoMASTER.Dispose()
                adoMASTER = Nothing
            End If
        End If
        Me.DisposedValue = True
    End Sub

End Class
