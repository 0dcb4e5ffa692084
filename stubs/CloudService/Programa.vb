' Stand-in for the web server that hosts the clinic's SOAP cloud service: an HttpListener on
' http://localhost:23785/ handing each request to ASP.NET (servicos.asmx) in an application
' domain made by ApplicationHost (xsp4 does not start with Mono 6.8).
' Use: CloudService.exe [state folder]   (else CLOUDSERVICE_DIR, else <temp>/cloudservice)
Imports System.Net
Imports System.Web
Imports System.Web.Hosting

''' <summary>
''' Serves localhost port 23785 through ASP.NET. It copies servicos.asmx and this assembly into a
''' site folder and creates an application domain there. It then hands each request's verb, path,
''' query, Content-Type, SOAPAction and body to HostAspNet.Processar, which runs a Pedido through
''' HttpRuntime and returns a serializable Resposta. Requests run one at a time.
''' </summary>
Public Module Programa

    Sub Main(ByVal args() As String)
        Dim Estado As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("CLOUDSERVICE_DIR"))
        If String.IsNullOrEmpty(Estado) Then Estado = Path.Combine(Path.GetTempPath(), "cloudservice")
        Estado = Path.GetFullPath(Estado)
        For Each Sub_ As String In {"tarefas", "resultados", "atualizacoes", "agendas"}
            Directory.CreateDirectory(Path.Combine(Estado, Sub_))
        Next
        Environment.SetEnvironmentVariable("CLOUDSERVICE_DIR", Estado)

        ' The application folder: servicos.asmx, and this assembly in its bin (where ASP.NET loads it from)
        Dim Pasta As String = AppDomain.CurrentDomain.BaseDirectory
        Dim Site As String = Path.Combine(Pasta, "site")
        Directory.CreateDirectory(Path.Combine(Site, "bin"))
        File.Copy(Path.Combine(Pasta, "servicos.asmx"), Path.Combine(Site, "servicos.asmx"), True)
        Dim Exe As String = GetType(Programa).Assembly.Location
        File.Copy(Exe, Path.Combine(Site, "bin", Path.GetFileName(Exe)), True)
        Dim Host As HostAspNet = CType(ApplicationHost.CreateApplicationHost(GetType(HostAspNet), "/", Site), HostAspNet)

        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://localhost:23785/")
        Listener.Start()
        Console.WriteLine("Servicos em http://localhost:23785/servicos.asmx, pasta " & Estado)
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            Try
                Dim Corpo() As Byte
                Using ms As New MemoryStream
                    Ctx.Request.InputStream.CopyTo(ms)
                    Corpo = ms.ToArray
                End Using
                Dim R As Resposta = Host.Processar(Ctx.Request.HttpMethod, Ctx.Request.Url.AbsolutePath.TrimStart("/"c), Ctx.Request.Url.Query.TrimStart("?"c),
                                                   Ctx.Request.ContentType, Ctx.Request.Headers("SOAPAction"), Corpo)
                Ctx.Response.StatusCode = R.Status
                If R.ContentType <> "" Then Ctx.Response.ContentType = R.ContentType
                Ctx.Response.OutputStream.Write(R.Corpo, 0, R.Corpo.Length)
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Ctx.Response.StatusCode = 500
            End Try
            Ctx.Response.Close()
        Loop
    End Sub

End Module

<Serializable()>
Public Class Resposta
    Public Status As Integer
    Public ContentType As String
    Public Corpo() As Byte
End Class

''' <summary>Lives in the ASP.NET application domain and runs one request there.</summary>
Public Class HostAspNet
    Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Function Processar(ByVal Verbo As String, ByVal Pagina As String, ByVal Query As String, ByVal ContentType As String, ByVal SoapAction As String, ByVal Corpo() As Byte) As Resposta
        Dim P As New Pedido(Verbo, Pagina, Query, ContentType, SoapAction, Corpo)
        HttpRuntime.ProcessRequest(P)
        P.Fim.WaitOne(120000)
        Return New Resposta With {.Status = P.Status, .ContentType = P.TipoResposta, .Corpo = P.Saida.ToArray}
    End Function
End Class

''' <summary>The request as ASP.NET sees it: verb, preloaded body, Content-Type and SOAPAction.</summary>
Friend Class Pedido
    Inherits SimpleWorkerRequest

    Private ReadOnly Verbo, Tipo, Acao As String
    Private ReadOnly Corpo() As Byte
    Public Status As Integer = 200
    Public TipoResposta As String = ""
    Public ReadOnly Saida As New MemoryStream
    Public ReadOnly Fim As New Threading.ManualResetEvent(False)

    Public Sub New(ByVal Verbo As String, ByVal Pagina As String, ByVal Query As String, ByVal Tipo As String, ByVal Acao As String, ByVal Corpo() As Byte)
        MyBase.New(Pagina, Query, TextWriter.Null)
        Me.Verbo = Verbo : Me.Tipo = Tipo : Me.Acao = Acao : Me.Corpo = Corpo
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return Verbo
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        If index = HeaderContentType Then Return Tipo
        If index = HeaderContentLength Then Return Corpo.Length.ToString
        Return MyBase.GetKnownRequestHeader(index)
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        If String.Equals(name, "SOAPAction", StringComparison.OrdinalIgnoreCase) Then Return Acao
        Return MyBase.GetUnknownRequestHeader(name)
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        If Acao Is Nothing Then Return MyBase.GetUnknownRequestHeaders()
        Return New String()() {New String() {"SOAPAction", Acao}}
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return Corpo
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return Corpo.Length
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        Status = statusCode
    End Sub

    ''' <summary>
    ''' Only Content-Type is kept from the response headers, here and in SendUnknownResponseHeader,
    ''' and SendStatus drops the status description. A web server hosting ASP.NET passes every
    ''' response header on to the client.
    ''' </summary>
    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        If index = HeaderContentType Then TipoResposta = value
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        If String.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase) Then TipoResposta = value
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
        Saida.Write(data, 0, length)
    End Sub

    Public Overrides Sub EndOfRequest()
        Fim.Set()
    End Sub
End Class
