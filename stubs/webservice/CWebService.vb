' Stand-in for the rulings/update web service (usn:brinonex.webservices.yugioh) that RONIN's
' client calls at http://www.eltanor.example/. It is not that service: a loopback HTTP
' server that the program reaches as its HTTP proxy (http_proxy or the manual proxy), answering
' the SOAP 1.1 RPC/encoded calls from rulings.xml and from the Card Registry file it is given,
' and serving that file for download.
'
'   mono RoninWebService.exe PORT REGISTRYFILE
Imports System.Net
Imports System.Xml

''' <summary>
''' The web service stand-in: HttpListener on a wildcard prefix (Mono's listener sees the
''' absolute-URI requests of a proxy client only that way), answering loopback clients alone.
''' </summary>
Public Class CWebService
    Public Const SERVICE_URL As String = "http://www.eltanor.example/webservices/brinonex.webservices.yugioh.php"
    Private Const REGISTRY_PATH As String = "/registry/"
    Private Const SOAP_NS As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const SOAPENC_NS As String = "http://schemas.xmlsoap.org/soap/encoding/"
    Private Const XSI_NS As String = "http://www.w3.org/2001/XMLSchema-instance"
    Private Const TNS As String = "usn:brinonex.webservices.yugioh"

    Private m_listener As HttpListener          'the listener, on all addresses of the port
    Private m_registry As String                'the Card Registry file served for updates
    Private m_rulings As XmlDocument            'rulings.xml: card elements by name

    Public Shared Sub Main(ByVal args() As String)
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: mono RoninWebService.exe PORT REGISTRYFILE")
            Environment.Exit(2)
        End If

        Dim service As New CWebService(CInt(args(0)), args(1))
        Console.WriteLine("Web service stand-in on 127.0.0.1:" & args(0) & ", serving " & args(1))
        service.Run()
    End Sub

    ''' <summary>
    ''' Starts listening on the port; rulings.xml is read from beside the program.
    ''' </summary>
    Public Sub New(ByVal port As Integer, ByVal registryFile As String)
        m_registry = IO.Path.GetFullPath(registryFile)
        m_rulings = New XmlDocument()
        m_rulings.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rulings.xml"))

        m_listener = New HttpListener()
        m_listener.Prefixes.Add("http://*:" & port & "/")
        m_listener.Start()
    End Sub

    ''' <summary>
    ''' Answers requests one at a time until Close.
    ''' </summary>
    Public Sub Run()
        Dim context As HttpListenerContext
        While m_listener.IsListening
            Try
                context = m_listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Answer(context)
        End While
    End Sub

    Public Sub Close()
        m_listener.Close()
    End Sub

    ''' <summary>
    ''' A POST is a SOAP call dispatched on its SOAPAction; a GET of the registry's URL downloads
    ''' the registry. A failed call is answered with a SOAP fault (500).
    ''' </summary>
    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Dim action As String = request.Headers("SOAPAction")
        Dim body As Byte()

        If Not IPAddress.IsLoopback(request.RemoteEndPoint.Address) Then
            response.StatusCode = 403
        ElseIf request.HttpMethod = "GET" AndAlso request.Url.AbsolutePath = RegistryPath Then
            body = IO.File.ReadAllBytes(m_registry)
            response.ContentType = "application/octet-stream"
            response.ContentLength64 = body.Length
            response.OutputStream.Write(body, 0, body.Length)
        ElseIf request.HttpMethod = "POST" AndAlso Not IsNothing(action) Then
            action = action.Trim(""""c)
            Try
                body = Envelope(action.Substring(action.LastIndexOf("/"c) + 1), ReadCall(request))
            Catch ex As NotSupportedException
                body = Fault(response, "soap:Client", ex.Message)
            Catch ex As Exception
                body = Fault(response, "soap:Server", ex.Message)
            End Try
            response.ContentType = "text/xml; charset=utf-8"
            response.ContentLength64 = body.Length
            response.OutputStream.Write(body, 0, body.Length)
        Else
            response.StatusCode = 404
        End If
        response.Close()
    End Sub

    ''' <summary>
    ''' The call element of the request: the first element in the envelope's Body.
    ''' </summary>
    Private Function ReadCall(ByVal request As HttpListenerRequest) As XmlElement
        Dim doc As New XmlDocument()
        Dim ns As New XmlNamespaceManager(doc.NameTable)
        doc.Load(request.InputStream)
        ns.AddNamespace("soap", SOAP_NS)
        Return CType(doc.SelectSingleNode("/soap:Envelope/soap:Body/*", ns), XmlElement)
    End Function

    ''' <summary>
    ''' Runs the named method with the call's arguments and returns the response envelope.
    ''' </summary>
    Private Function Envelope(ByVal method As String, ByVal [call] As XmlElement) As Byte()
        Dim stream As New IO.MemoryStream()
        Dim w As XmlWriter = BeginEnvelope(stream)
        Dim rulings As XmlNodeList
        Dim texts As New List(Of String)
        Dim name As String

        Select Case method
            Case "Ping"
                w.WriteStartElement("tns", "PingResponse", TNS)
                WriteValue(w, "return", "xsd:boolean", "true")

            Case "GetCardRulingsByName"
                name = Argument([call], "cardName")
                For Each ruling As XmlNode In m_rulings.SelectNodes("/rulings/card/ruling")
                    If ruling.ParentNode.Attributes("name").Value = name Then texts.Add(ruling.InnerText)
                Next
                w.WriteStartElement("tns", "GetCardRulingsByNameResponse", TNS)
                BeginArray(w, "xsd:string", texts.Count)
                For Each text As String In texts
                    WriteValue(w, "item", "xsd:string", text)
                Next

            Case "GetAllRulings"
                rulings = m_rulings.SelectNodes("/rulings/card/ruling")
                w.WriteStartElement("tns", "GetAllRulingsResponse", TNS)
                BeginArray(w, "tns:Ruling", rulings.Count)
                For Each ruling As XmlNode In rulings
                    w.WriteStartElement("item")
                    w.WriteAttributeString("xsi", "type", XSI_NS, "tns:Ruling")
                    WriteValue(w, "name", "xsd:string", ruling.ParentNode.Attributes("name").Value)
                    WriteValue(w, "ruling", "xsd:string", ruling.InnerText)
                    w.WriteEndElement()
                Next

            Case "GetLatestDatabaseVersion"
                If IsNothing(Argument([call], "roninVersion")) Then Throw New NotSupportedException("Missing argument 'roninVersion'")
                ' this call alone is mapped without a namespace
                w.WriteStartElement("GetLatestDatabaseVersionResponse")
                w.WriteStartElement("return")
                w.WriteAttributeString("xsi", "type", XSI_NS, "tns:RoninDB")
                WriteValue(w, "MD5", "xsd:string", brinonex.data.md5.GenerateHashFromFile(m_registry))
                WriteValue(w, "URL", "xsd:string", "http://www.eltanor.example" & RegistryPath)

            Case Else
                Throw New NotSupportedException("Unknown method '" & method & "'")
        End Select
        w.WriteEndDocument()
        w.Close()

        Return stream.ToArray()
    End Function

    ''' <summary>
    ''' Sets the response to 500 and returns a SOAP fault envelope.
    ''' </summary>
    Private Function Fault(ByVal response As HttpListenerResponse, ByVal code As String, ByVal message As String) As Byte()
        Dim stream As New IO.MemoryStream()
        Dim w As XmlWriter = BeginEnvelope(stream)

        response.StatusCode = 500
        w.WriteStartElement("soap", "Fault", SOAP_NS)
        w.WriteElementString("faultcode", code)
        w.WriteElementString("faultstring", message)
        ' detail tells a fault of the body from one of the headers
        w.WriteElementString("detail", "")
        w.WriteEndDocument()
        w.Close()

        Return stream.ToArray()
    End Function

    ''' <summary>
    ''' Returns a writer on the stream (UTF-8, no byte order mark) inside the envelope's Body.
    ''' </summary>
    Private Function BeginEnvelope(ByVal stream As IO.Stream) As XmlWriter
        Dim settings As New XmlWriterSettings()
        Dim w As XmlWriter

        settings.Encoding = New Text.UTF8Encoding(False)
        w = XmlWriter.Create(stream, settings)
        w.WriteStartElement("soap", "Envelope", SOAP_NS)
        w.WriteAttributeString("xmlns", "soapenc", Nothing, SOAPENC_NS)
        w.WriteAttributeString("xmlns", "tns", Nothing, TNS)
        w.WriteAttributeString("xmlns", "xsi", Nothing, XSI_NS)
        w.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
        w.WriteStartElement("soap", "Body", SOAP_NS)
        w.WriteAttributeString("soap", "encodingStyle", SOAP_NS, SOAPENC_NS)
        Return w
    End Function

    ''' <summary>
    ''' Starts the return element as an encoded array (without arrayType the client reads Nothing).
    ''' </summary>
    Private Sub BeginArray(ByVal w As XmlWriter, ByVal itemType As String, ByVal count As Integer)
        w.WriteStartElement("return")
        w.WriteAttributeString("xsi", "type", XSI_NS, "soapenc:Array")
        w.WriteAttributeString("soapenc", "arrayType", SOAPENC_NS, itemType & "[" & count & "]")
    End Sub

    Private Sub WriteValue(ByVal w As XmlWriter, ByVal name As String, ByVal type As String, ByVal value As String)
        w.WriteStartElement(name)
        w.WriteAttributeString("xsi", "type", XSI_NS, type)
        w.WriteString(value)
        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The text of the call's named argument, Nothing when absent.
    ''' </summary>
    Private Function Argument(ByVal [call] As XmlElement, ByVal name As String) As String
        For Each node As XmlNode In [call].ChildNodes
            If node.LocalName = name Then Return node.InnerText
        Next
        Return Nothing
    End Function

    Private ReadOnly Property RegistryPath() As String
        Get
            Return REGISTRY_PATH & IO.Path.GetFileName(m_registry)
        End Get
    End Property
End Class
