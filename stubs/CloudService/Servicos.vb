' Stand-in for the clinic's SOAP cloud service (servicos.asmx), the server that DorreVex's
' ServicosDoctors.Servicos proxy calls: the operations DorreVex uses, each with the SOAP action
' and namespaces the proxy declares. Its state is a folder (CLOUDSERVICE_DIR, set by the host):
'   tarefas\<protocolo>.txt      a queued task, lines TipoComando=, Comando=, Parametros=, Usuario=
'   tarefas\<protocolo>.buf      the bytes queued with that task (UsuarioObterBuffer)
'   resultados\<protocolo>.status and .res   the status and the (unzipped) result sent back
'   atualizacoes\*               the files offered as updates
'   agendas\<NS>.json            the online agendas received ("/" in the serial becomes "_")
'   emails\<n>.txt               each support e-mail received: addressee, subject, serial, a blank line, the text
'   cliente.txt                  optional Campo=valor lines the login answer takes (Assinante=True ...)
Imports System.IO.Compression
Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols

<WebService([Namespace]:="http://www.calrolia.com.br/")>
Public Class Servicos
    Inherits WebService

    Private Shared Function Pasta(ByVal Nome As String) As String
        Dim p As String = Path.Combine(Environment.GetEnvironmentVariable("CLOUDSERVICE_DIR"), Nome)
        Directory.CreateDirectory(p)
        Return p
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.servicos.example/UsuarioEfetuarLoginEx", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UsuarioEfetuarLoginEx(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal Informacoes As String, ByVal Cliente As ClasseCliente) As ClasseCliente
        If Cliente Is Nothing Then Cliente = New ClasseCliente
        Cliente.NS = NS
        Cliente.StatusRetorno = 0
        Cliente.MsgRetorno = ""
        Cliente.Assinante = False
        Cliente.PendenciaFinanceiro = True
        Dim Arq As String = Path.Combine(Environment.GetEnvironmentVariable("CLOUDSERVICE_DIR"), "cliente.txt")
        If File.Exists(Arq) Then
            For Each Linha As String In File.ReadAllLines(Arq)
                Dim i As Integer = Linha.IndexOf("="c)
                If i < 1 Then Continue For
                Dim Campo = GetType(ClasseCliente).GetField(Linha.Substring(0, i).Trim)
                If Campo IsNot Nothing Then Campo.SetValue(Cliente, Convert.ChangeType(Linha.Substring(i + 1).Trim, Campo.FieldType))
            Next
        End If
        Return Cliente
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.servicos.example/UsuarioObterProximaTarefa", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UsuarioObterProximaTarefa(ByVal NS As String, ByVal PWD As String, ByVal StatusTarefa As Integer, ByVal Informacoes As String) As ClasseTarefa
        Dim Protocolo As Integer, Proxima As String = Nothing, Menor As Integer = Integer.MaxValue
        For Each Arq As String In Directory.GetFiles(Pasta("tarefas"), "*.txt")
            If Integer.TryParse(Path.GetFileNameWithoutExtension(Arq), Protocolo) AndAlso Protocolo < Menor Then
                Menor = Protocolo : Proxima = Arq
            End If
        Next
        If Proxima Is Nothing Then Return Nothing
        Dim Tarefa As New ClasseTarefa With {.Protocolo = Menor}
        For Each Linha As String In File.ReadAllLines(Proxima)
            Dim i As Integer = Linha.IndexOf("="c)
            If i < 1 Then Continue For
            Dim Valor As String = Linha.Substring(i + 1)
            Select Case Linha.Substring(0, i).Trim.ToUpper
                Case "TIPOCOMANDO" : Tarefa.TipoComando = Valor
                Case "COMANDO" : Tarefa.Comando = Valor
                Case "PARAMETROS" : Tarefa.Parametros = Valor
                Case "USUARIO" : Tarefa.Usuario = Valor
            End Select
        Next
        File.Move(Proxima, Path.ChangeExtension(Proxima, ".entregue"))
        Return Tarefa
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.calrolia.com.br/UsuarioEnviarResultadoTarefaEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UsuarioEnviarResultadoTarefaEx(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, <Xml.Serialization.XmlElement(DataType:="base64Binary")> ByVal Resultado() As Byte) As Integer
        If Resultado Is Nothing Then Resultado = New Byte() {}
        If TipoResultado = 3 AndAlso Resultado.Length > 0 Then
            ' 3: the program sends the result gzipped
            Using Entrada As New MemoryStream(Resultado), Zip As New GZipStream(Entrada, CompressionMode.Decompress), Saida As New MemoryStream
                Zip.CopyTo(Saida)
                Resultado = Saida.ToArray
            End Using
        End If
        Dim Base As String = Path.Combine(Pasta("resultados"), Protocolo.ToString)
        File.WriteAllText(Base & ".status", Status.ToString)
        File.WriteAllBytes(Base & ".tmp", Resultado)
        If File.Exists(Base & ".res") Then File.Delete(Base & ".res")
        File.Move(Base & ".tmp", Base & ".res")
        Return 0
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.calrolia.com.br/UsuarioObterBuffer", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function UsuarioObterBuffer(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Protocolo As Integer) As <Xml.Serialization.XmlElement(DataType:="base64Binary")> Byte()
        Dim Arq As String = Path.Combine(Pasta("tarefas"), Protocolo.ToString & ".buf")
        If Not File.Exists(Arq) Then Return Nothing
        Return File.ReadAllBytes(Arq)
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.calrolia.com.br/ConsumidorGeralChecarAtualizacoes", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function ConsumidorGeralChecarAtualizacoes(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer) As ClasseResultado
        ' One "name;date;exclusive folder" entry per file, joined by "|"
        Dim Lista As New List(Of String)
        For Each Arq As String In Directory.GetFiles(Pasta("atualizacoes"))
            Lista.Add(Path.GetFileName(Arq) & ";" & File.GetLastWriteTime(Arq).ToString("yyyy-MM-ddTHH:mm:ss") & ";False")
        Next
        Return New ClasseResultado With {.Status = 0, .Resultado = String.Join("|", Lista)}
    End Function

    <WebMethod(), SoapDocumentMethod("http://servicos.example/ConsumidorGeralObterAtualizacaoArquivoDireto", RequestNamespace:="http://servicos.example/", ResponseNamespace:="http://servicos.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function ConsumidorGeralObterAtualizacaoArquivoDireto(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer) As ClasseResultado
        Dim Arq As String = Path.Combine(Pasta("atualizacoes"), Path.GetFileName(Arquivo))
        If Not File.Exists(Arq) Then Return New ClasseResultado With {.Status = 1, .Resultado = "Arquivo não encontrado"}
        Using Saida As New MemoryStream
            Using Zip As New GZipStream(Saida, CompressionMode.Compress, True)
                Dim Dados() As Byte = File.ReadAllBytes(Arq)
                Zip.Write(Dados, 0, Dados.Length)
            End Using
            Return New ClasseResultado With {.Status = 0, .ResultadoByteArray = Saida.ToArray}
        End Using
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.clinicservice.example/ConsumidorAgendaAtualizaHorariosAgendaOnline", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaAtualizaHorariosAgendaOnline(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal cli As ClasseCliente, ByVal extraInfos As String) As ClasseResultado
        If cli Is Nothing Then Return New ClasseResultado With {.Status = 1, .Resultado = "Cliente não informado"}
        File.WriteAllText(Path.Combine(Pasta("agendas"), NS.Replace("/", "_") & ".json"), If(cli.ListaAgendasConfig, ""))
        Return New ClasseResultado With {.Status = 0}
    End Function

    <WebMethod(), SoapDocumentMethod("http://www.calrolia.com.br/CalroliaApiEnviarDadosDebug", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
    Public Function CalroliaApiEnviarDadosDebug(ByVal key As String, ByVal NSCliente As String, ByVal Destino As String, ByVal Titulo As String, ByVal Corpo As String) As ClasseResultado
        Dim Arq As String = Path.Combine(Pasta("emails"), (Directory.GetFiles(Pasta("emails"), "*.txt").Length + 1).ToString & ".txt")
        File.WriteAllText(Arq & ".tmp", "Para: " & Destino & vbLf & "Assunto: " & Titulo & vbLf & "NS: " & NSCliente & vbLf & vbLf & Corpo)
        File.Move(Arq & ".tmp", Arq)
        Return New ClasseResultado With {.Status = 0}
    End Function

End Class
