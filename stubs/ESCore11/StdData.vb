' Stand-in for ESCore11's standard lists and trees on the server database (ESCommon.ServerDb):
' es_std_list with its columns es_std_list_fld over the rows of a server table (src), and
' es_std_tree over the (code, name) rows of its src, a node's parent being its code cut by the
' code lengths; a field's filter on them as a server query.
Imports ESCommon

Partial Public Class ESStdList
    Private mSrc As String

    ' Loads the list named key (by 2) or with id key (by 1): its columns, source and grouping
    ' (by its group columns, or by the standard tree of a column: GrpType 2).
    Public Function GetOne(ByVal by As Integer, ByVal key As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim rs = dba.ExecQuery("select id, name, src, has_grp, grp_type from es_std_list where " & If(by = CESEnum_StdListField.cESEN, "name", "id") & " = ?", ServerDb.P(key))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The standard list does not exist."
            Return False
        End If
        ds.dtId = CInt(rs.Fields(0)) : ds.dtName = CStr(rs.Fields(1)) : ds.dsType = 1
        mSrc = CStr(rs.Fields(2)) : expSpec = mSrc : hasGrp = CInt(rs.Fields(3)) <> 0 : GrpType = CInt(rs.Fields(4))
        rs = dba.ExecQuery("select fld_id, name, disp_name, base_type, hidden, is_grp, is_return_text, tree_id, tree_fld_id from es_std_list_fld where list_id = ? order by pos", ServerDb.P(ds.dtId))
        Do Until rs.EOF
            Add(New CESType_ListFld With {.FldId = CInt(rs.Fields(0)), .RealName = CStr(rs.Fields(1)), .FldName = CStr(rs.Fields(1)), .dispName = CStr(rs.Fields(2)), .BaseType = CInt(rs.Fields(3)), .Hidden = CInt(rs.Fields(4)) <> 0, .isGrp = CInt(rs.Fields(5)) <> 0, .isReturnText = CInt(rs.Fields(6)) <> 0, .TreeId = CInt(rs.Fields(7)), .TreeFldId = CInt(rs.Fields(8))})
            rs.moveNext()
        Loop
        Return True
    End Function

    ' One page (pageSize rows, page from 1) of the list's rows, columns named by their display
    ' names, kept by the group filter (<conds><cond f v/></conds>, column = value) and the data
    ' filter (<filter><cond rtfId op1 v1 v2/></filter>: =, <>, >, >=, <, <=, between, like,
    ' is null, is not null), ordered by the display name orderByFld (orderBy 2 descending).
    ' start gets the number of rows that pass the filters; a page past them gives the last page.
    Public Function Execute(ByVal expSpec As String, ByVal pageSize As Integer, ByVal page As Integer, ByVal grpFilter As String, ByVal filter As String, ByVal rtId As String, ByVal kk As String, ByVal localConn As zenvoRia.cConnection, ByVal orderByFld As String, ByVal orderBy As Integer, ByRef start As Object, ByVal para As String) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim p As New List(Of Object), where = Filters(grpFilter, filter, p)
        Dim dba = Db()
        start = CInt(dba.ExecQuery("select count(*) from " & mSrc & where, ServerDb.P(p.ToArray())).Fields(0))
        Dim order = Me.Cast(Of CESType_ListFld).Where(Function(f) f.dispName = orderByFld).Select(Function(f) " order by """ & f.RealName & """" & If(orderBy = 2, " desc", "")).FirstOrDefault()
        If pageSize > 0 Then page = Math.Min(page, (CInt(start) + pageSize - 1) \ pageSize)
        p.Add(If(pageSize > 0, pageSize, -1)) : p.Add(If(pageSize > 0, (Math.Max(page, 1) - 1) * pageSize, 0))
        Return dba.ExecQuery("select " & String.Join(", ", Me.Cast(Of CESType_ListFld).Select(Function(f) """" & f.RealName & """ as """ & f.dispName & """")) & " from " & mSrc & where & order & " limit ? offset ?", ServerDb.P(p.ToArray()))
    End Function

    ' The distinct values of the group columns (named by their display names), in order.
    Public Function ExecuteGrp(ByVal expSpec As String, ByVal pageSize As Integer, ByVal page As Integer, ByVal para As Object, ByVal rtId As String, ByVal kk As String, ByVal localConn As zenvoRia.cConnection, ByVal filter As String) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim g = Me.Cast(Of CESType_ListFld).Where(Function(f) f.isGrp).Select(Function(f) """" & f.RealName & """").ToList()
        If g.Count = 0 Then Return New IRecordset
        Return Db().ExecQuery("select distinct " & String.Join(", ", Me.Cast(Of CESType_ListFld).Where(Function(f) f.isGrp).Select(Function(f) """" & f.RealName & """ as """ & f.dispName & """")) & " from " & mSrc & " order by " & String.Join(", ", g))
    End Function

    ' The where clause of both filters over the list's own columns, its values added to p.
    Private Function Filters(ByVal grpFilter As String, ByVal filter As String, ByVal p As List(Of Object)) As String
        Dim w As New List(Of String), doc As New Xml.XmlDocument
        Dim cols = Me.Cast(Of CESType_ListFld)()
        If Not String.IsNullOrEmpty(grpFilter) Then
            doc.LoadXml(grpFilter)
            For Each c As Xml.XmlElement In doc.DocumentElement.SelectNodes("cond")
                Dim f = cols.Where(Function(x) x.RealName = c.GetAttribute("f")).ToList()
                If f.Count = 0 Then Continue For
                w.Add("""" & f(0).RealName & """ = ?") : p.Add(c.GetAttribute("v"))
            Next
        End If
        If Not String.IsNullOrEmpty(filter) Then
            doc.LoadXml(filter)
            For Each c As Xml.XmlElement In doc.DocumentElement.SelectNodes("cond")
                Dim f = cols.Where(Function(x) CStr(x.FldId) = c.GetAttribute("rtfId")).ToList()
                If f.Count = 0 Then Continue For
                Dim col = """" & f(0).RealName & """", op = c.GetAttribute("op1")
                ' A node of the column's standard tree stands for its codes and those below it, space-joined.
                If op = "=" AndAlso f(0).TreeId <> 0 Then op = "in"
                Select Case op
                    Case "in" : Dim vs = Split(c.GetAttribute("v1"), " ") : w.Add(col & " in (" & String.Join(", ", vs.Select(Function(x) "?")) & ")") : p.AddRange(vs)
                    Case "=", "<>", ">", ">=", "<", "<=" : w.Add(col & " " & op & " ?") : p.Add(c.GetAttribute("v1"))
                    Case "between" : w.Add(col & " between ? and ?") : p.Add(c.GetAttribute("v1")) : p.Add(c.GetAttribute("v2"))
                    Case "like" : w.Add(col & " like '%' || ? || '%'") : p.Add(c.GetAttribute("v1"))
                    Case "is null" : w.Add("coalesce(" & col & ", '') = ''")
                    Case "is not null" : w.Add("coalesce(" & col & ", '') <> ''")
                End Select
            Next
        End If
        Return If(w.Count = 0, "", " where " & String.Join(" and ", w))
    End Function
End Class

Partial Public Class ESStdTree
    Private mSrc As String

    ' Loads the tree with id key (by 1) or named key (by 2).
    Public Function GetOne(ByVal by As Integer, ByVal key As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select id, name, src, code_len, leaf_only, multi_select from es_std_tree where " & If(by = 2, "name", "id") & " = ?", ServerDb.P(key))
        If rs.EOF Then
            errNumber = -3 : errDescription = "The standard tree does not exist."
            Return False
        End If
        Id = CInt(rs.Fields(0)) : ds.dtId = Id : ds.dtName = CStr(rs.Fields(1)) : ds.dsType = 1
        mSrc = CStr(rs.Fields(2)) : codeLen = CStr(rs.Fields(3)) : leafOnly = CInt(rs.Fields(4)) <> 0 : multiSelect = CInt(rs.Fields(5)) <> 0
        style = CESEnum_TreeStyle.eTreeSTY_BY_CODELEN
        Return True
    End Function

    ' The tree's nodes (code, name) in code order.
    Public Function Execute(ByVal rtId As String, ByVal kk As String) As IRecordset
        errNumber = 0 : errDescription = ""
        Return Db().ExecQuery("select code, name from " & mSrc & " order by code")
    End Function

    ' Fills the session's table Tree_<Id> (id, k, v, fk) with the tree's nodes, a node's parent
    ' being its code cut by the last code length it spans; dataRs gets the nodes. dba and mode
    ' change nothing here.
    Public Function CreateLocalData(ByVal localConn As zenvoRia.cConnection, ByVal dba As Object, ByVal mode As Integer, ByRef dataRs As Object) As Boolean
        localConn.Execute("create table if not exists Tree_" & Id & " (id int not null, k nvarchar(50) not null, v nvarchar(50) not null, fk nvarchar(50) null, flag int default 0 not null, primary key(id))")
        localConn.Execute("delete from Tree_" & Id)
        Dim rs = Execute("", ""), i = 0
        Do Until rs.EOF
            Dim k = CStr(rs.Fields(0)), n = 0
            For Each l In codeLen.Split(","c)
                If n + CInt(l) >= k.Length Then Exit For
                n += CInt(l)
            Next
            i += 1
            localConn.Execute("insert into Tree_" & Id & " (id, k, v, fk) values (?, ?, ?, ?)", New Object() {i, k, CStr(rs.Fields(1)), k.Substring(0, n)})
            rs.moveNext()
        Loop
        dataRs = Execute("", "")
        Return True
    End Function
End Class

Partial Public Class ESxlField
    ' The condition whose rows are those of the standard value (an ESStdTree: its nodes' code
    ' and name in code order; else an ESStdList: its source's rows) that the field's filter keeps:
    ' filter <cond tabs params>a condition on the source's columns</cond> becomes <cond tabs
    ' params>the server query</cond>, whose ? ESRuleAgent.ApplySimple fills with the book's
    ' values. fldId, rtId, forTree, para and newExp change nothing here.
    Public Function UpdFilterSpec(ByVal fldId As Integer, ByVal filter As String, ByVal rtId As String, ByRef value As Object, Optional ByVal forTree As Boolean = False, Optional ByVal para As Object = Nothing, Optional ByRef newExp As ESExpression = Nothing) As String
        errNumber = 0 : errDescription = ""
        Dim isTree = TypeOf value Is ESStdTree, c = New Xml.XmlDocument
        c.LoadXml(filter)
        Dim src = CStr(Db().ExecQuery("select src from " & If(isTree, "es_std_tree", "es_std_list") & " where id = ?", ServerDb.P(value.ds.dtId)).Fields(0))
        c.DocumentElement.InnerText = If(isTree, "select code, name from ", "select * from ") & src & " where " & c.DocumentElement.InnerText & If(isTree, " order by code", "")
        Return c.DocumentElement.OuterXml
    End Function
End Class
