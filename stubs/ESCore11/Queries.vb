' Stand-in for ESCore11's lists of cases and work items on the server database
' (ESCommon.ServerDb): a template table's case rows (the data tables T<table id>), conditions,
' views (es_qry, es_qry_fld), a case's state, lock (es_case_fix) and deletion.
Imports ESCommon

' The SQL the lists share, over the work item w, its task k, the case c, its template t, the
' case's filler fu and the user's rights ua (ESMenu.UserAcl).
Friend Module ListSql
    Const LockState As String = "case when exists (select 1 from es_case_fix x where x.rc_id = c.rc_id) then 1 when exists (select 1 from es_case_lock x where x.rc_id = c.rc_id) then 2 else 0 end"
    ' The hidden columns the pages read (ids as text): _lockState 0 open, 1 locked by an administrator, 2
    ' checked out; _state1 1 while a session has the work item open; _first 2 for the first
    ' work item of a case its filler holds.
    Const SysCols As String = "cast(c.rc_id as text) as _rcId, cast(w.id as text) as _wiId, " & LockState & " as _lockState, case when exists (select 1 from es_case_lock x where x.wi_id = w.id) then 1 else 0 end as _state1, " &
        "case when w.id = (select min(x.id) from es_work_item x where x.rc_id = c.rc_id) and w.user_id = c.fill_uid then 2 else 0 end as _first, NULL as _dlDate, coalesce(ua.u, 0) as _upd, coalesce(ua.d, 0) as _del, c.fill_uid as _lstFiller"

    ' The columns a list setting (XML, one c element per column key, its caption in fldName)
    ' chooses, each named by its caption, else by its key, with their SQL; a column the server
    ' keeps no data for stays empty.
    Function ShowCols(ByVal showFlds As String) As List(Of KeyValuePair(Of String, String))
        Dim cols As New List(Of KeyValuePair(Of String, String))
        If String.IsNullOrEmpty(showFlds) Then Return cols
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(showFlds)
        For Each e As Xml.XmlElement In doc.DocumentElement.SelectNodes("c")
            Dim x As String = "NULL"
            Select Case e.InnerText.ToLower()
                Case "tname" : x = "k.name"
                Case "crebyname", "fillusername", "lstfillername" : x = "fu.name"
                Case "filldeptname" : x = "(select name from es_dept where id = fu.dept_id)"
                Case "credate" : x = "w.cre_time"
                Case "comdate" : x = "w.com_date"
                Case "filldate", "lstfilldate" : x = "c.fill_date"
                Case "widesc" : x = "t.name || ' ' || c.rc_id"
                Case "datatable" : x = "(select name from es_tmp_table where rt_id = c.rt_id order by id limit 1)"
                Case "lockstate" : x = LockState
            End Select
            cols.Add(New KeyValuePair(Of String, String)(If(e.GetAttribute("fldName") <> "", e.GetAttribute("fldName"), e.InnerText), x))
        Next
        Return cols
    End Function

    ' The conditions of filter XML as SQL terms over the data table tabId (alias d), adding their
    ' values to p. A cond names its field by f ("F<id>", "T<table>.F<id>" or "wi.comDate") or
    ' rtfId, its operator by op1 or op and its values by v1 or v, and v2; a FormatException for a
    ' wi.comDate value that is no date.
    Function Where(ByVal xml As String, ByVal tabId As Integer, ByVal p As List(Of Object)) As String
        If String.IsNullOrEmpty(xml) Then Return ""
        Dim doc As New Xml.XmlDocument, sb As New Text.StringBuilder
        doc.LoadXml(xml)
        For Each c As Xml.XmlElement In doc.DocumentElement.SelectNodes("cond")
            Dim f = If(c.HasAttribute("f"), c.GetAttribute("f"), "F" & c.GetAttribute("rtfId"))
            Dim op = If(c.HasAttribute("op1"), c.GetAttribute("op1"), c.GetAttribute("op")).ToLower()
            Dim v As Object = If(c.HasAttribute("v1"), c.GetAttribute("v1"), c.GetAttribute("v"))
            Dim m = Text.RegularExpressions.Regex.Match(f, "^(?:T(\d+)\.)?F(\d+)$")
            Dim col As String
            If f.ToLower() = "wi.comdate" Then
                col = "w.com_date"
                If Not IsDate(v) Then Throw New FormatException("The date " & CStr(v) & " is not valid.")
                v = CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            ElseIf m.Success Then
                col = If(m.Groups(1).Success AndAlso CInt(m.Groups(1).Value) <> tabId, "x.F", "d.F") & m.Groups(2).Value
            Else
                Throw New ArgumentException("The filter names an unknown field: " & f)
            End If
            Dim term As String = col & " " & op
            Select Case op
                Case "=", "<>", ">", ">=", "<", "<=" : term &= " ?" : p.Add(v)
                Case "like" : term &= " ?" : p.Add("%" & CStr(v) & "%")
                Case "between" : term &= " ? and ?" : p.Add(v) : p.Add(c.GetAttribute("v2"))
                Case "is null", "is not null"
                Case Else : Throw New ArgumentException("The filter names an unknown operator: " & op)
            End Select
            If col.StartsWith("x.") Then term = "exists (select 1 from T" & m.Groups(1).Value & " x where x.rc_id = c.rc_id and " & term & ")"
            sb.Append(" and ").Append(term)
        Next
        Return sb.ToString()
    End Function

    ' Runs "select cols, SysCols" & body (p: the user id twice for ua, then body's values), a page
    ' of pageSize (all for 0) from page 1 up, sorted by the column named orderByFld (orderBy 2
    ' descending) or else by order; recordCount gets the number of all rows.
    Function Query(ByVal dba As IDBAccessor, ByVal cols As List(Of KeyValuePair(Of String, String)), ByVal body As String, ByVal order As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByVal pageSize As Integer, ByVal page As Integer, ByVal p As List(Of Object), ByRef recordCount As Object) As IRecordset
        Dim w = "with " & ESMenu.UserAcl & " select "
        recordCount = CInt(dba.ExecQuery(w & "count(*)" & body, ServerDb.P(p.ToArray())).Fields(0))
        Dim sel As New List(Of String)
        For Each c In cols
            sel.Add(c.Value & " as """ & c.Key.Replace("""", """""") & """")
            If String.Equals(c.Key, orderByFld, StringComparison.OrdinalIgnoreCase) Then order = c.Value & If(orderBy = 2, " desc", "")
        Next
        sel.Add(SysCols)
        Return dba.ExecQuery(w & String.Join(", ", sel) & Paged(body, order, pageSize, page, p), ServerDb.P(p.ToArray()))
    End Function

    ' body sorted by order, cut to page (from 1) of pageSize rows when pageSize is above 0; the
    ' limit and offset go into p.
    Function Paged(ByVal body As String, ByVal order As String, ByVal pageSize As Integer, ByVal page As Integer, ByVal p As List(Of Object)) As String
        body &= " order by " & order
        If pageSize > 0 Then
            body &= " limit ? offset ?"
            p.Add(pageSize)
            p.Add((Math.Max(page, 1) - 1) * pageSize)
        End If
        Return body
    End Function
End Module

' What GetAll hands out, as the pages name it.
Public Class ESxlTableClass
    Inherits ESxlTable
End Class

Partial Public Class ESxlTable
    ' The rows of this table's cases that userId sees: the table's fields by name, the columns
    ' showFlds chooses, then the hidden ones (ListSql). wiState -1 gives the cases of templates
    ' the user may read, each with its work item to do if any; another state those with a work
    ' item of the user in that state (of task tId when above 0; the work item para when given).
    ' rcId keeps that case, filter and fromTab are condition XML (ListSql.Where). A page of
    ' maxCount rows (all for 0), sorted as ListSql.Query, else by case and row. flds gets the names
    ' of the fields a rights row of the user hides (ESM.FieldAclRows), the columns the pages hide.
    ' wiState1 and para2 change nothing here.
    Public Function GetData(ByVal userId As Integer, ByVal filter As Object, ByVal rcId As String, ByVal tId As Integer, ByVal maxCount As Integer, ByVal page As Integer, ByVal fromTab As String, ByVal showFlds As String, ByVal wiState As Object, ByVal wiState1 As Object, ByVal para As String, ByRef flds As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByRef recordCount As Object, ByVal para2 As String) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim dba = Db(), cols As New List(Of KeyValuePair(Of String, String))
        Dim rs = dba.ExecQuery("select id, name from es_tmp_field where tab_id = ? order by id", ServerDb.P(Id))
        Dim rt = dba.ExecQuery("select rt_id from es_tmp_table where id = ?", ServerDb.P(Id)).Fields(0)
        flds = CStr(dba.ExecQuery("with " & ESM.FieldAclRows & " select coalesce(group_concat(f.name, ','), '') from es_tmp_field f where f.tab_id = ? and exists (select 1 from a where instr(a.h, ',' || f.id || ',') > 0)", ServerDb.P(rt, userId, userId, Id)).Fields(0))
        Do Until rs.EOF
            cols.Add(New KeyValuePair(Of String, String)(CStr(rs.Fields(1)), "d.F" & CInt(rs.Fields(0))))
            rs.moveNext()
        Loop
        cols.AddRange(ListSql.ShowCols(showFlds))
        Dim p As New List(Of Object) From {userId, userId}
        Dim body = " from T" & Id & " d join es_case c on c.rc_id = d.rc_id join es_tmp t on t.id = c.rt_id left join es_user fu on fu.id = c.fill_uid left join ua on ua.rt_id = c.rt_id "
        If CInt(wiState) = CESEnum_wiState.All Then
            body &= "left join es_work_item w on w.id = (select max(x.id) from es_work_item x where x.rc_id = c.rc_id and x.state = 0) left join es_wf_task k on k.id = w.task_id where ua.r > 0"
        Else
            body &= "join es_work_item w on w.rc_id = c.rc_id and w.user_id = ? and w.state = ? and (? <= 0 or w.task_id = ?) and (? = '' or w.id = ?) join es_wf_task k on k.id = w.task_id where 1 = 1"
            p.AddRange(New Object() {userId, CInt(wiState), tId, tId, If(para, ""), If(para, "")})
        End If
        If rcId <> "" Then
            body &= " and c.rc_id = ?"
            p.Add(rcId)
        End If
        Try
            body &= ListSql.Where(CStr(filter), Id, p) & ListSql.Where(fromTab, Id, p)
        Catch ex As FormatException
            Fail(ex.Message)
            Return Nothing
        End Try
        Return ListSql.Query(dba, cols, body, "c.rc_id, d.rn", orderByFld, orderBy, maxCount, page, p, recordCount)
    End Function
End Class

Partial Public Class ESxlTables
    ' The condition XML of the condition page (cond elements with rtfId) with each field named in
    ' f as "T<table>.F<field>" for GetData; empty with errDescription for a field no table holds.
    ' forLocal changes nothing here.
    Public Function ReplaceFilterFlds(ByVal filter As Object, ByVal forLocal As Boolean) As String
        errNumber = 0 : errDescription = ""
        If CStr(filter) = "" Then Return ""
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(CStr(filter))
        For Each c As Xml.XmlElement In doc.DocumentElement.SelectNodes("cond")
            For Each tab As ESxlTable In Me
                If tab.Fields.Item("F" & c.GetAttribute("rtfId")) IsNot Nothing Then c.SetAttribute("f", "T" & tab.Id & ".F" & c.GetAttribute("rtfId"))
            Next
            If Not c.HasAttribute("f") Then
                errNumber = -1
                errDescription = "The condition names a field the template lacks."
                Return ""
            End If
        Next
        Return doc.OuterXml
    End Function
End Class

Partial Public Class ESQry
    ' The number of the view's fields.
    Public Function FldCount() As Integer
        Return Count
    End Function

    ' Loads view id: its id, name, export flag, table (ds) and, the first time, its fields; False
    ' when there is no such view or it is not for userId (ESMenu.ViewOf; userId 0: any view).
    ' objType and withFlds change nothing here.
    Public Function GetOne(ByVal objType As Integer, ByVal id As Object, ByVal userId As Integer, ByVal withFlds As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = If(userId = 0, Db().ExecQuery("select q.name, q.export, q.tab_id, tb.name from es_qry q join es_tmp_table tb on tb.id = q.tab_id where q.id = ?", ServerDb.P(id)),
            Db().ExecQuery("with " & ESMenu.UserAcl & " select q.name, q.export, q.tab_id, tb.name" & ESMenu.ViewOf & " and q.id = ?", ServerDb.P(userId, userId, userId, id)))
        If rs.EOF Then
            errNumber = -3
            errDescription = "There is no such view, or no right to read it."
            Return False
        End If
        Me.Id = CInt(id)
        mName = CStr(rs.Fields(0))
        bExport = CInt(rs.Fields(1)) <> 0
        ds.dtId = CInt(rs.Fields(2))
        ds.dtName = CStr(rs.Fields(3))
        If Count > 0 Then Return True
        rs = Db().ExecQuery("select f.id, f.name, f.base_type from es_qry_fld q join es_tmp_field f on f.id = q.fld_id where q.qry_id = ? order by q.ord", ServerDb.P(id))
        Do Until rs.EOF
            Add(New ESQryFld With {.FldId = CInt(rs.Fields(0)), .FldName = CStr(rs.Fields(1)), .BaseType = CInt(rs.Fields(2))}, CStr(rs.Fields(1)))
            rs.moveNext()
        Loop
        Return True
    End Function

    ' The rows of the view loaded by GetOne over the cases the session's user may read: its fields
    ' by name and the hidden _rcId (only the fields when distinct), filter and grpFilter
    ' condition XML (ListSql.Where). A page of pageSize rows (all for 0), sorted by the field
    ' named orderByFld (orderBy 2 descending), else by case and row; recordCount gets the number
    ' of all rows. cols, para and mode change nothing here.
    Public Function GetData(ByVal viewId As Integer, ByVal pageSize As Integer, ByVal page As Integer, ByVal filter As String, ByVal grpFilter As String, ByVal distinct As Boolean, ByVal cols As String, ByVal orderByFld As String, ByVal orderBy As Integer, ByRef recordCount As Object, ByVal para As String, ByVal mode As Integer) As IRecordset
        errNumber = 0 : errDescription = ""
        Dim p As New List(Of Object) From {mState.userId, mState.userId}, sel As New List(Of String), order = "c.rc_id, d.rn"
        For Each f As ESQryFld In Me
            sel.Add("d.F" & f.FldId & " as """ & f.FldName.Replace("""", """""") & """")
            If String.Equals(f.FldName, orderByFld, StringComparison.OrdinalIgnoreCase) Then order = "d.F" & f.FldId & If(orderBy = 2, " desc", "")
        Next
        If Not distinct Then sel.Add("c.rc_id as _rcId")
        Dim body = " from T" & ds.dtId & " d join es_case c on c.rc_id = d.rc_id join ua on ua.rt_id = c.rt_id and ua.r > 0 where 1 = 1" & ListSql.Where(filter, ds.dtId, p) & ListSql.Where(grpFilter, ds.dtId, p)
        Dim w = "with " & ESMenu.UserAcl & " select "
        recordCount = CInt(Db().ExecQuery(w & "count(*) from (select " & If(distinct, "distinct ", "") & String.Join(", ", sel) & body & ")", ServerDb.P(p.ToArray())).Fields(0))
        Return Db().ExecQuery(w & If(distinct, "distinct ", "") & String.Join(", ", sel) & ListSql.Paged(body, order, pageSize, page, p), ServerDb.P(p.ToArray()))
    End Function
End Class

Partial Public Class ESRepCase
    ' The state of case rcId for userId: canEdit True while a session has it checked out, with
    ' repName the name of that session's user; desc the template's name and the case number;
    ' editByLocker True when userId may delete the template's cases. False for no such case.
    Public Function checkState(ByVal rcId As String, ByVal para1 As Object, ByVal para2 As Object, ByVal para3 As Object, ByRef canEdit As Object, ByRef repName As Object, ByRef desc As Object, ByVal userId As Integer, ByRef editByLocker As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("with " & ESMenu.UserAcl & " select t.name, coalesce(ua.d, 0), (select u.name from es_case_lock l join es_user u on u.id = l.user_id where l.rc_id = c.rc_id limit 1) from es_case c join es_tmp t on t.id = c.rt_id left join ua on ua.rt_id = c.rt_id where c.rc_id = ?", ServerDb.P(userId, userId, rcId))
        If rs.EOF Then
            errNumber = -3
            errDescription = "The case does not exist."
            Return False
        End If
        desc = rs.Fields(0) & " " & rcId
        editByLocker = CInt(rs.Fields(1)) <> 0
        canEdit = Not IsDBNull(rs.Fields(2))
        repName = rs.Fields(2, "")
        Return True
    End Function

    ' Locks case rcId against change (mode 1), unlocks it (0) or switches it (-1).
    Public Function openLock(ByVal rcId As String, ByVal mode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim locked = Not dba.ExecQuery("select 1 from es_case_fix where rc_id = ?", ServerDb.P(rcId)).EOF
        If If(mode < 0, locked, mode = 0) Then
            dba.ExecSql("delete from es_case_fix where rc_id = ?", ServerDb.P(rcId))
        Else
            dba.ExecSql("insert or ignore into es_case_fix (rc_id, user_id) values (?, ?)", ServerDb.P(rcId, mState.userId))
        End If
        Return True
    End Function
End Class

Partial Public Class ESM
    ' Deletes case rcId of template rtId with its rows, work items and locks; False when the
    ' session's user may not delete the template's cases. para changes nothing here.
    Public Function CaseDelete(ByVal rcId As String, ByVal rtId As Object, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        If dba.ExecQuery("with " & ESMenu.UserAcl & " select 1 from ua join es_case c on c.rt_id = ua.rt_id where c.rc_id = ? and c.rt_id = ? and ua.d > 0", ServerDb.P(mState.userId, mState.userId, rcId, rtId)).EOF Then
            errNumber = -2
            errDescription = "No right to delete this case."
            Return False
        End If
        Dim tabs = dba.ExecQuery("select id from es_tmp_table where rt_id = ?", ServerDb.P(rtId))
        dba.BeginTrans()
        Do Until tabs.EOF
            dba.ExecSql("delete from T" & CInt(tabs.Fields(0)) & " where rc_id = ?", ServerDb.P(rcId))
            tabs.moveNext()
        Loop
        For Each t In {"es_work_item", "es_case_lock", "es_case_fix", "es_case"}
            dba.ExecSql("delete from " & t & " where rc_id = ?", ServerDb.P(rcId))
        Next
        dba.CommitTrans()
        Return True
    End Function
End Class
