Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml
Imports UTL3AS02
Imports Xunit

' UTL3AS02: the sorry (maintenance) check of the two data centres. The life-check pages
' are served here on a free loopback port; renvofen.config's lifeCheckUrlPrimary/Secondary point
' at them during each test and are put back after it. tests/app.config: SorryCheckKeyword SORRY,
' LifeCheckKeyword CLOSE, SorryTimeout 1000 ms, SorryRetryCnt 2.
Public Class SorryStatusCheckTests
    Implements IDisposable

    ''' <summary>
    ''' This page carries neither keyword, so the centre counts as open; Serve also sends it for a
    ''' SILENT page once that page's delay is over.
    ''' </summary>
    Private Const OPEN As String = "<html><body>OPEN</body></html>"
    Private Const SORRY As String = "SORRY"
    ''' <summary>
    ''' The tests expect this page to count as closed, even though the keyword is CLOSE and here it
    ''' sits in lower case between line breaks.
    ''' </summary>
    Private Const CLOSED As String = "<html><body>" & vbCrLf & " close " & vbCrLf & "</body></html>"
    ''' <summary>A page that never answers within the timeout.</summary>
    Private Const SILENT As String = Nothing

    ''' <summary>
    ''' Maps the first path segment to a page body: Check writes it on the test's thread and Serve
    ''' reads it for each request.
    ''' </summary>
    Private ReadOnly _pages As New Dictionary(Of String, String)
    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _configFile As String = Path.Combine(Path.GetDirectoryName(GetType(ConfigReader).Assembly.Location), "renvofen.config")
    ''' <summary>
    ''' The whole file is kept as bytes so that Dispose puts it back exactly, whatever
    ''' PointLifeCheckAt wrote in the meantime.
    ''' </summary>
    Private ReadOnly _savedConfig As Byte() = File.ReadAllBytes(_configFile)

    Public Sub New()
        _listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", _port))
        _listener.Start()
        _listener.BeginGetContext(AddressOf Serve, Nothing)
        PointLifeCheckAt(String.Format("http://127.0.0.1:{0}/primary/LifeCheck.ashx", _port),
                         String.Format("http://127.0.0.1:{0}/secondary/LifeCheck.ashx", _port))
        ' ThisTimeDcType is shared state; resetting it stops one test's centre from steering the
        ' next test.
        SorryStatusCheck.ThisTimeDcType = SorryStatusCheck.DCType.NoType
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllBytes(_configFile, _savedConfig)
        _listener.Close()
    End Sub

    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port; stopping the listener releases it for
    ''' HttpListener, or, in the last test, leaves it with nothing listening.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Both add elements must already exist: a missing key gives Nothing, and SetAttribute then
    ''' throws.
    ''' </summary>
    Private Sub PointLifeCheckAt(ByVal primary As String, ByVal secondary As String)
        Dim doc As New XmlDocument
        doc.Load(_configFile)
        CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='lifeCheckUrlPrimary']"), XmlElement).SetAttribute("value", primary)
        CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='lifeCheckUrlSecondary']"), XmlElement).SetAttribute("value", secondary)
        doc.Save(_configFile)
    End Sub

    ''' <summary>
    ''' BeginGetContext is re-armed first, so the next request is accepted while this one is being
    ''' answered.
    ''' </summary>
    Private Sub Serve(ByVal ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = _listener.EndGetContext(ar)
            _listener.BeginGetContext(AddressOf Serve, Nothing)
        Catch ex As Exception
            Return ' closed
        End Try
        ' For /primary/LifeCheck.ashx the segments are "/", "primary/" and "LifeCheck.ashx", so
        ' the key is "primary".
        Dim page As String = _pages(ctx.Request.Url.Segments(1).TrimEnd("/"c))
        ' Answering on the thread pool keeps a SILENT page's sleep from holding up the other
        ' centre's request.
        ThreadPool.QueueUserWorkItem(
            Sub()
                ' 3000 ms is past the 1000 ms SorryTimeout; the late write to a dropped connection
                ' may throw, and that exception is ignored.
                If page Is SILENT Then Thread.Sleep(3000)
                Try
                    Dim body As Byte() = Text.Encoding.UTF8.GetBytes(If(page, OPEN))
                    ctx.Response.OutputStream.Write(body, 0, body.Length)
                    ctx.Response.Close()
                Catch ex As Exception
                End Try
            End Sub)
    End Sub

    ''' <summary>
    ''' Returns what IsSorryStatus returns; the tests below expect True only when a page can't be
    ''' read or no server answers.
    ''' </summary>
    Private Function Check(ByVal primary As String, ByVal secondary As String, ByRef isSorry As Boolean) As Boolean
        _pages("primary") = primary
        _pages("secondary") = secondary
        Return SorryStatusCheck.IsSorryStatus(isSorry)
    End Function

    <Fact>
    Public Sub OpenLastCentreIsKept()
        ' Starts as True so that the assertion below shows the check clears it.
        Dim isSorry As Boolean = True
        Assert.False(Check(OPEN, SORRY, isSorry))
        Assert.False(isSorry)
        Assert.Equal(SorryStatusCheck.DCType.Primary, SorryStatusCheck.LastTimeDcType)
        Assert.Equal(SorryStatusCheck.DCType.Primary, SorryStatusCheck.ThisTimeDcType)
        Assert.False(SorryStatusCheck.IsNeedDcTypeChange)
    End Sub

    <Fact>
    Public Sub SorryOrClosedCentreMovesToTheOther()
        For Each primary As String In {SORRY, CLOSED}
            Dim isSorry As Boolean = True
            ' The first pass leaves Secondary, so each pass starts again from NoType.
            SorryStatusCheck.ThisTimeDcType = SorryStatusCheck.DCType.NoType
            Assert.False(Check(primary, OPEN, isSorry))
            Assert.False(isSorry)
            Assert.Equal(SorryStatusCheck.DCType.Secondary, SorryStatusCheck.ThisTimeDcType)
            Assert.True(SorryStatusCheck.IsNeedDcTypeChange)
        Next
    End Sub

    <Fact>
    Public Sub NoOpenCentreIsSorry()
        Dim isSorry As Boolean = False
        ' A primary that never answers in time counts here as not open rather than as a failed
        ' check, unlike the closed port in the last test.
        Assert.False(Check(SILENT, CLOSED, isSorry))
        Assert.True(isSorry)
        Assert.Equal(SorryStatusCheck.DCType.NoType, SorryStatusCheck.ThisTimeDcType)
    End Sub

    <Fact>
    Public Sub UnreadablePageOrNoServerFailsTheCheck()
        Dim isSorry As Boolean
        Assert.True(Check("<not xml", CLOSED, isSorry))

        ' Nothing listens on the primary's port.
        PointLifeCheckAt(String.Format("http://127.0.0.1:{0}/primary/LifeCheck.ashx", FreePort()),
                         String.Format("http://127.0.0.1:{0}/secondary/LifeCheck.ashx", _port))
        Assert.True(Check(OPEN, CLOSED, isSorry))
    End Sub

End Class
