Imports System.IO
Imports System.Net
Imports System.Threading
Imports Xunit
Imports brinonex.webservices.yugioh
Imports brinonex.webservices.yugioh.eltanor
Imports Ronin.WebServiceStandIn

''' <summary>
''' The web service client (003) against the web service stand-in on loopback, reached as the
''' HTTP proxy the way the program reaches it.
''' </summary>
Public Class WebServiceTests
    Implements IDisposable

    Private ReadOnly m_service As New CStandIn()
    Private ReadOnly m_registry As String = m_service.Registry
    Private ReadOnly m_proxy As WebProxy = m_service.Proxy

    Public Sub Dispose() Implements IDisposable.Dispose
        m_service.Dispose()
    End Sub

    Private Class CHandler
        Implements IWebRequestHandler
        Public Result As Object
        Public Failure As Exception
        Public ReadOnly Done As New ManualResetEvent(False)

        Public Sub OnCancel(ByVal state As Object) Implements IWebRequestHandler.OnCancel
            Done.Set()
        End Sub

        Public Sub OnFailure(ByVal state As Object, ByVal ex As Exception) Implements IWebRequestHandler.OnFailure
            Failure = ex
            Done.Set()
        End Sub

        Public Sub OnSuccess(ByVal state As Object, ByVal result As Object) Implements IWebRequestHandler.OnSuccess
            Me.Result = result
            Done.Set()
        End Sub
    End Class

    ''' <summary>
    ''' Starts one client call through the stand-in and waits for its handler.
    ''' </summary>
    Private Function Await(ByVal start As Func(Of CWebRequestParams, CWebRequestContext)) As CHandler
        Dim handler As New CHandler()
        Dim params As New CWebRequestParams(handler)
        params.ProxyServer = m_proxy
        start(params)
        Assert.True(handler.Done.WaitOne(30000))
        Return handler
    End Function

    <Fact>
    Public Sub Client_CallsReturnTheServiceData()
        Assert.Equal(True, Await(Function(p) CPingServer.Invoke(p)).Result)

        Assert.Equal(New String() {"If you have no card in your hand after drawing, you still discard the drawn card.", _
                                   "The effect can be used in the turn this card is summoned."}, _
                     Await(Function(p) CGetRulingsByName.Invoke(p, "Ashen Lantern Keeper")).Result)
        Assert.Equal(New String() {}, Await(Function(p) CGetRulingsByName.Invoke(p, "Quiet Harvest")).Result)

        Dim all() As Ruling = CType(Await(Function(p) CGetAllRulings.Invoke(p)).Result, Ruling())
        Assert.Equal(16, all.Length)
        Assert.Equal(3, all.Count(Function(r) r.name = "Hidden Snare" OrElse r.name = "Emberglass Drake"))
        Assert.Contains(all, Function(r) r.name = "Rusted Halberd" AndAlso r.ruling = "Rusted Halberd can be equipped to an opponent's monster.")

        Dim db As RoninDB = CType(Await(Function(p) CGetLatestDatabaseVersion.Invoke(p, "1.0.0.0")).Result, RoninDB)
        Assert.Equal(brinonex.data.md5.GenerateHashFromFile(m_registry), db.MD5)
        Assert.StartsWith("http://www.eltanor.example/", db.URL)
        Dim download As New WebClient()
        download.Proxy = m_proxy
        Assert.Equal(File.ReadAllBytes(m_registry), download.DownloadData(db.URL))
    End Sub

    <Fact>
    Public Sub Client_ServiceFault_ReachesOnFailure()
        File.Delete(m_registry)

        Dim handler As CHandler = Await(Function(p) CGetLatestDatabaseVersion.Invoke(p, "1.0.0.0"))
        Assert.Null(handler.Result)
        Assert.Contains(Path.GetFileName(m_registry), Assert.IsType(Of Web.Services.Protocols.SoapException)(handler.Failure).Message)
    End Sub
End Class

''' <summary>
''' The web service stand-in on a free loopback port, serving a copy of the shipped registry.
''' </summary>
Friend Class CStandIn
    Implements IDisposable

    Public ReadOnly Registry As String = Path.Combine(Path.GetTempPath(), "ronin-tests-" & Guid.NewGuid().ToString("N") & ".edb")
    Public ReadOnly Proxy As WebProxy
    Private ReadOnly m_service As CWebService

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Proxy = New WebProxy("127.0.0.1", CType(probe.LocalEndpoint, IPEndPoint).Port)
        probe.Stop()

        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ronin_en.edb"), Registry)
        m_service = New CWebService(Proxy.Address.Port, Registry)
        Dim server As New Thread(AddressOf m_service.Run)
        server.IsBackground = True
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_service.Close()
        File.Delete(Registry)
    End Sub
End Class
