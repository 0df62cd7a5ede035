' Stand-in for ESSa11's self-registration on the server database (ESCommon.ServerDb): a new
' user of es_user, with the department and, for an outer user, the company and address given.
Imports ESCommon

Partial Public Class ESUser
    ' False with errDesc when another user has this login name.
    Public Function checkUnique(ByRef errDesc As Object) As Boolean
        If Db().ExecQuery("select 1 from es_user where login = ? and id <> ?", ServerDb.P(login, Id)).EOF Then Return True
        errDesc = "The login name " & login & " is taken."
        Return False
    End Function

    ' Adds the user; Id is the new user's id. The two arguments change nothing here.
    Public Function Reg(ByVal para1 As String, ByVal para2 As String) As Boolean
        errNumber = 0 : errDescription = ""
        Dim dba = Db()
        dba.ExecSql("insert into es_user (login, name, pwd, first_name, last_name, email, mobile, dept_id, company, address, zipcode, phone, is_outer) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
            ServerDb.P(login, Name, ESAgent.PwdHash(pwd), If(FirstName, ""), If(LastName, ""), If(Email, ""), If(MobilePhone, ""), deptId, Company, Address, ZipCode, TelePhone, CInt(IsOuter)))
        Id = CInt(dba.ExecQuery("select last_insert_rowid()").Fields(0))
        Return True
    End Function
End Class
