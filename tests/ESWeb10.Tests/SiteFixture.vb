Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

' Serves a copy of the built site, with the test-only sign-in page and a fresh server database
' (the file the site's setting DB names is left out of the copy), through the XSP stand-in on a
' free loopback port.
Public Class SiteFixture
    Implements IDisposable
    Public ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "esweb-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly BaseUrl As String
    Private ReadOnly mDb As String
    Private ReadOnly mHost As Process

    Public Sub New()
        Dim here = AppDomain.CurrentDomain.BaseDirectory, root = here
        While Not Directory.Exists(Path.Combine(root, "003_ESWeb10ESWeb10"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim src = Path.Combine(root, "003_ESWeb10ESWeb10", "src")
        If Not File.Exists(Path.Combine(src, "bin", "ESWeb10.dll")) Then Throw New FileNotFoundException("The site is not built.", "ESWeb10.dll")
        Process.Start("cp", String.Format("-r ""{0}"" ""{1}""", src, Site)).WaitForExit()
        Dim cfg As New Xml.XmlDocument
        cfg.Load(Path.Combine(Site, "Web.config"))
        mDb = Path.Combine(Site, cfg.SelectSingleNode("//appSettings/add[@key='DB']/@value").Value)
        If File.Exists(mDb) Then File.Delete(mDb)
        File.Copy(Path.Combine(here, "TestPages.dll"), Path.Combine(Site, "bin", "TestPages.dll"))
        File.Copy(Path.Combine(root, "tests", "TestPages", "testSignIn.aspx"), Path.Combine(Site, "testSignIn.aspx"))
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        BaseUrl = "http://127.0.0.1:" & port & "/"
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" --root ""{1}"" --address 127.0.0.1 --port {2} --nonstop", Path.Combine(here, "XspHost.exe"), Site, port))
        psi.UseShellExecute = False
        ' The host's output is read and dropped: a write to the test runner's closed output would end it.
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        mHost = Process.Start(psi)
        mHost.BeginOutputReadLine()
        mHost.BeginErrorReadLine()
        For i = 1 To 240
            Try
                Fetch("index.aspx")
                Return
            Catch ex As WebException
                Thread.Sleep(500)
            End Try
        Next
        Throw New TimeoutException("The site does not answer at " & BaseUrl)
    End Sub

    ' The body of a GET of url (a POST of form when given), in the session of jar; error pages too.
    Public Function Fetch(ByVal url As String, Optional ByVal jar As CookieContainer = Nothing, Optional ByVal form As String = Nothing) As String
        Dim rq = CType(WebRequest.Create(BaseUrl & url), HttpWebRequest)
        rq.CookieContainer = If(jar, New CookieContainer)
        rq.Headers.Add("xh-id", "1")
        If form IsNot Nothing Then
            rq.Method = "POST"
            rq.ContentType = "application/x-www-form-urlencoded"
            Dim b = Encoding.UTF8.GetBytes(form)
            rq.GetRequestStream().Write(b, 0, b.Length)
        End If
        Dim rs As WebResponse
        Try
            rs = rq.GetResponse()
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
            rs = ex.Response
        End Try
        Try
            Return New StreamReader(rs.GetResponseStream()).ReadToEnd()
        Finally
            rs.Close()
        End Try
    End Function

    ' A new session signed in by the test page as user, whose password is the same.
    Public Function SignIn(Optional ByVal user As String = "admin") As CookieContainer
        Dim jar As New CookieContainer
        Xunit.Assert.Equal("signed in", Fetch("testSignIn.aspx?u=" & user & "&p=" & user, jar))
        Return jar
    End Function

    ' The server database's sessions of the user userId that are not ended.
    Public Function OpenSessions(ByVal userId As Integer) As Long
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & mDb & ";Read Only=True")
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = "select count(*) from es_session where end_time is null and user_id = ?"
            cmd.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter With {.Value = userId})
            Return CLng(cmd.ExecuteScalar())
        End Using
    End Function

    ' Runs sql on the server database; the first value it gives.
    Public Function Exec(ByVal sql As String) As Object
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & mDb)
            cn.Open()
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Kill()
        mHost.WaitForExit()
        Directory.Delete(Site, True)
    End Sub
End Class

