Imports System.IO
Imports ESWeb10.ESWeb10
Imports Xunit

' Sign-in and the frames' lists on a server database of their own, created from the shipped
' SQL in a temp folder.
Public Class ServerSignInTests
    Implements IDisposable
    Private ReadOnly db As String = Path.Combine(Path.GetTempPath(), "es-" & Guid.NewGuid().ToString("N") & ".db")

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(db)
    End Sub

    ' Signs the seeded user in as customLogin does.
    Private Function SignIn(ByVal login As String, ByVal pwd As String, ByRef c As connInfo, Optional ByRef agent As ESSa11.ESAgent = Nothing) As Boolean
        agent = New ESSa11.ESAgentClass
        Return agent.login("127.0.0.1", 7777, db, login, pwd, c.m_state, c.m_login, False, ESCommon.CESEnum_AppNo.App_Server, "", 1, , , "127.0.0.1", "localhost")
    End Function

    ' A wrong password or user is refused with the server's message; the right one signs in,
    ' always as the unlicensed edition, which the site's own check refuses.
    <Fact>
    Public Sub SignInChecksPasswordAndReportsNoLicence()
        Dim c As connInfo, agent As ESSa11.ESAgent = Nothing
        Assert.False(SignIn("admin", "user1", c, agent))
        Assert.Equal("Wrong user name or password.", agent.errDescription)
        Assert.False(SignIn("nobody", "admin", c, agent))
        Assert.True(SignIn("USER1", "user1", c))
        Assert.Equal(2, c.m_state.userId)
        Assert.Equal(CShort(ESCommon.CESEnum_Edition.EDITION_NEWBEE), c.m_login.edition)
        Assert.NotEqual("", c.m_state.sesId)
    End Sub

    ' The left tree's members list the seeded template under its class with fill rights, and
    ' admin's to-do item by template and task; user1 has the template but nothing to do.
    <Fact>
    Public Sub FramesListTemplateAndToDo()
        Dim c As connInfo
        SignIn("admin", "admin", c)
        Dim menu As New ESCore11.ESMenu
        menu.conn(c.m_state)
        Assert.True(menu.GetAll(c.m_state.userId, 0, False, Nothing, 0))
        Assert.Equal(1, menu.Count)
        Assert.Equal("Expense claim", menu.Item(1).Name)
        Assert.Equal("Forms", menu.Item(1).menuPath)
        Assert.Equal("TRW", menu.Item(1).itmType)
        Dim wi As New ESCore11.ESMenu
        wi.conn(c.m_state)
        Assert.True(wi.GetWiTree(c.m_state.userId, ESCore11.CESEnum_wiState.All, Nothing, 0, 0, "", ""))
        Assert.Equal(1, wi.Count)
        Assert.Equal("1/1-0", wi.Item(1).Id)
        Assert.Equal("Approve", wi.Item(1).Name)
        Assert.Equal("Expense claim", wi.Item(1).path)
        Assert.Equal(ESCore11.CESEnum_wiState.todo, CType(wi.Item(1).menu, ESCore11.CESEnum_wiState))
        Dim other As connInfo
        SignIn("user1", "user1", other)
        Dim none As New ESCore11.ESMenu
        none.conn(other.m_state)
        none.GetWiTree(other.m_state.userId, ESCore11.CESEnum_wiState.All, Nothing, 0, 0, "", "")
        Assert.Equal(0, none.Count)
    End Sub

    ' The template's groups, its tables got as getTabs_ gets them: the Item values of the cases
    ' with a to-do item of the task, none done; a user without rights is refused.
    <Fact>
    Public Sub GroupTreeOfTemplate()
        Dim c As connInfo
        SignIn("admin", "admin", c)
        Dim esm As New ESCore11.ESM, tabs As ESCore11.ESxlTables = Nothing
        esm.connect(c.m_state, Nothing, 1)
        Assert.True(esm.getBenchTmpTable("1", c.m_state.userId, 0, tabs))
        Assert.True(tabs.setUserAuthData("1", c.m_state.userId, 0, True))
        Assert.False(tabs.setUserAuthData("1", 99, 0, True))
        Dim rs = tabs.Item(1).GetGrpTree(c.m_state.userId, 1, 1, "", Nothing)
        Assert.Equal("F1", rs.FieldName(0))
        Assert.Equal("Travel", rs.Fields(0))
        Assert.Equal(0, tabs.Item(1).GetGrpTree(c.m_state.userId, 2, 1, "", Nothing).TotalCount)
    End Sub

    ' Sign-out through the site ends the session on the server and logs it.
    <Fact>
    Public Sub TerminateSessionEndsIt()
        Dim c As connInfo
        SignIn("admin", "admin", c)
        c.addLogOnLogout = True
        ESVbPub.TerminateSession(c)
        Dim dba = ESCommon.ServerDb.Open(db)
        Assert.False(IsDBNull(dba.ExecQuery("select end_time from es_session where ses_id = ?", ESCommon.ServerDb.P(c.m_state.sesId)).Fields(0)))
        Assert.Equal(1, dba.ExecQuery("select count(*) from es_log where ses_id = ?", ESCommon.ServerDb.P(c.m_state.sesId)).Fields(0))
    End Sub
End Class
