' Keeps per-document locks as rows in a database table keyed by document path and user ID.
' LockSigQ inserts a row stamped with the GetAS400Date date as eight digits plus a time,
' UnlockSigQ deletes that user's row, and IsLockedSigQ reports whether any row exists for the
' path. ClearUserSigQLocks removes a user's older rows. Each call opens and closes its own
' connection through Using, so nothing is kept between calls.
Imports System

Module LockQ

    Public Sub LockSigQ(ByVal prmDocPath As String, _
                         ByVal prmUserID As String)

        Using objCnn As New Connection.DataReader
            objCnn.Connect("Insert into GALIMG.IMGDBLCK (DOCPATH, USERID, LOCKDATE,LOCKTIME) VALUES (?,?,?,?)", _
                           prmDocPath, prmUserID, DateTimeFunctions.AsInteger(GetAS400DateModule.GetAS400Date, "yyyyMMdd").ToString, _
                           DateTimeFunctions.GetTimeShortIntl(GetAS400DateModule.GetAS400TimeStamp(Nothing)))
        End Using

    End Sub

    Public Sub UnlockSigQ(ByVal prmDocPath As String, _
                         ByVal prmUserID As String)

        Using objCnn As New Connection.DataReader
            objCnn.Connect("Delete from GALIMG.IMGDBLCK WHERE DOCPATH = ? AND USERID = ?", _
                           prmDocPath, prmUserID)
        End Using

    End Sub

    ''' <summary>
    ''' Matches on the path alone, so a lock held by any user counts.
    ''' </summary>
    Public Function IsLockedSigQ(ByVal prmDocPath As String) As Boolean

        Dim bolLocked As Boolean = False

        Using objCnn As New Connection.DataReader
            objCnn.Connect("Select DOCPATH from GALIMG.IMGDBLCK WHERE DOCPATH = ? ", _
                           prmDocPath)
            bolLocked = objCnn.HasRows
        End Using

        Return bolLocked

    End Function

    ''' <summary>
    ''' The threshold is today's date as yyyyMMdd, and the eight-digit form keeps earlier days
    ''' lower. Only this user's rows stamped before today are deleted, so a lock taken earlier today
    ''' survives.
    ''' </summary>
    Public Sub ClearUserSigQLocks(ByVal prmUserID As String)

        ' Clean up any locks older than 1 day
        Dim intLockDateThreshold As Integer = _
            DateTimeFunctions.AsInteger(GetAS400DateModule.GetAS400Date, "yyyyMMdd")

        Using objCnn As New Connection.DataReader
            objCnn.Connect("Delete from GALIMG.IMGDBLCK WHERE USERID = ? and LOCKDATE < ?", _
                           prmUserID, intLockDateThreshold.ToString)
        End Using

    End Sub

End Module
