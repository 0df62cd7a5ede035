' Stand-in for ESCore11's template administration on the server database (ESCommon.ServerDb):
' the template classes (es_tmp_class), the templates of a class (es_tmp), a template's rights
' (es_tmp_acl, for a role or a user) and its designers (es_tmp_designer).
Imports ESCommon

' One template class.
Public Class ESTmpClassItem
    Public Id As Integer
    Public SuperId As Integer
    Public Name As String
End Class

Partial Public Class ESTmpClass
    ' Lists the classes under class superId (0: all), parents before their children.
    ' withTmps changes nothing here.
    Public Function GetAll(ByVal superId As Integer, ByVal withTmps As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("with recursive t(id, lvl) as (select id, 0 from es_tmp_class where super_id = ? union all select c.id, t.lvl + 1 from es_tmp_class c join t on c.super_id = t.id) " &
            "select c.id, c.super_id, c.name from t join es_tmp_class c on c.id = t.id order by t.lvl, c.id", ServerDb.P(superId))
        Do Until rs.EOF
            Add(New ESTmpClassItem With {.Id = CInt(rs.Fields(0)), .SuperId = CInt(rs.Fields(1)), .Name = CStr(rs.Fields(2))})
            rs.moveNext()
        Loop
        Return True
    End Function
End Class

Partial Public Class ESTmps
    ' Lists the templates: of the filter's class when it names one; with canDesign only those
    ' the filter's user designs, with canFill those the user may fill. Prop.canDownLoad tells
    ' whether the user may save a template to disk.
    Public Function GetAll() As Boolean
        errNumber = 0 : errDescription = ""
        Dim cls = If(mFilter.rtClassId, "")
        Dim rs = Db().ExecQuery("with recursive cp(id, path) as (select id, name from es_tmp_class where super_id = 0 union all select c.id, cp.path || ',' || c.name from es_tmp_class c join cp on c.super_id = cp.id), " &
            "ua as (select rt_id, max(c + u) as f, max(save_local) as sl from es_tmp_acl where (auth_type = 0 and role_id in (select role_id from es_user_role where user_id = ?)) or (auth_type = 1 and user_id = ?) group by rt_id) " &
            "select t.*, coalesce(c.name, '') as cname, coalesce(cp.path, '') as path, coalesce(cu.name, '') as cre, coalesce(uu.name, '') as upd, coalesce(ua.sl, 0) as sl from es_tmp t left join es_tmp_class c on c.id = t.class_id " &
            "left join cp on cp.id = t.class_id left join es_user cu on cu.id = t.cre_uid left join es_user uu on uu.id = t.upd_uid left join ua on ua.rt_id = t.id " &
            "where (? = '' or cast(t.class_id as text) = ?) and (? = 0 or exists (select 1 from es_tmp_designer g where g.rt_id = t.id and g.user_id = ? and g.dgn <> 0)) and (? = 0 or coalesce(ua.f, 0) > 0) order by t.no, t.id",
            ServerDb.P(mFilter.userId, mFilter.userId, cls, cls, CInt(mFilter.canDesign), mFilter.userId, mFilter.canFill))
        Do Until rs.EOF
            Dim t As New ESTmp With {.rtId = CStr(rs.Fields("id")), .rtName = CStr(rs.Fields("name")), .RtNo = CStr(rs.Fields("no")), .version = CStr(rs.Fields("version")), .qryOnly = CInt(rs.Fields("qry_only")) <> 0,
                .className = CStr(rs.Fields("cname")), .classFullName = CStr(rs.Fields("path")), .CreUName = CStr(rs.Fields("cre")), .UpdUName = CStr(rs.Fields("upd")), .UpdTime = rs.Fields("upd_time")}
            t.Prop.canDownLoad = CInt(rs.Fields("sl")) <> 0
            t.conn(mState)
            Add(t)
            rs.moveNext()
        Loop
        Return True
    End Function
End Class

Partial Public Class ESTmp
    ' Loads the rights of template rtId into Acl, with the names of their role or user and
    ' departments. para changes nothing here.
    Public Function GetAcl(ByVal rtId As String, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Acl = New ESTmpAcl
        Dim rs = Db().ExecQuery("select a.*, coalesce(r.name, '') as rn, coalesce(u.name, '') as un, coalesce((select group_concat(d.name, ',') from es_dept d where instr(',' || a.dept_ids || ',', ',' || d.id || ',') > 0), '') as dn " &
            "from es_tmp_acl a left join es_role r on r.id = a.role_id left join es_user u on u.id = a.user_id where a.rt_id = ? order by a.id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim f = Function(n As String) rs.Fields(n)
            Acl.Add(New ESTmpAci With {.authId = f("id"), .AuthType = f("auth_type"), .roleId = f("role_id"), .roleName = f("rn"), .userId = f("user_id"), .userName = f("un"),
                .deptIds = f("dept_ids"), .deptNames = f("dn"), .deptScope = If(f("dept_ids") = "", 0, 1), .C = f("c"), .U = f("u"), .D = f("d"), .r = f("r"), .Prt = f("prt"),
                .saveLocal = f("save_local"), .Export = f("export"), .readScope = f("read_scope"), .partInProc = f("part_in_proc"), .fillBySub = f("fill_by_sub"), .fillBySuper = f("fill_by_super"),
                .fldsEditable = f("flds_editable"), .fldsHidden = f("flds_hidden"), .selfUpd = f("self_upd"), .byFlds = f("by_flds"), .expSpec = f("exp_spec"), .expDesc = f("exp_desc")})
            rs.moveNext()
        Loop
        Return True
    End Function

    ' Stores Acl as the rights of template rtId, in place of the ones it had. para changes
    ' nothing here.
    Public Function SetAcl(ByVal rtId As String, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        dba.ExecSql("delete from es_tmp_acl where rt_id = ?", ServerDb.P(rtId))
        For Each a As ESTmpAci In Acl
            dba.ExecSql("insert into es_tmp_acl (id, rt_id, auth_type, role_id, user_id, dept_ids, c, u, d, r, prt, save_local, export, read_scope, part_in_proc, fill_by_sub, fill_by_super, flds_editable, flds_hidden, self_upd, by_flds, exp_spec, exp_desc) " &
                "values (nullif(?, 0), ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                ServerDb.P(a.authId, rtId, a.AuthType, a.roleId, a.userId, If(a.deptIds, ""), -CInt(a.C), -CInt(a.U), -CInt(a.D), -CInt(a.r), -CInt(a.Prt), -CInt(a.saveLocal), -CInt(a.Export), a.readScope,
                    a.partInProc, a.fillBySub, a.fillBySuper, If(a.fldsEditable, ""), If(a.fldsHidden, ""), a.selfUpd, If(a.byFlds, ""), If(a.expSpec, ""), If(a.expDesc, "")))
        Next
        Return True
    End Function

    ' Loads the designers of template rtId into designers, keyed by user name. para changes
    ' nothing here.
    Public Function GetDesigners(ByVal rtId As String, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery("select g.user_id, u.name, g.r, g.w, g.map, g.dgn from es_tmp_designer g join es_user u on u.id = g.user_id where g.rt_id = ? order by g.user_id", ServerDb.P(rtId))
        Do Until rs.EOF
            Dim d As CESType_TmpDesigner
            d.userId = CInt(rs.Fields(0))
            d.userName = CStr(rs.Fields(1))
            d.r = CInt(rs.Fields(2)) <> 0
            d.w = CInt(rs.Fields(3)) <> 0
            d.Map = CInt(rs.Fields(4)) <> 0
            d.Dgn = CInt(rs.Fields(5)) <> 0
            designers.Add(d, d.userName)
            rs.moveNext()
        Loop
        Return True
    End Function

    ' Stores designers as the designers of template rtId, in place of the ones it had. para
    ' changes nothing here.
    Public Function SetDesigners(ByVal rtId As String, ByVal para As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        dba.ExecSql("delete from es_tmp_designer where rt_id = ?", ServerDb.P(rtId))
        For Each d As CESType_TmpDesigner In designers
            dba.ExecSql("insert into es_tmp_designer (rt_id, user_id, r, w, map, dgn) values (?, ?, ?, ?, ?, ?)", ServerDb.P(rtId, d.userId, -CInt(d.r), -CInt(d.w), -CInt(d.Map), -CInt(d.Dgn)))
        Next
        Return True
    End Function
End Class
