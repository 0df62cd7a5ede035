' Stand-in for ESWCom10's outer link editing on the server database (ESCommon.ServerDb): one
' link of es_outer_link with the roles that may see it and their departments (es_outer_link_acl).
Imports ESCommon

Partial Public Class ESOuterLink
    ' Loads link id with its access list. kind changes nothing here.
    Public Function GetOne(ByVal kind As Integer, ByVal id As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = ServerDb.Open(m_state)
        Dim rs = dba.ExecQuery("select l.*, coalesce(u.name, '') as cre from es_outer_link l left join es_user u on u.id = l.cre_uid where l.id = ?", ServerDb.P(id))
        If rs.EOF Then
            errNumber = -1
            errDescription = "No such link."
            Return False
        End If
        name = CStr(rs.Fields("name")) : url = CStr(rs.Fields("url")) : Desc = CStr(rs.Fields("descr"))
        ClassId = CInt(rs.Fields("class_id")) : ClassName = CStr(rs.Fields("class_name")) : ClassFullName = CStr(rs.Fields("class_full_name"))
        ifShow = CInt(rs.Fields("if_show")) <> 0 : ifOpen = CInt(rs.Fields("if_open")) <> 0 : Paras = CStr(rs.Fields("paras"))
        CreUid = CInt(rs.Fields("cre_uid")) : CreUName = CStr(rs.Fields("cre")) : CreTime = CDate(rs.Fields("cre_time"))
        Acl = New ESOuterLinkAcl
        rs = dba.ExecQuery("select a.role_id, coalesce(r.name, ''), a.dept_ids, coalesce((select group_concat(d.name, ',') from es_dept d where instr(',' || a.dept_ids || ',', ',' || d.id || ',') > 0), '') " &
            "from es_outer_link_acl a left join es_role r on r.id = a.role_id where a.link_id = ? order by a.role_id", ServerDb.P(id))
        Do Until rs.EOF
            Acl.Add(New CESType_OuterLinkAci With {.roleId = CInt(rs.Fields(0)), .roleName = CStr(rs.Fields(1)), .deptIds = CStr(rs.Fields(2)), .deptNames = CStr(rs.Fields(3))})
            rs.moveNext()
        Loop
        Return True
    End Function

    ' Adds the link with its access list.
    Public Function Add() As Boolean
        Dim dba = ServerDb.Open(m_state)
        dba.ExecSql("insert into es_outer_link (name, url, descr, class_id, class_name, class_full_name, if_show, if_open, paras, cre_uid) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", Values())
        Return SaveAcl(dba, CInt(dba.ExecQuery("select last_insert_rowid()").Fields(0)))
    End Function

    ' Stores the link as link id, with its access list in place of the one it had.
    Public Function Update(ByVal id As Integer) As Boolean
        Dim dba = ServerDb.Open(m_state)
        Dim p = Values()
        ReDim Preserve p(p.Length)
        p(p.Length - 1).Value = id
        If dba.ExecSql("update es_outer_link set name = ?, url = ?, descr = ?, class_id = ?, class_name = ?, class_full_name = ?, if_show = ?, if_open = ?, paras = ?, cre_uid = ? where id = ?", p) = 0 Then
            errNumber = -1
            errDescription = "No such link."
            Return False
        End If
        dba.ExecSql("delete from es_outer_link_acl where link_id = ?", ServerDb.P(id))
        Return SaveAcl(dba, id)
    End Function

    Private Function Values() As CESType_dbCol()
        Return ServerDb.P(name, url, If(Desc, ""), ClassId, If(ClassName, ""), If(ClassFullName, ""), -CInt(ifShow), -CInt(ifOpen), If(Paras, ""), CreUid)
    End Function

    Private Function SaveAcl(ByVal dba As IDBAccessor, ByVal id As Integer) As Boolean
        errNumber = 0 : errDescription = ""
        For i = 1 To Acl.Count
            dba.ExecSql("insert into es_outer_link_acl (link_id, role_id, dept_ids) values (?, ?, ?)", ServerDb.P(id, Acl.Item(i).roleId, If(Acl.Item(i).deptIds, "")))
        Next
        Return True
    End Function
End Class
