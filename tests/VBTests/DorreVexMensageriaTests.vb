Imports System.IO
Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports ZenleTro

''' <summary>
''' The messaging stand-in (stubs/MessagingService, from its build folder) on its port 23786 with its
''' own state folder: one SMS key with 100 credits, one WhatsApp account and the numbers that have
''' WhatsApp. DorreVex's DORREVEX_URL_* settings point at it while it runs.
''' </summary>
Public Class MensageriaLocal
    Implements IDisposable

    Public Const Chave As String = "CHAVE-SMS-DE-TESTE-0123456789AB", Instancia As String = "INSTANCIA1", Token As String = "TOKEN-WHATSAPP-0123456789"
    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "mensageria" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Servico As Process

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Pasta, "sms"))
        Directory.CreateDirectory(Path.Combine(Pasta, "whatsapp"))
        File.WriteAllText(Path.Combine(Pasta, "sms", "saldos.txt"), Chave & "=100" & vbLf)
        File.WriteAllText(Path.Combine(Pasta, "whatsapp", "instancias.txt"), Instancia & " " & Token & vbLf)
        File.WriteAllLines(Path.Combine(Pasta, "whatsapp", "numeros.txt"), {"5511977770001", "5511977770002"})
        Dim Raiz As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
        Servico = NuvemLocal.Mono(Path.Combine(Raiz, "stubs", "MessagingService", "bin", "Debug", "MessagingService.exe"), """" & Pasta & """")
        Dim Limite As Date = Now.AddSeconds(60)
        While Not NuvemLocal.Responde(23786)
            If Servico.HasExited OrElse Now > Limite Then Throw New TimeoutException("MessagingService não respondeu na porta 23786")
            Threading.Thread.Sleep(200)
        End While
        For Each S As String In {"SMS", "WHATSAPP", "ENCURTADOR"}
            Environment.SetEnvironmentVariable("DORREVEX_URL_" & S, "http://localhost:23786/" & S.ToLower & "/")
        Next
    End Sub

    ''' <summary>The messages the stand-in sent (service "sms" or "whatsapp").</summary>
    Public Function Mensagens(ByVal Servico As String) As List(Of JObject)
        Dim Arq As String = Path.Combine(Pasta, Servico, "mensagens.jsonl")
        Return If(File.Exists(Arq), File.ReadAllLines(Arq).Select(Function(l) JObject.Parse(l)).ToList, New List(Of JObject))
    End Function

    Public Function Saldo() As Integer
        Return CInt(File.ReadAllText(Path.Combine(Pasta, "sms", "saldos.txt")).Trim.Split("="c)(1))
    End Function

    ''' <summary>The long address of a short link handed out.</summary>
    Public Function Longo(ByVal Curta As String) As String
        Return File.ReadAllLines(Path.Combine(Pasta, "encurtador", "links.txt")).Select(Function(l) l.Split(vbTab(0))).Single(Function(c) c(0) = Curta)(1)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each S As String In {"SMS", "WHATSAPP", "ENCURTADOR"}
            Environment.SetEnvironmentVariable("DORREVEX_URL_" & S, Nothing)
        Next
        Try
            Servico.Kill()
            Servico.WaitForExit(5000)
            Directory.Delete(Pasta, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' The task timer's messaging blocks (TimerProcessaTarefas_Tick) on the shared sample clinic, sending
''' through the messaging stand-in, and frmDebugger's SMS options. Each test gives the clinic the
''' contracts it needs in DOCTORS.INI (and its agenda's options in AGENDAS.INI) and takes them away after.
''' </summary>
<Collection("DorreVex")>
Public Class DorreVexMensageriaTests
    Implements IClassFixture(Of MensageriaLocal), IDisposable

    Private ReadOnly Clinica As DorreVexClinica
    Private ReadOnly Gateway As MensageriaLocal
    Private ReadOnly Ini, Agendas As String
    ''' <summary>The sample's serial as the links and senders carry it: its digits only.</summary>
    Private Shared ReadOnly NSDigitos As String = New String(DorreVexClinica.NS.Where(AddressOf Char.IsDigit).ToArray)
    Private Shared ReadOnly Contadores() As String = {"ContadorSMSEnviarDaLista", "ContadorSMSConfirmacaoAgendamento", "ContadorSMSAniversario",
        "ContadorWPPEnviarDaLista", "ContadorWPPConfirmacaoAgendamento", "ContadorPesquisaEnviarDaLista", "ContadorPesquisaAgendamento"}

    Public Sub New(ByVal Clinica As DorreVexClinica, ByVal Gateway As MensageriaLocal)
        Me.Clinica = Clinica
        Me.Gateway = Gateway
        Ini = Path.Combine(Clinica.Pasta, "DOCTORS.INI")
        Agendas = Path.Combine(Clinica.Pasta, "DADOS", "AGENDAS.INI")
    End Sub

    Private Function Campo(ByVal Nome As String) As FieldInfo
        Return GetType(DorreVex.frmUsuarioRemoteServer).GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>The clinic's SMS key and WhatsApp account (none when empty), read as at the program's start.</summary>
    Private Sub Contratos(ByVal ChaveSms As String, Optional ByVal Whatsapp As Boolean = False)
        For Each Dao As String In {"daoSMS", "daoWPP", "daoPesquisa"}
            Campo(Dao).SetValue(Clinica.Form, Nothing)
        Next
        UIni.INIWrite(Ini, "SMS", "ApiKey", ChaveSms)
        UIni.INIWrite(Ini, "SMS", "NomeFantasiaSMS", "Clinica Exemplo")
        UIni.INIWrite(Ini, "WHATSAPP", "ProvedorWhatsApp", If(Whatsapp, "-1", ""))
        UIni.INIWrite(Ini, "WHATSAPP", "INSTANCE", If(Whatsapp, MensageriaLocal.Instancia, ""))
        UIni.INIWrite(Ini, "WHATSAPP", "TOKEN", If(Whatsapp, MensageriaLocal.Token, ""))
        DorreVex.Globals.INSTANCE_WPPS_API = ""
        DorreVex.Globals.TOKEN_WPPS_API = ""
        DorreVex.Globals.UpdateINIVariables()
    End Sub

    ''' <summary>
    ''' One tick of the task timer, logged in, with the named counters at their marks (the others at
    ''' zero) and their next-run times passed; then waits for the sending it started to end.
    ''' </summary>
    Private Sub Tique(ByVal ParamArray Marcados() As String)
        For Each Nome As String In Contadores
            Campo(Nome).SetValue(Clinica.Form, If(Marcados.Contains(Nome), 1000, 0))
        Next
        DorreVex.Globals.ProximaDataHoraProcessarSMSAgendamentos = Now.AddMinutes(-1)
        DorreVex.Globals.ProximaDataHoraProcessarWPPAgendamentos = Now.AddMinutes(-1)
        DorreVex.Globals.ProximaDataHoraProcessarSMSAniversarios = Now.AddMinutes(-1)
        DorreVex.Globals.ProximaDataHoraProcessarPesquisaAgendamentos = Now.AddMinutes(-1)
        Campo("Logado").SetValue(Clinica.Form, True)
        Tela.Executar(Sub() GetType(DorreVex.frmUsuarioRemoteServer).GetMethod("TimerProcessaTarefas_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Clinica.Form, {Nothing, EventArgs.Empty}))
        Dim Trabalhos = GetType(DorreVex.frmUsuarioRemoteServer).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(ComponentModel.BackgroundWorker))
        Tela.Esperar(Function() Not Trabalhos.Any(Function(f) CType(f.GetValue(Clinica.Form), ComponentModel.BackgroundWorker).IsBusy) AndAlso
                         Not {"EnviandoSMS", "EnviandoWPP", "EnviandoPesquisa"}.Any(Function(f) CBool(Campo(f).GetValue(Clinica.Form))), 60000)
    End Sub

    ''' <summary>One tick as Tique's, with the link shortener out of reach.</summary>
    Private Sub TiqueSemEncurtador(ByVal Contador As String)
        Dim Encurtador As String = Environment.GetEnvironmentVariable("DORREVEX_URL_ENCURTADOR")
        Environment.SetEnvironmentVariable("DORREVEX_URL_ENCURTADOR", "http://localhost:1/")
        Try
            Tique(Contador)
        Finally
            Environment.SetEnvironmentVariable("DORREVEX_URL_ENCURTADOR", Encurtador)
        End Try
    End Sub

    ''' <summary>
    ''' A booking's message with its link, queued by the task Tipo/Comando: with the shortener out of reach
    ''' it waits in the queue (status P); the next tick sends it.
    ''' </summary>
    Private Sub LinkEsperaPeloEncurtador(ByVal Cod As Integer, ByVal Nome As String, ByVal Fone As String, ByVal Tipo As String, ByVal Comando As String, ByVal Contador As String)
        Agendamento(Cod, Today.AddDays(2), Nome, Fone)
        Clinica.ExecutarTexto(Tipo, Comando, "{""Remetente"":""DRSILVA"",""Destinatarios"":""" & Fone & """,""TipoCodDono"":""A"",""CodigoDono"":" & Cod & ",""Mensagem"":""@NomePacienteSimples, confirme: @LinkAgendamento""}")
        TiqueSemEncurtador(Contador)
        Assert.Equal("P", Clinica.Linhas("select * from LISTAENVIOMENSAGENS where CodigoDono=" & Cod).Rows(0)("Status").ToString)
        Tique(Contador)
    End Sub

    ''' <summary>
    ''' A booking of DRSILVA's agenda (code 7000 and up, this class's own) on Dia at 07:00. The engine's
    ''' INSERT keeps the fields it is not given from the record read before, so the flags are given.
    ''' </summary>
    Private Sub Agendamento(ByVal Cod As Integer, ByVal Dia As Date, ByVal Nome As String, ByVal Fone As String, Optional ByVal EnviarPesquisa As String = "")
        Clinica.Comando("insert into AGENDA_DRSILVA (Data,Hora,NomePaciente,CodPaciente,Tipo,Telefone,CodAgendamento,NomeAgenda,EnviarSMS,EnviarPesquisa) values ('" &
            Dia.ToString("dd/MM/yyyy") & "','07:00','" & Nome & "',0,'CONSULTA','" & Fone & "'," & Cod & ",'DRSILVA','','" & EnviarPesquisa & "')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Contratos("")
        For Each Chave As String In {"SMSEnviarConfirmacaoAgendamento", "WPPEnviarConfirmacaoAgendamento", "PESQUISAEnviarPesquisaAgendamento"}
            UIni.INIWrite(Agendas, "DRSILVA", Chave, "0")
        Next
        ' The sample's own bookings back as they were, this class's ones gone
        Clinica.Comando("update AGENDA_DRSILVA set EnviarSMS='', EnviarPesquisa='' where CodAgendamento<7000")
        Clinica.Comando("delete from AGENDA_DRSILVA where CodAgendamento>=7000")
    End Sub

    ' Tomorrow's bookings get an SMS each with the short link of their confirmation page (the
    ' shortener keeps its long address) and are marked as sent; the queue then sends them.
    <Fact>
    Public Sub ConfirmacaoSms_ComLinkCurto()
        Contratos(MensageriaLocal.Chave)
        UIni.INIWrite(Agendas, "DRSILVA", "SMSEnviarConfirmacaoAgendamento", "1")
        UIni.INIWrite(Agendas, "DRSILVA", "SMSTextoConfirmacaoAgendamento", "@NomePacienteSimples, confirme sua consulta de @DataAg as @HoraAg: @LinkAgendamento")
        Agendamento(7001, Today.AddDays(1), "DANIEL ALVES", "11977772001")
        Tique("ContadorSMSConfirmacaoAgendamento")
        Tique("ContadorSMSEnviarDaLista")
        Dim Texto As String = CStr(Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977772001")("Texto"))
        Dim Prefixo As String = "DANIEL, confirme sua consulta de " & Today.AddDays(1).ToString("dd/MM/yyyy") & " as 07:00: http://short.example/u/"
        Assert.StartsWith(Prefixo, Texto)
        Dim Cod As String = "7001-" & DoctorsOffice.Util.Utils.utilDV.getDigVerificadorDuploMod11("7001")
        Assert.Equal("https://agenda.example/AgConfirma/" & NSDigitos & "/DRSILVA/" & Cod & "/11977772001/exc=n",
                     Gateway.Longo(Texto.Substring(Prefixo.Length)))
        Assert.Equal("E", Clinica.Linhas("select * from AGENDA_DRSILVA where CodAgendamento=7001").Rows(0)("EnviarSMS").ToString)
    End Sub

    ' The WhatsApp queue: a text, and a booking's message with the confirm/cancel buttons, each to a
    ' number the API says has WhatsApp; a number without it fails with the code's own message; a
    ' booking's message waits for its short link.
    <Fact>
    Public Sub FilaWhatsApp_TextoBotoesESemWhatsApp()
        Contratos("", Whatsapp:=True)
        Agendamento(7002, Today.AddDays(2), "FABIO LIMA", "11977770002")
        Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977770001"",""Mensagem"":""Resultado disponivel""}")
        Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977770002|FABIO LIMA"",""TipoCodDono"":""A"",""CodigoDono"":7002,""Mensagem"":""@NomePacienteSimples, confirme as @HoraAg @BotaoConfirmaCancela""}")
        Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977770003"",""Mensagem"":""Sem WhatsApp""}")
        Agendamento(7005, Today.AddDays(2), "IGOR REIS", "11977770004")
        Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977770004"",""TipoCodDono"":""A"",""CodigoDono"":7005,""Mensagem"":""Sem WhatsApp @BotaoConfirmaCancela""}")
        Tique("ContadorWPPEnviarDaLista")
        Assert.Equal("Erro; Pelo menos um destinatario está vazio ou não possui whatsapp", Clinica.ExecutarTexto("WHATSAPP", "SEND_TEXT_MESSAGE", "11977770003;Sem WhatsApp"))
        Assert.Equal("Erro; Numero de telefone vazio ou incorreto", Clinica.ExecutarTexto("WHATSAPP", "SEND_IMAGE_MESSAGE", "11977770003;iVBORw0KGgo=;image/png;Sem WhatsApp"))
        ' A text or caption that holds a ';' goes whole
        Clinica.ExecutarTexto("WHATSAPP", "SEND_TEXT_MESSAGE", "11977770002;Ola; tudo bem")
        Clinica.ExecutarTexto("WHATSAPP", "SEND_IMAGE_MESSAGE", "11977770002;iVBORw0KGgo=;image/png;Exame; frente")
        Clinica.ExecutarTexto("WHATSAPP", "SEND_VIDEO_MESSAGE", "5511977770002;AAAA;Exercicio; lado")
        Dim Enviadas = Gateway.Mensagens("whatsapp")
        For Each Texto In {"Ola; tudo bem", "Exame; frente", "Exercicio; lado"}
            Assert.Single(Enviadas, Function(m) CStr(m("Texto")) = Texto)
        Next
        Assert.Equal("Resultado disponivel", CStr(Enviadas.Single(Function(m) CStr(m("Para")) = "5511977770001" AndAlso CStr(m("Tipo")) = "texto")("Texto")))
        Dim Botoes As JObject = Enviadas.Single(Function(m) CStr(m("Para")) = "5511977770002" AndAlso CStr(m("Tipo")) = "botoes")
        Assert.Equal("FABIO, confirme as 07:00 ", CStr(Botoes("Texto")))
        Assert.Contains("""label"":""Cancelar""", CStr(Botoes("Detalhes")))
        Assert.Contains("&codagendamento=7002-", CStr(Botoes("Detalhes")))
        Dim Falha As DataRow = Clinica.Linhas("select * from LISTAENVIOMENSAGENS where Destinatarios='11977770003'").Rows(0)
        Assert.Equal("F", Falha("Status").ToString)
        Assert.Equal("Erro; Pelo menos um destinatario está vazio ou não possui whatsapp", Falha("ObsStatus").ToString.Trim)
        Assert.Equal("ERRO; Pelo menos um destinatario está vazio ou não possui whatsapp", Clinica.Linhas("select * from LISTAENVIOMENSAGENS where Destinatarios='11977770004'").Rows(0)("ObsStatus").ToString.Trim)
        Assert.DoesNotContain(Enviadas, Function(m) CStr(m("Texto")) = "Sem WhatsApp")

        LinkEsperaPeloEncurtador(7007, "KATIA LOPES", "11977770001", "WHATSAPP", "SET_WPP_PENDENTE", "ContadorWPPEnviarDaLista")
        Assert.Single(Gateway.Mensagens("whatsapp"), Function(m) CStr(m("Texto")).StartsWith("KATIA, confirme: http://short.example/u/"))
    End Sub

    ' Tomorrow's bookings get a WhatsApp message with their confirmation's short link.
    <Fact>
    Public Sub ConfirmacaoWhatsApp_ComLinkCurto()
        Contratos("", Whatsapp:=True)
        UIni.INIWrite(Agendas, "DRSILVA", "WPPEnviarConfirmacaoAgendamento", "-1")
        UIni.INIWrite(Agendas, "DRSILVA", "SMSTextoConfirmacaoAgendamento", "@NomePacienteSimples, confirme: @LinkAgendamento")
        Agendamento(7003, Today.AddDays(1), "GABRIELA NUNES", "11977770001")
        Tique("ContadorWPPConfirmacaoAgendamento")
        Tique("ContadorWPPEnviarDaLista")
        Dim Texto As String = CStr(Gateway.Mensagens("whatsapp").Single(Function(m) CStr(m("Texto")).StartsWith("GABRIELA, confirme: http://short.example/u/"))("Texto"))
        Assert.Contains("/DRSILVA/7003-", Gateway.Longo(Texto.Substring(Texto.LastIndexOf("/"c) + 1)))
        Assert.Equal("E", Clinica.Linhas("select * from AGENDA_DRSILVA where CodAgendamento=7003").Rows(0)("EnviarSMS").ToString)
    End Sub

    ' Yesterday's consultation gets its satisfaction survey (type CONSULTA, one day after): a survey
    ' row is made, then sent by WhatsApp and SMS with the survey's short link.
    <Fact>
    Public Sub Pesquisa_EnviadaPorWhatsAppESms()
        Contratos(MensageriaLocal.Chave, Whatsapp:=True)
        For Each Par As String() In {({"PESQUISAEnviarPesquisaAgendamento", "1"}), ({"PESQUISAEnviarPorWPP", "1"}), ({"PESQUISAEnviarPorSMS", "1"}),
                                     ({"PESQUISAEnviarAtendimentosPermitidos", "1"}), ({"PESQUISAEnviarTextoMensagem", "@NomePacienteSimples, avalie a consulta: @LinkPesquisa"})}
            UIni.INIWrite(Agendas, "DRSILVA", Par(0), Par(1))
        Next
        ' The agenda's choice to avoid weekends is read
        UIni.INIWrite(Agendas, "DRSILVA", "PESQUISAEnviarEvitarFinalDeSemana", "1")
        Assert.True(DorreVex.cmdHandlers.cmdAgendaMedica.getModelPesquisaAgenda("DRSILVA", New List(Of DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend)).PesquisaAgendaEnviarDiaUtil)
        UIni.INIWrite(Agendas, "DRSILVA", "PESQUISAEnviarEvitarFinalDeSemana", "0")
        Clinica.Comando("insert into PESQUISATIPOATEND (CodTipoAtendimento,TipoAtendimento,DiasApos,ModeloEnviar,EnviarPesquisaSMS,EnviarPesquisaZAP,EnviarPesquisaEMAIL) values (1,'CONSULTA',1,1,'S','S','N')")
        Agendamento(7004, Today.AddDays(-1), "HELENA MOURA", "11977770002", "S")
        ' A survey queued ahead of 7004's with the confirm/cancel buttons: only it gets them
        Agendamento(7008, Today.AddDays(-1), "IARA PINTO", "11977770001")
        Clinica.Comando("insert into PESQUISA (CodPesquisa,CodPaciente,CodModeloPesquisa,CodMedico,Status,NomeAgenda,Codigoagendamento,DataEnviar,TiposEnvios,FonesEnvio,Mensagem) values " &
                        "(0,0,1,0,'P','DRSILVA',7008,'',';W','11977770001','@NomePacienteSimples, avalie: @LinkPesquisa @BotaoConfirmaCancela')")
        ' Another doctor listed first among the users (the file in the sample's form)
        Dim Usuarios As String = Path.Combine(Clinica.Pasta, "USUARIOS.INF"), UsuariosAntes() As Byte = File.ReadAllBytes(Usuarios)
        File.WriteAllLines(Usuarios, {"[USUARIOS]", "DRASOUZA,1234,1,0", "DRSILVA,1234,1,0", "RECEPCAO,1234,0,1"}.Select(Function(l) UString.Crypt(l, "PASSWORD")), Text.Encoding.GetEncoding(28591))
        Try
            Tique("ContadorPesquisaAgendamento")
            ' Without a short link the survey waits in its queue
            TiqueSemEncurtador("ContadorPesquisaEnviarDaLista")
            Assert.Equal("P", Clinica.Linhas("select * from PESQUISA where Codigoagendamento=7004").Rows(0)("Status").ToString)
            Tique("ContadorPesquisaEnviarDaLista")
            Dim Zap As String = CStr(Gateway.Mensagens("whatsapp").Single(Function(m) CStr(m("Para")) = "5511977770002" AndAlso CStr(m("Tipo")) = "texto" AndAlso CStr(m("Texto")).StartsWith("HELENA"))("Texto"))
            Assert.Single(Gateway.Mensagens("whatsapp"), Function(m) CStr(m("Tipo")) = "botoes" AndAlso CStr(m("Texto")).StartsWith("IARA, avalie: http://short.example/u/"))
            Assert.StartsWith("HELENA, avalie a consulta: http://short.example/u/", Zap)
            Assert.Equal(Zap, CStr(Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977770002")("Texto")))
            Dim Pesquisa As DataRow = Clinica.Linhas("select * from PESQUISA where Codigoagendamento=7004").Rows(0)
            Assert.Equal("E", Pesquisa("Status").ToString)
            ' The survey names its booking's doctor (DRSILVA, the sample's doctor 1), found by name, not the first one listed
            Assert.Equal("1", Pesquisa("CodMedico").ToString)
            ' The shortener keeps the whole address, which names the survey by its code
            Assert.Equal("https://survey.example/Pesquisa.aspx?NS=" & NSDigitos & "&CDP=" & Pesquisa("CodPesquisa").ToString.Trim,
                         Gateway.Longo(Zap.Substring(Zap.LastIndexOf("/"c) + 1)))
        Finally
            File.WriteAllBytes(Usuarios, UsuariosAntes)
            Clinica.Comando("delete from PESQUISATIPOATEND where CodTipoAtendimento=1")
        End Try
    End Sub

    ' The debug window (the main form's Debug button): "Saldo SMS" shows where it asked and the
    ' gateway's balance of the key, "Relatorio SMS de Hoje" the gateway's report of today's SMS.
    <Fact>
    Public Sub Debugger_SaldoERelatorioSms()
        Contratos(MensageriaLocal.Chave)
        Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977774001"",""Mensagem"":""Para o relatorio""}")
        Tique("ContadorSMSEnviarDaLista")
        Dim Botao = CType(GetType(DorreVex.frmUsuarioRemoteServer).GetProperty("btDebug", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Clinica.Form), Windows.Forms.ToolStripItem)
        Tela.Postar(AddressOf Botao.PerformClick)
        Dim Debugger As Windows.Forms.Form = Nothing
        Tela.Esperar(Function() Tela.Na(Function()
                                            Debugger = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).FirstOrDefault(Function(f) f.Name = "frmDebugger" AndAlso f.Visible)
                                            Return Debugger IsNot Nothing
                                        End Function))
        Dim Controle = Function(Nome As String) CType(Debugger.GetType.GetProperty(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Debugger), Windows.Forms.Control)
        Dim Opcao = Function(Indice As Integer) Tela.Na(Function()
                                                            CType(Controle("cbxOpcoes"), Windows.Forms.ComboBox).SelectedIndex = Indice
                                                            CType(Controle("btDebugRun"), Windows.Forms.Button).PerformClick()
                                                            Return Controle("txtDebugger").Text
                                                        End Function)
        Try
            Assert.Equal("URL obter saldo: ""http://localhost:23786/sms/" & MensageriaLocal.Chave & "/balance""" & vbCrLf & "Saldo atual: """ & Gateway.Saldo() & """", Opcao(4))
            Dim Relatorio As JObject = JObject.Parse(Opcao(5))
            Assert.Contains(Relatorio("Object"), Function(m) CStr(m("Receiver")) = "11977774001" AndAlso CStr(m("Content")) = "Para o relatorio")
        Finally
            Tela.Executar(AddressOf Debugger.Close)
        End Try
    End Sub

    ' With birthday SMS on, today's birthday patient gets the clinic's birthday text, once.
    <Fact>
    Public Sub Aniversario_SmsDoDia()
        Contratos(MensageriaLocal.Chave)
        UIni.INIWrite(Ini, "SMS", "UsaSMSAniversario", "1")
        UIni.INIWrite(Ini, "SMS", "TextoSMSAniversarioPadrao", "Feliz aniversario, @NomePacienteSimples! @NomeFantasia")
        Clinica.Comando("insert into PACIENTE (CodPaciente,Nome,MesDiaNascimento,Fone) values (7101,'ELISA RAMOS','" & Now.ToString("MMdd") & "','11977773001')")
        Try
            Tique("ContadorSMSAniversario")
            Tique("ContadorSMSAniversario")
            Tique("ContadorSMSEnviarDaLista")
            Dim Enviada As JObject = Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977773001")
            Assert.Equal("Feliz aniversario, ELISA! Clinica Exemplo", CStr(Enviada("Texto")))
            Assert.EndsWith("_ANIVERSARIO_7101", CStr(Enviada("Remetente")))
        Finally
            UIni.INIWrite(Ini, "SMS", "UsaSMSAniversario", "0")
            Clinica.Comando("delete from PACIENTE where CodPaciente=7101")
        End Try
    End Sub

    ' The SMS queue: with a key the gateway does not know each due row fails with its refusal; with
    ' the clinic's key they are sent (rows E), the gateway keeps them and lowers the key's credits;
    ' the balance read after a login is the gateway's; a booking's message waits for its short link.
    <Fact>
    Public Sub FilaSms_EnviaComAChaveEFalhaComChaveRecusada()
        Contratos("CHAVE-QUE-O-GATEWAY-NAO-CONHECE-000")
        Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977771001"",""Mensagem"":""Recusada""}")
        Tique("ContadorSMSEnviarDaLista")
        Dim Recusada As DataRow = Clinica.Linhas("select * from LISTAENVIOMENSAGENS where Destinatarios='11977771001'").Rows(0)
        Assert.Equal("F", Recusada("Status").ToString)
        Assert.Contains("(401) Unauthorized", Recusada("ObsStatus").ToString)

        Contratos(MensageriaLocal.Chave)
        Dim Saldo As Integer = Gateway.Saldo()
        Assert.Equal(Saldo.ToString, UIni.INIRead(Ini, "SMS", "SaldoCreditos", ""))
        Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""(11) 97777-1002"",""Mensagem"":""Exame pronto na @NomeFantasia""}")
        Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11977771003"",""Mensagem"":""Retorno \""amanha\"" as 8h""}")
        Tique("ContadorSMSEnviarDaLista")
        Assert.Equal("E|E", String.Join("|", Clinica.Linhas("select Status from LISTAENVIOMENSAGENS where Destinatarios='(11) 97777-1002' or Destinatarios='11977771003'").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString)))
        Dim Enviada As JObject = Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977771002")
        Assert.Equal("Exame pronto na Clinica Exemplo", CStr(Enviada("Texto")))
        Assert.Equal(NSDigitos & "_DRSILVA_0", CStr(Enviada("Remetente")))
        Assert.Equal("Retorno ""amanha"" as 8h", CStr(Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977771003")("Texto")))
        Assert.True(Gateway.Saldo() <= Saldo - 2)
        Assert.DoesNotContain(Gateway.Mensagens("sms"), Function(m) CStr(m("Para")) = "11977771001")

        LinkEsperaPeloEncurtador(7006, "JULIA ROCHA", "11977771004", "SMS", "ColocaSMSFilaPendentes", "ContadorSMSEnviarDaLista")
        Assert.StartsWith("JULIA, confirme: http://short.example/u/", CStr(Gateway.Mensagens("sms").Single(Function(m) CStr(m("Para")) = "11977771004")("Texto")))
    End Sub

    ' The Meta bot's task with a patient text holding a ';' reads the webhook JSON whole.
    <Fact>
    Public Sub FluxoMeta_TextoComPontoEVirgula()
        Dim Chaves()() As String = {({"Instalacao", "UltimaVersaoExecutada", "12.0"}), ({"METAOFICIAL", "USA_META", "1"}), ({"Whatsapp", "BOTUsaBotAgendamento", "-1"})}
        For Each Par As String() In Chaves
            UIni.INIWrite(Ini, Par(0), Par(1), Par(2))
        Next
        Try
            Clinica.NaVezDaTarefa(Function() DorreVex.cmdHandlers.cmdFluxoMetaAgendamento.ExecutaTarefaDorreVex(New DorreVex.ServicosDoctors.ClasseTarefa With {.Comando = "MENSAGEM_RECEBIDA",
                .Parametros = "1;{""entry"":[{""changes"":[{""value"":{""messages"":[{""from"":""5511977770001"",""id"":""wamid.1"",""text"":{""body"":""Bom dia; quero marcar""}}]}}]}]};"}))
            Assert.Equal("", DorreVex.cmdHandlers.cmdFluxoMetaAgendamento.LastEventDescription)
        Finally
            For Each Par As String() In Chaves
                UIni.INIWrite(Ini, Par(0), Par(1), "")
            Next
        End Try
    End Sub

    ' The chat bot's helpers on the sample clinic: its menus and the replies to them, and the
    ' conversation's state as saved and the message read.
    <Fact>
    Public Sub Bot_MenusEEstadoDaConversa()
        ' DRSILVA's only insurer besides PARTICULAR is UNIMED (ANS 123456), named by the operators list.
        Dim Arq As String = Path.Combine(Clinica.Pasta, "cadop.csv"), Antes As String = DoctorsOffice.Data.dbConvenioANS.ArquivoOperadoras
        File.WriteAllLines(Arq, {"Registro_ANS;CNPJ;Razao_Social;Nome_Fantasia", "123456;1;UNIMED EXEMPLO LTDA;UNIMED EXEMPLO"})
        DoctorsOffice.Data.dbConvenioANS.ArquivoOperadoras = Arq
        Try
            Assert.Equal({"1:PARTICULAR", "2:Unimed Exemplo"}, Clinica.NaVezDaTarefa(Function() DorreVex.utilBots.GetListaConveniosByEspecialidade(225120)))
        Finally
            DoctorsOffice.Data.dbConvenioANS.ArquivoOperadoras = Antes
        End Try
        Dim Atend As New DorreVex.mdlZapAtendimentoAnterior With {.FluxoUltimaListaEnviada = "1:PARTICULAR;2:UNIMED"}
        Assert.False(DorreVex.utilBots.ValidarListaRecebidaUsuario("dois", Atend))
        Dim Dt As New DataTable
        Dt.Columns.Add("ATRIBUTO") : Dt.Columns.Add("VALOR")
        Dt.Rows.Add("PacienteEmail", "ana@exemplo.com") : Dt.Rows.Add("PacienteCidade", "SAO PAULO")
        Atend = New DorreVex.mdlZapAtendimentoAnterior(Dt, "5511977770001")
        Assert.Equal("ana@exemplo.com", Atend.getValueByAtributo("@PACIENTEEMAIL"))
        Assert.Equal("SAO PAULO", Atend.getValueByAtributo("@PACIENTECIDADE"))
        Dt.Rows.Add("PacienteDtNascimento", "01/02/1980") : Dt.Rows.Add("PacienteTipoAtendimentoEscolhido", "Retorno")
        Atend = New DorreVex.mdlZapAtendimentoAnterior(Dt, "5511977770001")
        Assert.Equal("01/02/1980|Retorno", Atend.PacienteDtNascimento & "|" & Atend.PacienteTipoAtendimentoEscolhido)
        Atend.JsonMensagemAtual = JObject.Parse("{""phone"":""5511977770001"",""messageId"":""M1"",""text"":{""message"":""Bom dia""}}")
        Dim Texto As String = ""
        Assert.True(Atend.getDetalhesMensagem("", "", Texto, "", "", ""))
        Assert.Equal("Bom dia", Texto)
    End Sub

    ' The Meta account lookup needs the virtual table, which the sample lacks (its layout is not
    ' here): every call says it could not open its tables, not only the first.
    <Fact>
    Public Sub MetaOficial_DadosDaApiSemTabelaVirtual()
        Dim Tarefa As New DorreVex.ServicosDoctors.ClasseTarefa With {.Comando = "GET_DADOS_API_META", .Parametros = "DRSILVA;1"}
        For Vez As Integer = 1 To 2
            Assert.Null(Clinica.NaVezDaTarefa(Function() DorreVex.cmdHandlers.cmdMetaOficial.ExecutaTarefaDorreVex(Tarefa)))
            Assert.StartsWith("Erro ao inicializar banco de dados", DorreVex.cmdHandlers.cmdMetaOficial.LastEventDescription)
        Next
    End Sub
End Class
