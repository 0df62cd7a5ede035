' Stand-in for ESSa11's home settings, users and user roles on the server database
' (ESCommon.ServerDb): tables es_home, es_user, es_dept, es_user_role and es_role.
Imports ESCommon

Partial Public Class ESHome
    ' Connects and loads the home settings.
    Public Shadows Sub conn(ByVal state As CESType_ConnState)
        MyBase.conn(state)
        Dim rs = Db().ExecQuery("select acct_day, allow_outer, auto_reg_user, reg_prompt, email_content from es_home order by id limit 1")
        If rs.EOF Then Exit Sub
        acctDay = CInt(rs.Fields(0))
        AllowOuter = CInt(rs.Fields(1)) <> 0
        AutoRegUser = CInt(rs.Fields(2)) <> 0
        RegPrompt = CStr(rs.Fields(3))
        EmailContent = CStr(rs.Fields(4))
    End Sub
End Class

Partial Public Class ESUser
    Private mOption As CESType_UserOption
    ' An outer user's company and address.
    Public Company As String = ""
    Public Address As String = ""
    Public ZipCode As String = ""
    Public TelePhone As String = ""
    Public IsOuter As Boolean
    ' A query of users with their department's name (dept_name).
    Friend Const UserSql As String = "select u.*, coalesce(d.name, '') as dept_name from es_user u left join es_dept d on d.id = u.dept_id"

    ' Loads one user, by id (by = 1) or by login (2), with the user's options; False with
    ' errDescription when there is none. The trailing flags change nothing here.
    Public Function GetOne(ByVal by As Integer, ByVal key As Object, ByVal para As Object, ByVal withRoles As Boolean, ByVal withDepts As Boolean, ByVal withOption As Boolean, ByVal withAcl As Boolean) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery(UserSql & " where " & If(by = 2, "u.login", "u.id") & " = ?", ServerDb.P(key))
        If rs.EOF Then
            errNumber = -1
            errDescription = "No such user."
            Return False
        End If
        Fill(rs)
        Return True
    End Function

    ' Takes the user of the current row of a UserSql query, with the user's options.
    Friend Sub Fill(ByVal rs As IRecordset)
        Id = CInt(rs.Fields("id"))
        Name = CStr(rs.Fields("name"))
        login = CStr(rs.Fields("login"))
        FirstName = CStr(rs.Fields("first_name"))
        LastName = CStr(rs.Fields("last_name"))
        Email = CStr(rs.Fields("email"))
        MobilePhone = CStr(rs.Fields("mobile"))
        deptId = CInt(rs.Fields("dept_id"))
        deptName = CStr(rs.Fields("dept_name"))
        BuiltIn = CInt(rs.Fields("builtin")) <> 0
        isAdministrator = CInt(rs.Fields("is_admin")) <> 0
        isDeptAdmin = CInt(rs.Fields("is_dept_admin")) <> 0
        isDesigner = CInt(rs.Fields("is_designer")) <> 0
        isNoticeAdmin = CInt(rs.Fields("is_notice_admin")) <> 0
        isProcAdmin = CInt(rs.Fields("is_proc_admin")) <> 0
        mOption.ShowDoneWi = CInt(rs.Fields("show_done_wi"))
        mOption.WiDateUnit = CInt(rs.Fields("wi_date_unit"))
        mOption.WiDateNum = CInt(rs.Fields("wi_date_num"))
        mOption.DftWin = CInt(rs.Fields("dft_win"))
        mOption.DftRtId = CStr(rs.Fields("dft_rt_id"))
    End Sub

    ' The options of user userId; 0 means the user GetOne loaded.
    Public Function GetOption(ByVal userId As Short) As CESType_UserOption
        If userId <> 0 Then GetOne(1, CInt(userId), Nothing, False, False, True, False)
        Return mOption
    End Function
End Class

' One role of a user.
Public Class ESUserRole
    Public roleId As Integer
    Public roleName As String
End Class

Partial Public Class ESUserRoles
    ' Lists the roles of user userId (ESUserRole items). The role type, mode and para change
    ' nothing here.
    Public Function getUserRoles(ByVal roleType As CESEnum_RoleType, ByVal userId As Integer, ByVal mode As Integer, ByVal para As Object) As Boolean
        Dim rs = Db().ExecQuery("select r.id, r.name from es_user_role ur join es_role r on r.id = ur.role_id where ur.user_id = ? order by r.id", ServerDb.P(userId))
        Do Until rs.EOF
            Add(New ESUserRole With {.roleId = CInt(rs.Fields(0)), .roleName = CStr(rs.Fields(1))})
            rs.moveNext()
        Loop
        Return True
    End Function
End Class

Partial Public Class ESUsers
    ' Lists every user, or with the filter the users of its role (by id, else by name).
    Public Function GetAll() As Boolean
        Dim rn = If(mFilter.roleName, "")
        Return Load("where (? = 0 and ? = '') or u.id in (select ur.user_id from es_user_role ur join es_role r on r.id = ur.role_id where r.id = ? or r.name = ?)", mFilter.roleId, rn, mFilter.roleId, rn)
    End Function

    ' Lists the users of the comma list userIds; every user when it is empty.
    Public Function GetAllInUsers(ByVal userIds As Object) As Boolean
        Dim ids = If(CStr(userIds), "")
        Return Load("where ? = '' or instr(',' || ? || ',', ',' || u.id || ',') > 0", ids, ids)
    End Function

    ' Lists the users of role roleId. The template rtId changes nothing here.
    Public Function GetAllInRole(ByVal roleId As Object, ByVal rtId As Object) As Boolean
        Return Load("where u.id in (select user_id from es_user_role where role_id = ?)", roleId)
    End Function

    ' Lists the designers. The arguments change nothing here.
    Public Function GetAllDesigner(ByVal userId As Integer, ByVal para1 As Integer, ByVal para2 As Integer) As Boolean
        Return Load("where u.is_designer <> 0")
    End Function

    Private Function Load(ByVal where As String, ByVal ParamArray values() As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery(ESUser.UserSql & " " & where & " order by u.id", ServerDb.P(values))
        Do Until rs.EOF
            Dim u As New ESUser
            u.conn(mState)
            u.Fill(rs)
            Add(u)
            rs.moveNext()
        Loop
        Return True
    End Function
End Class
