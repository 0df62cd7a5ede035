' Stand-in for CoDBCommonLib, the product's data-access COM library: IDBAccessor over SQLite.
' Conditions and values come from cESParams; SQL text reaches SQLite with ? markers bound by
' position. Writes open a transaction that CommitTrans ends.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Enum IDBMSTypeEnum
    SQLITE = 0
    MS_ACCESS = 1
End Enum

Public Class IDBAccessorCreator
    Public Function CreateAccessor(server As String, port As Integer, db As String, token As String) As IDBAccessor
        Return New IDBAccessor(db, IDBMSTypeEnum.SQLITE)
    End Function

    Public Function CreateAccessor_Local(key As String, fileName As String) As IDBAccessor
        Return New IDBAccessor(fileName, IDBMSTypeEnum.MS_ACCESS)
    End Function
End Class

Public Class cDBAccessorCreator
    Inherits IDBAccessorCreator
End Class

Public Class IDBAccessor
    Private m_conn As SqliteConnection
    Private m_tx As SqliteTransaction
    Public ReadOnly Property DBMSType As IDBMSTypeEnum
    Public Property errNumber As Integer
    Public Property errDescription As String = ""

    Friend Sub New(file As String, kind As IDBMSTypeEnum)
        DBMSType = kind
        m_conn = New SqliteConnection("Data Source=" & file & ";Version=3;")
        m_conn.Open()
        Run("PRAGMA busy_timeout = 5000", Nothing, False)
    End Sub

    Public Function SelectTable(table As String, fields As String, params As cESParams, Optional orderBy As String = "", Optional a As String = "", Optional b As String = "") As IESRecordset
        Dim vals As New List(Of Object)
        Dim sql As String = "SELECT " & If(String.IsNullOrEmpty(fields), "*", fields) & " FROM " & table & Where(params, vals)
        If Not String.IsNullOrEmpty(orderBy) Then sql &= " ORDER BY " & orderBy
        Return Query(sql, vals)
    End Function

    Public Function ExecQuery(sql As String, params As cESParams, Optional a As String = "") As IESRecordset
        Dim vals As New List(Of Object)
        Return Query(Bind(sql, params, vals), vals)
    End Function

    Public Function CommitQuery(sql As String, params As cESParams, a As String, b As Boolean, c As Boolean, d As Boolean) As IESRecordset
        Return ExecQuery(sql, params)
    End Function

    ' A T-SQL stored-procedure batch ("Exec [name] ...") stores its named arguments as one row
    ' of the table named after the procedure; other SQL runs as given.
    Public Function ExecSql(sql As String, params As cESParams, Optional a As String = "", Optional b As Boolean = False, Optional c As Integer = 0) As Boolean
        Dim vals As New List(Of Object)
        Dim proc As Match = Regex.Match(sql, "^\s*(?:Declare[^\n]*\n)?\s*Exec\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
        If proc.Success Then
            Dim row As List(Of cESParams.Param) = params.Row(0)
            sql = "INSERT INTO " & proc.Groups(1).Value & "(" & String.Join(",", row.ConvertAll(Function(p) p.Name).ToArray()) & ") VALUES(" & String.Join(",", row.ConvertAll(Function(p) "?").ToArray()) & ")"
            vals.AddRange(row.ConvertAll(Function(p) p.Value))
        Else
            sql = Bind(sql, params, vals)
        End If
        Return Run(sql, vals, True)
    End Function

    Public Function InsertTable(table As String, params As cESParams, Optional a As String = "", Optional b As String = "") As Boolean
        For r As Integer = 0 To params.RowCount - 1
            Dim vals As New List(Of Object)
            Dim row As List(Of cESParams.Param) = params.Row(r)
            Dim sql As String = "INSERT INTO " & table & "(" & String.Join(",", row.ConvertAll(Function(p) p.Name).ToArray()) & ") VALUES(" & String.Join(",", row.ConvertAll(Function(p) Marker(p, vals)).ToArray()) & ")"
            If Not Run(sql, vals, True) Then Return False
        Next
        Return True
    End Function

    Public Function UpdateTable(table As String, setParams As cESParams, whereParams As cESParams, Optional a As String = "", Optional b As String = "") As Boolean
        Dim vals As New List(Of Object)
        Dim sets As String = String.Join(",", setParams.Row(0).ConvertAll(Function(p) p.Name & "=" & Marker(p, vals)).ToArray())
        Return Run("UPDATE " & table & " SET " & sets & Where(whereParams, vals), vals, True)
    End Function

    Public Function DeleteTable(table As String, whereParams As cESParams, Optional a As String = "", Optional b As String = "") As Boolean
        Dim vals As New List(Of Object)
        Return Run("DELETE FROM " & table & Where(whereParams, vals), vals, True)
    End Function

    Public Function BeginTrans() As Boolean
        If m_tx Is Nothing Then m_tx = m_conn.BeginTransaction()
        Return True
    End Function

    Public Function CommitTrans() As Boolean
        Return EndTrans(True)
    End Function

    Public Function RollbackTrans() As Boolean
        Return EndTrans(False)
    End Function

    Private Function EndTrans(commit As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Try
            If m_tx IsNot Nothing Then
                If commit Then m_tx.Commit() Else m_tx.Rollback()
            End If
            Return True
        Catch ex As Exception
            errNumber = -1 : errDescription = ex.Message
            Return False
        Finally
            m_tx = Nothing
        End Try
    End Function

    ' A condition without an operator is "=", or LIKE for a text value holding %; a null flag
    ' gives IS NULL.
    Private Function Where(params As cESParams, vals As List(Of Object)) As String
        If params Is Nothing OrElse params.RowCount = 0 Then Return ""
        Return " WHERE " & String.Join(" AND ", params.Row(0).ConvertAll(
            Function(p)
                If p.IsNull Then Return p.Name & " IS NULL"
                Dim op As String = If(String.IsNullOrEmpty(p.Op), If(TypeOf p.Value Is String AndAlso CStr(p.Value).Contains("%"), "LIKE", "="), p.Op)
                Return p.Name & " " & op & " " & Marker(p, vals)
            End Function).ToArray())
    End Function

    Private Shared Function Marker(p As cESParams.Param, vals As List(Of Object)) As String
        If p.IsNull Then Return "NULL"
        If p.IsExpression Then Return CStr(p.Value)
        vals.Add(p.Value)
        Return "?"
    End Function

    ' Named markers (@name@ or @name) take the value of the parameter of that name; each plain ?
    ' takes the next parameter in index order. Quoted literals are left alone.
    Private Shared Function Bind(sql As String, params As cESParams, vals As List(Of Object)) As String
        Dim row As List(Of cESParams.Param) = If(params Is Nothing OrElse params.RowCount = 0, New List(Of cESParams.Param), params.Row(0))
        Dim nextIdx As Integer = 0
        Return Regex.Replace(sql, "'[^']*'|\?|@(\w+)@?",
            Function(m As Match) As String
                If m.Value.StartsWith("'") Then Return m.Value
                Dim p As cESParams.Param
                If m.Value = "?" Then
                    p = row(nextIdx) : nextIdx += 1
                Else
                    p = row.Find(Function(x) String.Equals(x.Name.Trim("@"c), m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                    If p Is Nothing Then Return m.Value
                End If
                Return Marker(p, vals)
            End Function)
    End Function

    Private Function Command(sql As String, vals As List(Of Object)) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, m_conn, m_tx)
        If vals IsNot Nothing Then
            For Each v As Object In vals
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
        End If
        Return cmd
    End Function

    Private Function Run(sql As String, vals As List(Of Object), write As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Try
            If write Then BeginTrans()
            Using cmd As SqliteCommand = Command(sql, vals)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            errNumber = -1 : errDescription = ex.Message
            Return False
        End Try
    End Function

    Private Function Query(sql As String, vals As List(Of Object)) As IESRecordset
        errNumber = 0 : errDescription = ""
        Try
            Using cmd As SqliteCommand = Command(sql, vals), rd As SqliteDataReader = cmd.ExecuteReader()
                Return New IESRecordset(rd)
            End Using
        Catch ex As Exception
            errNumber = -1 : errDescription = ex.Message
            Return Nothing
        End Try
    End Function
End Class
