' Stand-in for ESSa11's departments on the server database (ESCommon.ServerDb): es_dept, whose
' admin column holds the comma list of the department's administrators' user ids.
Imports ESCommon

Partial Public Class ESDept
    ' Loads one department, by id (by = 1) or by name (2); False with errDescription when there
    ' is none.
    Public Function GetOne(ByVal by As Integer, ByVal key As Object) As Boolean
        Return FillOne(AddressOf Fill, "No such department.", "select * from es_dept where " & If(by = 2, "name", "id") & " = ?", key)
    End Function

    Friend Sub Fill(ByVal rs As IRecordset)
        Id = CInt(rs.Fields("id"))
        Name = CStr(rs.Fields("name"))
        no = CStr(rs.Fields("no"))
        superId = CInt(rs.Fields("super_id"))
        isOrg = CInt(rs.Fields("is_org")) <> 0
        IsOuter = CInt(rs.Fields("is_outer")) <> 0
    End Sub

    ' False with errDesc when another department has this name or number.
    Public Function checkUnique(ByRef errDesc As Object) As Boolean
        If Db().ExecQuery("select 1 from es_dept where (name = ? or no = ?) and id <> ?", ServerDb.P(Name, no, Id)).EOF Then Return True
        errDesc = "A department with the name " & Name & " or the number " & no & " exists."
        Return False
    End Function

    ' Adds the department (Id 0, Id is then the new one's) or updates department Id.
    Public Function Save() As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        Dim p = ServerDb.P(Name, no, superId, CInt(isOrg), CInt(IsOuter), Id)
        If Id = 0 Then
            dba.ExecSql("insert into es_dept (name, no, super_id, is_org, is_outer) values (?, ?, ?, ?, ?)", p)
            Id = CInt(dba.ExecQuery("select last_insert_rowid()").Fields(0))
        ElseIf dba.ExecSql("update es_dept set name = ?, no = ?, super_id = ?, is_org = ?, is_outer = ? where id = ?", p) = 0 Then
            Return Fail("No such department.")
        End If
        Return True
    End Function

    ' The comma list of the administrators of department deptId.
    Public Function GetAdmin(ByVal deptId As Integer) As String
        Return CStr(Db().ExecQuery("select coalesce(max(admin), '') from es_dept where id = ?", ServerDb.P(deptId)).Fields(0))
    End Function

    Public Sub SetAdmin(ByVal admin As String, ByVal deptId As Integer)
        errNumber = 0 : errDescription = ""
        If Db().ExecSql("update es_dept set admin = ? where id = ?", ServerDb.P(If(admin, ""), deptId)) > 0 Then Exit Sub
        Fail("No such department.")
    End Sub
End Class

Partial Public Class ESDepts
    ' A with-clause t(id, lvl): the departments under the department ? (all with ? empty, the
    ' department itself at level 0), and the department rows in tree order.
    Private Const Tree As String = "with recursive t(id, lvl) as (select id, 0 from es_dept where (? = '' and super_id = 0) or cast(id as text) = ? union all select d.id, t.lvl + 1 from es_dept d join t on d.super_id = t.id) select d.*, t.lvl from t join es_dept d on d.id = t.id "

    ' Lists the departments under rootDeptId (all when it is empty) in tree order, the root's
    ' superId taken as 0: mode 0 the inner ones, 1 the outer ones, -1 both.
    Public Function GetAll(ByVal mode As Integer, ByVal rootDeptId As Object) As Boolean
        Dim root = CStr(If(rootDeptId, ""))
        Return AddRows(AddressOf Dept, Tree & "where ? = -1 or d.is_outer = ? order by t.lvl, d.id", root, root, mode, mode)
    End Function

    ' Lists the departments of the comma list deptIds (all when it is empty) in tree order.
    Public Function GetAllInDepts(ByVal deptIds As Object, ByVal para As Object) As Boolean
        Dim ids = CStr(If(deptIds, ""))
        Return AddRows(AddressOf Dept, Tree & "where ? = '' or instr(',' || ? || ',', ',' || d.id || ',') > 0 order by t.lvl, d.id", "", "", ids, ids)
    End Function

    ' The department of a tree row, the root's superId taken as 0.
    Private Function Dept(ByVal rs As IRecordset) As ESDept
        Dim d As New ESDept
        d.conn(mState)
        d.Fill(rs)
        If CInt(rs.Fields("lvl")) = 0 Then d.superId = 0
        Return d
    End Function
End Class
