' The program's data layer (OBVOTIX.Connection), over PostgreSQL: runs one SQL statement at a time on the
' signed-in session (Database.Open) and keeps its rows for reading by column name.
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Namespace Connection

    ''' <summary>
    ''' Connect runs a statement with its ? markers bound by position; a query's rows are then read
    ''' with Read and the Get... members. Each Connect replaces the previous result.
    ''' </summary>
    Public Class DataReader
        Implements IDisposable

        Private rows As New List(Of Object())
        Private columns As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private position As Integer = -1
        Private affected As Integer

        ''' <summary>The rows the last Insert, Update or Delete changed.</summary>
        Public ReadOnly Property RecordsAffected As Integer
            Get
                Return affected
            End Get
        End Property

        ''' <summary>
        ''' The one place where DB2-for-i SQL the program writes is turned into PostgreSQL:
        ''' "FOR UPDATE OF column" becomes FOR UPDATE, and RRN(table), a row's relative record
        ''' number, becomes the row's ordinal position in the table.
        ''' </summary>
        Friend Shared Function ToPostgreSQL(ByVal prmSQL As String) As String
            Dim sql As String = Regex.Replace(prmSQL, "\bFor\s+Update\s+Of\s+\w+(\s*,\s*\w+)*", "For Update", RegexOptions.IgnoreCase)
            Return Regex.Replace(sql, "\bRRN\((\w+\.\w+)\)",
                                 "(Select Count(*) From $1 RRNROW Where RRNROW.ctid <= $1.ctid)", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Runs prmSQL on the signed-in session, binding each ? to the value in the same position
        ''' (String, Short, Integer, Byte(); Nothing is NULL). A row lock that can't be had raises
        ''' RecordLockException.
        ''' </summary>
        Public Sub Connect(ByVal prmSQL As String, ByVal ParamArray prmValues() As Object)
            Close()
            If Database.Current Is Nothing Then Throw New InvalidOperationException("Not signed in to the court database.")
            Using cmd As New OdbcCommand(ToPostgreSQL(prmSQL), Database.Current)
                For Each value As Object In prmValues
                    cmd.Parameters.Add(New OdbcParameter With {.Value = If(value, DBNull.Value)})
                Next
                Try
                    Using rdr As OdbcDataReader = cmd.ExecuteReader()
                        affected = rdr.RecordsAffected
                        For i As Integer = 0 To rdr.FieldCount - 1
                            If Not columns.ContainsKey(rdr.GetName(i)) Then columns.Add(rdr.GetName(i), i)
                        Next
                        While rdr.FieldCount > 0 AndAlso rdr.Read()
                            Dim values(rdr.FieldCount - 1) As Object
                            rdr.GetValues(values)
                            rows.Add(values)
                        End While
                    End Using
                Catch ex As OdbcException When ex.Errors.Count > 0 AndAlso ex.Errors(0).SQLState = "55P03"
                    Throw New RecordLockException("The record is locked by another user.", ex)
                End Try
            End Using
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        ''' <summary>Moves to the next row; False after the last.</summary>
        Public Function Read() As Boolean
            If position < rows.Count Then position += 1
            Return position < rows.Count
        End Function

        ''' <summary>The current row's value in the named column (DBNull.Value for NULL).</summary>
        Default Public ReadOnly Property Item(ByVal prmColumn As String) As Object
            Get
                Return rows(position)(columns(prmColumn))
            End Get
        End Property

        Public Function GetString(ByVal prmColumn As String) As String
            Return Convert.ToString(Item(prmColumn))
        End Function

        Public Function GetInteger(ByVal prmColumn As String) As Integer
            Return CInt(Item(prmColumn))
        End Function

        Public Function GetShort(ByVal prmColumn As String) As Short
            Return CShort(Item(prmColumn))
        End Function

        Public Function GetBytes(ByVal prmColumn As String) As Byte()
            Return CType(Item(prmColumn), Byte())
        End Function

        Public Function IsDBNull(ByVal prmColumn As String) As Boolean
            Return Convert.IsDBNull(Item(prmColumn))
        End Function

        ''' <summary>Frees the current result.</summary>
        Public Sub Close()
            rows.Clear()
            columns.Clear()
            position = -1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
