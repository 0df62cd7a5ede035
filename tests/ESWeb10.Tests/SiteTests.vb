Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports ESWeb10.ESWeb10
Imports Xunit

' The site served by the XSP stand-in: sign-in, captcha, frames and sign-out.
Public Class SiteTests
    Implements IClassFixture(Of SiteFixture)
    Private ReadOnly s As SiteFixture

    Public Sub New(ByVal f As SiteFixture)
        s = f
    End Sub

    Private Function Login(ByVal user As String, ByVal pwd As String, Optional ByVal jar As CookieContainer = Nothing) As String
        Return s.Fetch("RequestUrl/customLogin.aspx", jar, "uLogin=" & user & "&uPwd=" & pwd & "&uDB=&uVerify=1&uOp=login")
    End Function

    ' A wrong password is refused with the server's wrong-password message.
    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim r = Login("admin", "nope")
        Assert.Contains("""isOk\"":false", r)
        Assert.Contains("Sign-in failed. Wrong user name or password.", r)
    End Sub

    ' The right password passes the server, but the unlicensed edition is refused with the bare
    ' message; the server's session is ended and the site's session is not signed in.
    <Fact>
    Public Sub RightPasswordIsRefusedByEdition()
        Dim jar As New CookieContainer
        Dim r = Login("user1", "user1", jar)
        Assert.Contains("""isOk\"":false", r)
        Assert.Contains("errMsg\"":\""Sign-in failed. \""", r)
        Assert.Equal(0, s.OpenSessions(2))
        Assert.Contains("Welcome, []", s.Fetch("Main/frameset.aspx", jar))
    End Sub

    ' The captcha image is a GIF under chart/; a wrong code is refused, the session's code passes
    ' and its image is deleted.
    <Fact>
    Public Sub CaptchaImageAndCheck()
        Dim jar As New CookieContainer
        Dim img = Regex.Match(s.Fetch("RequestUrl/getImgCode.aspx?sType=0&sWidth=80&sHeight=24", jar), "chart/\w+\.gif").Value
        Assert.StartsWith("GIF8", s.Fetch(img))
        Assert.Contains("""errNum"":481", s.Fetch("RequestUrl/getImgCode.aspx?sType=1&sSendVfCode=----", jar))
        Dim code = s.Fetch("testSignIn.aspx?code=1", jar)
        Assert.Equal(4, code.Length)
        Assert.Contains("""isOk"":true", s.Fetch("RequestUrl/getImgCode.aspx?sType=1&sSendVfCode=" & code.ToLower(), jar))
        Assert.False(File.Exists(Path.Combine(s.Site, img)))
    End Sub

    ' Settings set or a code made by another request meanwhile do not replace this request's own.
    <Fact>
    Public Sub CaptchaCodeOfEachRequestIsItsOwn()
        Dim other As Action = Sub()
                                  Dim t As New Threading.Thread(Sub()
                                                                    ESImgCode.CharNum = 2
                                                                    ESImgCode.CreateImg()
                                                                End Sub)
                                  t.Start()
                                  t.Join()
                              End Sub
        ESImgCode.CharNum = 8
        ESImgCode.CharMode = 3
        other()
        Assert.True(ESImgCode.CreateImg())
        Dim mine = ESImgCode.Code
        Assert.Equal(8, mine.Length)
        other()
        Assert.Equal(mine, ESImgCode.Code)
    End Sub

    ' Behind the test sign-in, the frameset welcomes the user, the head shows the edition and
    ' licence figures, and both navigation trees list the to-do item and the seeded template.
    <Fact>
    Public Sub FramesOfSignedInSession()
        Dim jar = s.SignIn()
        Assert.Contains("<title>Welcome, [Administrator]</title>", s.Fetch("Main/frameset.aspx", jar))
        Dim head = s.Fetch("Main/head.aspx", jar)
        Assert.Contains("Unknown Edition", head)
        Assert.Contains("License：0", head)
        For Each tree In {"Main/left_begin.aspx", "Main/left_begin1.aspx"}
            Dim t = Regex.Replace(s.Fetch(tree, jar), "<[^>]*>|\s+", " ")
            Assert.Matches("To-do +Expense claim +Approve \(1\) .*Forms +Expense claim", t)
        Next
    End Sub

    ' The trees' branches: a template's groups are the Item values of its cases, and of the cases
    ' waiting at a task for the task's branch.
    <Fact>
    Public Sub TemplateGroupsByTask()
        Dim jar = s.SignIn()
        Dim all = s.Fetch("RequestUrl/getTreeGrp.aspx?flag=0&rtId=1&url=main.aspx", jar)
        Assert.Contains("Text=""Hotel""", all)
        Assert.Contains("Text=""Travel""", all)
        Assert.Equal("<TREENODES><TREENODE Text=""Travel"" NavigateUrl=""main.aspx&amp;fldId=F1_$&amp;fldV=Travel_$"" /></TREENODES>", s.Fetch("RequestUrl/getTreeGrp.aspx?flag=1&rtId=1_1&url=main.aspx", jar))
    End Sub

    ' Sign out ends the server's session and the site's.
    <Fact>
    Public Sub SignOutEndsSession()
        Dim jar = s.SignIn()
        Dim open = s.OpenSessions(1)
        s.Fetch("RequestUrl/leave.aspx", jar, "useBy=checkout")
        Assert.Equal(open - 1, s.OpenSessions(1))
        Assert.Contains("Welcome, []", s.Fetch("Main/frameset.aspx", jar))
    End Sub
End Class
