' Stand-in for ESCore11's menus on the server database (ESCommon.ServerDb): the templates a user
' may open (es_tmp by its class path, es_tmp_acl), the views on them (es_qry) and the user's
' work items (es_work_item) by template and task, and the users an agent works for (es_agent).
Imports ESCommon

Partial Public Class ESMenu
    ' From and where of the views (q, on the table tb of template t) for the user ? (after ua's
    ' two): those of a role of the user (0: for all) on a template the user may read.
    Friend Const ViewOf As String = " from es_qry q join es_tmp_table tb on tb.id = q.tab_id join es_tmp t on t.id = tb.rt_id join ua on ua.rt_id = t.id and ua.r > 0 where (q.role_id = 0 or q.role_id in (select role_id from es_user_role where user_id = ?))"

    ' A with-clause ua(rt_id, c, u, d, r): what the roles (auth_type 0) of user ? and the user ?
    ' (1) may do with each template: create, update, delete, read.
    Friend Const UserAcl As String = "ua as (select a.rt_id, max(a.c) as c, max(a.u) as u, max(a.d) as d, max(a.r) as r from es_tmp_acl a where (a.auth_type = 0 and a.role_id in (select role_id from es_user_role where user_id = ?)) or (a.auth_type = 1 and a.user_id = ?) group by a.rt_id)"

    ' Lists the templates userId may read or fill: Id the template's id, menuPath its class path
    ' ("A,B"), itmType Q for a query-only template, else T with R to read, W to fill and, after
    ' R, C to create (TRWC); then the user's views (ViewOf), itmType V, keys "V" & id.
    ' The other arguments change nothing here.
    Public Function GetAll(ByVal userId As Integer, ByVal replacerId As Integer, ByVal withWi As Boolean, ByVal para As Object, ByVal mode As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim cp = "with recursive cp(id, path) as (select id, name from es_tmp_class where super_id = 0 union all select c.id, cp.path || ',' || c.name from es_tmp_class c join cp on c.super_id = cp.id), " & UserAcl
        Dim rs = Db().ExecQuery(cp &
            " select t.id, t.name, coalesce(cp.path, '') as path, t.qry_only, t.has_grp, t.obj_type, ua.c, ua.u, ua.r from es_tmp t join ua on ua.rt_id = t.id left join cp on cp.id = t.class_id where ua.r + ua.c + ua.u > 0 order by path, t.no, t.id", ServerDb.P(userId, userId))
        Do Until rs.EOF
            Dim m As CESType_ESMenuItem
            m.Id = CStr(rs.Fields("id"))
            m.Name = CStr(rs.Fields("name"))
            m.menuPath = CStr(rs.Fields("path"))
            m.itmType = If(CInt(rs.Fields("qry_only")) <> 0, "Q", "T" & If(CInt(rs.Fields("r")) <> 0, "R", "") & If(CInt(rs.Fields("c")) + CInt(rs.Fields("u")) <> 0, "W", "") & If(CInt(rs.Fields("r")) * CInt(rs.Fields("c")) <> 0, "C", ""))
            m.hasGrp = CInt(rs.Fields("has_grp")) <> 0
            m.objType = CInt(rs.Fields("obj_type"))
            Add(m, m.Id)
            rs.moveNext()
        Loop
        rs = Db().ExecQuery(cp & " select q.id, q.name, coalesce((select path from cp where cp.id = t.class_id), '') as path" & ViewOf & " order by path, q.id", ServerDb.P(userId, userId, userId))
        Do Until rs.EOF
            Dim m As CESType_ESMenuItem
            m.Id = CStr(rs.Fields(0))
            m.Name = CStr(rs.Fields(1))
            m.menuPath = CStr(rs.Fields(2))
            m.itmType = "V"
            Add(m, "V" & m.Id)
            rs.moveNext()
        Loop
        Return True
    End Function

    ' Lists userId's work items by template and task: Id "<template>/<task>-<state>", Name the
    ' task, menuPath the number of items, path the template, menu the state (0 to do, 2 done).
    ' state -1 gives both, 0 the items to do, any other the done ones; tId > 0 keeps that task;
    ' filter "no" drops the done items, "<from>,<to>" (dates) keeps those done in that span
    ' (either end may be empty; refused for a value that is no date). agentId, para, orderBy and
    ' mode change nothing here.
    Public Function GetWiTree(ByVal userId As Integer, ByVal state As CESEnum_wiState, ByVal para As Object, ByVal agentId As Object, ByVal tId As Integer, ByVal filter As String, ByVal orderBy As String, Optional ByVal mode As Integer = 0) As Boolean
        errNumber = 0 : errDescription = ""
        Dim span = Split(If(filter, "") & ",", ",")
        For i = 0 To 1
            If span(i) <> "" AndAlso filter <> "no" Then
                If Not IsDate(span(i)) Then Return Fail("The date " & span(i) & " is not valid.")
                span(i) = CDate(span(i)).ToString("yyyy-MM-dd HH:mm:ss")
            End If
        Next
        Dim rs = Db().ExecQuery("select w.rt_id, w.task_id, w.state, count(*), k.name, t.name, t.has_grp from es_work_item w join es_wf_task k on k.id = w.task_id join es_tmp t on t.id = w.rt_id " &
            "where w.user_id = ? and (? = 0 or w.task_id = ?) and (w.state = 0 and ? in (-1, 0) or w.state = 2 and ? <> 0 and ? <> 'no' and (? = '' or w.com_date >= ?) and (? = '' or w.com_date <= ?)) " &
            "group by w.state, t.name, w.rt_id, w.task_id order by w.state, t.name, w.rt_id, w.task_id",
            ServerDb.P(userId, tId, tId, CInt(state), CInt(state), If(filter, ""), span(0), span(0), span(1), span(1)))
        Do Until rs.EOF
            Dim m As CESType_ESMenuItem
            m.Id = rs.Fields(0) & "/" & rs.Fields(1) & "-" & rs.Fields(2)
            m.menu = CInt(rs.Fields(2))
            m.menuPath = CStr(rs.Fields(3))
            m.Name = CStr(rs.Fields(4))
            m.path = CStr(rs.Fields(5))
            m.hasGrp = CInt(rs.Fields(6)) <> 0
            Add(m, m.Id)
            rs.moveNext()
        Loop
        Return True
    End Function
End Class

Partial Public Class ESAgentSet
    ' The users userId may work for as their agent (es_agent), comma-joined into rtIds.
    Public Sub GetClients(ByVal userId As Integer, ByRef rtIds As Object)
        errNumber = 0 : errDescription = ""
        rtIds = CStr(Db().ExecQuery("select coalesce(group_concat(user_id), '') from (select user_id from es_agent where agent_id = ? order by user_id)", ServerDb.P(userId)).Fields(0))
    End Sub
End Class
