' Stand-in for ESWCom10's outer links on the server database (ESCommon.ServerDb): es_outer_link
' and, per link, the roles that may see it (es_outer_link_acl).
Imports ESCommon

Partial Public Class ESOuterLinks
    ' Loads every outer link with its access list, in id order.
    Public Function GetAll() As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = ServerDb.Open(m_state)
        Dim rs = dba.ExecQuery("select l.id, l.name, l.url, l.descr, l.class_id, l.class_name, l.class_full_name, l.if_show, l.if_open, l.cre_uid, coalesce(u.name, ''), l.cre_time, l.paras from es_outer_link l left join es_user u on u.id = l.cre_uid order by l.id")
        Do Until rs.EOF
            Dim l As New ESOuterLink With {.name = CStr(rs.Fields(1)), .url = CStr(rs.Fields(2)), .Desc = CStr(rs.Fields(3)), .ClassId = CInt(rs.Fields(4)), .ClassName = CStr(rs.Fields(5)),
                .ClassFullName = CStr(rs.Fields(6)), .ifShow = CInt(rs.Fields(7)) <> 0, .ifOpen = CInt(rs.Fields(8)) <> 0, .CreUid = CInt(rs.Fields(9)), .CreUName = CStr(rs.Fields(10)), .CreTime = CDate(rs.Fields(11)), .Paras = CStr(rs.Fields(12))}
            l.conn(m_state)
            Dim acl = dba.ExecQuery("select a.role_id, coalesce(r.name, ''), a.dept_ids from es_outer_link_acl a left join es_role r on r.id = a.role_id where a.link_id = ? order by a.role_id", ServerDb.P(rs.Fields(0)))
            Do Until acl.EOF
                l.Acl.Add(New CESType_OuterLinkAci With {.roleId = CInt(acl.Fields(0)), .roleName = CStr(acl.Fields(1)), .deptIds = CStr(acl.Fields(2))})
                acl.moveNext()
            Loop
            m_items.Add(l)
            rs.moveNext()
        Loop
        Return True
    End Function
End Class
