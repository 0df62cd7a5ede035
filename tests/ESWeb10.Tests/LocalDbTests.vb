Imports System.Reflection
Imports ESWeb10.ESWeb10
Imports Xunit

Public Class LocalDbTests
    ' The session's local database is a new in-memory one; a connection already open is kept.
    <Fact>
    Public Sub NewDbOpensOnceInMemory()
        Dim c As connInfo
        Assert.True(localDB.NewDB(c))
        Dim first = c.conn
        first.Execute("create table t(a)")
        Assert.False(localDB.NewDB(c))
        Assert.Same(first, c.conn)
        Dim other As connInfo
        localDB.NewDB(other)
        Assert.ThrowsAny(Of Exception)(Function() other.conn.Execute("select * from t"))
    End Sub

    ' The book's fill properties are the first Rt_FillProp row of its template, bound by ?:
    ' column 1 is returned, column 4 comes back by reference; no row leaves both alone.
    <Fact>
    Public Sub FillPropOfTemplate()
        Dim c As connInfo
        localDB.NewDB(c)
        c.conn.Execute("create table Rt_FillProp(rtId integer, c1, c2, c3, c4)")
        c.conn.Execute("insert into Rt_FillProp values(8, '<x/>', '', '', '9'), (7, '<fill/>', '', '', '3,4')")
        Dim book As New WebBook(c, Nothing)
        Dim read = GetType(WebBook).GetMethod("case_FillPropFromLocal_", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim args As Object() = {"7", "old"}
        Assert.Equal("<fill/>", read.Invoke(book, args))
        Assert.Equal("3,4", args(1))
        args = {"5", "old"}
        Assert.Equal("", read.Invoke(book, args))
        Assert.Equal("old", args(1))
    End Sub

    ' Checking a book in inside an open transaction nests: its own commit closes only its level,
    ' so the outer rollback still takes back what was written before.
    <Fact>
    Public Sub CheckInNestsInOuterTransaction()
        Dim c As connInfo
        localDB.NewDB(c)
        c.conn.Execute("create table case_dd(kk, cboName, waiting, canEdit)")
        c.conn.BeginTrans(Nothing)
        c.conn.Execute("insert into case_dd values('k2', 'a', 1, 0)")
        Dim b As BookProp
        b.IsReadOnly = True : b.kk = "k1"
        ESVbPub.checkInBook(c, b)
        Assert.Equal(1, c.conn.TransactionStackCounter)
        Assert.Equal(1, c.conn.OpenRecordset("select * from case_dd").RecordCount)
        c.conn.RollbackTrans(Nothing, False)
        Assert.Equal(0, c.conn.TransactionStackCounter)
        Assert.Equal(0, c.conn.OpenRecordset("select * from case_dd").RecordCount)
    End Sub
End Class
