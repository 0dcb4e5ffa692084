Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports ZenleTro
Imports PribeVio
Imports System.Threading
Imports DorreVex.Tarefas
Imports DorreVex.Versoes4
Imports DorreVex.Versoes8
Imports System.Globalization
Imports CALROLIA.QualitySharp
Imports DorreVex.Funcoes
Imports System.Net
Imports DorreVex.Versoes9
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports CALROLIA.AgendasOnline
Imports COM_SISTEMA
Imports DoctorsOffice.Util

Partial Public Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form



#Region "Variaveis"

    ''' <summary>
    ''' Text that ProcessarResultado adds to the event log after a result is sent, or after sending
    ''' fails. This happens only in debug mode and only when the text is not empty.
    ''' </summary>
    Public AnotacaoExtraParaDebug As String = ""

    ''' <summary>
    ''' Set once in the constructor. The INI reads, the data files and the photo and image folders
    ''' used in this form are all built by appending a backslash-prefixed name to this path.
    ''' </summary>
    Private DiretorioSistema As String = "" 'Path do diretório do sistema dados do cliente
    Private DiretorioDadosPublico As String = "" 'Path do diretório do dados publicos mundial

    Private CfgDoctors As New ConfiguracaoDoctors

    ''' <summary>
    ''' Shown in lbNS. ProcessarResultado and RefrescaAgendasOnline send lbNS.Text, not this field,
    ''' to the web service. This value is also passed to the SQL and detail windows.
    ''' </summary>
    Private NS As String = ""
    ''' <summary>
    ''' The web service proxy. The constructor sets its URL, proxy and credentials. It is then
    ''' called both from the UI thread and from the TheadObterTarefas worker thread.
    ''' </summary>
    Private ws As New ServicosDoctors.Servicos
    Private Servidor As New DocServ
    Private cmd As New Global.PribeVio.BtrvCommand("", Principal.Cn)

    ''' <summary>
    ''' Shared by the fetch worker, its completion handler, ProcessarResultado and
    ''' EnviarMensagemUsuario. ObterTarefasPendentes clears it before each fetch, so a flag left
    ''' from one cycle does not leak into the next.
    ''' </summary>
    Private HouveErro As Boolean = False
    ''' <summary>
    ''' Read right after EfetuarLogin to decide between the ready path and the failure path.
    ''' FalhaConexaoServidor clears it, which makes the next ObterTarefasPendentes or idle pass try
    ''' to log in again.
    ''' </summary>
    Private Logado As Boolean = False
    ''' <summary>
    ''' Running total shown in lbNTarefas. It is never reset, unlike NTarefasPeriodo below.
    ''' </summary>
    Private NTarefas As Integer = 0 'contador de numero de tarefas recebidas
    ''' <summary>
    ''' Counts tasks since the last pass of VerificarOciosidade. A nonzero value makes that pass
    ''' reset polling to one second and then zero this counter.
    ''' </summary>
    Private NTarefasPeriodo As Integer = 0 'contador de numero de tarefas recebidas

    ''' <summary>
    ''' Checked after each completed task. When True, the completion handler calls Reiniciar instead
    ''' of polling for the next task.
    ''' </summary>
    Private DeveReiniciar As Boolean = False
    Private Restart As Boolean = False

    ''' <summary>
    ''' Set True in TentaEfetuarLogin when the agenda reports online scheduling. While it stays
    ''' False, RefrescaAgendasOnline only logs that there is nothing to update.
    ''' </summary>
    Private UtilizaAgendaOnline As Boolean = False
    ''' <summary>
    ''' Checked at the end of every ProcessarResultado. When True, the online agendas are pushed to
    ''' the server again after that task.
    ''' </summary>
    Private RefrescarAgendasOnline As Boolean = False
    Private IsAssinante As Boolean = True

    Private EnviandoSMS As Boolean = False
    Private EnviandoWPP As Boolean = False
    Private EnviandoPesquisa As Boolean = False

    Private ChecandoUpdateDoctors As Boolean = False

    Private ContadorSMSEnviarDaLista As Integer = 0
    Private ContadorWPPEnviarDaLista As Integer = 0
    Private ContadorPesquisaEnviarDaLista As Integer = 0

    Private cTempoIntervaloChecarSMS As Integer = 10
    Private cTempoIntervaloChecarWPP As Integer = 15
    Private cTempoIntervaloChecarPesquisa As Integer = 20
    Private cTempoIntervaloChecarEnvioBKP As Integer = 5

    Private TicksChecarUpdateDoctorsOffice As Integer = 0


    Private ContadorSMSConfirmacaoAgendamento As Integer = 0
    Private ContadorWPPConfirmacaoAgendamento As Integer = 0
    Private ContadorPesquisaAgendamento As Integer = 0
    Private ContadorEnvioDeBackup As Integer = 0
    Private ContadorSMSAniversario As Integer = 0

    Private ContadorUpdateGlobalVariables As Integer = 0

    Private AtualizandoVariaveisGlobais As Boolean = False
    Private ContadorPingDoctorsINI As Integer = 0
    Private BKP_JA_ENVIADO As Boolean = False
    Private PASTA_CRIADA_DORREVEX_CALROLIA As String = ""

#End Region


#Region "Inicialização"

    ''' <summary>
    ''' Setup runs in a fixed order: thread culture, designer components, date-format check, web
    ''' service URL, proxy and credentials, database and in-memory tables, autostart state, then
    ''' login. An early exit at the date check skips everything after it, so no login happens and no
    ''' timer is started.
    ''' </summary>
    Public Sub New(ByVal NSSistema As String, ByVal DirSistema As String, ByVal Cfg As ConfiguracaoDoctors, ByVal URL As String, ByVal DeveChecarAtualizacoes As Boolean, ByVal Restart As Boolean)
        ' Para cada nova thread, iniciada aqui, definir imediatamente o cultureinfo com a linha abaixo:
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        ' The UI thread gets the same culture as the worker threads, so dates and numbers format
        ' the same way in labels, logs and service calls.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        ' Essa chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        'define parametros de configuração
        DiretorioSistema = DirSistema
        NS = NSSistema
        CfgDoctors = Cfg
        DataHoraInicio = Now

        'Cria conexão com o Banco
        Cn = Principal.Cn

        lbNS.Text = NS
        lbPastaSistema.Text = DiretorioSistema
        lbVersao.Text = gVersao

        lbVersaoDoctors.Text = "Versão Doctors: "

        Dim FORMATO_DATA_ATUAL = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        lbFormatoDataHora.Text = "Formato Data: " & FORMATO_DATA_ATUAL

        ' An invalid date format aborts the constructor. The form still opens, but it shows only
        ' the warning events.
        If ValidaFormatoDataSistema() = False Then
            lbFormatoDataHora.ForeColor = Color.Red
            AnotarEvento("Atenção! Formato de data no sistema incorreto! Deve ser 'dd/MM/yyyy'!")
            AnotarEvento("Corrija e reinicie o DorreVex!")
            AnotarEvento("Inicialização abortada!")

            Exit Sub
        End If

        ChecarAtualizacoes = DeveChecarAtualizacoes
        picChecarAtualizacoes.Visible = ChecarAtualizacoes

        Try
            ' A blank URL falls back to the default endpoint. If URL is Nothing, Trim throws, and
            ' the Catch applies the same default.
            If URL.Trim <> "" Then
                ws.Url = URL
            Else
                ws.Url = "http://portal-a.example/dorrevex/servicos.asmx"
            End If

        Catch ex As Exception
            ws.Url = "http://portal-a.example/dorrevex/servicos.asmx"
        End Try

        Dim SERVIDOR = "Servidor: "

        ' The label is chosen by the first host fragment found in the lower-cased URL. An unknown
        ' host is shown as its URL with "/servicos.asmx" removed.
        If ws.Url.ToLower.Contains("portal-b.example") Then
            SERVIDOR += "Domínio Institucional"

        ElseIf ws.Url.ToLower.Contains("portal-a.example") Then
            SERVIDOR += "Domínio DorviNex"

        ElseIf ws.Url.ToLower.Contains("portal-c.example") Then
            SERVIDOR += "Domínio MedicoAgora"

        ElseIf ws.Url.ToLower.Contains("portal-d.example") Then
            SERVIDOR += "Azure.Ws"

        ElseIf ws.Url.ToLower.Contains("portal-e.example") Then
            SERVIDOR += "Azure.WsBeta"

        ElseIf ws.Url.ToLower.Contains("portal-f.example") Then
            SERVIDOR += "Azure.MedicoAgora"
        Else
            SERVIDOR += ws.Url.ToLower.Replace("/servicos.asmx", "")
        End If

        ' Any occurrence of "https" in the URL adds the SSL suffix, not only in the scheme.
        If ws.Url.ToLower.Contains("https") Then
            SERVIDOR += " - SSL"
        End If

        lbServer.Text = SERVIDOR

        ' DorreVexProxy is either "AUTO" (use the system default proxy) or
        ' "host,port[,user,password]". For example, "proxy.local,8080" gives a proxy without
        ' credentials. A missing or non-numeric port throws, the error is logged, and the service
        ' is left without a proxy.
        Dim ProxyIni As String = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Servidor", "DorreVexProxy", "")

        ' VersaoDoctors later decides which message table EnviarMensagemUsuario writes to.
        VersaoDoctors = Trim(UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Instalacao", "UltimaVersaoInstalada"))
        lbVersaoDoctors.Text = lbVersaoDoctors.Text & VersaoDoctors
        'verifica se deve usar proxy
        If ProxyIni <> "" Then
            If ProxyIni.ToUpper = "AUTO" Then
                ws.Proxy = WebRequest.DefaultWebProxy
            Else
                'usando proxy? configura objeto proxy
                Try
                    Dim paramProxy() As String = ProxyIni.Split(","c)
                    Dim _proxy As New WebProxy(paramProxy(0), Convert.ToInt32(paramProxy(1)))
                    ' Credentials are attached only when at least four parts are given. Three
                    ' parts leave the user name unused.
                    If (paramProxy.Length >= 4) Then
                        _proxy.Credentials = New NetworkCredential(paramProxy(2), paramProxy(3))
                    End If
                    ws.Proxy = _proxy
                Catch ex As Exception
                    AnotarEvento("ERRO: Configuração de proxy inválida (DorreVexProxy): " & ex.Message)
                End Try
            End If
        Else
            ' DorreVexCredenciais is read only when no proxy is configured. It expects
            ' "user,password" and applies them to the service itself. A single value throws on
            ' cred(1), and the error is logged.
            Dim CredencialProxyIni As String = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Servidor", "DorreVexCredenciais", "")
            If (CredencialProxyIni <> "") Then
                Dim cred() As String = CredencialProxyIni.Split(","c)
                Try
                    ws.Credentials = New NetworkCredential(cred(0), cred(1))
                Catch ex As Exception
                    AnotarEvento("ERRO: Configuração de credenciais inválida (DorreVexCredenciais): " & ex.Message)
                End Try

            End If
        End If

        setFormByModoDebug(Globals.IsModoDebug)

        If Restart Then
            AnotarEvento("DorreVex atualizado e reiniciado com sucesso")
        End If

        ' The database is registered and opened before the in-memory tables are built, because
        ' MontarTabelasEmMemoria reads through this same connection.
        Cn.AddDataBase(TabelasDoctors.DataBaseDoctorsOffice(DiretorioSistema))
        Cn.Open()

        'Criar tabelas em memória
        MemoryTableDoctors.MontarTabelasEmMemoria(Cn, DiretorioSistema, CfgDoctors)

        Try
            ' A missing file does not throw here; GetLastWriteTime returns a fixed placeholder
            ' time instead. The empty Catch swallows other errors, such as a malformed path.
            DataHoraUsuario = System.IO.File.GetLastWriteTime(DiretorioSistema + "\USUARIOS.INF")
            DataHoraConfiguracao = System.IO.File.GetLastWriteTime(DiretorioSistema + "\DOCTORS.CFG")
        Catch

        End Try

        VerificaInicializacaoAutomaticaDorreVex()

        'efetua login no serviço de DorreVex
        TentaEfetuarLogin(True)

        ' After the first login, RefrescaAgendasOnline runs again without event logging, and the
        ' reservation cache starts empty.
        If Logado Then
            RefrescaAgendasOnline()
            listReservas = New Dictionary(Of String, CALROLIA.Model.mdlAgendaMedica)
        End If

    End Sub

    ''' <summary>
    ''' Autostart counts as enabled if the machine Run key has a "DoctorsDorreVex" value. Otherwise
    ''' it counts as enabled when the INI key IniciarDorreVexAutomatico is absent or "-1". Any other
    ''' INI value leaves it off.
    ''' </summary>
    Private Sub VerificaInicializacaoAutomaticaDorreVex()

        chkIniciarAutomatico.Checked = False
        InicializandoAutomatico = False

        ' The key is opened read-only, since it is only scanned for value names.
        Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
        Try
            ' Off Windows the Run key may be missing: then no value names it.
            Dim keys() As String = If(reg Is Nothing, New String() {}, reg.GetValueNames())
            Dim i As Integer = 0

            For i = 0 To keys.GetUpperBound(0)
                If keys(i) = "DoctorsDorreVex" Then
                    chkIniciarAutomatico.Checked = True
                    InicializandoAutomatico = True
                    Exit For
                End If
            Next

            If Not InicializandoAutomatico Then
                ' The "-1" default makes a missing INI entry count as enabled.
                Dim teste As String = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Servidor", "IniciarDorreVexAutomatico", "-1")
                If teste = "-1" Then
                    chkIniciarAutomatico.Checked = True
                    InicializandoAutomatico = True
                End If
            End If

        Finally
            ' Closed in Finally, so the handle is released even if reading the names throws.
            If reg IsNot Nothing Then reg.Close()

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Calls EfetuarLogin and then checks Logado. On success it refreshes the agenda table, and
    ''' enables online scheduling and its timers when present. Any failure or exception goes to
    ''' FalhaConexaoServidor.
    ''' </summary>
    Private Sub TentaEfetuarLogin(ByVal AnotarDiario As Boolean, Optional ByVal ExtraInfos As String = "")

        ' Captured before the login attempt so ProntoParaReceberTarefas runs only on a transition
        ' from logged-out to logged-in. Periodic relogins leave the timers as they are.
        Dim logadoAnterior As Boolean = Logado
        logadoAnterior = Logado

        Try

            EfetuarLogin(AnotarDiario, ExtraInfos)

            If Logado Then

                MemoryTableDoctors.AtualizarTabelaListaAgendas()

                ' This check runs on every successful login. Each relogin therefore pushes the
                ' agendas with logging, re-enables both scheduling timers and reloads the
                ' attendance types.
                If cmdHandlers.cmdAgendaMedica.ChecaExisteAgendamentoOnline() Then
                    UtilizaAgendaOnline = True

                    RefrescaAgendasOnline(True)

                    TimerAgOnlineChecaReservasOrfas.Enabled = True
                    TimerAtualizaAgendasOnline.Enabled = True
                    AnotarEvento("Timers de Agendamento Online ativados")

                    AtualizarListaTipoAtendimentos()

                End If


                ' Restarts the tick count that VerificarOciosidade compares with
                ' TempoMinimoRelogin before the next periodic relogin.
                TempoRelogin = 0
                If Not logadoAnterior Then
                    ' CInt(True) is -1 and CInt(False) is 0, so the Integer parameter still works
                    ' as a flag.
                    ProntoParaReceberTarefas(CInt(AnotarDiario))
                End If
            Else
                FalhaConexaoServidor()
            End If

        Catch ex As Exception
            AnotarEvento("ERRO: " & ex.ToString)
            FalhaConexaoServidor()

        End Try
    End Sub

    ''' <summary>
    ''' Switches from the 45-second retry interval to one-second polling. It also arms the
    ''' three-minute idle timer that drives VerificarOciosidade.
    ''' </summary>
    Private Sub ProntoParaReceberTarefas(ByVal AnotarDiario As Integer)
        TimerProcessaTarefas.Interval = 1000
        TimerProcessaTarefas.Enabled = True
        TimerOcioso.Interval = 180000
        TimerOcioso.Enabled = True
        ' Any nonzero value logs. The message reflects whether chkProcessarTarefas is currently
        ' checked.
        If AnotarDiario Then
            If chkProcessarTarefas.Checked Then
                AnotarEvento("Pronto para receber comandos")
            Else
                AnotarEvento("Pausado para receber comandos")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the form logged out and slows polling to 45 seconds. It stops the idle timer, so the
    ''' interval ramp, periodic relogin and update checks in VerificarOciosidade pause while
    ''' disconnected.
    ''' </summary>
    Private Sub FalhaConexaoServidor()
        Logado = False
        TimerProcessaTarefas.Interval = 45000
        TimerProcessaTarefas.Enabled = True
        TimerOcioso.Enabled = False
        AnotarEvento("Tentando realizar login no servidor")
        MostrarMensagem("Tentando conexão com servidor ...")
        AtualizaIntervaloVerificacaoTarefas()
    End Sub

    ''' <summary>
    ''' Entry point for one fetch cycle. It logs in first if needed. Only when logged in does it
    ''' start the background fetch, and never while either worker is busy.
    ''' </summary>
    Private Sub ObterTarefasPendentes()
        'verfica se já está logado ... se não logado, tenta logar
        HouveErro = False
        MensagemErro = ""

        If Not Logado Then
            TentaEfetuarLogin(True) 'tenta efetuar login se não está logado
        End If

        If Logado Then
            ' Stops the poll timer so the fetch request can finish before the next tick. The
            ' completion handler turns the timer back on.
            TimerProcessaTarefas.Enabled = False
            ' Cleared so the completion handler sees Nothing when the service returns no task or
            ' the call fails.
            Tarefa = Nothing

            Try
                If (Not TheadObterTarefas.IsBusy) AndAlso (Not ThreadExecutarTarefa.IsBusy) Then
                    TheadObterTarefas.RunWorkerAsync()
                End If

            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on a pool thread. It only assigns Tarefa, HouveErro and MensagemErro, and the
    ''' completion handler reads them on the UI thread; no control is touched here.
    ''' </summary>
    Private Sub TheadObterTarefas_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TheadObterTarefas.DoWork
        ' Para cada nova thread, definir imediatamente o cultureinfo com a linha abaixo:
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Try
            Tarefa = ws.UsuarioObterProximaTarefa(NumeroSerieSistema, cSenhaAcessoManutencao, cStatusTarefaEncaminhada, "")

        Catch ex As Exception
            HouveErro = True
            MensagemErro = "ERRO: 'HATHERIA': " & ex.Message
        End Try
    End Sub

    Private Sub TheadObterTarefas_RunWorkerCompleted(ByVal sender As Object, _
        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TheadObterTarefas.RunWorkerCompleted

        ' A task with no error is counted, checked against idleness, executed and answered. Then
        ' the form either restarts or fetches again immediately. No task or an error only re-arms
        ' the timer, and an error also starts the reconnect path.
        If (Not Tarefa Is Nothing) AndAlso (Not HouveErro) Then
            NTarefas += 1
            NTarefasPeriodo += 1
            AtualizaStatusNTarefasExecutadas(NTarefas.ToString)
            ' NTarefasPeriodo was just incremented, so VerificarOciosidade takes its busy branch
            ' and sets polling back to one second.
            VerificarOciosidade()
            ProcessarResultado(Tarefa)
            AtualizaBarraProgresso(0)
            If DeveReiniciar Then
                Reiniciar()

            Else
                ObterTarefasPendentes() 'já força verificação de outra tarefa, ao terminar primeira
                ' ObterTarefasPendentes has just disabled the timer and started a new fetch.
                ' Re-enabling it here keeps ticks coming, and the IsBusy check stops them from
                ' overlapping the fetch.
                TimerProcessaTarefas.Enabled = True 'garante reativação do Timer

            End If

        Else
            AtualizaBarraProgresso(0)
            TimerProcessaTarefas.Enabled = True 'garante reativação do Timer

            If HouveErro Then
                AnotarEvento(MensagemErro)
                FalhaConexaoServidor()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs ExecutarComandos and sends exactly one reply for the task's Protocolo. That reply is
    ''' the data (gzip or raw), the error text with status 1, or an empty reply with status 0. A
    ''' reply code of 1 makes it log in again.
    ''' </summary>
    Private Sub ProcessarResultado(ByVal Tarefa As ServicosDoctors.ClasseTarefa)

        AtualizaBarraProgresso(10)
        MostrarMensagem("Processando tarefa ...")

        If Globals.IsModoDebug Then AnotarEvento(Tarefa.TipoComando & ":" & Tarefa.Comando)

        Dim qtdeLinhasResultado, qtdeBytesResultado As Integer
        Dim T1 As Long = Environment.TickCount 'marca tempo de execução da tarefa
        Dim ArrayByteDados() As Byte = ExecutarComandos(Tarefa, qtdeLinhasResultado, qtdeBytesResultado)
        ' TickCount is in milliseconds. For example, 2500 ms becomes 2.5, written with the current
        ' culture's decimal separator.
        Dim tempoTask As String = ((Environment.TickCount - T1) / 1000).ToString & " seg. "
        Dim ret As Integer

        'envia resposta para o servidor
        AtualizaBarraProgresso(70)
        If (Not HouveErro) AndAlso (Not ArrayByteDados Is Nothing) Then
            'Envia resultadoda tarefa ...
            MostrarMensagem("Enviando tarefa ...")
            If Globals.IsModoDebug = True Then

                If qtdeBytesResultado <> 0 And qtdeLinhasResultado <> 0 Then
                    AnotarEvento("Tarefa executada: " & qtdeLinhasResultado.ToString & " linhas retornadas em " & qtdeBytesResultado.ToString & " bytes (" & tempoTask & ")")

                ElseIf qtdeLinhasResultado <> 0 Then
                    AnotarEvento("Tarefa executada: " & qtdeLinhasResultado.ToString & " linhas retornadas (" & tempoTask & ")")

                ElseIf qtdeBytesResultado <> 0 Then
                    AnotarEvento("Tarefa executada: " & qtdeBytesResultado.ToString & " bytes retornados (" & tempoTask & ")")

                Else
                    AnotarEvento("Tarefa executada: " & tempoTask)

                End If

            End If

            ' zera para contabilizar o tempo de envio
            T1 = Environment.TickCount
            Try

                Dim Compressao As Boolean = True

                Dim arrayCompactadoZip() As Byte = ZIPCompressByteArray(ArrayByteDados)
                ' The gzip form is sent only when it is non-empty and strictly smaller than the
                ' raw data. Gzip adds at least 18 bytes of header and trailer, so a 20-byte result
                ' is sent raw, while 10,000 bytes that shrink to 3,000 go as ZIP.
                If arrayCompactadoZip IsNot Nothing AndAlso arrayCompactadoZip.Length <> 0 AndAlso arrayCompactadoZip.Length < ArrayByteDados.Length Then
                    ' Enviar via método ZIP
                    ret = ws.UsuarioEnviarResultadoTarefaEx(lbNS.Text, cSenhaAcessoManutencao, Tarefa.Protocolo, CInt(IIf(HouveErro, 1, 0)), cTipoResultadoZip, arrayCompactadoZip)

                Else
                    ' Enviar conteudo padrão
                    ret = ws.UsuarioEnviarResultadoTarefaEx(lbNS.Text, cSenhaAcessoManutencao, Tarefa.Protocolo, CInt(IIf(HouveErro, 1, 0)), cTipoResultadoByteArray, ArrayByteDados)
                End If

                ' From here, tempoTask measures only the upload, since T1 was reset before
                ' sending.
                tempoTask = ((Environment.TickCount - T1) / 1000).ToString & " seg. "
                If Globals.IsModoDebug Then
                    If Len(AnotacaoExtraParaDebug) > 0 Then AnotarEvento(AnotacaoExtraParaDebug)
                    AnotarEvento("Tarefa enviada com sucesso " & "(" & tempoTask & ")")
                End If

                If Globals.IsModoDebug Then MostrarMensagem("Tarefa enviada!")

            Catch
                ' When sending fails, ret stays 0, so no relogin follows.
                AnotarEvento("ERRO: Falha ao enviar tarefa para o servidor")
                If (Globals.IsModoDebug) And Len(AnotacaoExtraParaDebug) > 0 Then AnotarEvento(AnotacaoExtraParaDebug)
            End Try

            'prepara para receber outro comando
            AtualizaBarraProgresso(100)
        ElseIf HouveErro Then
            'envia erro
            Try
                ' The error text goes back as UTF-8 with status 1, so the server receives the
                ' failure instead of a result.
                ArrayByteDados = System.Text.Encoding.UTF8.GetBytes(MensagemErro)
                ret = ws.UsuarioEnviarResultadoTarefaEx(lbNS.Text, cSenhaAcessoManutencao, Tarefa.Protocolo, 1, cTipoResultadoByteArray, ArrayByteDados)
            Catch ex As Exception
                AnotarEvento("ERRO: Falha ao enviar tarefa para o servidor")
            End Try
            AnotarEvento("ERRO: " & MensagemErro)
            AtualizaBarraProgresso(100)
        Else
            'não há resultado retornado, envia então indicação de que não houve nenhum resultado
            Try
                ' A Nothing payload with status 0 tells the server the command ran but produced
                ' nothing.
                ret = ws.UsuarioEnviarResultadoTarefaEx(lbNS.Text, cSenhaAcessoManutencao, Tarefa.Protocolo, 0, cTipoResultadoByteArray, Nothing)
                If Globals.IsModoDebug Then AnotarEvento("Comando executado sem retorno")
            Catch ex As Exception
                AnotarEvento("ERRO: Falha ao enviar tarefa para o servidor")
            End Try
            AtualizaBarraProgresso(100)
        End If

        ' A reply of 1 from the server asks for a new login. It is done without logging, and
        ' because Logado is usually still True, the timers are left unchanged.
        If ret = 1 Then TentaEfetuarLogin(False) ' tarefa resultou em relogin ...

        If RefrescarAgendasOnline Then
            RefrescaAgendasOnline()
        End If


    End Sub

    ''' <summary>
    ''' Sends the client's agenda configuration to the server. It runs only when online scheduling
    ''' is on and ListaAgendasConfig has entries. A non-OK result is silent, and exceptions are
    ''' logged.
    ''' </summary>
    Private Sub RefrescaAgendasOnline(Optional EscreverEvento As Boolean = False)
        Const CodigoVersao As String = "4.10"

        'gera o código da nova versão e compara com a versão que começou a utilizar a tabela DadosAgendasOnline
        If CodigoVersao >= "2.2.0" And UtilizaAgendaOnline Then

            Try
                'Cria novo objeto global, desta vez local com todas as informações do sistema
                Dim ClienteAtual As New ServicosDoctors.ClasseCliente

                'Já carrega nesse objeto essa variável global ListaAgendasConfig
                Dim ok As Boolean = getObjetoWSCliente(ClienteAtual, True, True)

                'Grava todas as informações no servidor, em XML
                If ok Then
                    If Not ClienteAtual Is Nothing AndAlso Not ClienteAtual.ListaAgendasConfig Is Nothing AndAlso ClienteAtual.ListaAgendasConfig.Length > 0 Then
                        Dim res As New ServicosDoctors.ClasseResultado
                        res = ws.ConsumidorAgendaAtualizaHorariosAgendaOnline(lbNS.Text, cSenhaDorreVex, CodigoVersao, ClienteAtual, "")

                        If Not res Is Nothing Then
                            If res.Status = ServicosDoctors.ClasseResultado.eStatus.OK Then
                                If EscreverEvento Then
                                    AnotarEvento("Agendas Online atualizadas")

                                End If

                            End If

                        End If

                    Else
                        If EscreverEvento Then AnotarEvento("Nenhuma agenda online a atualizar")

                    End If

                End If

            Catch ex As Exception
                AnotarEvento(ex.ToString)

            End Try
        Else
            ' Logged whatever EscreverEvento says, so the constructor's refresh also writes this
            ' when online scheduling is off.
            AnotarEvento("Nenhuma agenda online a atualizar. UtilizaAgendaOnline=False")
        End If

    End Sub

End Class
