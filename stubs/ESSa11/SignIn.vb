' Stand-in for ESSa11's sign-in (ESAgent) and sessions (ESSessions) on the server database
' (ESCommon.ServerDb): the user name and password are checked against es_user (SHA-256 of the
' password), a signed-in session is a row of es_session. The stand-in holds no licence: every
' login state reports the edition EDITION_NEWBEE and a licence count of 0. Its flags are
' VB's True (-1) or False (0), as the site sets them itself.
Imports System.Security.Cryptography
Imports System.Text
Imports ESCommon

Partial Public Class ESAgent
    ' The state of a connection before sign-in: the server, port and database, no session.
    Public Function getConnState(ByVal server As String, ByVal port As Integer, ByVal para1 As Object, ByVal para2 As Object, ByVal db As String, ByVal appNo As Object) As CESType_ConnState
        Dim st As CESType_ConnState
        st.server = server
        st.port = port
        st.db = ServerDb.Name(db)
        st.AppNo = CInt(appNo)
        ServerDb.Open(st.db)
        st.assigned = True
        st.sesId = ""
        Return st
    End Function

    ' Signs userLogin in with pwd; False with errDescription when the user or the password is
    ' wrong. The version, key number and trailing flags change nothing here.
    Public Function login(ByVal server As String, ByVal port As Integer, ByVal db As String, ByVal userLogin As String, ByVal pwd As String, ByRef connState As CESType_ConnState, ByRef loginState As CESType_LoginState, ByRef noFW As Boolean, ByVal appNo As Object, ByVal version As String, ByVal keyNo As Integer, Optional ByVal para1 As Object = Nothing, Optional ByVal para2 As Object = Nothing, Optional ByVal clientIP As String = "", Optional ByVal hostName As String = "") As Boolean
        errDescription = ""
        Dim st = getConnState(server, port, Nothing, Nothing, db, appNo)
        Dim dba = ServerDb.Open(st.db)
        Dim rs = dba.ExecQuery("select id, name, login, pwd, dept_id, is_admin, is_dept_admin, is_designer, is_notice_admin, is_proc_admin from es_user where login = ?", ServerDb.P(userLogin))
        If rs.EOF OrElse Not String.Equals(CStr(rs.Fields("pwd")), PwdHash(pwd), StringComparison.OrdinalIgnoreCase) Then
            errDescription = "Wrong user name or password."
            Return False
        End If
        st.userId = CInt(rs.Fields("id"))
        st.userName = CStr(rs.Fields("name"))
        st.ip = clientIP
        st.computerName = hostName
        st.sesId = Guid.NewGuid().ToString("N")
        dba.ExecSql("insert into es_session (ses_id, user_id, app_no, ip, host) values (?, ?, ?, ?, ?)", ServerDb.P(st.sesId, st.userId, st.AppNo, clientIP, hostName))
        connState = st
        Dim ls As CESType_LoginState
        ls.userId = st.userId
        ls.userName = st.userName
        ls.userLogin = CStr(rs.Fields("login"))
        ls.chargeDeptId = CInt(rs.Fields("dept_id"))
        ls.isAdmin = -CInt(rs.Fields("is_admin"))
        ls.isDeptAdmin = -CInt(rs.Fields("is_dept_admin"))
        ls.isDesigner = -CInt(rs.Fields("is_designer"))
        ls.isNoticeAdmin = -CInt(rs.Fields("is_notice_admin"))
        ls.isProcessAdmin = -CInt(rs.Fields("is_proc_admin"))
        ls.un = 0
        ls.edition = CESEnum_Edition.EDITION_NEWBEE
        loginState = ls
        noFW = False
        Return True
    End Function

    ' The stored form of a password: SHA-256 of its UTF-8 bytes in lower-case hex.
    Friend Shared Function PwdHash(ByVal pwd As String) As String
        Using sha = SHA256.Create()
            Return String.Concat(sha.ComputeHash(Encoding.UTF8.GetBytes(If(pwd, ""))).Select(Function(b) b.ToString("x2")))
        End Using
    End Function
End Class

Partial Public Class ESSessions
    ' The open session sesId works from now on for userId, when its own user is an agent of that
    ' user (es_agent).
    Public Function OnBehalf(ByVal sesId As String, ByVal userId As Object) As Boolean
        Dim n = Db().ExecSql("update es_session set agent_id = user_id, user_id = ? where ses_id = ? and end_time is null and exists (select 1 from es_agent a where a.agent_id = es_session.user_id and a.user_id = ?)", ServerDb.P(CInt(userId), sesId, CInt(userId)))
        If n = 0 Then
            errNumber = -1
            errDescription = "This session cannot work for that user."
        End If
        Return n > 0
    End Function
End Class
