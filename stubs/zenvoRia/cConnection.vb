' Stand-in for the zenvoRia engine's cConnection: a SQLite database through Mono.Data.Sqlite,
' ":memory:" (or no name) in memory, ? parameters bound by position, nested transactions
' (BEGIN, then SAVEPOINTs) counted in TransactionStackCounter.
Imports Mono.Data.Sqlite

Public Class cConnection
    Private cn As SqliteConnection
    Private m_affected As Integer
    Private m_depth As Integer

    Public Function CreateNewDB(Optional ByVal FileName As String = ":memory:", Optional ByVal EncrKey As String = Nothing, Optional ByVal EnableVBFunctions As Boolean = True) As Boolean
        If String.IsNullOrEmpty(FileName) Then FileName = ":memory:"
        Cancel()
        cn = New SqliteConnection("Data Source=" & FileName)
        cn.Open()
        Return True
    End Function

    ' Runs one statement; a failure throws. Params bind to the ? marks in order.
    Public Function Execute(ByVal SQL As String, Optional ByVal Params As Object() = Nothing) As Boolean
        SyncLock Me
            Using cmd = Command(SQL, Params)
                m_affected = cmd.ExecuteNonQuery()
            End Using
        End SyncLock
        Return True
    End Function

    ' Rows changed by the last Execute.
    Public ReadOnly Property AffectedRows() As Integer
        Get
            Return m_affected
        End Get
    End Property

    Public Function OpenRecordset(ByVal SQL As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Params As Object() = Nothing) As cRecordset
        SyncLock Me
            Using cmd = Command(SQL, Params), rd = cmd.ExecuteReader()
                Return New cRecordset(rd)
            End Using
        End SyncLock
    End Function

    Public Sub BeginTrans(Optional ByVal SavePointName As String = Nothing)
        Execute(If(m_depth = 0, "BEGIN", "SAVEPOINT sp" & m_depth))
        m_depth += 1
    End Sub

    Public Sub CommitTrans(Optional ByVal SavePointName As String = Nothing)
        If m_depth = 0 Then Exit Sub
        m_depth -= 1
        Execute(If(m_depth = 0, "COMMIT", "RELEASE sp" & m_depth))
    End Sub

    Public Sub RollbackTrans(Optional ByVal ToSavePointName As String = Nothing, Optional ByVal ReUseSavePointForNewAttempts As Boolean = False)
        If m_depth = 0 Then Exit Sub
        m_depth -= 1
        Execute(If(m_depth = 0, "ROLLBACK", "ROLLBACK TO sp" & m_depth & "; RELEASE sp" & m_depth))
    End Sub

    ' Open transaction levels: 0 when none is open.
    Public ReadOnly Property TransactionStackCounter() As Integer
        Get
            Return m_depth
        End Get
    End Property

    ' Ends the connection; an in-memory database goes with it.
    Public Sub Cancel()
        If cn IsNot Nothing Then cn.Dispose()
        cn = Nothing
        m_depth = 0
    End Sub

    Private Function Command(ByVal SQL As String, ByVal Params As Object()) As SqliteCommand
        Dim cmd As New SqliteCommand(SQL, cn)
        If Params IsNot Nothing Then
            For Each p In Params
                cmd.Parameters.Add(New SqliteParameter With {.Value = If(p Is Nothing, DBNull.Value, p)})
            Next
        End If
        Return cmd
    End Function
End Class
