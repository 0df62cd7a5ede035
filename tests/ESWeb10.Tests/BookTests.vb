Imports ESWeb10.ESWeb10
Imports Xunit

Public Class BookTests
    ' xlTable's fields are reached as BaseBook reaches them: t(j) by 1-based position,
    ' t("F" & id) by LocalName, Nothing for a name the table lacks.
    <Fact>
    Public Sub XlTableDefaultIndexer()
        Dim t As New xlTable, f As New xlField
        f.fldId = 5 : f.LocalName = "F5"
        GetType(xlTable).GetMethod("addFld", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(t, New Object() {f})
        Assert.Same(f, t(1))
        Assert.Same(f, t("F5"))
        Assert.Null(t("F9"))
        Assert.ThrowsAny(Of Exception)(Function() t(2))
    End Sub

    ' The drop-down lists the rules left in case_dd_v come back per list, in stored order, for
    ' the asked case only.
    <Fact>
    Public Sub OpsHashOfCase()
        Dim conn As New zenvoRia.cConnection
        conn.CreateNewDB(":memory:")
        conn.Execute("create table case_dd_v(kk,cboName,v)")
        conn.Execute("insert into case_dd_v values('k1','a','x'),('k1','b','y'),('k1','a','z'),('k2','a','w')")
        Dim h As Hashtable = localDB.getOpsHash(conn, "k1")
        Assert.Equal(2, h.Count)
        Assert.Equal(New Object() {"x", "z"}, CType(h("a"), ArrayList).ToArray())
        Assert.Equal(New Object() {"y"}, CType(h("b"), ArrayList).ToArray())
        Assert.Empty(localDB.getOpsHash(conn, "k3"))
    End Sub
End Class
