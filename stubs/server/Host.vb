' Stand-in for the company's web server: the host program. Debian's xsp4 does not start on Mono 6.8,
' so this program serves the ASP.NET site in out/server/www itself (ApplicationHost plus an
' HttpListener on 127.0.0.1, port from the setting "Port"). The site holds the folders of the two
' data centres, /primary and /secondary, each with DataAccessService.asmx, ProgramMaintenance.asmx
' and LifeCheck.ashx. The database and the module zips live in out/server (see Database.vb).
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

Module Host

    Private _www As String
    Private _asp As AspNetHost

    Sub Main()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        _www = Path.GetFullPath(Path.Combine(bin, ".."))
        Dim dataDir As String = Path.GetFullPath(Path.Combine(_www, ".."))
        Database.Configure(dataDir)
        Database.CreateIfMissing(File.ReadAllText(Path.Combine(bin, "schema.sql")))
        Dim port As String = ConfigurationManager.AppSettings("Port")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        ' Tests find the data of the server that answers (also from another checkout) through this file.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "stubserver-" & port & ".dir"), dataDir)
        Console.WriteLine("listening on " & listener.Prefixes(0) & ", site " & _www & ", data " & dataDir)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Serve(context))
        Loop
    End Sub

    ''' <summary>The ASP.NET application; made again when its domain has been unloaded.</summary>
    Private Function AspHost(ByVal renew As Boolean) As AspNetHost
        SyncLock GetType(Host)
            If _asp Is Nothing OrElse renew Then
                _asp = CType(ApplicationHost.CreateApplicationHost(GetType(AspNetHost), "/", _www), AspNetHost)
                _asp.Configure(Database.DataDir, ConfigurationManager.AppSettings("SorryKeyword"),
                               ConfigurationManager.AppSettings("ClosedKeyword"))
            End If
            Return _asp
        End SyncLock
    End Function

    Private Sub Serve(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Try
            Dim body As New MemoryStream()
            request.InputStream.CopyTo(body)
            Dim headers As String()() = Array.ConvertAll(request.Headers.AllKeys, Function(k) New String() {k, request.Headers(k)})
            Dim path As String = request.Url.AbsolutePath.TrimStart("/"c)
            Dim query As String = request.Url.Query.TrimStart("?"c)
            Dim reply As Reply
            Try
                reply = AspHost(False).Process(request.HttpMethod, path, query, headers, body.ToArray())
            Catch ex As AppDomainUnloadedException
                reply = AspHost(True).Process(request.HttpMethod, path, query, headers, body.ToArray())
            End Try
            response.StatusCode = reply.Status
            For Each header As String() In reply.Headers
                Select Case header(0).ToLowerInvariant()
                    Case "content-length", "transfer-encoding", "connection", "server", "date"
                    Case "content-type" : response.ContentType = header(1)
                    Case Else : response.AddHeader(header(0), header(1))
                End Select
            Next
            Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") & " " & request.HttpMethod & " /" & path & " " & reply.Status)
            response.ContentLength64 = reply.Body.Length
            response.OutputStream.Write(reply.Body, 0, reply.Body.Length)
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            Try
                response.StatusCode = 500
            Catch
            End Try
        Finally
            response.Close()
        End Try
    End Sub

End Module

''' <summary>What the ASP.NET domain hands back for one request.</summary>
<Serializable>
Public Class Reply
    Public Status As Integer = 200
    Public Headers As New List(Of String())
    Public Body As Byte() = New Byte() {}
End Class

''' <summary>Lives in the ASP.NET application's domain and runs the requests there.</summary>
Public Class AspNetHost
    Inherits MarshalByRefObject

    ''' <summary>
    ''' MarshalByRefObject's default lease ends the remote object once its lease runs out; returning
    ''' Nothing keeps this object alive as long as its domain, so the _asp kept by Host stays usable
    ''' between requests.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Sub Configure(ByVal dataDir As String, ByVal sorryKeyword As String, ByVal closedKeyword As String)
        Database.Configure(dataDir)
        LifeCheck.SorryKeyword = sorryKeyword
        LifeCheck.ClosedKeyword = closedKeyword
    End Sub

    Public Function Process(ByVal verb As String, ByVal path As String, ByVal query As String,
                            ByVal headers As String()(), ByVal body As Byte()) As Reply
        Dim request As New ListenerWorkerRequest(verb, path, query, headers, body)
        HttpRuntime.ProcessRequest(request)
        request.Finished.WaitOne()
        request.Reply.Body = request.Output.ToArray()
        Return request.Reply
    End Function

End Class

''' <summary>One request of the HttpListener as ASP.NET sees it: verb, headers and body included.</summary>
Friend Class ListenerWorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _verb As String
    Private ReadOnly _page As String
    Private ReadOnly _query As String
    Private ReadOnly _headers As String()()
    Private ReadOnly _body As Byte()
    Friend ReadOnly Reply As New Reply()
    Friend ReadOnly Output As New MemoryStream()
    Friend ReadOnly Finished As New ManualResetEvent(False)

    Friend Sub New(ByVal verb As String, ByVal page As String, ByVal query As String, ByVal headers As String()(), ByVal body As Byte())
        MyBase.New(page, query, TextWriter.Null)
        _verb = verb
        _page = page
        _query = query
        _headers = headers
        _body = body
    End Sub

    ' SimpleWorkerRequest takes what follows the page's first "/" for path info; here the whole path is the file.
    Public Overrides Function GetUriPath() As String
        Return "/" & _page
    End Function

    Public Overrides Function GetFilePath() As String
        Return "/" & _page
    End Function

    Public Overrides Function GetPathInfo() As String
        Return String.Empty
    End Function

    Public Overrides Function GetFilePathTranslated() As String
        Return Path.Combine(HttpRuntime.AppDomainAppPath, _page.Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Public Overrides Function GetRawUrl() As String
        Return "/" & _page & If(String.IsNullOrEmpty(_query), String.Empty, "?" & _query)
    End Function

    Private Function Header(ByVal name As String) As String
        For Each pair As String() In _headers
            If String.Equals(pair(0), name, StringComparison.OrdinalIgnoreCase) Then Return pair(1)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' SimpleWorkerRequest itself always reports GET; returning the listener's verb lets ASP.NET
    ''' see the POST of a SOAP call.
    ''' </summary>
    Public Overrides Function GetHttpVerbName() As String
        Return _verb
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return Header(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return Header(name)
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Return Array.FindAll(_headers, Function(pair) GetKnownRequestHeaderIndex(pair(0)) < 0)
    End Function

    ''' <summary>
    ''' HttpWorkerRequest's defaults report no preloaded body and not all of it preloaded; these
    ''' overrides hand over the whole body that Serve has already read, so ReadEntityBody has
    ''' nothing left to give.
    ''' </summary>
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _body
    End Function

    Public Overrides Function GetPreloadedEntityBodyLength() As Integer
        Return _body.Length
    End Function

    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return _body.Length
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function ReadEntityBody(ByVal buffer As Byte(), ByVal size As Integer) As Integer
        Return 0
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        Reply.Status = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        Reply.Headers.Add(New String() {GetKnownResponseHeaderName(index), value})
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        Reply.Headers.Add(New String() {name, value})
    End Sub

    ''' <summary>
    ''' SimpleWorkerRequest would write these bytes one by one as characters to its TextWriter,
    ''' which is TextWriter.Null here; this keeps them as bytes in Output for Process to return.
    ''' </summary>
    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        Output.Write(data, 0, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Dim data As Byte() = File.ReadAllBytes(filename)
        If length < 0 Then length = data.Length - offset
        Output.Write(data, CInt(offset), CInt(length))
    End Sub

    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
    End Sub

    Public Overrides Sub EndOfRequest()
        Finished.Set()
    End Sub

End Class
