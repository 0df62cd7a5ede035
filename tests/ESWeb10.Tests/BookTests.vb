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

    ' A date cell that holds no valid date, read for saving, is empty and stays out of the
    ' date column; a valid one counts as filled.
    <Fact>
    Public Sub InvalidDateIsSavedEmpty()
        Dim book = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(BaseBook))
        Dim getV = GetType(BaseBook).GetMethod("xl_getV", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim args As Object() = {"soon", ESCommon.CESEnum_BaseType.BT_DateTime, True, True}
        getV.Invoke(book, args)
        Assert.Null(args(0))
        Assert.True(args(2))
        args = New Object() {"2026-01-05", ESCommon.CESEnum_BaseType.BT_DateTime, True, True}
        getV.Invoke(book, args)
        Assert.False(args(2))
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

    ' An outside program creates a case with DaltaVia: conn, then NewCase with initial values (two
    ' for the Details field Description, one for Item) saves them in the case's rows on the server
    ' database the setting DB names; malformed data answers -124, an unknown template the server's
    ' error.
    <Fact>
    Public Sub DaltaViaNewCase()
        Dim db = ESCommon.ServerDb.Resolve("")
        If IO.File.Exists(db) Then IO.File.Delete(db)
        Dim dv As New DaltaVia
        Assert.True(dv.conn("127.0.0.1", 7777), dv.errDesc())
        Assert.True(dv.NewCase("", "1", 1, "<d><t><g><v i=""6"" v=""Taxi""/><v i=""6"" v=""Hotel""/><v i=""1"" v=""Travel""/></g></t></d>"), dv.errDesc())
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & db & ";Read Only=True")
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = "select (select F1 from T1 where rc_id = c.rc_id) || ':' || (select group_concat(F6, ',') from (select F6 from T2 where rc_id = c.rc_id order by rn)) from es_case c order by rc_id desc limit 1"
            Assert.Equal("Travel:Taxi,Hotel", cmd.ExecuteScalar())
        End Using
        Dim bad = Assert.ThrowsAny(Of Xml.XmlException)(Sub() Call New Xml.XmlDocument().LoadXml("<d><t>"))
        Assert.False(dv.NewCase("", "1", 1, "<d><t>"))
        Assert.Equal(-124, dv.errNumber())
        Assert.Equal(bad.Message, dv.errDesc())
        Assert.False(dv.NewCase("", "99", 1))
        Assert.Equal(-124, dv.errNumber())
        Assert.Equal("No right to create cases of this template.", dv.errDesc())
    End Sub

    ' A number style rounds halves up and shows a negative value by the format's negative
    ' section.
    <Fact>
    Public Sub NumberStyleRoundsAndUsesNegativeSection()
        Dim doc As New Xml.XmlDocument
        doc.LoadXml("<sts><st t=""1"" nfl=""#,##0;(#,##0)"" flds=""5""/></sts>")
        Dim f As New ESFormat(doc.DocumentElement), txt As String = Nothing
        f.getValByStyle("5", "2.5", txt)
        Assert.Equal("3", txt)
        f.getValByStyle("5", "-1234.5", txt)
        Assert.Equal("(1,235)", txt)
    End Sub

    ' Styles may hold a comment among them, and a field listed again takes the last style
    ' listing it.
    <Fact>
    Public Sub StylesSkipCommentAndTakeLastOfRepeatedField()
        Dim doc As New Xml.XmlDocument
        doc.LoadXml("<sts><st t=""1"" nfl=""0.0"" flds=""5""/><!-- money --><st t=""1"" nfl=""0.00"" flds=""5,6""/></sts>")
        Dim f As New ESFormat(doc.DocumentElement), txt As String = Nothing
        f.getValByStyle("5", "1", txt)
        Assert.Equal("1.00", txt)
        f.getValByStyle("6", "1", txt)
        Assert.Equal("1.00", txt)
    End Sub

    ' A pick list's or tree's parameters read from two cells come back comma-separated.
    <Fact>
    Public Sub TreeParamsOfTwoCells()
        Dim row As New ArrayList From {New Hashtable From {{"v", "Trips"}}, New Hashtable From {{"v", "Taxi"}}}
        Dim arrV As New ArrayList From {New ArrayList From {row}}
        Assert.Equal("Trips,Taxi", Rules.getTreeParams("0:0:0,0:0:1", arrV, 0, 0))
    End Sub

    ' A book's sheet 0 as rows x cols empty cells, with the merge bounds of its sheet info; the
    ' book's private delRowInArrV or delColInArrV then deletes n rows or columns at base.
    Private Shared Function Grid(ByVal rows As Integer, ByVal cols As Integer, ByVal info As Hashtable) As BaseBook
        Dim b = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(BaseBook)), BaseBook)
        Dim sh As New ArrayList
        For r = 0 To rows - 1
            Dim row As New ArrayList
            For c = 0 To cols - 1
                row.Add(New Hashtable)
            Next
            sh.Add(row)
        Next
        b.moArrV = New ArrayList From {sh}
        b.moSheetInfo = New ArrayList From {info}
        Return b
    End Function

    Private Shared Sub Del(ByVal b As BaseBook, ByVal name As String, ByVal base As Integer, ByVal n As Integer)
        GetType(BaseBook).GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(b, New Object() {0, base, n})
    End Sub

    ' Deleting rows 5-6 shortens a merge over rows 3-7 to rows 3-5 and leaves the row after it
    ' unmerged, and leaves a merge over rows 3-4 whole.
    <Fact>
    Public Sub DelRowsKeepsMergesAroundTheBlock()
        Dim b = Grid(12, 4, New Hashtable From {{"RngMergedMinC1", 1}, {"RngMergedMaxC2", 2}})
        Dim a As ArrayList = b.moArrV(0)
        a(3)(1)("rowSpan") = 5
        For r = 4 To 7
            a(r)(1)("mr") = r - 3
        Next
        a(3)(2)("rowSpan") = 2
        a(4)(2)("mr") = 1
        Del(b, "delRowInArrV", 5, 2)
        Assert.Equal(3, CInt(a(3)(1)("rowSpan")))
        Assert.Equal(2, CInt(a(5)(1)("mr")))
        Assert.False(a(6)(1).ContainsKey("mr"))
        Assert.Equal(2, CInt(a(3)(2)("rowSpan")))
    End Sub

    ' Deleting columns 2-4 shortens a merge over columns 0-5 to columns 0-2 and leaves the column
    ' after it unmerged, keeps two columns of a merge over columns 0-2, and gives a merge over
    ' columns 3-6 a new anchor at column 5 on a sheet of fewer rows than columns.
    <Fact>
    Public Sub DelColsKeepsMergesAroundTheBlock()
        Dim b = Grid(4, 10, New Hashtable From {{"RngMergedMinR1", 1}, {"RngMergedMaxR2", 3}})
        Dim a As ArrayList = b.moArrV(0)
        a(1)(0)("colSpan") = 6
        For c = 1 To 5
            a(1)(c)("mc") = c
        Next
        a(2)(0)("colSpan") = 3
        a(2)(1)("mc") = 1 : a(2)(2)("mc") = 2
        a(3)(3)("colSpan") = 4
        For c = 4 To 6
            a(3)(c)("mc") = c - 3
        Next
        Del(b, "delColInArrV", 2, 3)
        Assert.Equal(3, CInt(a(1)(0)("colSpan")))
        Assert.Equal(2, CInt(a(1)(2)("mc")))
        Assert.False(a(1)(3).ContainsKey("mc"))
        Assert.Equal(2, CInt(a(2)(0)("colSpan")))
        Assert.Equal(2, CInt(a(3)(2)("colSpan")))
        Assert.Equal(1, CInt(a(3)(3)("mc")))
    End Sub
End Class
