' Stand-in for ESCommon's IDBAccessor: table reads and writes with ? parameters taken from
' 1-based CESType_dbCol arrays (index 0 unused), over a zenvoRia connection.
' Arguments the callers always leave empty, 0 or False (x…) change nothing here.
Public Interface IDBAccessor
    Function SelectTable(ByVal TableName As String, Optional ByVal FieldList As String = "*", Optional ByVal WhereCols As CESType_dbCol() = Nothing, Optional ByVal OrderBy As String = "", Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 0, Optional ByVal x4 As Integer = 0, Optional ByVal x5 As Boolean = False) As IRecordset
    Function ExecQuery(ByVal Sql As String, Optional ByVal Params As CESType_dbCol() = Nothing, Optional ByVal x1 As String = "", Optional ByVal x2 As Integer = 0, Optional ByVal x3 As Integer = 0, Optional ByVal x4 As Boolean = False) As IRecordset
    Function ExecSql(ByVal Sql As String, Optional ByVal Params As CESType_dbCol() = Nothing, Optional ByVal x1 As Object = Nothing, Optional ByVal x2 As Boolean = False, Optional ByVal x3 As Integer = 1) As Integer
    Function InsertTable(ByVal TableName As String, ByVal Cols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer
    Function UpdateTable(ByVal TableName As String, ByVal Cols As CESType_dbCol(), ByVal WhereCols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer
    Function DeleteTable(ByVal TableName As String, ByVal WhereCols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer
    Function BatchInsert(ByVal TableName As String, ByVal Cols As CESType_dbCol(), ByVal Values As Object(,), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal RowCount As Integer = -1, Optional ByVal x3 As Boolean = False) As Integer
    Sub BeginTrans()
    Sub CommitTrans()
    Sub RollbackTrans()
    ReadOnly Property InTrans() As Boolean
End Interface

Friend Class DBA_Local
    Implements IDBAccessor
    Private ReadOnly cn As zenvoRia.cConnection

    Public Sub New(ByVal conn As zenvoRia.cConnection)
        cn = conn
    End Sub

    Public Function SelectTable(ByVal TableName As String, Optional ByVal FieldList As String = "*", Optional ByVal WhereCols As CESType_dbCol() = Nothing, Optional ByVal OrderBy As String = "", Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 0, Optional ByVal x4 As Integer = 0, Optional ByVal x5 As Boolean = False) As IRecordset Implements IDBAccessor.SelectTable
        Dim sql = "select " & FieldList & " from " & TableName & Where(WhereCols)
        If Len(OrderBy) > 0 Then sql &= " order by " & OrderBy
        Return ExecQuery(sql, WhereCols)
    End Function

    Public Function ExecQuery(ByVal Sql As String, Optional ByVal Params As CESType_dbCol() = Nothing, Optional ByVal x1 As String = "", Optional ByVal x2 As Integer = 0, Optional ByVal x3 As Integer = 0, Optional ByVal x4 As Boolean = False) As IRecordset Implements IDBAccessor.ExecQuery
        Return New RS_Local(cn.OpenRecordset(Sql, False, Values(Params)))
    End Function

    ' Returns the number of rows changed.
    Public Function ExecSql(ByVal Sql As String, Optional ByVal Params As CESType_dbCol() = Nothing, Optional ByVal x1 As Object = Nothing, Optional ByVal x2 As Boolean = False, Optional ByVal x3 As Integer = 1) As Integer Implements IDBAccessor.ExecSql
        cn.Execute(Sql, Values(Params))
        Return cn.AffectedRows
    End Function

    Public Function InsertTable(ByVal TableName As String, ByVal Cols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer Implements IDBAccessor.InsertTable
        Return ExecSql(InsertSql(TableName, Cols), Cols)
    End Function

    Public Function UpdateTable(ByVal TableName As String, ByVal Cols As CESType_dbCol(), ByVal WhereCols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer Implements IDBAccessor.UpdateTable
        Dim sets As New List(Of String)
        For i = 1 To UBound(Cols)
            sets.Add(Cols(i).Name & "=?")
        Next
        Dim p As New List(Of Object)(Values(Cols))
        p.AddRange(Values(WhereCols))
        cn.Execute("update " & TableName & " set " & String.Join(",", sets) & Where(WhereCols), p.ToArray())
        Return cn.AffectedRows
    End Function

    Public Function DeleteTable(ByVal TableName As String, ByVal WhereCols As CESType_dbCol(), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal x3 As Integer = 1) As Integer Implements IDBAccessor.DeleteTable
        Return ExecSql("delete from " & TableName & Where(WhereCols), WhereCols)
    End Function

    ' Inserts records 1 to RowCount of Values(column, record), columns as in Cols.
    Public Function BatchInsert(ByVal TableName As String, ByVal Cols As CESType_dbCol(), ByVal Values As Object(,), Optional ByVal x1 As String = "", Optional ByVal x2 As String = "", Optional ByVal RowCount As Integer = -1, Optional ByVal x3 As Boolean = False) As Integer Implements IDBAccessor.BatchInsert
        If RowCount < 0 Then RowCount = UBound(Values, 2)
        Dim sql = InsertSql(TableName, Cols)
        For r = 1 To RowCount
            Dim p(UBound(Cols) - 1) As Object
            For c = 1 To UBound(Cols)
                p(c - 1) = Value(Values(c, r), Cols(c).DataType)
            Next
            cn.Execute(sql, p)
        Next
        Return RowCount
    End Function

    Public Sub BeginTrans() Implements IDBAccessor.BeginTrans
        cn.BeginTrans()
    End Sub

    Public Sub CommitTrans() Implements IDBAccessor.CommitTrans
        cn.CommitTrans()
    End Sub

    Public Sub RollbackTrans() Implements IDBAccessor.RollbackTrans
        cn.RollbackTrans()
    End Sub

    Public ReadOnly Property InTrans() As Boolean Implements IDBAccessor.InTrans
        Get
            Return cn.TransactionStackCounter > 0
        End Get
    End Property

    Private Shared Function InsertSql(ByVal TableName As String, ByVal Cols As CESType_dbCol()) As String
        Dim names As New List(Of String)
        For i = 1 To UBound(Cols)
            names.Add(Cols(i).Name)
        Next
        Return "insert into " & TableName & " (" & String.Join(",", names) & ") values (" & String.Join(",", Enumerable.Repeat("?", names.Count)) & ")"
    End Function

    Private Shared Function Where(ByVal Cols As CESType_dbCol()) As String
        If Cols Is Nothing OrElse UBound(Cols) < 1 Then Return ""
        Dim w As New List(Of String)
        For i = 1 To UBound(Cols)
            w.Add(Cols(i).Name & " " & If(String.IsNullOrEmpty(Cols(i).Op), "=", Cols(i).Op) & " ?")
        Next
        Return " where " & String.Join(" and ", w)
    End Function

    Private Shared Function Values(ByVal Cols As CESType_dbCol()) As Object()
        Dim p As New List(Of Object)
        If Cols IsNot Nothing Then
            For i = 1 To UBound(Cols)
                p.Add(Value(Cols(i).Value, Cols(i).DataType))
            Next
        End If
        Return p.ToArray()
    End Function

    ' SQLite converts by the column's type; an empty text for a number or date column is NULL.
    Private Shared Function Value(ByVal v As Object, ByVal t As CESEnum_DataType) As Object
        If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "" AndAlso t > 0 AndAlso t < CESEnum_DataType.esdtText) Then Return DBNull.Value
        Return v
    End Function
End Class
