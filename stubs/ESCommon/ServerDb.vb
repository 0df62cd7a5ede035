' Stand-in for the application server's database: one SQLite file per database name, found
' through the site's settings. An empty name means the setting "DB"; a relative path is taken
' against the application's base folder (the web root under the host). A file that does not
' exist (any longer) is created from the SQL resources ServerDb.*.sql, applied in name order.
' Each file has one connection in the process, shared by every accessor on it.
Imports System.Configuration
Imports System.IO

Public Class ServerDb
    Private Shared ReadOnly mOpen As New Dictionary(Of String, zenvoRia.cConnection)(StringComparer.OrdinalIgnoreCase)

    ' The name a connection state keeps: db, or the setting DB when db is empty.
    Public Shared Function Name(ByVal db As String) As String
        If String.IsNullOrEmpty(db) Then db = ConfigurationManager.AppSettings("DB")
        If String.IsNullOrEmpty(db) Then Throw New ConfigurationErrorsException("The setting DB names no server database.")
        Return db
    End Function

    ' The full path of the database file that db names.
    Public Shared Function Resolve(ByVal db As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name(db).Replace("\"c, Path.DirectorySeparatorChar)))
    End Function

    ' An accessor (? parameters by position) on the server database of a connection state.
    Public Shared Function Open(ByVal state As CESType_ConnState) As IDBAccessor
        Return Open(state.db)
    End Function

    Public Shared Function Open(ByVal db As String) As IDBAccessor
        Dim file = Resolve(db)
        SyncLock mOpen
            Dim cn As zenvoRia.cConnection = Nothing
            Dim isNew = Not IO.File.Exists(file)
            If Not mOpen.TryGetValue(file, cn) Or isNew Then
                If cn IsNot Nothing Then cn.Cancel()
                If isNew Then Directory.CreateDirectory(Path.GetDirectoryName(file))
                cn = New zenvoRia.cConnection
                cn.CreateNewDB(file)
                If isNew Then
                    Try
                        Create(cn)
                    Catch
                        cn.Cancel()
                        IO.File.Delete(file)
                        Throw
                    End Try
                End If
                mOpen(file) = cn
            End If
            Return New DBA_Local(cn)
        End SyncLock
    End Function

    ' Positional ? parameters for an accessor: index 0 unused, then the values in order.
    Public Shared Function P(ByVal ParamArray values() As Object) As CESType_dbCol()
        Dim cols(values.Length) As CESType_dbCol
        For i = 0 To values.Length - 1
            cols(i + 1).Value = values(i)
        Next
        Return cols
    End Function

    Private Shared Sub Create(ByVal cn As zenvoRia.cConnection)
        Dim asm = GetType(ServerDb).Assembly
        Dim names = asm.GetManifestResourceNames().Where(Function(n) n.StartsWith("ServerDb.") AndAlso n.EndsWith(".sql")).OrderBy(Function(n) n, StringComparer.Ordinal)
        cn.BeginTrans()
        For Each n In names
            Using rd As New StreamReader(asm.GetManifestResourceStream(n))
                cn.Execute(rd.ReadToEnd())
            End Using
        Next
        cn.CommitTrans()
    End Sub
End Class
