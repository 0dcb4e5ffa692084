' Stand-in for the outside services DorreVex's messaging sends to (003: cmdEnvioSMS, cmdEnvioWpps,
' cmdEnvioPesquisa, frmDebugger), each under its own path of one HttpListener on
' http://localhost:23786/, with only the calls that code makes, answering in the form it parses:
'   /sms/         the SMS gateway's API: POST v2/send (key in the auth-key header; JSON Sender,
'                 Receivers, Content), GET <key>/balance, GET v2/detailedreporting?StartDate=&EndDate=&Delivered=
'   /whatsapp/    the WhatsApp API: instances/<INSTANCE>/token/<TOKEN>/ then GET phone-exists/<number>,
'                 POST send-messages, send-button-actions, send-document/<type>, send-audio/, send-video/
'   /encurtador/  the online agenda's link shortener: POST urlshort?apikey=&url=&dtvalidade=
' DorreVex's settings DORREVEX_URL_SMS, DORREVEX_URL_WHATSAPP and DORREVEX_URL_ENCURTADOR point there.
' Use: MessagingService.exe <state folder>. The folder holds:
'   sms\saldos.txt            chave=saldo lines (the tester writes them): the keys the gateway knows and
'                             their credits; each SMS sent takes one
'   sms\mensagens.jsonl       each SMS sent, one JSON object a line (Conta, Para, Remetente, Texto, Tipo, DataHora)
'   whatsapp\instancias.txt   "INSTANCE TOKEN" lines (the tester writes them): the accounts the API knows
'   whatsapp\numeros.txt      the numbers that have WhatsApp, one a line (the tester writes it)
'   whatsapp\mensagens.jsonl  each WhatsApp message sent, as the SMS (Detalhes: buttons, list or attachment)
'   encurtador\links.txt      each short link handed out: key, long address, validity (tab-separated)
' A missing or unknown key, token or instance is refused with 401 (Unauthorized); the shortener
' knows the online agenda's key by the check the program's own library makes (AgOnlineKeys.ValidateKey).
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DoctorsOffice.Util.AgendamentoOnline

Public Module Programa
    Private Pasta As String

    ''' <summary>A request refused: the HTTP status and the body that goes with it.</summary>
    Private Class Recusa
        Inherits Exception
        Public ReadOnly Status As Integer
        Public Sub New(ByVal Status As Integer, ByVal Corpo As String)
            MyBase.New(Corpo)
            Me.Status = Status
        End Sub
    End Class

    Sub Main(ByVal args() As String)
        Pasta = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(Path.GetTempPath(), "messagingservice")))
        For Each Servico As String In {"sms", "whatsapp", "encurtador"}
            Directory.CreateDirectory(Path.Combine(Pasta, Servico))
        Next
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://localhost:23786/")
        Listener.Start()
        Console.WriteLine("Mensageria em http://localhost:23786/ (sms, whatsapp, encurtador), pasta " & Pasta)
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            Dim Status As Integer = 200, Resposta As String
            Try
                Dim Corpo As String
                Using Leitor As New StreamReader(Ctx.Request.InputStream, Encoding.UTF8)
                    Corpo = Leitor.ReadToEnd()
                End Using
                Dim Partes() As String = Ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
                Select Case Partes(0)
                    Case "sms" : Resposta = Sms(Ctx.Request, Partes, Corpo)
                    Case "whatsapp" : Resposta = WhatsApp(Partes, Corpo)
                    Case "encurtador" : Resposta = Encurtador(Ctx.Request, Partes)
                    Case Else : Throw New Recusa(404, "serviço desconhecido")
                End Select
            Catch ex As Recusa
                Status = ex.Status : Resposta = ex.Message
            Catch ex As JsonException
                Status = 400 : Resposta = "{""error"":""JSON inválido: " & ex.Message.Replace("""", "'") & """}"
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Status = 500 : Resposta = ex.Message
            End Try
            Console.WriteLine(Ctx.Request.HttpMethod & " " & Ctx.Request.Url.PathAndQuery & " -> " & Status)
            Try
                Dim Saida() As Byte = Encoding.UTF8.GetBytes(Resposta)
                Ctx.Response.StatusCode = Status
                Ctx.Response.ContentType = If(Resposta.StartsWith("{") OrElse Resposta.StartsWith(""""), "application/json", "text/plain") & "; charset=utf-8"
                Ctx.Response.OutputStream.Write(Saida, 0, Saida.Length)
                Ctx.Response.Close()
            Catch ex As ObjectDisposedException   ' already answered by the listener (411 without Content-Length)
            End Try
        Loop
    End Sub

    Private Function Arquivo(ByVal Servico As String, ByVal Nome As String) As String
        Return Path.Combine(Pasta, Servico, Nome)
    End Function

    Private Function Linhas(ByVal Servico As String, ByVal Nome As String) As String()
        Dim Arq As String = Arquivo(Servico, Nome)
        Return If(File.Exists(Arq), File.ReadAllLines(Arq).Select(Function(l) l.Trim).Where(Function(l) l <> "").ToArray, New String() {})
    End Function

    Private Sub Registrar(ByVal Servico As String, ByVal Conta As String, ByVal Para As String, ByVal Remetente As String, ByVal Texto As String, ByVal Tipo As String, Optional ByVal Detalhes As String = Nothing)
        Dim Msg As New JObject From {{"Conta", Conta}, {"Para", Para}, {"Remetente", Remetente}, {"Texto", Texto}, {"Tipo", Tipo},
                                    {"DataHora", Now.ToString("yyyy-MM-dd HH:mm:ss")}}
        If Detalhes IsNot Nothing Then Msg("Detalhes") = Detalhes
        File.AppendAllText(Arquivo(Servico, "mensagens.jsonl"), Msg.ToString(Formatting.None) & vbLf)
    End Sub

    ' ---------- SMS gateway ----------

    Private Function RespostaSms(ByVal Sucesso As Boolean, ByVal Objeto As JToken, ByVal Mensagem As String) As String
        Return New JObject From {{"Success", Sucesso}, {"Object", Objeto}, {"Message", Mensagem}}.ToString(Formatting.None)
    End Function

    Private Function Sms(ByVal Pedido As HttpListenerRequest, ByVal Partes() As String, ByVal Corpo As String) As String
        Dim Saldos As New Dictionary(Of String, Integer)
        For Each Linha As String In Linhas("sms", "saldos.txt")
            Dim i As Integer = Linha.IndexOf("="c)
            If i > 0 Then Saldos(Linha.Substring(0, i).Trim) = CInt(Linha.Substring(i + 1))
        Next
        Dim Balance As Boolean = Partes.Length = 3 AndAlso Partes(2) = "balance"
        Dim Chave As String = If(Balance, Partes(1), Pedido.Headers("auth-key"))
        If String.IsNullOrEmpty(Chave) OrElse Not Saldos.ContainsKey(Chave) Then Throw New Recusa(401, RespostaSms(False, Nothing, "Chave de API inválida"))
        If Balance Then Return Saldos(Chave).ToString

        Select Case String.Join("/", Partes.Skip(1))
            Case "v2/send"
                Dim Msg As JObject = JObject.Parse(Corpo)
                If Saldos(Chave) < 1 Then Throw New Recusa(400, RespostaSms(False, Nothing, "Saldo insuficiente"))
                Saldos(Chave) -= 1
                File.WriteAllLines(Arquivo("sms", "saldos.txt"), Saldos.Select(Function(s) s.Key & "=" & s.Value))
                Registrar("sms", Chave, CStr(Msg("Receivers")), CStr(Msg("Sender")), CStr(Msg("Content")), "sms")
                Return RespostaSms(True, New JArray(New JObject From {{"status", "S"}, {"erro", 0}}), "Mensagem enviada com sucesso")
            Case "v2/detailedreporting"
                ' The messages of this key sent in the period; all of them count as delivered
                Dim Inicio As String = Pedido.QueryString("StartDate"), Fim As String = Pedido.QueryString("EndDate")
                Dim Lista As New JArray
                For Each Linha As String In Linhas("sms", "mensagens.jsonl")
                    Dim Msg As JObject = JObject.Parse(Linha)
                    Dim Quando As String = CStr(Msg("DataHora"))
                    If CStr(Msg("Conta")) = Chave AndAlso String.CompareOrdinal(Quando, Inicio) >= 0 AndAlso String.CompareOrdinal(Quando, Fim) <= 0 AndAlso Pedido.QueryString("Delivered") <> "false" Then
                        Lista.Add(New JObject From {{"Sender", Msg("Remetente")}, {"Receiver", Msg("Para")}, {"Content", Msg("Texto")}, {"RequestDate", Quando}, {"Delivered", True}})
                    End If
                Next
                Return RespostaSms(True, Lista, Lista.Count & " mensagens")
        End Select
        Throw New Recusa(404, RespostaSms(False, Nothing, "Recurso não encontrado"))
    End Function

    ' ---------- WhatsApp API ----------

    Private Function WhatsApp(ByVal Partes() As String, ByVal Corpo As String) As String
        If Partes.Length < 6 OrElse Partes(1) <> "instances" OrElse Partes(3) <> "token" Then Throw New Recusa(404, "{""error"":""Recurso não encontrado""}")
        Dim Instancia As String = Partes(2)
        If Not Linhas("whatsapp", "instancias.txt").Any(Function(l) l.Split({" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries).SequenceEqual({Instancia, Partes(4)})) Then
            Throw New Recusa(401, "{""error"":""Instância ou token inválidos""}")
        End If
        If Partes(5) = "phone-exists" Then
            Return New JObject From {{"exists", Partes.Length > 6 AndAlso Linhas("whatsapp", "numeros.txt").Contains(Partes(6))}}.ToString(Formatting.None)
        End If

        Dim Msg As JObject = JObject.Parse(Corpo)
        Dim Fone As String = CStr(Msg("phone"))
        If String.IsNullOrEmpty(Fone) OrElse Not Fone.All(AddressOf Char.IsDigit) Then Throw New Recusa(400, "{""error"":""Número de telefone inválido""}")
        Dim Tipo As String
        Dim Detalhes As JToken = If(Msg("buttonActions"), If(Msg("buttonList"), Msg("optionList")))
        Select Case Partes(5)
            Case "send-messages" : Tipo = If(Msg("image") Is Nothing, "texto", "imagem")
            Case "send-button-actions" : Tipo = If(Msg("optionList") Is Nothing, "botoes", "lista")
            Case "send-document" : Tipo = "documento"
            Case "send-audio" : Tipo = "audio"
            Case "send-video" : Tipo = "video"
            Case Else : Throw New Recusa(404, "{""error"":""Recurso não encontrado""}")
        End Select
        ' An attachment is kept as its data URI's header and size
        For Each Campo As String In {"image", "document", "audio", "video"}
            Dim Dados As String = CStr(Msg(Campo))
            If Dados IsNot Nothing Then Detalhes = Dados.Substring(0, Math.Max(0, Dados.IndexOf(","c))) & " (" & Convert.FromBase64String(Dados.Substring(Dados.IndexOf(","c) + 1)).Length & " bytes)"
        Next
        Registrar("whatsapp", Instancia, Fone, Instancia, CStr(If(Msg("message"), Msg("caption"))), Tipo, If(Detalhes Is Nothing, Nothing, If(Detalhes.Type = JTokenType.String, CStr(Detalhes), Detalhes.ToString(Formatting.None))))
        Dim Id As String = Guid.NewGuid().ToString("N").ToUpper
        Return New JObject From {{"zaapId", Id}, {"messageId", Id}}.ToString(Formatting.None)
    End Function

    ' ---------- link shortener ----------

    Private ReadOnly Sorteio As New Random

    Private Function Encurtador(ByVal Pedido As HttpListenerRequest, ByVal Partes() As String) As String
        If Partes.Length <> 2 OrElse Partes(1) <> "urlshort" Then Throw New Recusa(404, """erro:recurso não encontrado""")
        Dim Chave As String = Pedido.QueryString("apikey")
        If String.IsNullOrEmpty(Chave) OrElse Not AgOnlineKeys.ValidateKey(Chave) Then Throw New Recusa(401, """erro:apikey inválida""")
        ' The program sends the long address unescaped (with its own query's '&'): all between url= and &dtvalidade=
        Dim Url As RegularExpressions.Match = RegularExpressions.Regex.Match(Pedido.RawUrl, "[?&]url=(.*)&dtvalidade=")
        Dim Longo As String = If(Url.Success, Uri.UnescapeDataString(Url.Groups(1).Value), Nothing)
        If String.IsNullOrEmpty(Longo) Then Throw New Recusa(400, """erro:url não informada""")
        Dim Existentes As New HashSet(Of String)(Linhas("encurtador", "links.txt").Select(Function(l) l.Split(vbTab(0))(0)))
        Dim Letras As String = "ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnopqrstuvwxyz23456789", Curta As String
        Do
            Curta = New String(Enumerable.Range(0, 7).Select(Function(i) Letras(Sorteio.Next(Letras.Length))).ToArray)
        Loop While Existentes.Contains(Curta)
        File.AppendAllText(Arquivo("encurtador", "links.txt"), Curta & vbTab & Longo & vbTab & Pedido.QueryString("dtvalidade") & vbLf)
        Return """sucesso:" & Curta & """"
    End Function

End Module
