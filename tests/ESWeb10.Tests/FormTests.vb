Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Filling a form through the XSP stand-in in a session signed in by the test page: the seeded
' template "Expense claim" (Item B2 required, Price B3, Quantity B4, Total B5 = B3*B4, the
' drop-down Paid by D2, the repeating Details table in rows 8-9) and its saved case 1 (Travel,
' 12.5, 4, 50).
Public Class FormTests
    Implements IClassFixture(Of SiteFixture)
    Private ReadOnly s As SiteFixture
    Private ReadOnly jar As CookieContainer

    Public Sub New(ByVal f As SiteFixture)
        s = f
        jar = s.SignIn()
    End Sub

    ' Opens a new case of template 1 for editing; returns the page and the book key.
    Private Function NewCase(ByRef k As String) As String
        Dim page = s.Fetch("Appfunc/main.aspx?repref=1&isReadOnly=0", jar)
        k = Regex.Match(page, "var sKK = '(\w+)'").Groups(1).Value
        Return page
    End Function

    ' A new case shows the template's texts and empty editable fields; the saved case shows its
    ' values, read-only when opened so.
    <Fact>
    Public Sub OpenNewAndSavedCase()
        Dim k As String = Nothing
        Dim page = NewCase(k)
        Assert.NotEqual("", k)
        Assert.Contains("Expense&nbsp;claim", page)
        Assert.Matches("<td (?=[^>]*x=""5"")(?=[^>]*y=""2"")(?=[^>]*s=""0"")(?=[^>]*fid=""4"")(?=[^>]*v="""")", page)
        page = s.Fetch("Appfunc/main.aspx?rcId=1&flag=R", jar)
        Assert.Matches("<td x=""2"" y=""2"" s=""-1"" fid=""1"" bt=""2"" link=""1""><a href='#' onclick=""javascript:GotoLink\(1,2,2,'\w+'\);"">Travel</a></td>", page)
        Assert.Contains("<td x=""3"" y=""2"" s=""-1"" fid=""2"" bt=""1"">12.5</td>", page)
        Assert.Contains(">50</td>", page)
    End Sub

    ' A template without tables opens read-only too, with its save button hidden.
    <Fact>
    Public Sub ReadOnlyTemplateWithoutTablesOpens()
        s.Exec("update es_tmp_table set rt_id = 99 where rt_id = 1")
        Try
            Assert.Contains("\""btnSave\"":\""hidden\""", s.Fetch("Appfunc/main.aspx?repref=1&isReadOnly=1", jar))
        Finally
            s.Exec("update es_tmp_table set rt_id = 1 where rt_id = 99")
        End Try
    End Sub

    ' A changed Price and Quantity recalculate Total, which is marked xlOver above 100 and not
    ' at or below it; an unknown book key gets the code's error.
    <Fact>
    Public Sub RequestCalRecalculatesFormula()
        Dim k As String = Nothing
        NewCase(k)
        Dim cal = Function(data As String) s.Fetch("RequestUrl/requestCal.aspx?k=" & k, jar, "t=0&r=3&c=2&auto=9&data=" & WebUtility.UrlEncode(data))
        Assert.Contains("{\""t\"":0,\""xl\"":\""xlOver\"",\""c\"":2,\""v\"":\""120\"",\""txt\"":\""120\"",\""r\"":5}", cal("[{""t"":0,""r"":3,""c"":2,""v"":""30""},{""t"":0,""r"":4,""c"":2,""v"":""4""}]"))
        Assert.Contains("{\""t\"":0,\""xl\"":\""\"",\""c\"":2,\""v\"":\""21\"",\""txt\"":\""21\"",\""r\"":5}", cal("[{""t"":0,""r"":3,""c"":2,""v"":""7""},{""t"":0,""r"":4,""c"":2,""v"":""3""}]"))
        Assert.Contains("\""isOk\"":false", s.Fetch("RequestUrl/requestCal.aspx?k=nope", jar, "t=0&r=3&c=2&auto=1"))
    End Sub

    ' verify names the empty required Item cell, and passes once it is filled.
    <Fact>
    Public Sub VerifyRefusesEmptyRequiredCell()
        Dim k As String = Nothing
        NewCase(k)
        Dim r = s.Fetch("RequestUrl/verify.aspx?k=" & k, jar, "data=")
        Assert.Contains("""isOk"":false", r)
        Assert.Contains("""errSpec"":[{""err"":""*"",""c"":2,""t"":0,""r"":2,""f"":""Item""}]", r)
        r = s.Fetch("RequestUrl/verify.aspx?k=" & k, jar, "data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Hotel""}]"))
        Assert.Equal("{""isOk"":true}", r)
    End Sub

    ' The Details table (rows 8-9) grows by two rows below the clicked one: rows 8-11 carry it.
    <Fact>
    Public Sub ExpendFormAddsTwoRows()
        Dim k As String = Nothing
        NewCase(k)
        Dim r = s.Fetch("RequestUrl/expendForm.aspx?k=" & k, jar, "cs=0&cr=8&cc=2&num=2&fillnum=1&flds=&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":8,""c"":2,""v"":""Hotel""}]"))
        Assert.Equal("{""expandForm"":true,""isOk"":true,""expand"":true}", r)
        r = s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=8&n=5&header=0", jar)
        Assert.Contains("<td x=8 y=2 auto='4' v='Hotel' s='2' sn='Cost centers,6' fid='6'", r)
        Assert.Contains("<td x=11 y=3 auto='4' v='' s='0' fid='7'", r)
        Assert.Contains("<td x=12 y=3></td>", r)
    End Sub

    ' An expansion with no changed cells adds the rows all the same.
    <Fact>
    Public Sub ExpendFormWithoutChangedCells()
        Dim k As String = Nothing
        NewCase(k)
        Assert.Equal("{""expandForm"":true,""isOk"":true,""expand"":true}", s.Fetch("RequestUrl/expendForm.aspx?k=" & k, jar, "cs=0&cr=8&cc=2&num=2&fillnum=1&flds=&data="))
    End Sub

    ' A value with a quote (typed into Item) stays whole in getRows1's cell markup.
    <Fact>
    Public Sub GetRowsEncodesQuote()
        Dim k As String = Nothing
        NewCase(k)
        s.Fetch("RequestUrl/requestCal.aspx?k=" & k, jar, "t=0&r=2&c=2&auto=0&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""O'Brien""}]"))
        Assert.Contains(" v='O&#39;Brien' ", s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=1&n=5&header=0", jar))
    End Sub

    ' The hidden fields of a page's form, URL-encoded, with the extra fields given instead.
    Private Shared Function PostBack(ByVal page As String, ByVal extra As String) As String
        Dim f = Regex.Matches(page, "<input (?:type=""hidden"" )?name=""([^""]+)"" id=""[^""]*"" (?:type=""hidden"" )?value=""([^""]*)""").Cast(Of Match)().Where(Function(m) Not extra.Contains(m.Groups(1).Value & "=")).Select(Function(m) m.Groups(1).Value & "=" & WebUtility.UrlEncode(WebUtility.HtmlDecode(m.Groups(2).Value)))
        Return String.Join("&", f) & "&" & extra
    End Function

    ' The Item cell's pick list shows the standard list's five rows with its groups; choosing the
    ' group "Trips" keeps three, and a search for names containing "ot" (set in dataFilter) one.
    <Fact>
    Public Sub PopupListGroupsAndSearch()
        Dim k As String = Nothing
        NewCase(k)
        Dim url = "Appfunc/popupList.aspx?k=" & k & "&t=0&r=2&c=2&id=1&name=Expense%20types&paras="
        Dim page = s.Fetch(url, jar)
        Assert.Contains("Records: <span id=""lblRecordNum"">5</span>", page)
        Assert.Contains("<td>O01</td><td>Office supplies</td><td>Office</td>", page)
        Assert.Contains(">Trips</a>", page)
        Assert.Contains("Records: <span id=""lblRecordNum"">3</span>", s.Fetch(url, jar, PostBack(page, "__EVENTTARGET=tv&__EVENTARGUMENT=sel%7C0_1")))
        Dim df = s.Fetch("Appfunc/dataFilter.aspx?tbName=Expense%20types", jar)
        Assert.Contains("window.close();", s.Fetch("Appfunc/dataFilter.aspx?tbName=Expense%20types", jar, PostBack(df, "__EVENTTARGET=btnOk&opDll2=like&ctl02=ot")))
        Dim r = s.Fetch(url, jar, PostBack(page, "btnSearch=Search&txtPageSize=50"))
        Assert.Contains("Records: <span id=""lblRecordNum"">1</span>", r)
        Assert.Contains("<td>T02</td><td>Hotel</td><td>Trips</td>", r)
    End Sub

    ' The pick list sorted by Name (ascending first) runs from Hotel to Travel.
    <Fact>
    Public Sub PopupListSortsAscending()
        Dim k As String = Nothing
        NewCase(k)
        Dim url = "Appfunc/popupList.aspx?k=" & k & "&t=0&r=2&c=2&id=1&name=Expense%20types&paras="
        Dim r = s.Fetch(url, jar, PostBack(s.Fetch(url, jar), "__EVENTTARGET=dtGrid%24ctl00%24ctl02&__EVENTARGUMENT="))
        Assert.Matches("(?s)>Hotel<.*>Meals<.*>Office supplies<.*>Postage<.*>Travel<", r)
    End Sub

    ' Item takes several expense types: its pick list offers a check box on each row and all.
    <Fact>
    Public Sub PopupListOffersMultiSelect()
        Dim k As String = Nothing
        NewCase(k)
        Dim page = s.Fetch("Appfunc/popupList.aspx?k=" & k & "&t=0&r=2&c=2&id=1&name=Expense%20types&paras=", jar)
        Assert.Contains("<input type='checkbox' id='chkAll'/>", page)
        Assert.Contains("initDtGrid('dtGrid',0,true);", page)
    End Sub

    ' The Staff list, grouped by the cost-center tree, shows it; a page size below 16 counts as
    ' 16, so page 2 holds the last four of twenty people; the node Help desk, chosen there, shows
    ' its five.
    <Fact>
    Public Sub PopupListPagesAndGroupsByTree()
        Dim k As String = Nothing
        NewCase(k)
        Dim url = "Appfunc/popupList.aspx?k=" & k & "&t=0&r=2&c=2&id=1&name=Staff&paras="
        Dim page = s.Fetch(url, jar)
        Assert.Matches("(?s)>Sales</.*>Sales North</.*>Sales South</.*>Service</.*>Help desk</", page)
        Dim r = s.Fetch(url, jar, PostBack(page, "__EVENTTARGET=btnNext&txtPageSize=5"))
        Assert.Contains("<td>S17</td><td>Person 17</td><td>0101</td>", r)
        Assert.DoesNotContain("<td>S16</td>", r)
        Assert.Contains("Page <span id=""lblCurPage"">2</span>", r)
        r = s.Fetch(url, jar, PostBack(r, "__EVENTTARGET=tv&__EVENTARGUMENT=sel%7C0_1_0&txtPageSize=16"))
        Assert.Contains("Records: <span id=""lblRecordNum"">5</span>", r)
        Assert.Contains("<td>S20</td><td>Person 20</td><td>0201</td>", r)
    End Sub

    ' The Staff list's tree node Sales keeps the fifteen people of the centers below it, also
    ' when the page size is changed next.
    <Fact>
    Public Sub PopupListParentNodeKeepsItsCenters()
        Dim k As String = Nothing
        NewCase(k)
        Dim url = "Appfunc/popupList.aspx?k=" & k & "&t=0&r=2&c=2&id=1&name=Staff&paras="
        Dim r = s.Fetch(url, jar, PostBack(s.Fetch(url, jar), "__EVENTTARGET=tv&__EVENTARGUMENT=sel%7C0_0"))
        Assert.Contains("Records: <span id=""lblRecordNum"">15</span>", r)
        Assert.Contains("Records: <span id=""lblRecordNum"">15</span>", s.Fetch(url, jar, PostBack(r, "txtPageSize=20")))
    End Sub

    ' The Description cell's pick tree fills the session's Tree_1 from the standard tree and
    ' shows its nodes under their parents (codes cut by the lengths "2,2").
    <Fact>
    Public Sub PopupTreeShowsStandardTree()
        Dim k As String = Nothing
        NewCase(k)
        Dim page = s.Fetch("Appfunc/popupTree.aspx?k=" & k & "&t=0&r=8&c=2&id=6&paras=&treeName=Cost%20centers&value=", jar)
        Assert.Contains("initTree(false,false,0,0,0,'6');", page)
        Assert.Matches("(?s)>Sales</.*>Sales North</.*>Sales South</.*>Service</.*>Help desk</", page)
    End Sub

    ' A picture uploaded into a cell is saved under chart/ and listed in case_pic; GetPicFile
    ' hands back its URL, which serves the same bytes; delFile removes it.
    <Fact>
    Public Sub UploadPictureAndReadItBack()
        Dim k As String = Nothing
        NewCase(k)
        Dim form = s.Fetch("Appfunc/FileUpload.aspx?k=" & k, jar)
        Dim vs = WebUtility.HtmlDecode(Regex.Match(form, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value)
        Dim gif = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAICRAEAOw==")
        Dim rq = CType(WebRequest.Create(s.BaseUrl & "Appfunc/FileUpload.aspx?k=" & k), HttpWebRequest)
        rq.CookieContainer = jar : rq.Method = "POST" : rq.ContentType = "multipart/form-data; boundary=b0"
        Dim body As New IO.MemoryStream, w = Sub(t As String) body.Write(Text.Encoding.UTF8.GetBytes(t), 0, Text.Encoding.UTF8.GetByteCount(t))
        For i = 0 To 3
            Dim name = New String() {"__VIEWSTATE", "OpType", "ExtraParas", "hidFldId"}(i), v = New String() {vs, "InsertImage", "p7|0-3-3", "7"}(i)
            w("--b0" & vbCrLf & "Content-Disposition: form-data; name=""" & name & """" & vbCrLf & vbCrLf & v & vbCrLf)
        Next
        w("--b0" & vbCrLf & "Content-Disposition: form-data; name=""File1""; filename=""dot.gif""" & vbCrLf & "Content-Type: image/gif" & vbCrLf & vbCrLf)
        body.Write(gif, 0, gif.Length)
        w(vbCrLf & "--b0--" & vbCrLf)
        rq.GetRequestStream().Write(body.ToArray(), 0, CInt(body.Length))
        Using r As New IO.StreamReader(rq.GetResponse().GetResponseStream())
            Assert.Contains("feedback("""", ""p7_dot.gif"", ""InsertImage"",""dot.gif"");", r.ReadToEnd())
        End Using
        Assert.Equal("{""src"":""../chart/p7_dot.gif"",""isOk"":true}", s.Fetch("RequestUrl/GetPicFile.aspx?k=" & k, jar, "flag=1&picNo=p7"))
        Assert.Equal(gif, New WebClient().DownloadData(s.BaseUrl & "chart/p7_dot.gif"))
        s.Fetch("RequestUrl/delFile.aspx?sfN=p7_dot.gif", jar)
        Assert.False(IO.File.Exists(IO.Path.Combine(s.Site, "chart", "p7_dot.gif")))
    End Sub

    ' insertPic offers its picture field to the signed-in session; without one it reports that
    ' the session has ended.
    <Fact>
    Public Sub InsertPicNeedsSession()
        Dim page = s.Fetch("Appfunc/insertPic.aspx", jar)
        Assert.Contains("<input name=""myFile"" id=""myFile"" type=""file"" />", page)
        Assert.DoesNotContain("errNumber=3859", page)
        Assert.Contains("errNumber=3859", s.Fetch("Appfunc/insertPic.aspx"))
    End Sub

    ' The fingerprint data of a cell are the users holding templates, with their templates.
    <Fact>
    Public Sub FpMatchDataListsUsersWithTemplates()
        Dim k As String = Nothing
        NewCase(k)
        Dim r = s.Fetch("RequestUrl/getDataForFpMatch.aspx?k=" & k, jar, "t=0&r=2&c=2&data=")
        Assert.Contains("""users"":""admin,user1"",""fpTmps"":""AAECAwQFBgcICQ==,CgsMDQ4PEBESEw==""", r)
    End Sub

    ' The form offers rule 1 in its menu; applied with Item "Trips" it fills the Details rows with
    ' that group's expense types and rates from the server, growing the table to three rows.
    <Fact>
    Public Sub ApplyRuleFillsDetails()
        Dim k As String = Nothing
        Assert.Contains("btnRule1\"":\""Standard rates|1", NewCase(k))
        Dim r = s.Fetch("RequestUrl/applyRules.aspx?k=" & k, jar, "rules=1&input=&t=grid0&r=2&c=2&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Trips""}]"))
        Assert.StartsWith("{\""isOk\"":true", r)
        r = s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=8&n=4&header=0", jar)
        Assert.Contains("<td x=8 y=2 auto='4' v='Travel'", r)
        Assert.Contains("<td x=9 y=3 auto='4' v='90'", r)
        Assert.Contains("<td x=10 y=2 auto='4' v='Meals'", r)
        Assert.Contains("<td x=11 y=2></td>", r)
    End Sub

    ' applyRules with a book key the session does not hold answers that the form is not open.
    <Fact>
    Public Sub ApplyRulesUnknownBook()
        Dim k As String = Nothing
        NewCase(k)
        Assert.Contains("The form is no longer open", s.Fetch("RequestUrl/applyRules.aspx?k=nope", jar, "rules=1&input=&t=grid0&r=2&c=2&data="))
    End Sub

    ' A change of Item runs its rule 1: "Trips" fills the Details rows with that group's types.
    <Fact>
    Public Sub ItemChangeRunsItsRule()
        Dim k As String = Nothing
        NewCase(k)
        s.Fetch("RequestUrl/requestCal.aspx?k=" & k, jar, "t=0&r=2&c=2&auto=2&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Trips""}]"))
        Assert.Contains("<td x=10 y=2 auto='4' v='Meals'", s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=8&n=4&header=0", jar))
    End Sub

    ' Item's link goes to its web address with the cell's value as the parameter "item".
    <Fact>
    Public Sub OpenLinkFollowsUrl()
        Dim k As String = Nothing
        NewCase(k)
        Dim rq = CType(WebRequest.Create(s.BaseUrl & "RequestUrl/openLink.aspx?k=" & k & "&fld=1&r=2&c=2&v=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Travel""}]")), HttpWebRequest)
        rq.CookieContainer = jar : rq.AllowAutoRedirect = False
        Using rs = rq.GetResponse()
            Assert.Equal("https://www.example.com/find?item=Travel", rs.Headers("Location"))
        End Using
    End Sub

    ' Description's link opens the saved claim whose Item is the row's Description, read-only;
    ' with no such claim the window closes.
    <Fact>
    Public Sub OpenLinkOpensLinkedCase()
        Dim k As String = Nothing
        NewCase(k)
        Dim open = Function(v As String) s.Fetch("RequestUrl/openLink.aspx?k=" & k & "&fld=6&r=8&c=2&v=" & WebUtility.UrlEncode("[{""t"":0,""r"":8,""c"":2,""v"":""" & v & """}]"), jar)
        Assert.Contains("<td x=""3"" y=""2"" s=""-1"" fid=""2"" bt=""1"">12.5</td>", open("Travel"))
        Assert.Contains("window.close()", open("Taxi"))
    End Sub

    ' The form's chart of the Details rows is drawn when the page opens, and drawn again by
    ' getChart with another chart type.
    <Fact>
    Public Sub GetChartRedrawsPicture()
        Dim k As String = Nothing
        Dim src = Regex.Match(NewCase(k), "id='chartImg0_1'  src='\.\./(chart/[^']+)'").Groups(1).Value
        Dim file = IO.Path.Combine(s.Site, src)
        Assert.True(IO.File.Exists(file))
        IO.File.Delete(file)
        Assert.Equal("{""isOk"":true}", s.Fetch("RequestUrl/getChart.aspx?k=" & k, jar, "t=1&p=" & WebUtility.UrlEncode("../" & src & "?1") & "&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":8,""c"":3,""v"":""12""}]")))
        Using img = Drawing.Image.FromFile(file)
            Assert.Equal(New Drawing.Size(240, 160), img.Size)
        End Using
        IO.File.Delete(file)
    End Sub

    ' getChart without a chart type or path answers the code's error -69.
    <Fact>
    Public Sub GetChartNeedsTypeAndPath()
        Dim k As String = Nothing
        NewCase(k)
        Assert.Contains("""isOk"":false,""errNum"":-69", s.Fetch("RequestUrl/getChart.aspx?k=" & k, jar, "t=&p=&data="))
    End Sub

    ' Main1's Insert row adds a Details row after the current one (rows 8-10), and its Delete row
    ' takes it away again (rows 8-9).
    <Fact>
    Public Sub Main1InsertsAndDeletesRows()
        Dim k As String = Nothing
        Const url = "Appfunc/main.aspx?repref=1&isReadOnly=0"
        Dim page = s.Fetch(url, jar, PostBack(NewCase(k), "__EVENTTARGET=btnInsertRow&hidCurR=8&hidCurC=2&hidNumIns=1&txtCurSheet=0"))
        Assert.Matches("<td (?=[^>]*x=""10"")(?=[^>]*y=""1"")(?=[^>]*s=""4"")(?=[^>]*fid=""5"")", page)
        page = s.Fetch(url, jar, PostBack(page, "__EVENTTARGET=btnDelRow&hidCurR=9&hidCurC=2&hidNumDel=1&txtCurSheet=0"))
        Assert.Matches("<td (?=[^>]*x=""9"")(?=[^>]*y=""1"")(?=[^>]*s=""4"")(?=[^>]*fid=""5"")", page)
        Assert.Contains("<td x=""10"" y=""1""></td>", page)
    End Sub

    ' Two Details rows inserted (rows 8-11) and two deleted leave rows 8-9, and the chart of
    ' them with its range.
    <Fact>
    Public Sub Main1DeletesTwoOfFourRows()
        Dim k As String = Nothing
        Const url = "Appfunc/main.aspx?repref=1&isReadOnly=0"
        Dim page = s.Fetch(url, jar, PostBack(NewCase(k), "__EVENTTARGET=btnInsertRow&hidCurR=8&hidCurC=2&hidNumIns=2&txtCurSheet=0"))
        Assert.Matches("<td (?=[^>]*x=""11"")(?=[^>]*y=""1"")(?=[^>]*s=""4"")(?=[^>]*fid=""5"")", page)
        page = s.Fetch(url, jar, PostBack(page, "__EVENTTARGET=btnDelRow&hidCurR=9&hidCurC=2&hidNumDel=2&txtCurSheet=0"))
        Assert.Contains("<td x=""10"" y=""1""></td>", page)
    End Sub

    ' The Date cell's standard depends on Item: the cost-center tree for "Trips", else the list.
    <Fact>
    Public Sub StdInfoPicksStandardByCondition()
        Dim k As String = Nothing
        NewCase(k)
        Dim ask = Function(item As String) s.Fetch("RequestUrl/getStdInfo.aspx?k=" & k, jar, "fid=5&t=0&r=8&c=1&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""" & item & """}]"))
        Assert.Equal("{""s"":2,""isOk"":true,""mia"":0,""sn"":""Cost centers,5""}", ask("Trips"))
        Assert.Equal("{""s"":3,""isOk"":true,""mia"":0,""sn"":""Expense types,5""}", ask("Office"))
    End Sub

    ' Rule 2's input variable is listed by InputVar; applied with the group "Office" given there,
    ' it fills the Details rows with that group's two expense types and answers those cells.
    <Fact>
    Public Sub RuleInputVariableDrivesFill()
        Dim k As String = Nothing
        NewCase(k)
        Assert.Contains("<td>2</td><td>Rates of a group</td><td>grp</td><td>2</td>", s.Fetch("Appfunc/InputVar.aspx?k=" & k & "&sSelRules=2", jar))
        Dim r = s.Fetch("RequestUrl/applyRules.aspx?k=" & k, jar, "rules=2&input=2,grp,Office&t=grid0&r=2&c=2&data=")
        Assert.Contains("\""v\"":\""Office supplies\""", r)
        r = s.Fetch("RequestUrl/getRows1.aspx?k=" & k & "&sheetNo=0&begin=8&n=3&header=0", jar)
        Assert.Contains("<td x=8 y=2 auto='4' v='Office supplies'", r)
        Assert.Contains("<td x=9 y=3 auto='4' v='5'", r)
        Assert.Contains("<td x=10 y=2></td>", r)
    End Sub

    ' Quantity alone recalculates Total with the blank Price as 0, and its check (a whole number
    ' of at least 1) fails for 2.5 and passes for 3.
    <Fact>
    Public Sub RequestCalChecksValidation()
        Dim k As String = Nothing
        NewCase(k)
        Dim cal = Function(q As String) s.Fetch("RequestUrl/requestCal.aspx?k=" & k, jar, "t=0&r=4&c=2&auto=17&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":4,""c"":2,""v"":""" & q & """}]"))
        Dim r = cal("2.5")
        Assert.Contains("{\""txt\"":\""0\"",\""c\"":2,\""t\"":0,\""r\"":5,\""v\"":\""0\""}", r)
        Assert.Contains("\""em\"":\""A whole number of at least 1.\""", r)
        Assert.Contains("\""re\"":false}", r)
        Assert.Contains("\""re\"":true}", cal("3"))
    End Sub

    ' Scratch, the older pick tree, fills Tree_1 the same way and nests the nodes by their codes;
    ' a name's spaces show as spaces.
    <Fact>
    Public Sub ScratchNestsTreeByCodes()
        Dim k As String = Nothing
        NewCase(k)
        Dim page = s.Fetch("Appfunc/Scratch.aspx?k=" & k & "&t=0&r=8&c=2&id=6&paras=&treeName=Cost%20centers&value=", jar)
        Assert.Matches("<a id=""01""[^>]*>Sales</a><ul[^>]*><li class=""leaf""><a id=""0101""", page)
        Assert.Matches("<a id=""02""[^>]*>Service</a><ul[^>]*><li class=""leaf""><a id=""0201""", page)
        Assert.Contains(">Sales&nbspNorth</a>", page)
    End Sub

    ' A new case's drop-down lists come with the page: Paid by offers the list Payers.
    <Fact>
    Public Sub NewCaseHandsDropDownChoices()
        Dim k As String = Nothing
        Assert.Contains("ops=eval(""({\""Payers\"":[\""Employee\"",\""Company card\"",\""Client\""]})"");", NewCase(k))
    End Sub

    ' The Date cell asks for its standard per cell (s 4): for Travel, a type of the group Trips,
    ' the cost-center tree that Scratch shows.
    <Fact>
    Public Sub DateCellTakesItsStandardPerCell()
        Dim k As String = Nothing
        Assert.Matches("<td (?=[^>]*x=""8"")(?=[^>]*y=""1"")(?=[^>]*s=""4"")", NewCase(k))
        Assert.Equal("{""s"":2,""isOk"":true,""mia"":0,""sn"":""Cost centers,5""}", s.Fetch("RequestUrl/getStdInfo.aspx?k=" & k, jar, "fid=5&t=0&r=8&c=1&data=" & WebUtility.UrlEncode("[{""t"":0,""r"":2,""c"":2,""v"":""Travel""}]")))
    End Sub
End Class
