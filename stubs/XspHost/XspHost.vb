' Stands in for XSP (xsp4), the Mono web server, which fails to start under this Mono: serves the
' site at --root on --address:--port over System.Net.HttpListener and runs every request, static
' files too, through System.Web (ApplicationHost + HttpRuntime.ProcessRequest).
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

Module XspHost
    Private root As String = ".", h As Host

    Sub Main(ByVal args() As String)
        Dim address As String = "0.0.0.0", port As String = "8080", nonstop As Boolean = False
        For i As Integer = 0 To args.Length - 1
            Select Case args(i)
                Case "--root" : i += 1 : root = args(i)
                Case "--address" : i += 1 : address = args(i)
                Case "--port" : i += 1 : port = args(i)
                Case "--nonstop" : nonstop = True
            End Select
        Next
        root = Path.GetFullPath(root)
        ' The application domain loads the host's type from the site's bin.
        Dim self As String = GetType(Host).Assembly.Location
        File.Copy(self, Path.Combine(root, "bin", Path.GetFileName(self)), True)
        h = NewHost()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://" & If(address = "0.0.0.0", "*", address) & ":" & port & "/")
        listener.Start()
        Console.WriteLine("Listening on address: " & address & vbLf & "Root directory: " & root & vbLf & "Listening on port: " & port)
        Dim t As New Thread(Sub()
                                While True
                                    Dim ctx As HttpListenerContext = listener.GetContext()
                                    ThreadPool.QueueUserWorkItem(Sub(o) Serve(ctx))
                                End While
                            End Sub)
        t.IsBackground = True
        t.Start()
        If nonstop Then Thread.Sleep(Timeout.Infinite)
        Console.WriteLine("Hit Return to stop the server.")
        Console.ReadLine()
    End Sub

    Private Function NewHost() As Host
        Return CType(ApplicationHost.CreateApplicationHost(GetType(Host), "/", root), Host)
    End Function

    Private Sub Serve(ByVal ctx As HttpListenerContext)
        Try
            Dim rq As HttpListenerRequest = ctx.Request
            Dim q As New Request()
            q.Verb = rq.HttpMethod
            q.Path = Uri.UnescapeDataString(rq.Url.AbsolutePath)
            q.Query = rq.Url.Query.TrimStart("?"c)
            ' A folder is served by its default page, as XSP does.
            For Each d As String In If(q.Path.EndsWith("/"), {"index.aspx", "Default.aspx"}, {})
                If File.Exists(Path.Combine(root, q.Path.TrimStart("/"c), d)) Then q.Path &= d : Exit For
            Next
            q.Remote = rq.RemoteEndPoint.Address.ToString()
            q.LocalPort = rq.LocalEndPoint.Port
            q.Headers = New String(rq.Headers.Count - 1, 1) {}
            For i As Integer = 0 To rq.Headers.Count - 1
                q.Headers(i, 0) = rq.Headers.GetKey(i)
                q.Headers(i, 1) = rq.Headers.Get(i)
            Next
            Dim ms As New MemoryStream()
            rq.InputStream.CopyTo(ms)
            q.Body = ms.ToArray()
            Dim r As Response
            Try
                r = h.Process(q)
            Catch ex As AppDomainUnloadedException
                ' The site restarts after a change to its bin or Web.config.
                h = NewHost()
                r = h.Process(q)
            End Try
            Dim rs As HttpListenerResponse = ctx.Response
            rs.StatusCode = r.Status
            For Each kv As KeyValuePair(Of String, String) In r.Headers
                Select Case kv.Key.ToLowerInvariant()
                    Case "content-length", "transfer-encoding", "connection", "keep-alive"
                    Case "content-type" : rs.ContentType = kv.Value
                    Case "location" : rs.RedirectLocation = kv.Value
                    Case Else : rs.Headers.Add(kv.Key, kv.Value)
                End Select
            Next
            rs.ContentLength64 = r.Body.Length
            rs.OutputStream.Write(r.Body, 0, r.Body.Length)
            rs.Close()
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            Try
                ctx.Response.StatusCode = 500
                ctx.Response.Close()
            Catch
            End Try
        End Try
    End Sub
End Module

<Serializable()> Public Class Request
    Public Verb, Path, Query, Remote As String
    Public LocalPort As Integer
    Public Headers(,) As String
    Public Body() As Byte
End Class

<Serializable()> Public Class Response
    Public Status As Integer = 200
    Public Headers As New List(Of KeyValuePair(Of String, String))
    Public Body() As Byte
End Class

' Lives in the site's application domain and runs one request at a time through System.Web.
Public Class Host
    Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Function Process(ByVal q As Request) As Response
        Dim wr As New WorkerRequest(q)
        ' On a thread of the site's domain: an abort a page leaves behind (Response.End) ends there.
        ThreadPool.QueueUserWorkItem(Sub(o) HttpRuntime.ProcessRequest(wr))
        wr.Done.WaitOne()
        wr.Result.Body = wr.Output.ToArray()
        Return wr.Result
    End Function
End Class

Public Class WorkerRequest
    Inherits SimpleWorkerRequest
    Private ReadOnly q As Request
    Public ReadOnly Result As New Response()
    Public ReadOnly Output As New MemoryStream()
    Public ReadOnly Done As New ManualResetEvent(False)

    Public Sub New(ByVal q As Request)
        MyBase.New(q.Path.TrimStart("/"c), q.Query, Nothing)
        Me.q = q
    End Sub

    Private Function Header(ByVal name As String) As String
        For i As Integer = 0 To q.Headers.GetLength(0) - 1
            If String.Equals(q.Headers(i, 0), name, StringComparison.OrdinalIgnoreCase) Then Return q.Headers(i, 1)
        Next
        Return Nothing
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return q.Verb
    End Function
    Public Overrides Function GetUriPath() As String
        Return q.Path
    End Function
    Public Overrides Function GetFilePath() As String
        Return q.Path
    End Function
    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function
    Public Overrides Function GetQueryString() As String
        Return q.Query
    End Function
    Public Overrides Function GetRawUrl() As String
        Return If(q.Query = "", q.Path, q.Path & "?" & q.Query)
    End Function
    Public Overrides Function GetRemoteAddress() As String
        Return q.Remote
    End Function
    Public Overrides Function GetLocalPort() As Integer
        Return q.LocalPort
    End Function
    Public Overrides Function GetServerName() As String
        Dim hostHeader As String = Header("Host")
        Return If(hostHeader Is Nothing, "localhost", hostHeader.Split(":"c)(0))
    End Function
    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return Header(GetKnownRequestHeaderName(index))
    End Function
    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return Header(name)
    End Function
    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Dim l As New List(Of String())
        For i As Integer = 0 To q.Headers.GetLength(0) - 1
            If GetKnownRequestHeaderIndex(q.Headers(i, 0)) < 0 Then l.Add(New String() {q.Headers(i, 0), q.Headers(i, 1)})
        Next
        Return l.ToArray()
    End Function
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return q.Body
    End Function
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function
    Public Overrides Function ReadEntityBody(ByVal buffer() As Byte, ByVal size As Integer) As Integer
        Return 0
    End Function
    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        Result.Status = statusCode
    End Sub
    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        Result.Headers.Add(New KeyValuePair(Of String, String)(GetKnownResponseHeaderName(index), value))
    End Sub
    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        Result.Headers.Add(New KeyValuePair(Of String, String)(name, value))
    End Sub
    Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
        Output.Write(data, 0, length)
    End Sub
    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Using f As FileStream = File.OpenRead(filename)
            f.Position = offset
            Dim b(CInt(length) - 1) As Byte
            f.Read(b, 0, b.Length)
            Output.Write(b, 0, b.Length)
        End Using
    End Sub
    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
    End Sub
    Public Overrides Sub EndOfRequest()
        Done.Set()
    End Sub
End Class
