Imports PribeVio
Imports ZenleTro
Imports System.IO
Imports DoctorsOffice.Util.AgendamentoOnline
Imports System.Data.SqlClient
Imports DorreVex.CALROLIA
Imports DorreVex.CALROLIA.BO
Imports System.Globalization
Imports DorreVex.CALROLIA.Interfaces

Partial Public Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Measured in ticks of TimerProcessaTarefas, not in seconds: the tick handler compares the
    ''' per-task counters against these values, so SMS appointment confirmations are checked every
    ''' 45 ticks, WhatsApp confirmations every 50 and SMS birthdays every 300.
    ''' </summary>
    Private Const cTempoIntervaloSMSAgendamentos As Integer = 45
    Private Const cTempoIntervaloWPPAgendamentos As Integer = 50
    Private Const cTempoIntervaloSMSAniversarios As Integer = 300


    ''' <summary>
    ''' Maps the CLR type of column i to a plain type name. Strings wider than 256 characters are
    ''' reported as "Memo", so a 300-character text field gives "Memo" and a 50-character one gives
    ''' "String". Any type not listed falls back to "String".
    ''' </summary>
    Private Function ObtemNomeTipoColuna(ByVal dr As BtrvDataReader, ByVal i As Integer) As String
        Select Case dr.GetFieldType(i).ToString
            Case "System.String"
                If dr.GetFieldSize(i) > 256 Then
                    Return "Memo"
                Else
                    Return "String"
                End If
            Case "System.Int32"
                Return "Integer"
            Case "System.Int16"
                Return "SmallInt"
            Case "System.Single"
                Return "Float"
            Case "System.Double"
                Return "Double"
            Case "System.Boolean"
                Return "Boolean"
            Case "System.Byte"
                Return "Byte"
            Case "System.DateTime", "System.Date"
                Return "Date"
            Case Else
                Return "String"
        End Select
    End Function

    ''' <summary>
    ''' Rewrites the array in place so that no String element contains LF, CR, pipe, NUL or Chr(1).
    ''' Line breaks and pipes become the tokens &lt;LF&gt;, &lt;CR&gt; and &lt;PI&gt;, and NUL and
    ''' Chr(1) are dropped, so "a|b" followed by vbCrLf becomes "a&lt;PI&gt;b&lt;CR&gt;&lt;LF&gt;".
    ''' Elements that are not strings, including Nothing, are left untouched.
    ''' </summary>
    Private Sub PreparaValores(ByVal Vet() As Object)
        ' Processa cada elemento do vetor substituindo ou removendo caracteres proibidos
        For i As Integer = 0 To Vet.GetUpperBound(0)
            If TypeOf Vet(i) Is String Then
                ' The replacement tokens contain none of the characters replaced after them, so
                ' the order of these Replace calls does not change the result.
                Vet(i) = CType(Vet(i), String).Replace(vbLf, "<LF>")
                Vet(i) = CType(Vet(i), String).Replace(vbCr, "<CR>")
                Vet(i) = CType(Vet(i), String).Replace("|", "<PI>")
                Vet(i) = CType(Vet(i), String).Replace(vbNullChar, "")
                Vet(i) = CType(Vet(i), String).Replace(Chr(1), "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs only while logged in. Each tick advances one counter per background job, and a job runs
    ''' once its counter reaches its interval. SMS jobs are skipped while EnviandoSMS is set.
    ''' WhatsApp jobs are skipped while either EnviandoWPP or EnviandoSMS is set, so both channels
    ''' never start sending at the same time from here.
    ''' </summary>
    Private Sub TimerProcessaTarefas_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerProcessaTarefas.Tick
        If Logado Then

            'Atualiza do status online
            If (Now - DataHoraInicio).Days > 0 Then 'Se estiver online a mais de 24 horas concatena os dias no status

                ' Elapsed time since DataHoraInicio, with the day count prefixed after 24 hours: 1
                ' day 2 h 3 min 4 s shows as "Online: 01dias 02:03:04". Under a day, the same span
                ' shows as "Online: 02:03:04".
                AtualizaStatusTempoOnLine("Online: " & (Now - DataHoraInicio).Days.ToString("00") & "dias " & (Now - DataHoraInicio).Hours.ToString("00") & ":" & (Now - DataHoraInicio).Minutes.ToString("00") & ":" & (Now - DataHoraInicio).Seconds.ToString("00"))
            Else
                AtualizaStatusTempoOnLine("Online: " & (Now - DataHoraInicio).Hours.ToString("00") & ":" & (Now - DataHoraInicio).Minutes.ToString("00") & ":" & (Now - DataHoraInicio).Seconds.ToString("00"))
            End If

            MostrarMensagem("Aguardando tarefas ...")
            ' Pending tasks are fetched on every logged-in tick, before any counter-based job.
            ObterTarefasPendentes()
            'Checando o contrato de SMS
            If Globals.TemContratoSMS Then

                ' Counts even when SMS is disabled. The counter is not reset here, so once it
                ' reaches cTempoIntervaloChecarSMS the list check is retried on every tick that
                ' EnviandoSMS is clear.
                ContadorSMSEnviarDaLista += 1               ' Atualiza contador checando SMS EmailsLista
                If Not Globals.SMSDesativado Then

                    If ContadorSMSEnviarDaLista >= cTempoIntervaloChecarSMS Then
                        If Not EnviandoSMS Then ChecarEnviarSMSEmails()                             ' verifica se existe algum sms para ser enviado
                    End If
                    If Not EnviandoSMS Then
                        ' The counter is reset to 0 and then incremented in the same tick, so it
                        ' reads 1 after a check. The next check therefore comes exactly 45 ticks
                        ' later, and the timestamp test decides whether the work actually runs.
                        If ContadorSMSConfirmacaoAgendamento >= cTempoIntervaloSMSAgendamentos AndAlso Not EnviandoSMS Then          'Checar agendamentos a enviar SMS(confirmacao)
                            If Now.CompareTo(Globals.ProximaDataHoraProcessarSMSAgendamentos) > 0 Then  'Passou do tempo para processar novamente SMS Confirmacao de Agendamentos
                                If Not EnviandoSMS Then ProcessarSMSConfirmacaoAgendamento()
                            End If
                            ContadorSMSConfirmacaoAgendamento = 0

                        End If
                        ContadorSMSConfirmacaoAgendamento += 1
                    End If
                    If Not EnviandoSMS Then
                        ' Same reset-then-increment cycle as the confirmations, every 300 ticks.
                        ' Birthdays are sent only when EnviamSMSAniversariantes allows it and
                        ' ProximaDataHoraProcessarSMSAniversarios has passed.
                        If ContadorSMSAniversario >= cTempoIntervaloSMSAniversarios AndAlso Not EnviandoSMS Then    'Checando a hora de processar Niver de Pacientes via SMS
                            If Globals.EnviamSMSAniversariantes() Then 'Se deve processar o niver dos pacientes
                                If Now.CompareTo(Globals.ProximaDataHoraProcessarSMSAniversarios) > 0 Then  'Passou do tempo para processar novamente aniversarios
                                    If Not EnviandoSMS Then ProcessarSMSAniversariantes()
                                End If
                            End If
                            ContadorSMSAniversario = 0
                        End If
                        ContadorSMSAniversario += 1
                    End If
                End If

            End If

            'Checando os contratos de API de WhatsApp
            If Globals.TemAPIWPPS Then
                ' Mirrors the SMS block for WhatsApp. The counter advances even when WPP is
                ' disabled.
                ContadorWPPEnviarDaLista += 1               ' Atualiza contador checando WPP na Lista

                If Not Globals.WPPDesativado Then
                    If ContadorWPPEnviarDaLista >= cTempoIntervaloChecarWPP Then
                        If Not EnviandoWPP AndAlso Not EnviandoSMS Then ChecarEnviarWPPEmails()                             ' verifica se existe algum whatsapp para ser enviado

                    End If
                    If Not EnviandoWPP Then
                        ' A 50-tick cycle like the SMS confirmations. An SMS send in progress also
                        ' blocks WhatsApp, and both flags are rechecked just before the call.
                        If ContadorWPPConfirmacaoAgendamento >= cTempoIntervaloWPPAgendamentos AndAlso Not EnviandoWPP AndAlso Not EnviandoSMS Then          'Checar agendamentos a enviar WPP(confirmacao)
                            If Now.CompareTo(Globals.ProximaDataHoraProcessarWPPAgendamentos) > 0 AndAlso Not EnviandoSMS Then  'Passou do tempo para processar novamente WPP Confirmacao de Agendamentos
                                If Not EnviandoWPP AndAlso Not EnviandoSMS Then ProcessarWPPConfirmacaoAgendamento()
                            End If
                            ContadorWPPConfirmacaoAgendamento = 0
                        End If
                        ContadorWPPConfirmacaoAgendamento += 1
                    End If
                End If
            End If

            'Checando o envio de pesquisas (por SMS ou WhatsApp)
            If Globals.TemContratoSMS OrElse Globals.TemAPIWPPS Then
                ' Surveys go out when either contract exists. The list check uses its own counter
                ' without a reset here, and the appointment survey uses the reset-then-increment
                ' cycle gated by ProximaDataHoraProcessarPesquisaAgendamentos.
                ContadorPesquisaEnviarDaLista += 1
                If ContadorPesquisaEnviarDaLista >= cTempoIntervaloChecarPesquisa Then ChecarEnviarPesquisas()
                If ContadorPesquisaAgendamento >= cTempoIntervaloPesquisaAgendamentos Then
                    If Now.CompareTo(Globals.ProximaDataHoraProcessarPesquisaAgendamentos) > 0 Then ProcessarPesquisaAgendamento()
                    ContadorPesquisaAgendamento = 0
                End If
                ContadorPesquisaAgendamento += 1
            End If


            'verifica se o backup do dia ja foi enviado, se nao checa o envio do BKP
            If Not BKP_JA_ENVIADO Then
                ' Once BKP_NUVEM_ENVIADO_HOJE reports true, BKP_JA_ENVIADO stops all further
                ' backup checks from this handler. Until then, ChecaEnvioDeBackup runs every
                ' cTempoIntervaloChecarEnvioBKP ticks.
                ContadorEnvioDeBackup += 1
                If Not ContadorEnvioDeBackup < cTempoIntervaloChecarEnvioBKP Then
                    If Globals.BKP_NUVEM_ENVIADO_HOJE() Then
                        BKP_JA_ENVIADO = True
                    Else
                        ChecaEnvioDeBackup()
                        ContadorEnvioDeBackup = 0
                    End If
                End If
            End If

            ' Periodically calls Globals.SetDorreVexIsAlive every cIntervaloPingDoctorsINI ticks.
            ContadorPingDoctorsINI += 1
            If ContadorPingDoctorsINI >= cIntervaloPingDoctorsINI Then
                Globals.SetDorreVexIsAlive()
                ContadorPingDoctorsINI = 0
            End If

            'Checagem de arquivos de update
            TicksChecarUpdateDoctorsOffice += 1
            ' Every 480 ticks the counter is reset before the checks, so a skipped check (update
            ' already running, or ProximaDataHoraChecarPorUpdateDoctors not reached) waits another
            ' 480 ticks.
            If TicksChecarUpdateDoctorsOffice >= 480 Then

                TicksChecarUpdateDoctorsOffice = 0

                If Not ChecandoUpdateDoctors Then
                    If Now.CompareTo(Globals.ProximaDataHoraChecarPorUpdateDoctors) > 0 Then
                        'se entrar aqui eh porque passou do tempo para re checar por novo update
                        ChecarUpdatesDoctors()
                    End If
                End If

            End If

        Else
            ''Se estacao nao logada, tenta logar
            TentaEfetuarLogin(True, "")
            ' A failed login slows the timer to 30000 ms, so login is retried every 30 seconds.
            ' AtualizaIntervaloVerificacaoTarefas is called right after the interval changes.
            If Not Logado Then
                TimerProcessaTarefas.Interval = 30000
                AtualizaIntervaloVerificacaoTarefas()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closing by the user only hides the form, so the timer keeps processing in the background.
    ''' Any other close reason, such as shutdown, closes the connection Cn and ignores errors from
    ''' Close.
    ''' </summary>
    Private Sub UsuarioRemoteServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        Else
            Try
                If Cn IsNot Nothing Then Cn.Close()
            Catch
            End Try
        End If
    End Sub

    Private Sub btLimparEventos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLimparEventos.Click
        lstEventos.Items.Clear()
    End Sub

    ''' <summary>
    ''' Manual trigger for the same fetch the timer runs on each logged-in tick.
    ''' </summary>
    Private Sub btProximatarefa_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btProximatarefa.Click
        MostrarMensagem("Obtendo lista tarefas...")
        ObterTarefasPendentes()
    End Sub

    Private Sub btLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLogin.Click
        EfetuarLogin(True)
    End Sub

    ''' <summary>
    ''' Logs in to the web service with a client object built by getObjetoWSCliente, then applies
    ''' the returned client data. Logado is cleared first, so any failure path, including an
    ''' exception, leaves the station logged out. msg is written to the event list only when
    ''' AnotarDiario is true, while msgErro is always written.
    ''' </summary>
    Private Sub EfetuarLogin(ByVal AnotarDiario As Boolean, Optional ByVal ExtraInfos As String = "")
        'Inicio do metodo de login
        Dim msg As String = ""
        Dim msgErro As String = ""
        Logado = False
        Try
            MostrarMensagem("Efetuando login ...")
            Dim ObjCliente As New ServicosDoctors.ClasseCliente
            ' Built without schedules or doctors. The returned Boolean is ignored, so a failure
            ' here still sends whatever fields were filled.
            getObjetoWSCliente(ObjCliente, False, False)
            If ObjCliente IsNot Nothing Then Principal.Cliente = ObjCliente

            ' The service returns a new client object. A StatusRetorno of 0 means success, and any
            ' other value or Nothing is treated as failure.
            ObjCliente = ws.UsuarioEfetuarLoginEx(lbNS.Text, cSenhaAcessoManutencao, "4.10", ExtraInfos, ObjCliente)
            If ObjCliente IsNot Nothing AndAlso ObjCliente.StatusRetorno = 0 Then
                '************************************
                '*** Foi feito login no WS com sucesso
                '************************************
                IsAssinante = ObjCliente.Assinante
                Globals.IsClienteAssinante = ObjCliente.Assinante
                Globals.IsClienteRevenda = IIf(ObjCliente.TipoCliente = ServicosDoctors.eTipoClienteDorreVex.Revenda, True, False)

                'Marca o cliente atual na memory table pra ser usado nos testes
                MemoryTableDoctors.Cliente = ObjCliente
                ' A financial pending flag overrides the client type in the log message, but the
                ' login still counts as successful and Logado becomes True.
                If ObjCliente.PendenciaFinanceiro = False Then
                    Select Case ObjCliente.TipoCliente
                        Case ServicosDoctors.eTipoClienteDorreVex.AcessoTotalDorreVex
                            msg = "Login efetuado com sucesso no servidor (Acesso total)"
                        Case ServicosDoctors.eTipoClienteDorreVex.Revenda
                            msg = "Login efetuado com sucesso no servidor (Revenda)"
                        Case ServicosDoctors.eTipoClienteDorreVex.Degustacao
                            msg = "Login efetuado com sucesso no servidor (Degustação)"
                        Case Else
                            msg = "Login efetuado com sucesso no servidor (Acesso restrito)"
                    End Select
                Else
                    msg = "Login efetuado com sucesso no servidor (Acesso bloqueado)"
                End If

                MostrarMensagem("Login efetuado com sucesso")
                Logado = True
                ' Runs only on success. It refreshes the SMS key, the CALROLIA authentication
                ' dates and doctors.cfg from the returned object.
                AtualizaDadosAposAutenticacaoCALROLIA(ObjCliente)

            Else
                '********************************************
                '*** Nao foi possivel logar com o servidor WS
                '********************************************
                If ObjCliente IsNot Nothing Then
                    msg = "Login: Falha ao efetuar login (" & ObjCliente.MsgRetorno & ")"
                Else
                    msg = "Login: Falha ao efetuar login"
                End If
                MostrarMensagem("Falha ao efetuar login")
                Logado = False

            End If
        Catch ex As Exception
            Logado = False
            msg = " - ERRO: Falha ao acessar WS. "

            msgErro = " - ERRO: " & ex.Message
        End Try
        If Globals.IsModoDebug Then
            ' A year of 1900 or earlier is the marker for never authenticated, the same rule
            ' AtualizaDadosAposAutenticacaoCALROLIA uses.
            AnotarEvento("   Ultima autenticacao CALROLIA: " & IIf(Globals.DataHoraUltimaAutenticacaoCALROLIA.Year > 1900, Globals.DataHoraUltimaAutenticacaoCALROLIA.ToString("dd/MM/yyyy HH:mm:ss"), "nao autenticou!"))
            AnotarEvento("   Proxim autenticacao CALROLIA: " & Globals.ProximaDataHoraReloginPeriodo.ToString("dd/MM/yyyy HH:mm:ss"))
        End If

        If msg <> "" And AnotarDiario Then AnotarEvento(msg)
        If msgErro <> "" Then AnotarEvento(msgErro)
    End Sub

    ''' <summary>
    ''' Fills objCliente for the login or signup call, creating it when Nothing (hence ByRef).
    ''' Company data comes from DOCTORS.INI in DiretorioSistema, and doctors and public schedules
    ''' are added only when requested. Returns False if any step outside the inner handlers throws,
    ''' leaving objCliente partially filled.
    ''' </summary>
    Public Function getObjetoWSCliente(ByRef objCliente As ServicosDoctors.ClasseCliente, Optional IncluirAgendas As Boolean = False, Optional IncluirMedicos As Boolean = False) As Boolean
        Dim lstAgendas As New List(Of AgOnlineResumido)
        If objCliente Is Nothing Then objCliente = New ServicosDoctors.ClasseCliente
        Try

            'Parte comum a qualquer versao
            With objCliente
                'Preenchendo o objeto cliente que é passado ao login de um DORREVEX
                .Cidade = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Geral", "Cidade", "").Trim
                .UF = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Geral", "Estado", "").Trim
                .NomeCliente = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "NomeFantasia", "").Trim
                .Fone1 = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "Fone1", "").Trim
                .Fone2 = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "Fone2", "").Trim
                .Endereco = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "Endereco", "").Trim
                .NS = Principal.NS
                .VersaoDorreVex = "4.10"
                .TipoCliente = 1 ' acesso total
                .TipoDorreVex = 1 ' tem acesso total tbm
                .Assinante = IsAssinante
                .ContratosIndividuais = ""
                .Email = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "Email", "").Trim
                .GeoLocalizacao = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "MapaLink").Trim
                .VersaoDoctors = Globals.VersaoDoctors
                .UsaSMS = IIf(Globals.TemContratoSMS, "True", "False")
                .SmsApiKey = Globals.GetSMSAPIKey()

                ' Hand-built JSON-like text with single quotes, for example
                ' {'CurrentCulture':'<short date pattern>','CurrentUICulture':'<short date
                ' pattern>','HoraAtualShortDateTimeString':'<date> <time>'}. Values are not
                ' escaped.
                .ExtraInfos = "{" ' extrainfos string que pode ter varias feature flags
                .ExtraInfos &= "'CurrentCulture':'" & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & "',"
                .ExtraInfos &= "'CurrentUICulture':'" & System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern & "',"
                .ExtraInfos &= "'HoraAtualShortDateTimeString':'" & Now.ToShortDateString & " " & Now.ToShortTimeString & "'}"

            End With
            If IncluirMedicos Then
                Dim dtMed As DataTable = New DataTable
                Dim lstMed As New List(Of ServicosDoctors.ClasseUsuario)
                Dim objUsuarioMed As ServicosDoctors.ClasseUsuario

                ' An error while reading doctors is swallowed, so MedicosList still gets whatever
                ' rows were read before it, possibly an empty array.
                Try
                    MemoryTableDoctors.AtualizarTabelaMedicos("")
                    dtMed = CALROLIA.DAL.dalMemoryTables.getTodosMedicos()
                    ' Popular lista de medicos
                    For Each row As DataRow In dtMed.Rows
                        objUsuarioMed = New ServicosDoctors.ClasseUsuario
                        With objUsuarioMed
                            .Codigo = row.Item("Codigo")
                            .Nome = row.Item("Nome")
                            .Especialidade = row.Item("Especialidade")
                            .CRM = row.Item("CRM")
                            .Sexo = row.Item("Sexo")
                        End With
                        lstMed.Add(objUsuarioMed)
                    Next

                Catch ex As Exception

                End Try
                objCliente.MedicosList = lstMed.ToArray
            End If

            'Providencia lista de agendas disponiveis para o cadastro do cliente
            'A partir desta versao vamos passar a lista de 
            'agendas disponiveis na primeira comunicação com o server signup/login
            'Serão as agendas que estão em modo publico de agendamento
            'Se não houver agendamento online
            'então a lista de Agendas enviada ao server fica vazia
            If "4.10" >= "2.2.0" Then
                If IncluirAgendas Then
                    ' >>> Popular lista de agendas para o objeto cliente
                    ' NOT: Este método só é realizado nas versões acima de 2.2.0

                    MemoryTableDoctors.AtualizarTabelaListaAgendas()

                    ' Without online scheduling the list stays empty, which serializes to "[]", so
                    ' the server receives an empty schedule list rather than no value.
                    If cmdHandlers.cmdAgendaMedica.ChecaExisteAgendamentoOnline() Then
                        lstAgendas = cmdHandlers.cmdAgendaMedica.getListaAgendasResumido(Now, objCliente.NomeCliente, "")
                    Else
                        lstAgendas = New List(Of AgOnlineResumido)
                    End If

                    Try
                        objCliente.ListaAgendasConfig = Newtonsoft.Json.JsonConvert.SerializeObject(lstAgendas)
                    Catch ex As Exception
                        ' A serialization failure sends an empty string instead of aborting the
                        ' login object.
                        objCliente.ListaAgendasConfig = ""
                    End Try

                End If
            End If


            Return True

        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies the login result locally. It updates the SMS API key (Doctors 2019 only, key longer
    ''' than 10 characters), reloads INI variables and sets the CALROLIA authentication dates. It
    ''' then stores TipoCliente and today's date (yyyyMMdd) in doctors.cfg. Any exception is
    ''' swallowed, so later steps are skipped silently.
    ''' </summary>
    Public Sub AtualizaDadosAposAutenticacaoCALROLIA(ObjCliente As ServicosDoctors.ClasseCliente)
        If ObjCliente Is Nothing Then Exit Sub
        Try
            If Globals.IsDoctors2019() AndAlso ObjCliente.UsaSMS AndAlso ObjCliente.SmsApiKey.Length > 10 Then
                Globals.SetSMSApiKey(ObjCliente.SmsApiKey)
                AnotarEvento("Atualizado dados de contrato SMS")
            End If
            Globals.UpdateINIVariables()

            ' A year above 1900 counts as a real authentication. Otherwise the date is reset to
            ' 01/01/0001 and the next relogin is scheduled with
            ' SetDataHoraProximoReloginPeriodo(True).
            If ObjCliente.DataHoraUltimaAutenticacaoCalrolia.Year > 1900 Then
                Globals.DataHoraUltimaAutenticacaoCALROLIA = ObjCliente.DataHoraUltimaAutenticacaoCalrolia
                'Salva a data de proximo relogin
                Globals.SetDataHoraProximoReloginPeriodo(False)
            Else
                Globals.DataHoraUltimaAutenticacaoCALROLIA = New DateTime(1, 1, 1, 0, 0, 0) ' Sem autenticacao CALROLIA= reinicia pra primeira data
                Globals.SetDataHoraProximoReloginPeriodo(True)
            End If

            CfgDoctors.Configuracao.TipoCliente = ObjCliente.TipoCliente
            CfgDoctors.Configuracao.DataUltimoLoginDorreVex = Now.ToString("yyyyMMdd")
            CfgDoctors.SalvarConfiguracao(Globals.DiretorioSistema & "\doctors.cfg")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads a file and returns its bytes, optionally ZIP-compressed. Tamanho then holds the
    ''' returned length, which is the compressed size when Compactar is True. Read errors set
    ''' HouveErro and MensagemErro and return Nothing.
    ''' </summary>
    Private Function ObtemArquivoDisco(ByVal Arquivo As String, ByRef Tamanho As Integer, ByVal Compactar As Boolean) As Byte()
        ' The path is uppercased before the replace, so the @DIRETORIOSISTEMA token matches in any
        ' letter case.
        Arquivo = Arquivo.ToUpper
        Arquivo = Arquivo.Replace("@DIRETORIOSISTEMA", DiretorioSistema)
        ' A path starting with "\" is taken as relative to DiretorioSistema and must exist, or
        ' Nothing is returned without setting HouveErro. Other paths are read as given.
        If Arquivo.Substring(0, 1) = "\" Then
            Arquivo = DiretorioSistema & Arquivo
            If Not File.Exists(Arquivo) Then Return Nothing
        End If
        Try
            Dim conteudo() As Byte = System.IO.File.ReadAllBytes(Arquivo)
            If Compactar Then conteudo = ZIPCompressByteArray(conteudo)
            Tamanho = conteudo.Length
            Return conteudo
        Catch
            HouveErro = True
            MensagemErro = "Erro ao ler arquivo: " & Arquivo
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' When both dimensions are nonzero, the image is re-encoded as a JPEG thumbnail of exactly
    ''' that size. If either dimension is 0, the file bytes are returned unchanged. Errors set
    ''' HouveErro and MensagemErro and return Nothing.
    ''' </summary>
    Private Function ObtemArquivoImagemDisco(ByVal Arquivo As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByRef Tamanho As Integer) As Byte()
        Arquivo = Replace(Arquivo, "@DIRETORIOSISTEMA", DiretorioSistema, Compare:=CompareMethod.Text)
        Try
            Dim conteudo() As Byte = Nothing
            If LarguraImagem <> 0 And AlturaImagem <> 0 Then
                Using img As Image = Image.FromFile(Path.GetFullPath(Arquivo))
                    If Not img Is Nothing Then
                        Dim ms As New MemoryStream
                        Dim m As Image = img.GetThumbnailImage(LarguraImagem, AlturaImagem, Nothing, Nothing)
                        m.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                        ms.Close()
                        conteudo = ms.ToArray
                        ms.Dispose()
                        Tamanho = conteudo.Length
                    End If
                End Using
            Else
                conteudo = System.IO.File.ReadAllBytes(Arquivo)
                Tamanho = conteudo.Length
            End If
            Return conteudo
        Catch
            HouveErro = True
            MensagemErro = "Erro ao ler arquivo: " & Arquivo
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' A name without a comma returns one image. A comma-separated list returns all images joined
    ''' by the UTF-8 tag "&lt;IMG&gt;". Each name is resolved inside DADOS\IMAGENS through
    ''' CaminhoNaPastaImagens.
    ''' </summary>
    Private Function ObtemImagemDoctors(ByVal Imagem As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByRef Tamanho As Integer) As Byte()

        If Imagem.IndexOf(",") = -1 Then
            Dim codImagem As Integer
            ' A purely numeric value is looked up as an image code and replaced by its stored file
            ' name. When no record or file name exists, the number itself is used as the file
            ' name.
            If Integer.TryParse(Imagem, codImagem) Then

                Dim ImgObj As CALROLIA.Model.mdlImagens = cmdHandlers.cmdImagem.getObjImagemByCodImagem(codImagem)
                If ImgObj IsNot Nothing Then
                    If ImgObj.NomeArquivo.Trim <> "" Then Imagem = ImgObj.NomeArquivo.Trim
                End If
            End If
            Dim CaminhoImagem As String = CaminhoNaPastaImagens(Imagem)
            If CaminhoImagem Is Nothing Then
                HouveErro = True
                MensagemErro = "Erro ao ler arquivo: " & Imagem
                Return Nothing
            End If
            Return ObtemArquivoImagemDisco(CaminhoImagem, LarguraImagem, AlturaImagem, Tamanho)
        Else
            Dim ArquivosInformados() As String
            ArquivosInformados = Imagem.Split(",")
            ' One slot per listed name. Slots whose path is rejected or whose file fails to load
            ' stay Nothing and add no bytes, though the separator after them is still written.
            Dim BFImagens(ArquivosInformados.Length - 1) As Object
            Dim CodImg As Integer
            Dim imgBytes As Byte()
            Dim Tam As Integer = 0
            Dim qtdeImagens As Integer = 0
            'Verifica a quantidade de arquivos das imagens e seus tamanhos
            For CodImg = 0 To ArquivosInformados.Length - 1
                Dim CaminhoItem As String = CaminhoNaPastaImagens(ArquivosInformados(CodImg))
                If CaminhoItem IsNot Nothing Then
                    BFImagens(CodImg) = ObtemArquivoImagemDisco(CaminhoItem, LarguraImagem, AlturaImagem, Tamanho)
                Else
                    BFImagens(CodImg) = Nothing
                End If
                If BFImagens(CodImg) IsNot Nothing Then
                    Tam += CType(BFImagens(CodImg), Byte()).Length
                    qtdeImagens += 1
                End If
            Next
            Dim a As Integer = 0
            Dim c As Integer
            'Adiciona o tamanho da tag de separação de imagem
            imgBytes = System.Text.Encoding.UTF8.GetBytes("<IMG>")
            ' Sized for the image bytes plus one separator between each pair of names. With images
            ' of 100 and 200 bytes, the first goes to offsets 0–99, "<IMG>" to 100–104 and the
            ' second to 105–304.
            Dim buffer(Tam + (imgBytes.Length * (ArquivosInformados.Length - 1))) As Byte
            For i = 0 To ArquivosInformados.Length - 1
                If BFImagens(i) IsNot Nothing Then
                    c = CType(BFImagens(i), Byte()).Length
                    System.Array.Copy(BFImagens(i), 0, buffer, a, c)
                    a += c
                End If
                If i <> (ArquivosInformados.Length - 1) Then
                    System.Array.Copy(imgBytes, 0, buffer, a, imgBytes.Length)
                    a += imgBytes.Length
                End If
            Next
            Return buffer
        End If

    End Function

    ''' <summary>
    ''' Resolves Nome under DiretorioSistema\DADOS\IMAGENS and returns the full path, or Nothing
    ''' when the result lies outside that folder or cannot be resolved. For example, "..\x.jpg"
    ''' resolves to DADOS\x.jpg and is refused.
    ''' </summary>
    Private Function CaminhoNaPastaImagens(ByVal Nome As String) As String
        Try
            Dim Pasta As String = DiretorioSistema & "\DADOS\IMAGENS\"
            ' The base ends in exactly one separator, so a sibling folder such as IMAGENS2 does
            ' not pass the StartsWith test.
            Dim Base As String = Path.GetFullPath(Pasta).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim Caminho As String = Path.GetFullPath(Pasta & Nome)
            If Not Caminho.StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return Caminho
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the patient's main record photo. Returns Nothing when the patient is missing, the
    ''' query fails or temfoto is not "S".
    ''' </summary>
    Private Function ObtemImagemPrincipalFichaDoctors(ByVal CodPaciente As Integer,
                                                      ByVal LarguraImagem As Integer,
                                                      ByVal AlturaImagem As Integer,
                                                      ByRef Tamanho As Integer) As Byte()
        Dim cmd As New BtrvCommand("select temfoto,fotoficha from paciente where codpaciente=" & CodPaciente.ToString, Cn)
        Dim da As New BtrvDataAdapter(cmd)
        Dim dtb As New DataTable
        Try
            da.Fill(dtb)
        Catch ex As Exception

        End Try
        cmd.Dispose()
        ' A failed query leaves the table empty, which falls into this same Nothing return.
        If dtb.Rows.Count = 0 OrElse dtb.Rows(0)("temfoto") <> "S" Then
            Return Nothing
        End If

        Dim FotoFicha As Integer = CType(dtb.Rows(0)("fotoficha"), Integer)
        Dim DirDados As String = DiretorioSistema & "\DADOS"
        Dim Arquivo As String

        Try
            ' Codes of up to 6 digits use a zero-padded name plus a 2-digit photo number. Code
            ' 1234 with FotoFicha 5 gives DADOS\FOTOS\4\00123405.JPG, where the subfolder is the
            ' code's last digit. Longer codes use "-" plus 3 digits, so 1234567 with 12 gives
            ' FOTOS\7\1234567-012.JPG.
            If CodPaciente.ToString.Length <= 6 Then
                If FotoFicha = 0 Or FotoFicha > 99 Then
                    ' With FotoFicha 0 or out of range, Dir returns the first file matching the
                    ' code pattern. If nothing matches, Dir returns "", the path ends at the
                    ' folder and the read fails inside ObtemArquivoImagemDisco.
                    Arquivo = DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & Dir(DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & Format(CodPaciente, "000000") & "*.JPG")
                Else
                    Arquivo = DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & Format(CodPaciente, "000000") & Format(FotoFicha, "00") & ".JPG"
                End If
            Else
                If FotoFicha = 0 Or FotoFicha > 999 Then
                    Arquivo = DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & Dir(DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & CodPaciente.ToString & "*.JPG")
                Else
                    Arquivo = DirDados & "\FOTOS\" & UString.Right(CodPaciente.ToString, 1) & "\" & CodPaciente.ToString & "-" & Format(FotoFicha, "000") & ".JPG"
                End If
            End If
            Return ObtemArquivoImagemDisco(Arquivo, LarguraImagem, AlturaImagem, Tamanho)
        Catch
            Return Nothing
        End Try

    End Function

End Class
