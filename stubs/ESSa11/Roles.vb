' Stand-in for ESSa11's roles on the server database (ESCommon.ServerDb): es_role.
Imports ESCommon

Partial Public Class ESRole
    ' Loads one role, by id (by = 1) or by name (2); False with errDescription when there is
    ' none. withUsers changes nothing here.
    Public Function GetOne(ByVal by As Integer, ByVal key As Object, ByVal withUsers As Boolean) As Boolean
        Return FillOne(AddressOf Fill, "No such role.", "select id, name, builtin from es_role where " & If(by = 2, "name", "id") & " = ?", key)
    End Function

    Friend Sub Fill(ByVal rs As IRecordset)
        Id = CInt(rs.Fields(0))
        Name = CStr(rs.Fields(1))
        BuiltIn = CInt(rs.Fields(2)) <> 0
    End Sub
End Class

Partial Public Class ESRoles
    ' Lists every role. withUsers changes nothing here.
    Public Function GetAll(ByVal withUsers As Boolean) As Boolean
        Return GetAllInRoles("")
    End Function

    ' Lists the roles of the comma list roleIds; every role when it is empty.
    Public Function GetAllInRoles(ByVal roleIds As Object) As Boolean
        Dim ids = CStr(If(roleIds, ""))
        Return AddRows(AddressOf Role, "select id, name, builtin from es_role where ? = '' or instr(',' || ? || ',', ',' || id || ',') > 0 order by id", ids, ids)
    End Function

    Private Function Role(ByVal rs As IRecordset) As ESRole
        Dim r As New ESRole
        r.conn(mState)
        r.Fill(rs)
        Return r
    End Function
End Class
