' Stand-in for ESCommon's DBPub, the data-access helpers of the application server:
' accessors over a zenvoRia connection and the column descriptions they take.
Partial Public Class DBPub
    ' An accessor over the given connection, wherever its database lives.
    Public Function CreateDBA_Local(ByVal conn As zenvoRia.cConnection) As IDBAccessor
        Return New DBA_Local(conn)
    End Function

    ' The application server's connection state and database, before sign-in.
    Public Sub GetConnBeforeLogin(ByRef state As CESType_ConnState, ByVal server As String, ByVal port As Short, ByVal db As String)
        state.server = server
        state.port = port
        state.db = ServerDb.Name(db)
        ServerDb.Open(state.db)
        state.assigned = True
    End Sub

    Public Function CreateDBA(ByVal state As CESType_ConnState) As IDBAccessor
        Return ServerDb.Open(state)
    End Function

    ' Fills one column: its name, value, type and comparison operator (for where lists). The
    ' trailing flags are always False at the callers and change nothing here.
    Public Sub SetDbCol(ByRef col As CESType_dbCol, ByVal value As Object, ByVal name As String, Optional ByVal dataType As CESEnum_DataType = 0, Optional ByVal flag1 As Boolean = False, Optional ByVal op As String = "=", Optional ByVal flag2 As Boolean = False, Optional ByVal flag3 As Boolean = False)
        col.Name = name
        col.Value = value
        col.DataType = dataType
        col.Op = op
    End Sub
End Class

' Stand-in for ESCommon's DBPub co-class.
Public Class DBPubClass
    Inherits DBPub
End Class
