Option Strict Off
Imports OBVOTIX.Connection

''' <summary>
''' Holds one party of a case: the case number, litigant type and number, and name. Each instance
''' creates its own DataReader, and Dispose closes it, so JIMSCase disposes every instance it
''' builds.
''' </summary>
Friend Class JIMSLitigants
    Implements IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Created with every instance, including the empty constructor. Dispose is the only code that
    ''' closes it.
    ''' </summary>
    Private adoMASTER As DataReader = New DataReader

    Private propCaseYear As Short
    Private propCaseType As String
    Private propCaseSequence As Integer
    Private propLitigantType As String
    Private propLitigantNum As Short
    Private propLitName As String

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

    Public Property LitigantType As String
        Get
            Return propLitigantType
        End Get
        Set(value As String)
            propLitigantType = value
        End Set
    End Property

    Public Property LitigantNum As Short
        Get
            Return propLitigantNum
        End Get
        Set(value As Short)
            propLitigantNum = value
        End Set
    End Property

    Public Property LitName As String
        Get
            Return propLitName
        End Get
        Set(value As String)
            propLitName = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Keeps only the case number, litigant type, number and name.
    ''' </summary>
    Public Sub New(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmLitType As String, ByVal prmLitNum As Short, ByVal prmLitName As String, prmAttorney As String, prmSuppressRS As String, prmImpound As String)
        propCaseYear = prmCaseYear
        propCaseType = prmCaseType
        propCaseSequence = prmCaseSequence
        propLitigantType = prmLitType
        propLitigantNum = prmLitNum
        propLitName = prmLitName
    End Sub

#Region " IDisposable Support "

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) below.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' The disposedValue guard makes repeat calls do nothing, so the reader is closed only once
    ''' even if Dispose is called twice.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                adoMASTER.Close()
                adoMASTER.Dispose()
                adoMASTER = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

End Class
