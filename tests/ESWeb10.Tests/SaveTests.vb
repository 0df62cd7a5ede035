Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Saving forms, the desktop client's round trip, export and print through the XSP stand-in in a
' session signed in by the test page, on the seeded template "Expense claim" (Item B2, Price B3,
' Quantity B4, Total B5), its case 1 and admin's work item 1 of it (task Approve, then Pay).
Public Class SaveTests
    Implements IClassFixture(Of SiteFixture)
    Private ReadOnly s As SiteFixture
    Private ReadOnly jar As CookieContainer

    Public Sub New(ByVal f As SiteFixture)
        s = f
        jar = s.SignIn()
    End Sub

    ' Opens the form at url; returns the book key and the form's save dialog (Appfunc/…).
    Private Function Open(ByVal url As String, ByRef saveUrl As String, Optional ByVal user As CookieContainer = Nothing) As String
        Dim page = s.Fetch(url, If(user, jar))
        saveUrl = Regex.Unescape(Regex.Match(page, "ES\.ActiveBook\.saveUrl = ""\.\./([^""]*)""").Groups(1).Value)
        Return Regex.Match(page, "var sKK = '(\w+)'").Groups(1).Value
    End Function

    ' The hidden fields with values of a page's form, URL-encoded.
    Private Shared Function Hidden(ByVal html As String) As String
        Return String.Join("&", Regex.Matches(html, "<input (?=[^>]*type=""hidden"")[^>]*name=""(?!__EVENT)([^""]+)""[^>]*value=""([^""]*)""").Cast(Of Match)().Select(Function(m) WebUtility.UrlEncode(m.Groups(1).Value) & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(m.Groups(2).Value))))
    End Function

    ' Handles work item wiId from the to-do list of the user of session user, as its link does;
    ' opens it as Open.
    Private Function Handle(ByVal user As CookieContainer, ByVal wiId As Object, ByRef saveUrl As String) As String
        Dim html = s.Fetch("Main/todolist.aspx", user)
        Dim target = Regex.Match(html, "__doPostBack\(&#39;([^&]*)&#39;[^>]*>Handle</a></td><td[^>]*><a href=""\.\./Appfunc/ProcStateTree\.aspx\?wiId=" & CStr(wiId) & """").Groups(1).Value
        Dim rq = CType(WebRequest.Create(s.BaseUrl & "Main/todolist.aspx"), HttpWebRequest)
        rq.CookieContainer = user : rq.AllowAutoRedirect = False : rq.Method = "POST" : rq.ContentType = "application/x-www-form-urlencoded"
        Dim b = Text.Encoding.UTF8.GetBytes(Hidden(html) & "&__EVENTTARGET=" & WebUtility.UrlEncode(target) & "&__EVENTARGUMENT=")
        rq.GetRequestStream().Write(b, 0, b.Length)
        Using rs = rq.GetResponse()
            Assert.Contains("&wiId=" & CStr(wiId) & "&", rs.Headers("Location"))
            Return Open(rs.Headers("Location").TrimStart("/"c), saveUrl, user)
        End Using
    End Function

    ' The cells Item, Price, Quantity and Total as the client posts them.
    Private Shared Function Cells(ByVal item As String, ByVal price As Integer, ByVal qty As Integer) As String
        Return WebUtility.UrlEncode(String.Format("[{{""t"":0,""r"":2,""c"":2,""v"":""{0}""}},{{""t"":0,""r"":3,""c"":2,""v"":""{1}""}},{{""t"":0,""r"":4,""c"":2,""v"":""{2}""}},{{""t"":0,""r"":5,""c"":2,""v"":""{3}""}}]", item, price, qty, price * qty))
    End Function

    ' One value of the server database (Nothing for a change).
    Private Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & IO.Path.Combine(s.Site, "App_Data", "es.db"))
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = sql
            For Each v In values
                cmd.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter With {.Value = v})
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' A JSON string member of a page's reply.
    Private Shared Function Member(ByVal json As String, ByVal name As String) As String
        Return Regex.Unescape(Regex.Match(json, """" & name & """:""((?:[^""\\]|\\.)*)""").Groups(1).Value)
    End Function

    ' Price 18.40 times Quantity 5, saved, is 18.4 and Total 92 in the server table.
    <Fact>
    Public Sub SaveKeepsNumbersAsTyped()
        Dim saveUrl As String = Nothing
        Dim k = Open("Appfunc/main.aspx?repref=1&isReadOnly=0", saveUrl)
        s.Fetch("RequestUrl/requestCal.aspx?k=" & k, jar, "t=0&r=4&c=2&auto=1&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Precise""},{""t"":0,""r"":3,""c"":2,""v"":""18.40""},{""t"":0,""r"":4,""c"":2,""v"":""5""}]"))
        s.Fetch("RequestUrl/verify.aspx?k=" & k, jar, "data=")
        s.Fetch(saveUrl, jar)
        Assert.Equal("18.4 92.0", s.Exec("select F2 || ' ' || F4 from T1 where F1 = 'Precise'"))
    End Sub

    ' A new case filled, checked and saved is a case of its own: it opens again with its values,
    ' a Details row with empty cells too, and is listed with the template's cases.
    <Fact>
    Public Sub SaveNewCaseOpensAgain()
        Dim saveUrl As String = Nothing
        Dim k = Open("Appfunc/main.aspx?repref=1&isReadOnly=0", saveUrl)
        s.Fetch("RequestUrl/common.aspx?k=" & k, jar, "opType=flush&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":8,""c"":2,""v"":""Taxi""}]"))
        Assert.Equal("{""isOk"":true}", s.Fetch("RequestUrl/verify.aspx?k=" & k, jar, "data=" & Cells("Seminar", 40, 3)))
        Assert.Contains("parent.handleSaveResponse(", s.Fetch(saveUrl, jar))
        Dim rcId = Scalar("select rc_id from T1 where F1 = ?", "Seminar")
        Dim page = s.Fetch("Appfunc/main.aspx?rcId=" & rcId & "&flag=R", jar)
        Assert.Contains(">Seminar</a></td>", page)
        Assert.Contains("fid=""2"" bt=""1"">40</td>", page)
        Assert.Contains(">120</td>", page)
        Assert.Contains(">Taxi</a></td>", page)
        s.Fetch("Appfunc/rcFrame.aspx?repref=1&flag=TRW", jar)
        Assert.Contains(">Seminar<", s.Fetch("Appfunc/dataQuery.aspx", jar))
    End Sub

    ' A template that asks for the save dialog shows it before a new case is saved.
    <Fact>
    Public Sub SaveDialogWhenTemplateAsks()
        Dim saveUrl As String = Nothing
        Open("Appfunc/main.aspx?repref=1&isReadOnly=0", saveUrl)
        Scalar("update es_tmp_prop set pop_win_on_save = 1 where rt_id = 1")
        Try
            Assert.Contains("window.parent.preSaveDialogIsShow();", s.Fetch(saveUrl, jar))
        Finally
            Scalar("update es_tmp_prop set pop_win_on_save = 0 where rt_id = 1")
        End Try
    End Sub

    ' A work item saved for later keeps its changed values and stays to do; saved for good it is
    ' done and hands the case to the user chosen for the next task (none chosen: refused), whom
    ' the task's picker offers in SelGrid (the task's departments, the one handing it on left out,
    ' its assigned user alone); that user sends it back to admin.
    <Fact>
    Public Sub TempSaveSaveAndSendBack()
        Dim saveUrl As String = Nothing
        Dim k = Handle(jar, 1, saveUrl)
        Assert.Equal("{""isOk"":true}", s.Fetch("RequestUrl/verify.aspx?k=" & k, jar, "data=" & Cells("Travel", 15, 4)))
        Assert.Contains("parent.handleSaveResponse(", s.Fetch(saveUrl & "&submit=btnSaveTempWi", jar))
        Assert.Equal(1L, Scalar("select temp_saved from es_work_item where id = 1 and state = 0"))
        k = Handle(jar, 1, saveUrl)
        Assert.Contains("<td x=3 y=2 auto='1' v='15'", s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=1&n=5&header=0", jar))
        Dim dialog = s.Fetch(saveUrl, jar)
        Assert.Contains("window.parent.preSaveDialogIsShow();", dialog)
        Assert.Contains("<td>Pay</td>", dialog)
        Assert.Contains("&quot;1&quot;,&quot;2&quot;,&quot;1&quot;,&quot;1&quot;,&quot;3&quot;", dialog)
        s.Fetch("Appfunc/selUser1.aspx?AssignedUsers=3", jar)
        Assert.Contains(">User Two<", s.Fetch("Appfunc/SelGrid.aspx?p=Role&u=2", jar))
        Assert.DoesNotContain(">User One<", s.Fetch("Appfunc/SelGrid.aspx?p=Dept&u=1", jar))
        Assert.Contains("Choose+the+users+of+the+task+Pay", s.Fetch(saveUrl, jar, Hidden(dialog) & "&__EVENTTARGET=btnSave&__EVENTARGUMENT="))
        Dim user = WebUtility.UrlEncode(Regex.Match(dialog, "name=""([^""]*txtUser)""").Groups(1).Value)
        Assert.Contains("parent.handleSaveResponse(", s.Fetch(saveUrl, jar, Hidden(dialog) & "&" & user & "=3&__EVENTTARGET=btnSave&__EVENTARGUMENT="))
        Assert.Equal(2L, Scalar("select state from es_work_item where id = 1"))
        Dim wiId = Scalar("select id from es_work_item where rc_id = 1 and task_id = 2 and user_id = 3 and state = 0")
        Dim user2 = s.SignIn("user2")
        Handle(user2, wiId, saveUrl)
        Assert.Contains("parent.handleSaveResponse(", s.Fetch(saveUrl & "&submit=btnUntreadWi", user2))
        Assert.Equal(1L, Scalar("select count(*) from es_work_item where rc_id = 1 and task_id = 1 and user_id = 1 and state = 0"))
    End Sub

    ' The desktop client's new case: newCaseByXl opens it, preSaveByXl takes the client's
    ' encrypted case XML into the book, and the save dialog stores it.
    <Fact>
    Public Sub NewCaseByXlThenPreSaveByXl()
        Dim r = s.Fetch("RequestUrl/newCaseByXl.aspx?k=", jar, "TmpID=1")
        Dim k = Member(r, "k")
        Assert.Contains("presave.aspx?repref=1&aepUrl=saveByXl.aspx", Member(r, "url1"))
        Dim rc = "<rc><d><t i=""1""><r n=""1""><f i=""1"" bt=""2"" v=""Desk""/><f i=""2"" bt=""1"" v=""250""/><f i=""3"" bt=""1"" v=""2""/><f i=""4"" bt=""1"" v=""500""/></r></t></d></rc>"
        Dim data = New ESCal10.Calculator().EncryptMessage(rc, "-24Uie9+")
        Assert.Equal("{\""isOk\"":true}", s.Fetch("RequestUrl/preSaveByXl.aspx?k=" & k, jar, "data=" & WebUtility.UrlEncode(data)))
        Assert.Contains("parent.handleSaveResponse(", s.Fetch("Appfunc/" & Member(r, "url1") & "&k=" & k, jar))
        Assert.Equal(500.0, Scalar("select F4 from T1 where F1 = ?", "Desk"))
    End Sub

    ' The template's file (an .xlsx of its sheet, texts and formula) comes into chart/ by export
    ' and by download; a view's rows come as a text file.
    <Fact>
    Public Sub ExportTemplateFileAndViewRows()
        Dim r = s.Fetch("RequestUrl/getExportUrl.aspx?sTid=1&sPath=" & WebUtility.UrlEncode("C:\forms"), jar)
        Dim file = IO.Path.Combine(s.Site, "chart", Member(r, "sFileName"))
        Assert.EndsWith(".xlsx", Member(r, "sRturl"))
        Using wb As New ClosedXML.Excel.XLWorkbook(file)
            Dim ws = wb.Worksheet("Sheet1")
            Assert.Equal("Expense claim", ws.Cell(1, 1).GetString())
            Assert.Equal("B3*B4", ws.Cell(5, 2).FormulaA1)
        End Using
        Dim url = Member(s.Fetch("RequestUrl/getDloadRtUrl.aspx?sTid=1", jar), "sRturl")
        Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(IO.Path.Combine(s.Site, url.Substring(3))))
        Dim viewer = s.SignIn("user2")
        s.Fetch("Appfunc/view.aspx?repref=1&name=Expense%20items", viewer)
        r = s.Fetch("RequestUrl/getExportViewUrl.aspx?exportAll=true&sPath=" & WebUtility.UrlEncode("C:\views"), viewer)
        Dim lines = IO.File.ReadAllLines(IO.Path.Combine(s.Site, "chart", Member(r, "sFileName")))
        Assert.Equal({"Item" & vbTab & "Total", "Travel" & vbTab & "50", "Hotel" & vbTab & "160", "Meals" & vbTab & "30"}, lines)
    End Sub

    ' The print data of saved case 1 hold its values; the print is recorded with the case.
    <Fact>
    Public Sub PrintDataHoldsCaseValues()
        Dim saveUrl As String = Nothing
        Dim k = Open("Appfunc/main.aspx?rcId=1&flag=R", saveUrl)
        Dim r = s.Fetch("RequestUrl/getPrintData.aspx?k=" & k, jar, "options=0,0,0&activesheet=0&data=")
        Dim rc = New ESCal10.Calculator().DecryptMessage(Member(r, "rc"), "-24Uie9+")
        Assert.Contains("v=""Travel""", rc)
        Assert.Contains("v=""12.5""", rc)
        Assert.Equal("{""isOk"":true}", s.Fetch("RequestUrl/afterPrint.aspx?rcId=1", jar))
        Assert.NotNull(Scalar("select print_time from es_case where rc_id = 1"))
    End Sub
End Class
