Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Administration through the XSP stand-in, signed in as admin by the test page: departments,
' role members, template rights and designers, outer links; self-registration without sign-in.
Public Class AdminTests
    Implements IClassFixture(Of SiteFixture)
    Private ReadOnly s As SiteFixture

    Public Sub New(ByVal f As SiteFixture)
        s = f
    End Sub

    ' A department added under Head Office is a node of the picker tree; a second one with its
    ' number is refused.
    <Fact>
    Public Sub AddedDepartmentInPickerTree()
        Dim jar = s.SignIn()
        Dim u = "sys/sysDept.aspx?superDeptId=1&superDeptName=Head+Office"
        Assert.Contains("window.parent.ReturnDeptsSet(true)", Post(u, jar, "txtNo=07&txtName=Sales&hidSuperId=1&btnOk=OK"))
        Assert.Matches("<a id=""T\d+""[^>]*>Sales</a>", s.Fetch("sys/sysSelectDepts.aspx", jar))
        Assert.Contains("the+number+07+exists", Post(u, jar, "txtNo=07&txtName=Other&hidSuperId=1&btnOk=OK"))
    End Sub

    ' A department renamed while its dialog is open is refused on OK, not added again under its
    ' old name.
    <Fact>
    Public Sub RenamedDepartmentNotAddedAgain()
        Dim jar = s.SignIn()
        s.Exec("insert into es_dept (id, name, no, super_id) values (40, 'Audit', '40', 1)")
        Dim u = "sys/sysDept.aspx?dept=Audit"
        Dim html = s.Fetch(u, jar)
        s.Exec("update es_dept set name = 'Review' where id = 40")
        Assert.DoesNotContain("ReturnDeptsSet(true)", Post(u, jar, "txtNo=41&txtName=Audit&hidSuperId=1&btnOk=OK", html))
        Assert.Equal(0, CInt(s.Exec("select count(*) from es_dept where name = 'Audit'")))
    End Sub

    ' The administrator checked in sysDeptAdmin is checked when the page opens again.
    <Fact>
    Public Sub DepartmentAdministratorSet()
        Dim jar = s.SignIn()
        Dim u = "sys/sysDeptAdmin.aspx?deptId=1&deptName=Head+Office"
        Assert.DoesNotContain("checked", Regex.Match(s.Fetch(u, jar), "<input[^>]*chkUser[^>]*>").Value)
        Assert.Contains("window.parent.AfterDeptAdmin()", Post(u, jar, "grd$ctl01$chkUser=on&btnOk=OK"))
        Assert.Contains("checked", Regex.Match(s.Fetch(u, jar), "<input[^>]*chkUser[^>]*>").Value)
    End Sub

    ' OK hands the ids of the checked members to the parent window.
    <Fact>
    Public Sub CheckedRoleMembersReachParent()
        Dim jar = s.SignIn()
        Assert.Contains("window.parent.AfterRoleUser('2')", Post("sys/sysRoleUser.aspx?roleId=2&roleName=Staff", jar, "grd$ctl02$chkUser=on&btnOk=OK"))
    End Sub

    ' The rights rows posted through linkSave replace the template's rights and are shown again.
    <Fact>
    Public Sub TemplateRightsSavedThroughLinkSave()
        Dim jar = s.SignIn()
        Dim u = "sys/sysTmpAuth.aspx?rtId=1&rtName=Expense+claim"
        Dim rows = "Role|Staff|0|||true|true|true|true|true|false|true|false|0|0|0|0|||1|2|0||||0" & vbLf &
                   "User|User One|1|1|Head Office|true|false|false|false|true|true|false|false|1|0|0|0|||0|2|0||||1"
        Assert.Contains("window.parent.closeAcl()", Post(u, jar, "__EVENTTARGET=linkSave&hidData=" & WebUtility.UrlEncode(rows)))
        Dim t = Regex.Replace(s.Fetch(u, jar), "<[^>]*>|\s+", " ")
        Assert.Matches("Role +Staff +0 +\(all departments\) +True ", t)
        Assert.Matches("User +User One +1 +1 +Head Office +False ", t)
    End Sub

    ' In User One's case and case list a field hidden in his rights row is not shown, and one left
    ' out of its editable fields is read-only.
    <Fact>
    Public Sub FieldRightsTakeEffect()
        Dim jar = s.SignIn("user1")
        s.Exec("insert into es_tmp_acl (rt_id, auth_type, user_id, flds_editable, flds_hidden) values (1, 1, 2, '1,2', '2')")
        Try
            Dim page = s.Fetch("Appfunc/main.aspx?rcId=1&isReadOnly=0", jar)
            Assert.DoesNotContain("12.5", page)
            Assert.Matches("<td (?=[^>]*s=""-1"")(?=[^>]*fid=""3"")", page)
            s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=TRWC", jar)
            Assert.DoesNotContain(">12.5<", s.Fetch("Appfunc/dataQuery.aspx", jar))
        Finally
            s.Exec("delete from es_tmp_acl where rt_id = 1 and auth_type = 1 and user_id = 2")
        End Try
    End Sub

    ' Designers are saved only with one who has read, write and map; then all four are checked.
    <Fact>
    Public Sub DesignersSetAndReadBack()
        Dim jar = s.SignIn()
        Dim u = "sys/sysTmpDesigner.aspx?rtId=1&rtName=Expense+claim"
        Assert.Contains("Give at least one designer", Post(u, jar, "grd$ctl01$chkRead=on&grd$ctl01$chkWrite=on&btnOk=OK"))
        Assert.Contains("window.parent.closeAcl()", Post(u, jar, "grd$ctl01$chkRead=on&grd$ctl01$chkWrite=on&grd$ctl01$chkMap=on&btnOk=OK"))
        Assert.Equal(4, Regex.Matches(s.Fetch(u, jar), "type=""checkbox""[^>]*checked").Count)
    End Sub

    ' A link saved for the Administrators role is listed in admin's navigation tree.
    <Fact>
    Public Sub OuterLinkSavedAndListed()
        Dim jar = s.SignIn()
        Assert.Contains("IsAddNextRecord()", Post("sys/DefinedUrl.aspx?sType=AddRs", jar, "txtUrlName=Intranet&txtUrlPath=intra.example%2F&cboIsView=Yes&cboIsOpen=No&hidRoleIds=1&hidRoles=1%7CAdministrators&hidDepts=%7C&btnSave=Save"))
        Assert.Contains(">Intranet</a>", s.Fetch("Main/left_begin.aspx", jar))
    End Sub

    ' A link saved with a secure address links to it as given in both navigation trees.
    <Fact>
    Public Sub OuterLinkKeepsSecureAddress()
        Dim jar = s.SignIn()
        Assert.Contains("IsAddNextRecord()", Post("sys/DefinedUrl.aspx?sType=AddRs", jar, "txtUrlName=Wiki&txtUrlPath=https%3A%2F%2Fwiki.example%2F&cboIsView=Yes&cboIsOpen=No&hidRoleIds=1&hidRoles=1%7CAdministrators&hidDepts=%7C&btnSave=Save"))
        For Each tree In {"Main/left_begin.aspx", "Main/left_begin1.aspx"}
            Assert.Contains("href=""https://wiki.example/""", s.Fetch(tree, jar))
        Next
    End Sub

    ' Registered through userreq (in Head Office) and userreqN (in no department), the users are
    ' listed by department in SelGrid; an empty name and a taken login are refused.
    <Fact>
    Public Sub RegisteredUsersFound()
        Dim jar As New CookieContainer
        Dim u = "Main/userreq.aspx"
        Assert.Contains("Your registration was sent.", Post(u, jar, "txtName=Ann+Lee&txtLogin=ann&txtPwd=a&txtDept=Head+Office&hidDeptId=1&btnSubmit=Submit"))
        Assert.Contains("Enter your name.", Post(u, jar, "txtName=&txtLogin=bob&txtDept=Head+Office&hidDeptId=1&btnSubmit=Submit"))
        u = "Main/userreqN.aspx"
        Assert.Contains("Your registration was sent.", Post(u, jar, "txtName=Cy+Po&txtLogin=cy&btnSubmit=Submit"))
        Assert.Contains("alert('Enter your name.')", Post(u, jar, "txtName=&txtLogin=dd&btnSubmit=Submit"))
        Assert.Contains("The login name cy is taken.", Post(u, jar, "txtName=Cy+Two&txtLogin=cy&btnSubmit=Submit"))
        jar = s.SignIn()
        Dim dept1 = s.Fetch("Appfunc/SelGrid.aspx?u=1&p=Dept", jar), dept0 = s.Fetch("Appfunc/SelGrid.aspx?u=0&p=Dept", jar)
        Assert.Contains(">Ann Lee</option>", dept1)
        Assert.Contains(">Cy Po</option>", dept0)
    End Sub

    ' The template pages: the class tree, the templates of class 1, the picker of templates.
    <Fact>
    Public Sub TemplatesByClass()
        Dim jar = s.SignIn()
        Assert.Contains("<a id=""T1""", s.Fetch("sys/sysTmpSet.aspx", jar))
        Assert.Matches(">EC01</td><td[^>]*>Expense claim</td><td[^>]*>Forms<", s.Fetch("sys/sysShowTmpList.aspx?n=T1", jar))
        Assert.Contains("<a id=""1""", s.Fetch("Appfunc/ShowRt.aspx", jar))
    End Sub

    ' A page number past the Integer range goes to the last page of the template list.
    <Fact>
    Public Sub TemplateListGoesToLastPage()
        Dim jar = s.SignIn()
        Assert.Contains(">Expense claim</td>", Post("sys/sysShowTmpList.aspx?n=T1", jar, "txtCurPage=99999999999&btnGo=Go"))
    End Sub

    ' The pickers: the roles given are the chosen ones, a role lists its members only, and both
    ' user pickers show the department tree.
    <Fact>
    Public Sub Pickers()
        Dim jar = s.SignIn()
        Assert.Matches("id=""lstSelRoles"">\s*<option value=""2"">Staff<", s.Fetch("Appfunc/ShowSelectRoles.aspx?Ids=2", jar))
        Assert.Matches("id=""lstUsers"">\s*<option value=""2"">User One</option>\s*</select>", s.Fetch("Appfunc/SelGrid.aspx?u=3&p=Role", jar))
        Assert.Contains(">Head Office</a>", s.Fetch("Appfunc/selUser1.aspx", jar))
        Assert.Contains(">Head Office</a>", s.Fetch("sys/sysUsersSet.aspx", jar))
    End Sub

    ' The head's Links entry opens the page for a new link.
    <Fact>
    Public Sub LinksEntryOpensNewLink()
        Dim jar = s.SignIn()
        Dim u = Regex.Match(s.Fetch("Main/head.aspx", jar), "href=""\.\./(sys/DefinedUrl[^""]*)""").Groups(1).Value
        Assert.Matches("id=""hidsType""[^>]*value=""AddRs""", s.Fetch(u, jar))
    End Sub

    ' A click on a class of the tree (index 0.0) posts back and lists the class's templates.
    <Fact>
    Public Sub ClassClickListsTemplates()
        Dim jar = s.SignIn()
        Dim u = Regex.Match(Post("sys/sysTmpSet.aspx", jar, "tvTreeView=0.0"), "src=""\.\./(sys/sysShowTmpList[^""]*)""").Groups(1).Value
        Assert.Equal("sys/sysShowTmpList.aspx?n=T1", u)
        Assert.Contains(">Expense claim</td>", s.Fetch(u, jar))
    End Sub

    ' A click on a department posts back and lists its users: name, login and department.
    <Fact>
    Public Sub DepartmentClickListsUsers()
        Dim jar = s.SignIn()
        Dim u = Regex.Match(Post("sys/sysUsersSet.aspx", jar, "tvTreeView=0"), "src=""\.\./(sys/sysShowGrd[^""]*)""").Groups(1).Value
        Dim t = Regex.Replace(s.Fetch(WebUtility.HtmlDecode(u), jar), "<[^>]*>|\s+", " ")
        Assert.Matches("User One +user1 +Head Office", t)
    End Sub

    ' Switching selUser1's list to roles and back shows each tree once.
    <Fact>
    Public Sub UserPickerSwitchesLists()
        Dim jar = s.SignIn()
        Dim roles = Post("Appfunc/selUser1.aspx", jar, "__EVENTTARGET=cboDR&cboDR=Role")
        Assert.DoesNotContain(">Head Office</a>", roles)
        Assert.Equal(1, Regex.Matches(roles, ">Staff</a>").Count)
        Assert.Equal(1, Regex.Matches(Post("Appfunc/selUser1.aspx", jar, "__EVENTTARGET=cboDR&cboDR=Dept", roles), ">Head Office</a>").Count)
    End Sub

    ' A to-do branch named without its task answers the groups of every task.
    <Fact>
    Public Sub ToDoGroupsWithoutTask()
        Dim jar = s.SignIn()
        Dim u = "RequestUrl/getTreeGrp.aspx?url=main.aspx&flag=1&rtId=1"
        Assert.Equal(s.Fetch(u & "_1", jar), s.Fetch(u, jar))
    End Sub

    ' A view's groups, for a user of the view, link by the grouped fields' ids.
    <Fact>
    Public Sub ViewGroupsForUserOfView()
        Dim jar = s.SignIn("user2")
        Assert.Contains("fldId=F1_$", s.Fetch("RequestUrl/getTreeGrp.aspx?flag=3&rtId=1&url=view.aspx", jar))
    End Sub

    ' A taken login with a quote is refused in an alert that runs.
    <Fact>
    Public Sub TakenLoginAlerted()
        Dim jar As New CookieContainer
        Dim f = "txtName=Pat&txtLogin=o%27neil&txtPwd=a&txtDept=Head+Office&hidDeptId=1&btnSubmit=Submit"
        Post("Main/userreq.aspx", jar, f)
        Assert.Contains("[The login name o\u0027neil is taken.]')", Post("Main/userreq.aspx", jar, f))
    End Sub

    ' With outside users allowed, userreq opens with the outside choice checked, and the user
    ' registered with it is an outside one with the company.
    <Fact>
    Public Sub OuterUserRegistered()
        s.Exec("update es_home set allow_outer = 1")
        Try
            Dim jar As New CookieContainer
            Dim kind = Regex.Match(s.Fetch("Main/userreq.aspx", jar), "<input[^>]*value=""(\w+)""[^>]*checked").Groups(1).Value
            Post("Main/userreq.aspx", jar, "kind=" & kind & "&txtName=Al&txtLogin=al&txtPwd=a&txtCompany=Acme&txtAddress=Main+St&txtTelePhone=1&txtEmail=al%40acme.example&btnSubmit=Submit")
            Assert.Equal("Acme", s.Exec("select company from es_user where login = 'al' and is_outer <> 0"))
        Finally
            s.Exec("update es_home set allow_outer = 0")
        End Try
    End Sub

    ' Posts fields back to the page at url (its html when given) as the page's own form, with the
    ' hidden state the fields do not set.
    Private Function Post(ByVal url As String, ByVal jar As CookieContainer, ByVal fields As String, Optional ByVal html As String = Nothing) As String
        Dim state = Regex.Matches(If(html, s.Fetch(url, jar)), "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""").Cast(Of Match)().Where(Function(m) Not fields.Contains(m.Groups(1).Value & "=")).Select(Function(m) m.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(m.Groups(2).Value)))
        Return s.Fetch(url, jar, String.Join("&", state) & "&" & fields)
    End Function
End Class
