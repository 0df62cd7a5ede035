Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Xunit

' The web test classes each start the site on the same web root and database: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The lists through the XSP stand-in, on the seeded cases, work items, messages, notices, views
' and log: signed in by the test page, the notices without sign-in.
Public Class ListTests
    Implements IClassFixture(Of SiteFixture)
    Private ReadOnly s As SiteFixture

    Public Sub New(ByVal f As SiteFixture)
        s = f
    End Sub

    ' The to-do list shows admin's work item of case 1; handling it sends the page to the form
    ' with the case and the work item.
    <Fact>
    Public Sub TodoListOpensWorkItem()
        Dim jar = s.SignIn("admin")
        Dim html = s.Fetch("Main/todolist.aspx", jar)
        Assert.Contains(">Expense claim 1<", html)
        Assert.Contains("Appfunc/main.aspx?repref=&rcId=1&wiId=1&", Post("Main/todolist.aspx", jar, html, "Handle"))
    End Sub

    ' A link to work item 1 (id ":1") opens its case for editing.
    <Fact>
    Public Sub OpenLinkOpensWorkItem()
        Assert.Contains("v=""12.5"" s=""0"" fid=""2""", s.Fetch("RequestUrl/openLink.aspx?id=:1", s.SignIn("admin")))
    End Sub

    ' user2's work item that a session holds is in progress; withdrawing it empties the list, and
    ' once it is held again, Go shows it again.
    <Fact>
    Public Sub DoingWithdrawsItem()
        Dim jar = s.SignIn("user2")
        Dim html = s.Fetch("Appfunc/doing.aspx", jar)
        Assert.Contains(">Expense claim 3<", html)
        html = Post("Appfunc/doing.aspx", jar, html, "Withdraw", "dbGrid1")
        Assert.Contains("The work item was withdrawn.", html)
        Assert.DoesNotContain(">Expense claim 3<", html)
        s.Exec("insert into es_case_lock (rc_id, wi_id, ses_id, user_id) values (3, 2, 'seed', 3)")
        Assert.Contains(">Expense claim 3<", s.Fetch("Appfunc/doing.aspx", jar, Hidden(html) & "&txtCurPage=1&btnGo=Go"))
    End Sub

    ' The done list within January 2026 holds the item done on the 15th, not that of June 2025.
    <Fact>
    Public Sub DoneListByDates()
        Dim jar = s.SignIn("user2")
        Dim html = s.Fetch("Appfunc/haveDone.aspx", jar)
        Assert.Contains("2025-06-01 09:00:00", html)
        html = s.Fetch("Appfunc/DoWiCond.aspx", jar)
        html = s.Fetch("Appfunc/DoWiCond.aspx", jar, Hidden(html) & "&cond=rboCond&txtStartDate=1%2F1%2F2026&txtEndDate=1%2F31%2F2026&btnQry=Query")
        Assert.Contains("2026-01-15 10:00:00", html)
        Assert.DoesNotContain("2025-06-01", html)
    End Sub

    ' The template's case list holds the seeded cases; Hotel, the one without a work item, offers
    ' Update, which opens it editable, and is deleted.
    <Fact>
    Public Sub DataQueryDeletesCase()
        Dim jar = s.SignIn("admin")
        s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=TRW", jar)
        Dim html = s.Fetch("Appfunc/dataQuery.aspx", jar)
        Assert.Contains(">Travel<", html)
        Assert.Contains(">Hotel<", html)
        Assert.Contains("id=""update-1"" href=""main.aspx?repref=1&amp;rcId=2&amp;flag=TRW&amp;aepUrl=rcFrame.aspx&amp;isReadOnly=0""", html)
        html = Post("Appfunc/dataQuery.aspx", jar, html, "Delete")
        Assert.Contains(">Travel<", html)
        Assert.DoesNotContain(">Hotel<", html)
    End Sub

    ' A click on a detail grid's header sorts it: by Amount, Bus (2.5) comes before Train (30).
    <Theory>
    <InlineData("admin", "Appfunc/rcFrame.aspx?repref=1&flag=TRW", "Appfunc/dataQuery.aspx")>
    <InlineData("admin", "Main/todolist.aspx?tid1=1&repref=1", "Main/todolist.aspx")>
    <InlineData("user2", "Appfunc/haveDone.aspx?tid=1&repref=1", "Appfunc/haveDone.aspx")>
    Public Sub DetailGridSortsByHeader(ByVal user As String, ByVal open As String, ByVal url As String)
        Dim jar = s.SignIn(user)
        Dim html = s.Fetch(open, jar)
        If Not open.StartsWith(url) Then html = s.Fetch(url, jar)
        Assert.Matches(">Train<[\s\S]*>Bus<", html)
        html = Post(url, jar, html, "Amount", "dbGrid2")
        Assert.Matches(">Bus<[\s\S]*>Train<", html)
    End Sub

    ' The template's entry in the menu opens its case list with a New button for admin, who may
    ' create cases.
    <Fact>
    Public Sub CaseListOffersNew()
        Dim jar = s.SignIn("admin")
        Dim flag = Regex.Match(s.Fetch("Main/left_begin1.aspx", jar), "rcFrame\.aspx\?repref=1&amp;flag=(\w+)").Groups(1).Value
        s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=" & flag, jar)
        Assert.Contains("id=""btnAdd""", s.Fetch("Appfunc/rcHead.aspx", jar))
    End Sub

    ' A condition on Item from the condition page narrows the case list, and the rows of the view
    ' "Expense items", to Travel.
    <Theory>
    <InlineData("admin", "rcFrame.aspx?repref=1&flag=TRW", "dataCond.aspx?aepUrl=../Appfunc/dataQuery.aspx")>
    <InlineData("user2", "view.aspx?repref=1&name=Expense%20items", "dataCond.aspx?isView=1&aepUrl=../Appfunc/view.aspx")>
    Public Sub ConditionNarrowsCases(ByVal user As String, ByVal list As String, ByVal cond As String)
        Dim jar = s.SignIn(user)
        s.Fetch("Appfunc/" & list, jar)
        Dim html = s.Fetch("Appfunc/" & cond, jar)
        Assert.Contains(">Item<", html)
        html = s.Fetch("Appfunc/dataCond.aspx", jar, Hidden(html) & "&__EVENTTARGET=btnQry&chkAlias_1=on&cboop1_1=like&txtv1_1=Trav&txtv2_1=")
        Assert.Contains(">Travel<", html)
        Assert.DoesNotContain(">Meals<", html)
    End Sub

    ' "abc" as the lower bound of Total keeps the condition page, with the number check's
    ' message, and runs no query.
    <Fact>
    Public Sub ConditionRefusesNotANumber()
        Dim jar = s.SignIn("admin")
        s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=TRW", jar)
        Dim html = s.Fetch("Appfunc/dataCond.aspx?aepUrl=../Appfunc/dataQuery.aspx", jar)
        html = s.Fetch("Appfunc/dataCond.aspx", jar, Hidden(html) & "&__EVENTTARGET=btnQry&chkAlias_2=on&cboop1_2=between&txtv1_2=abc&txtv2_2=100")
        Assert.Contains("[Expense] - [Total] must be a number.", html)
        Assert.DoesNotContain("lblRecordNum", html)
    End Sub

    ' The view "Expense items" of the role Viewers lists Item and Total of the cases.
    <Fact>
    Public Sub ViewListsRows()
        Dim html = s.Fetch("Appfunc/view.aspx?repref=1&name=Expense%20items", s.SignIn("user2"))
        Assert.Matches(">Travel</td><td[^>]*>50<", html)
        Assert.Matches(">Meals</td><td[^>]*>30<", html)
    End Sub

    ' Sorted by Item, the view "Expense items" shows the Item "Apples & pears" as written.
    <Fact>
    Public Sub ViewSortedShowsItemAsWritten()
        s.SignIn()
        s.Exec("insert into es_case (rc_id, rt_id, fill_uid) values (1601, 1, 3); insert into T1 (rc_id, F1) values (1601, 'Apples & pears')")
        Dim jar = s.SignIn("user2")
        Dim html = Post("Appfunc/view.aspx", jar, s.Fetch("Appfunc/view.aspx?repref=1&name=Expense%20items", jar), "Item", "dbGrid1")
        Assert.Contains(">Apples &amp; pears<", html)
    End Sub

    ' A message sent to admin just before one session opens the to-do list shows in that
    ' session's poll, and not again in another's.
    <Fact>
    Public Sub NewMessageShownOnce()
        Dim a = s.SignIn("admin"), b = s.SignIn("admin")
        Dim pa = s.Fetch("Appfunc/currentMsg.aspx", a), pb = s.Fetch("Appfunc/currentMsg.aspx", b)
        s.Exec("insert into es_msg (user_id, from_uid, content, send_time) values (1, 2, 'Please check', datetime('now', 'localtime', '-2 seconds'))")
        s.Fetch("Main/todolist.aspx", a)
        Thread.Sleep(61000)
        Assert.Contains("popmsg(""You have [1] new messages"",""User&nbsp;One:&nbsp;Please&nbsp;check"")", s.Fetch("Appfunc/currentMsg.aspx", a, Hidden(pa)))
        Assert.DoesNotContain("popmsg(", s.Fetch("Appfunc/currentMsg.aspx", b, Hidden(pb)))
    End Sub

    ' Without sign-in, the notice list holds the valid notices and a notice shows its text.
    <Fact>
    Public Sub NoticesWithoutSignIn()
        Dim html = s.Fetch("Appfunc/noticeList.aspx")
        Assert.Contains("notice1.aspx?id=1&rcid=&DB=", html)
        Assert.Contains(">Claim to approve<", html)
        Assert.DoesNotContain("Old notice", html)
        html = s.Fetch("Appfunc/notice1.aspx?id=1")
        Assert.Contains("Office closed on Friday", html)
        Assert.Contains("The&nbspoffice&nbspis&nbspclosed", html)
    End Sub

    ' A notice titled "Press <Enter> to save" is listed and shown with that title as written.
    <Fact>
    Public Sub NoticeTitleShownAsWritten()
        s.SignIn()
        s.Exec("insert into es_notice (id, title, content) values (9, 'Press <Enter> to save', 'Saving')")
        Assert.Contains(">Press &lt;Enter&gt; to save<", s.Fetch("Appfunc/noticeList.aspx"))
        Assert.Contains(">Press &lt;Enter&gt; to save<", s.Fetch("Appfunc/notice1.aspx?id=9"))
    End Sub

    ' A notice written in HTML keeps its allowed tags; a base or link element is shown as text.
    <Fact>
    Public Sub NoticeHtmlBodyShowsOnlyAllowedTags()
        s.Exec("insert into es_notice (id, title, content) values (10, 'Rules', '<html><body><base href=""http://example.com/""/><link rel=""stylesheet"" href=""x.css""/><b>Saving</b></body></html>')")
        Dim html = s.Fetch("Appfunc/notice1.aspx?id=10")
        Assert.Contains("<b>Saving</b>", html)
        Assert.Contains("&lt;base href=""http://example.com/""", html)
        Assert.DoesNotContain("<link rel=""stylesheet"" href=""x.css""", html)
    End Sub

    ' A visitor opens the case of the notice "Claim to approve" from the notice list.
    <Fact>
    Public Sub NoticeOpensCase()
        Dim html = s.Fetch("Appfunc/notice1.aspx?" & Regex.Match(s.Fetch("Appfunc/noticeList.aspx"), "notice1\.aspx\?([^']*)'[^>]*>Claim to approve<").Groups(1).Value)
        Assert.Contains(">Travel<", html)
        Assert.DoesNotContain("showError", html)
    End Sub

    ' admin withdraws from the to-do list the process he started on case 8.
    <Fact>
    Public Sub TodoListWithdrawsStart()
        s.Exec("insert into es_case (rc_id, rt_id, fill_uid) values (8, 1, 1); insert into es_work_item (id, rc_id, rt_id, task_id, user_id) values (8, 8, 1, 1, 1)")
        Dim jar = s.SignIn("admin")
        Dim html = s.Fetch("Main/todolist.aspx", jar)
        Assert.Contains(">Expense claim 8<", html)
        Assert.DoesNotContain(">Expense claim 8<", Post("Main/todolist.aspx", jar, html, "Delete"))
    End Sub

    ' Undo on the first row of admin's done list (the selected row of the postback) makes that
    ' work item one to do again; once it is done again, Go on the emptied list shows it.
    <Fact>
    Public Sub DoneListUndoesFirstRow()
        s.Exec("insert into es_case (rc_id, rt_id, fill_uid) values (9, 1, 3); insert into es_work_item (id, rc_id, rt_id, task_id, user_id, state, com_date) values (9, 9, 1, 1, 1, 2, '2026-01-20 10:00:00')")
        Dim jar = s.SignIn("admin")
        Dim html = Post("Appfunc/haveDone.aspx", jar, s.Fetch("Appfunc/haveDone.aspx", jar), "Undo")
        Assert.Contains(">Expense claim 9<", s.Fetch("Main/todolist.aspx", jar))
        s.Exec("update es_work_item set state = 2 where id = 9")
        Assert.Contains(">Expense claim 9<", s.Fetch("Appfunc/haveDone.aspx", jar, Hidden(html) & "&txtCurPage=1&btnGo=Go"))
    End Sub

    ' Today's log of admin holds the sign-ins.
    <Fact>
    Public Sub LogListsSignIns()
        Dim jar = s.SignIn("admin")
        Dim html = s.Fetch("Appfunc/log.aspx?type=1", jar)
        Assert.True(CInt(Regex.Match(html, "id=""lblRecordNum"">(\d+)<").Groups(1).Value) > 0)
        Assert.Contains(">Administrator<", html)
    End Sub

    ' user2's 25 log entries of February 2026 take two pages of 20; the second holds the oldest 5.
    <Fact>
    Public Sub LogSecondPage()
        Dim jar = s.SignIn("admin")
        Dim html = s.Fetch("Appfunc/log.aspx?type=5&operator=3&startdate=2%2F1%2F2026&enddate=2%2F28%2F2026", jar)
        Assert.Contains(">Entry 25<", html)
        Assert.DoesNotContain(">Entry 5<", html)
        html = Post("Appfunc/log.aspx", jar, html, "Next")
        Assert.Contains(">Entry 5<", html)
        Assert.Contains(">Entry 1<", html)
        Assert.DoesNotContain(">Entry 6<", html)
    End Sub

    ' Clicking Doing's "Created on" header sorts the held work items by it, the earliest first,
    ' and clicking it again the latest first.
    <Fact>
    Public Sub DoingSortsByClickedColumn()
        Dim jar = NewUser(11, 1101, 1103, True)
        Dim html = s.Fetch("Appfunc/doing.aspx", jar)
        Assert.Matches(">Expense claim 1101<[\s\S]*>Expense claim 1103<", html)
        html = Post("Appfunc/doing.aspx", jar, html, "Created on", "dbGrid1")
        Assert.Matches(">Expense claim 1103<[\s\S]*>Expense claim 1101<", html)
        Assert.Matches(">Expense claim 1101<[\s\S]*>Expense claim 1103<", Post("Appfunc/doing.aspx", jar, html, "Created on", "dbGrid1", "&txtSortField=Created+on+asc"))
    End Sub

    ' Doing counts all 22 held work items, in two pages of 20; the second holds the last two, and
    ' withdrawing them brings the first page back.
    <Fact>
    Public Sub DoingPagesThroughAllItems()
        Dim jar = NewUser(12, 1201, 1222, True)
        Dim html = s.Fetch("Appfunc/doing.aspx", jar)
        Assert.Contains("id=""lblRecordNum"">22<", html)
        html = Post("Appfunc/doing.aspx", jar, html, "Next")
        Assert.Contains(">Expense claim 1222<", html)
        Assert.DoesNotContain(">Expense claim 1201<", html)
        html = Post("Appfunc/doing.aspx", jar, html, "Withdraw", "btnRollBack", Checked(html))
        Assert.Contains("id=""lblRecordNum"">20<", html)
        Assert.Contains(">Expense claim 1201<", html)
    End Sub

    ' Withdrawing the two checked rows of Doing leaves neither in the list.
    <Fact>
    Public Sub DoingWithdrawsCheckedRows()
        Dim jar = NewUser(13, 1301, 1302, True)
        Dim html = s.Fetch("Appfunc/doing.aspx", jar)
        html = Post("Appfunc/doing.aspx", jar, html, "Withdraw", "btnRollBack", Checked(html))
        Assert.DoesNotContain(">Expense claim 1301<", html)
        Assert.DoesNotContain(">Expense claim 1302<", html)
    End Sub

    ' Withdrawing from Doing or setting back on the to-do list a work item that no session holds
    ' any more, and Batch on one that is gone, answer the server's error.
    <Fact>
    Public Sub ItemsNoLongerHeldAnswerErrors()
        Dim jar = NewUser(14, 1401, 1401, True)
        Dim html = s.Fetch("Appfunc/doing.aspx", jar)
        s.Exec("delete from es_case_lock where wi_id = 1401")
        html = Post("Appfunc/doing.aspx", jar, html, "Withdraw", "dbGrid1")
        Assert.Contains("showError.aspx?errMessage=", html)
        Assert.DoesNotContain("The work item was withdrawn.", html)
        s.Exec("insert into es_case_lock (rc_id, wi_id, ses_id, user_id) values (1401, 1401, 'other', 14)")
        html = s.Fetch("Main/todolist.aspx?tid1=1&repref=1", jar)
        s.Exec("delete from es_case_lock where wi_id = 1401")
        Assert.Contains("showError.aspx?errMessage=", Post("Main/todolist.aspx", jar, html, "Set to not handled", "dbGrid1"))
        html = s.Fetch("Main/todolist.aspx?tid1=1&repref=1", jar)
        s.Exec("delete from es_work_item where id = 1401")
        Assert.Contains("errMessage=The+work+item+does+not+exist", Post("Main/todolist.aspx", jar, html, "Batch", "", Checked(html)))
    End Sub

    ' Batch on two checked to-do items lists both; one opens in the form as Handle opens it.
    <Fact>
    Public Sub TodoBatchListsCheckedItems()
        Dim jar = NewUser(15, 1501, 1502, False)
        Dim html = s.Fetch("Main/todolist.aspx?tid1=1&repref=1", jar)
        Dim url = "Main/" & Regex.Unescape(Regex.Match(Post("Main/todolist.aspx", jar, html, "Batch", "", Checked(html)), "BatchDowiClick\('([^']*)'\)").Groups(1).Value)
        html = s.Fetch(url, jar)
        Assert.Contains(">Work item 1501<", html)
        Assert.Contains("Appfunc/main.aspx?repref=1&rcId=1502&wiId=1502&", Post(url, jar, html, "Work item 1502"))
    End Sub

    ' Batch with no to-do item checked asks for one.
    <Fact>
    Public Sub TodoBatchAsksForCheckedItem()
        Dim jar = NewUser(23, 2301, 2301, False)
        Dim html = s.Fetch("Main/todolist.aspx?tid1=1&repref=1", jar)
        Assert.Contains("errMessage=Choose+at+least+one+work+item.", Post("Main/todolist.aspx", jar, html, "Batch"))
    End Sub

    ' A done-list condition date that is no date is answered with the server's error by the
    ' done lists of all tasks and of task 1.
    <Fact>
    Public Sub DoneListRefusesBadDate()
        Dim jar = s.SignIn("user2")
        Dim html = s.Fetch("Appfunc/DoWiCond.aspx", jar)
        html = s.Fetch("Appfunc/DoWiCond.aspx", jar, Hidden(html) & "&cond=rboCond&txtStartDate=xyz&txtEndDate=&btnQry=Query")
        Assert.Contains("errMessage=The+date+xyz+is+not+valid.", html)
        Assert.Contains("errMessage=The+date+xyz+is+not+valid.", s.Fetch("Appfunc/haveDone.aspx?tid=1&repref=1", jar))
    End Sub

    ' Header bold saved on the style page holds in user1's next session; a row count that is no
    ' number previews the sample rows.
    <Fact>
    Public Sub HeaderBoldKeptInNextSession()
        Dim jar = s.SignIn("user1")
        Dim html = s.Fetch("Appfunc/styledesign.aspx", jar)
        Assert.Contains(">Sample name<", s.Fetch("Appfunc/styledesign.aspx", jar, Hidden(html) & "&cbo_fontsize=12&txt_height=24&cbo_hfontsize=12&txt_Hheight=24&txt_rowmax=abc&btn_ll=Preview"))
        s.Fetch("Appfunc/styledesign.aspx", jar, Hidden(html) & "&rdo_bold=rdo_boldYes&cbo_fontsize=12&txt_height=24&cbo_hfontsize=12&txt_Hheight=24&txt_rowmax=20&btn_save=Save")
        jar = s.SignIn("user1")
        s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=TRW", jar)
        Assert.Matches("class=""delUnderline""[^>]*font-weight:bold", s.Fetch("Appfunc/dataQuery.aspx", jar))
    End Sub

    ' Signs in a new user u<id> of Staff (the same password) with a work item to do of task 1 on
    ' a new case (Item Taxi) for each id from first to last, each created an hour before the one
    ' before it; held by another session when held. A first sign-in makes the database.
    Private Function NewUser(ByVal id As Integer, ByVal first As Integer, ByVal last As Integer, ByVal held As Boolean) As CookieContainer
        s.SignIn()
        Dim hash = String.Concat(System.Security.Cryptography.SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("u" & id)).Select(Function(b) b.ToString("x2")))
        Dim n = String.Format("with recursive n(i) as (select {0} union all select i + 1 from n where i < {1}) ", first, last)
        s.Exec(String.Format("insert into es_user (id, login, name, pwd, dept_id) values ({0}, 'u{0}', 'U{0}', '{1}', 1); insert into es_user_role values ({0}, 2); ", id, hash) &
            n & "insert into es_case (rc_id, rt_id, fill_uid) select i, 1, 3 from n; " & n & "insert into T1 (rc_id, F1) select i, 'Taxi' from n; " &
            n & String.Format("insert into es_work_item (id, rc_id, rt_id, task_id, user_id, cre_time) select i, i, 1, 1, {0}, datetime('2026-01-01', '-' || i || ' hours') from n; ", id) &
            If(held, String.Format("insert into es_case_lock (rc_id, wi_id, ses_id, user_id) select id, id, 'other', {0} from es_work_item where user_id = {0}", id), ""))
        Return s.SignIn("u" & id)
    End Function

    ' The page's grid check boxes, checked, as form data.
    Private Shared Function Checked(ByVal html As String) As String
        Return String.Concat(Regex.Matches(html, "name=""(dbGrid1\$\w+\$chkSel)""").Cast(Of Match)().Select(Function(m) "&" & WebUtility.UrlEncode(m.Groups(1).Value) & "=on"))
    End Function

    ' The page's hidden state fields as form data.
    Private Shared Function Hidden(ByVal html As String) As String
        Return String.Join("&", Regex.Matches(html, "name=""(__(?!EVENT)\w+)"" id=""\w+"" value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(m.Groups(2).Value))))
    End Function

    ' Posts the page back through its first link with the text given (of a control whose name
    ' starts with prefix), with the form data extra: the redirect it answers with
    ' ("Location: …"), else its body.
    Private Function Post(ByVal url As String, ByVal jar As CookieContainer, ByVal html As String, ByVal link As String, Optional ByVal prefix As String = "", Optional ByVal extra As String = "") As String
        Dim target = Regex.Match(html, "__doPostBack\((?:'|&#39;)(" & prefix & "[^'&]*)(?:'|&#39;)[^>]*>" & link & "<").Groups(1).Value
        Assert.NotEqual("", target)
        Dim rq = CType(WebRequest.Create(s.BaseUrl & url), HttpWebRequest)
        rq.CookieContainer = jar
        rq.AllowAutoRedirect = False
        rq.Method = "POST"
        rq.ContentType = "application/x-www-form-urlencoded"
        Using w As New StreamWriter(rq.GetRequestStream())
            w.Write(Hidden(html) & extra & "&__EVENTTARGET=" & WebUtility.UrlEncode(target) & "&__EVENTARGUMENT=")
        End Using
        Using rs = CType(rq.GetResponse(), HttpWebResponse), r As New StreamReader(rs.GetResponseStream())
            If rs.Headers("Location") IsNot Nothing Then Return "Location: " & rs.Headers("Location")
            Return r.ReadToEnd()
        End Using
    End Function
End Class
