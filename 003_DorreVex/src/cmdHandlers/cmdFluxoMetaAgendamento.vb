' Handles WhatsApp webhook events for a scheduling bot. ExecutaTarefaDorreVex picks a handler by
' task command: TrataMensagemComAgendamento greets a patient who already has a booking, and
' TrataWebhookMETA carries an ongoing or new conversation forward. Both read the message JSON,
' check DOCTORS.INI switches and reply through cmdMetaOficial. Conversation state is stored per
' phone in the FLUXOZAP table as attribute/value rows, loaded into a mdlZapAtendimentoAnterior,
' and rewritten by GravaUltimoFluxoProcessado after each step that advances. Apart from the
' '#0001#' and '#0002#' booking menus, the next step comes from fluxozap.ini: ProcessaArquivoFluxo
' runs the steps numbered after the stored code and stops at the first one that waits for a reply.
' The sender account, status fields and table handles are Shared, so every task in the process
' reads and changes the same values.
Namespace cmdHandlers
Public Class cmdFluxoMetaAgendamento
    Private Const cRetornoString = 0
    Private Const cRetornoByteArray = 1
    Private Const cRetornoDataSet = 2
    Private Const cpPacienteFone = "PacienteFone"
    Private Const cpUltimoFluxoCodigo = "UltimoFluxoCodigo"
    Private Const cpUltimoFluxoKeyWord = "UltimoFluxoKeyWord"
    Private Const cpUltimoFluxoMensagem = "UltimoFluxoMensagem"
    Private Const cpCodUltimaMensagem = "CodUltimaMensagem"
    Private Const cpPacienteNome = "PacienteNome"
    Private Const cpPacienteCPF = "PacienteCPF"
    Private Const cpPacienteConvenio = "PacienteConvenio"
    Private Const cpPacienteCodFicha = "PacienteCodFicha"
    Private Const cpPacienteMatricula = "PacienteMatricula"
    Private Const cpPacienteUltimaMensagem = "PacienteUltimaMensagem"
    Private Const cpAgendaEscolhida = "AgendaEscolhida"
    Private Const cpCodAgendamento = "CodAgendamento"
    Private Const cAgendaStringHorarioBloqueado As String = "XXXX    HORÁRIO NÃO DISPONÍVEL   XXXX"
    Private Const cAgendaStringHorarioReservado As String = "XXXX HORÁRIO RESERVADO WHATSAPP XXXX"

    'Outras CONSTANTES

    Private Shared ultimoFluxoCodigo As Integer
    Private Shared ultimoFluxoKeyWord As String
    Private Shared ultimoFluxoMensagem As String

    '''''''''''''''''''''''''''''''''Variaveis Publicas''''''''''''''''''''''''''''''''''''''''''
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    Private DoctorsINI As String
    Private AgendasINI As String
    Private DtHoraUltimoProcessamento As Date
    Private DtHoraUltimoINICheck As Date
    Private ApiKey As String

    ''''''''''''''''''''''''''''''''''''''''Variaveis Privadas''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared dddPadrao As String
    ''' <summary>
    ''' Shared for the life of the process. GetRemetentePadrao fills it once.
    ''' </summary>
    Private Shared remetentePadrao As String
    Private NomeFantasiaSMS As String
    Public LastError As Integer
    Public LastErrorDescription As String
    Private cmd As New Global.PribeVio.BtrvCommand("", Principal.Cn)
    ''' <summary>
    ''' Shared access to the FLUXOZAP table. AbreArquivos creates it the first time it is needed and
    ''' reopens the table. Its CreateNewObject event is answered by dbFluxoZap_CreateNewObject with
    ''' a new row object.
    ''' </summary>
    Public Shared WithEvents dbFluxoZap As DoctorsOffice.Util.ClasseDataAccess
    ''' <summary>
    ''' The CreateNewObject handler for this field also supplies a ClasseORMFluxoZap row object.
    ''' </summary>
    Public Shared WithEvents dbConvenio As DoctorsOffice.Util.ClasseDataAccess
    ''' <summary>
    ''' These paths are computed once, when the class is first used, from Principal.DiretorioSistema
    ''' as it is at that moment. The flow script therefore always comes from
    ''' &lt;system&gt;\DADOS\fluxozap.ini for the life of the process.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    Private Shared PathIniTestesDb As String = DiretorioDadosPublico & "\dbTestesFluxoZap.ini"
    Private Shared PathArquivoFluxoPadrao As String = DiretorioDadosPublico & "\" + "fluxozap.ini"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared colFluxoZap As Collection
    ''' <summary>
    ''' Shared row buffer. GetByFilter loads a match into it and Delete removes the row it holds.
    ''' GravaUltimoFluxoProcessado replaces it with a new object for every attribute it inserts, so
    ''' its contents only mean something right after one of those calls.
    ''' </summary>
    Public Shared ormFluxoZap As DoctorsOffice.Util.Orms.ClasseORMFluxoZap
    ''' <summary>
    ''' Reset at the start of each task together with AnotarDiario and _atualizarAgendasOnline, so a
    ''' value left by one task does not carry into the next.
    ''' </summary>
    Public Shared MsgParaDiario As String
    Public Shared AnotarDiario As Boolean
    Private Shared _atualizarAgendasOnline As Boolean

    ''' <summary>
    ''' Entry point for DorreVex tasks. Parametros is split on ';', and the handlers take the
    ''' webhook JSON from position 1. Every path returns Nothing. The outcome is reported through
    ''' LastEventHadError, LastEventDescription and the debug log.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()
        ' The thread culture is set before any work starts, so the ToString("G") timestamps, Now
        ' and the date text stored in the state all follow Globals.BrCultureInfo, whatever culture
        ' the worker thread started with.
        Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo
        ' The status fields are cleared before the null check, so a Nothing task still leaves
        ' LastEventHadError False and LastEventDescription empty.
        LastEventDescription = String.Empty
        LastEventHadError = False
        MsgParaDiario = String.Empty
        AnotarDiario = False
        _atualizarAgendasOnline = False
        Dim retErro As String

        If Tarefa Is Nothing Then Return Nothing

        ' Both handlers read the webhook JSON from position 1 and need at least three positions.
        ' TrataMensagemComAgendamento also parses position 2 as the agenda JSON. Position 0 is not
        ' read by either handler.
        Dim vetParam As String() = Tarefa.Parametros.Split(";")
        ' A ';' inside the webhook JSON (e.g. in the patient's text) splits it too: the parts between
        ' the first and the last ';' are joined back into position 1.
        If vetParam.Length > 3 Then vetParam = {vetParam(0), String.Join(";", vetParam, 1, vetParam.Length - 2), vetParam(vetParam.Length - 1)}

        Try

            ' A command other than the two below returns Nothing without setting
            ' LastEventHadError, so an unknown command leaves no trace in the status fields.
            Select Case Tarefa.Comando
                Case "MENSAGEM_RECEBIDA"
                    Dim msgRetornoWEBHOOK As String = ""
                    ' A False result is only logged in debug mode. TrataWebhookMETA also returns
                    ' False on many paths that did their job, for example right after sending the
                    ' booking buttons, so False here does not by itself mean the patient got no
                    ' answer.
                    If Not (TrataWebhookMETA(vetParam, msgRetornoWEBHOOK)) Then
                        If Globals.IsModoDebug Then _
                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Execução Tarefa DorreVex - " + msgRetornoWEBHOOK)
                    End If

                Case "MENSAGEM_RECEBIDA_COM_AGENDAMENTO"
                    Dim msgRetornoWEBHOOK As String = ""
                    ' TrataMensagemComAgendamento also reports False for status callbacks and for
                    ' agendas that do not use the bot, so this log collects both errors and events
                    ' that were simply ignored.
                    If Not (TrataMensagemComAgendamento(vetParam, msgRetornoWEBHOOK)) Then
                        If Globals.IsModoDebug Then _
                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Execução Tarefa DorreVex - " + msgRetornoWEBHOOK)
                    End If

                Case Else
                    Return Nothing
            End Select

        Catch ex As Exception
            ' An exception from either handler ends up here. The message goes to the Shared status
            ' fields, the debug log is written, and the function still returns Nothing.
            LastEventHadError = True
            LastEventDescription = ex.Message
            If Globals.IsModoDebug Then _
                utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Execução Tarefa DorreVex - " + ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Opens the conversation for a patient who already has a booking. It parses the message JSON
    ''' in position 1 and the agenda JSON (CODAGENDAMENTO, NOMEAGENDA) in position 2, and runs the
    ''' same version and switch checks as TrataWebhookMETA. It hands status callbacks to
    ''' GravaRoutesWHK, then looks up the booking and sends a greeting. With configured buttons the
    ''' greeting is interactive and the state becomes '#0001#'; otherwise it is plain text and the
    ''' state becomes '2003'. In both cases 'code;agenda' is kept in FluxoUltimoKeyWord for the next
    ''' reply.
    ''' </summary>
    Public Shared Function TrataMensagemComAgendamento(ByVal vetParametros As String(), ByRef erro As String) As Boolean
        Dim msgErro As String = ""
        Dim returnValue As Boolean = True
        Dim obUltimoFluxoProcessado As New mdlZapAtendimentoAnterior
        Dim dtUtimoAt As New DataTable
        Dim CodAgendamento As String = vetParametros(1).Trim()
        Dim agendaJson As New Newtonsoft.Json.Linq.JObject
        Dim obMensagemAtual As New Newtonsoft.Json.Linq.JObject
        Dim nomePaciente As String
        ' Both JSON texts are parsed before the Try. Malformed JSON, or a missing position 2,
        ' raises straight out to ExecutaTarefaDorreVex's Catch instead of reaching the length and
        ' null checks below.
        obMensagemAtual = Newtonsoft.Json.Linq.JObject.Parse(vetParametros(1))
        agendaJson = Newtonsoft.Json.Linq.JObject.Parse(vetParametros(2))
        Dim md As String
        Dim vetCpos As New List(Of String)
        Dim CodAgentamento As String = ""
        Dim NomeAgenda As String = ""
        Dim consulta As String = ""

        Try
            If vetParametros.Length < 3 Then Return False
            If obMensagemAtual Is Nothing Then Return False

            ' Only the part before the first '.' of UltimaVersaoExecutada is compared. For example
            ' '12.3.1' gives 12 and passes, and '11.9' gives 11 and is rejected. A value without
            ' '.' is parsed whole. An empty or non-numeric value makes Integer.Parse throw, and
            ' the Catch turns that into erro.
            Dim versaoDoctors As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Instalacao", "UltimaVersaoExecutada").Trim
            Dim vetVersao As String() = IIf(versaoDoctors.Contains("."), versaoDoctors.Split("."), Nothing)
            If (vetVersao IsNot Nothing) Then versaoDoctors = vetVersao(0)
            If Integer.Parse(versaoDoctors) < 12 Then
                Dim strErro As String = "Erro versão Do Doctors local!"
                LastEventHadError = True
                LastEventDescription = strErro
                If Globals.IsModoDebug Then _
                   utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", DateAndTime.Now.ToString("G") + " - Versão Doctors - " + msgErro)

                Return False
            End If
            ' Both switches must match exactly after trimming: USA_META must be '1' and the
            ' general BOTUsaBotAgendamento must be '-1'. Any other value, including an empty one,
            ' stops here with LastEventHadError set.
            Dim phoneMeta As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "METAOFICIAL", "USA_META").ToString.Trim
            Dim contaAgte As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTUsaBotAgendamento").ToString.Trim


            If Not phoneMeta = "1" Then
                Dim strErro As String = "Bot não configurado para Meta."
                LastEventHadError = True
                LastEventDescription = strErro
                msgErro = strErro
                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Configuração do Bot - " + msgErro)
                Return False
            End If
            If Not contaAgte = "-1" Then
                Dim strErro As String = "Bot de Agendamento não está habilitado."
                LastEventHadError = True
                LastEventDescription = strErro
                msgErro = strErro
                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Configuração do Bot - " + msgErro)

                Return False
            End If

            ' The phone and text come from messages[0], and the ChatID comes from statuses[0]. A
            ' delivery-status callback therefore has an empty Fone and text, and a normal message
            ' has no ChatID.
            Dim Fone As String = getFoneByJson(obMensagemAtual)
            Dim TextoResposta As String = GetTextoResposta(obMensagemAtual)
            Dim WAMID As String = GetWAMID(obMensagemAtual)
            Dim ChatID As String = GetChatID(obMensagemAtual)
            ''''''''''''START MANAGEMENT'''''''''''''''
            Dim strStatus As String = GetStatusMSG(obMensagemAtual)

            Dim ultimoAtendimento As String
            ''''''''''''END MANAGEMENT''''''''''''''
            ApagaDadosFluxoByFone(Fone)
            '''''''''''Verificando o status do envio
            If TextoResposta.ToString.Trim = "" Then
                If ((obMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0]")) IsNot Nothing) Then

                    If strStatus = "" Then
                        strStatus = GetStatusMSG(obMensagemAtual)
                    End If

                    If (WAMID = "") Then
                        WAMID = CType(obMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].id"), String)

                    End If
                    ' strStatus holds the single upper-case letter produced by GetStatusMSG, so a
                    ' failed delivery arrives here as 'F' and a sent one as 'S'.
                    If strStatus = "failed" Or strStatus = "F" Then
                        '''''''''''Gravando no routesWHK
                        GravaRoutesWHK(WAMID, ChatID, obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, strStatus)
                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Statuses Messages - " + msgErro)
                    ElseIf strStatus = "S" Or strStatus = "send" Then
                        GravaRoutesWHK(WAMID, ChatID, obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, strStatus)

                    End If
                End If

                Return False
            End If
            '''''''''''FINALIZANDO A MANAGEMENT'''''''''

            If Not GetRemetentePadrao(msgErro) Then
                erro = MontaErroJson(1, msgErro)
                Return False
            End If

            Dim Destino As String = Fone

            'encontrar o código da agenda escolhida
            Dim bc As New Global.PribeVio.BtrvCommand("", Principal.Cn)
            Dim agendaEscolhidaObj As New CALROLIA.Model.mdlAgendaMedica
            Dim EnviarConfirmacaoAgendam As String = ""
            Dim dadosAgte As String = ""
            Dim MsgSMS As String = ""

            'Carregando o especialista
            If agendaJson.SelectToken("CODAGENDAMENTO") IsNot Nothing Then CodAgentamento = agendaJson.SelectToken("CODAGENDAMENTO").ToString.Trim
            If agendaJson.SelectToken("NOMEAGENDA") IsNot Nothing Then NomeAgenda = agendaJson.SelectToken("NOMEAGENDA").ToString.Trim

            ' Example: code '154' and agenda 'CARDIO' give '154;CARDIO'. TrataWebhookMETA later
            ' splits this in state '#0001#' into codAgendamento and keyword.
            dadosAgte = CodAgentamento + ";" + NomeAgenda

            ' The agenda's own section in agendas.ini must also have BOTUsaBotAgendamento equal to
            ' '-1'. Otherwise the event is only logged and dropped, after the phone's stored state
            ' was already deleted above.
            EnviarConfirmacaoAgendam = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", NomeAgenda, "BOTUsaBotAgendamento").Trim

            If Not (EnviarConfirmacaoAgendam = "-1") Then
                If Globals.IsModoDebug Then _
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Agenda não usa Bot - " + NomeAgenda)
                Return False
            End If

            Dim remotoContaID As String = remetentePadrao
            ' metaPhoneID is the phone-number ID that cmdMetaOficial maps to the default account.
            ' phoneNumberID is the business number the webhook reports as the receiver, read from
            ' metadata.phone_number_id.
            Dim metaPhoneID As String = cmdMetaOficial.getPhoneID(remetentePadrao)
            Dim phoneNumberID As String = getPhoneIDMessageByJson(obMensagemAtual)
            nomePaciente = ""
            Dim cpf As String = ""
            Dim dtNasc As String = ""


            ' When the event arrived on a business number other than the default account's,
            ' replies go out from the agenda's BOTUsuarioContaResponsavel. Only this reply uses
            ' that account; the Shared remetentePadrao is left as it is.
            If Not (phoneNumberID = metaPhoneID) Then
                Dim contaResponsavel As String = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", NomeAgenda, "BOTUsuarioContaResponsavel").ToUpper.Trim
                remotoContaID = contaResponsavel
            End If

            ' The state is cleared again just before the lookup. From here on, the only state this
            ' phone can have is what GravaUltimoFluxoProcessado writes at the end of this method.
            ApagaDadosFluxoByFone(Fone)
            '''''''''Verificar se já há agendamento marcado
            agendaEscolhidaObj = cmdAgendaMedica.getObjByCodAgendamento(Convert.ToInt32(CodAgentamento), NomeAgenda.ToUpper, bc)
            Dim tipoAgendamento As Integer

            If agendaEscolhidaObj IsNot Nothing Then
                nomePaciente = agendaEscolhidaObj.NomePaciente.ToString.Trim

                ' These '#CPF=' and '#DTNASCIMENTO=' lines are the ones GravaAgendamento writes.
                ' Example: '#DTNASCIMENTO=d\r\n#CPF=c\r\n' split on CR gives '#DTNASCIMENTO=d',
                ' '\n#CPF=c' and '\n'; the Trim after Replace removes the leading LF. An
                ' observation without CRLF is not parsed at all.
                If agendaEscolhidaObj.Observacao IsNot Nothing Then
                    If agendaEscolhidaObj.Observacao.Contains(vbCrLf) Then
                        Dim vetOBS As String() = agendaEscolhidaObj.Observacao.Split(vbCr)
                        For Each s As String In vetOBS
                            If s.ToUpper.Contains("#CPF=") Then cpf = s.Replace("#CPF=", "").Trim

                            If s.ToUpper.Contains("#DTNASCIMENTO=") Then dtNasc = s.Replace("#DTNASCIMENTO=", "").Trim

                        Next
                    End If
                End If

                ' The web type code picks the wording: 1 gives Consulta, 3 gives Retorno, 0 falls
                ' back on the raw Tipo letter 'R', and anything else gets the generic text.
                ' PacienteTipoAtendimentoEscolhido is saved with the state, and TrataWebhookMETA
                ' compares it with 'Retorno' in state '#0001#'.
                tipoAgendamento = cmdAgendaMedica.GetCodigoTipoAtendimentosWeb(agendaEscolhidaObj.Tipo)

                If tipoAgendamento = 1 Then
                    obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = "Consulta"
                    consulta = "uma Consulta marcada"
                ElseIf tipoAgendamento = 3 Then
                    obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = "Retorno"
                    consulta = "um Retorno marcado"
                ElseIf tipoAgendamento = 0 Then
                    If agendaEscolhidaObj.Tipo = "R" Then
                        obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = "Retorno"
                        consulta = "um Retorno marcado"
                    Else
                        consulta = "um Agendamento marcado"
                    End If
                Else
                    consulta = "um Agendamento marcado"
                End If
                ' The leading ';' gives the text an empty first segment, like the other button
                ' texts in this class. The agenda name is title-cased, for example 'CARDIOLOGIA'
                ' becomes 'Cardiologia'. An empty NomeAgenda makes NomeAgenda(0) throw, and the
                ' Catch handles it.
                md = ";Olá! Identificamos que você já possui " + consulta + " com " + Char.ToUpper(NomeAgenda(0)) + NomeAgenda.Substring(1).ToLower + " no dia " + agendaEscolhidaObj.Data + " às " + agendaEscolhidaObj.Hora + ". Deseja falar sobre este agendamento?"
            Else
                md = ";Olá! Identificamos que você já possui um agendamento com " + Char.ToUpper(NomeAgenda(0)) + NomeAgenda.Substring(1).ToLower + ". Deseja falar sobre este agendamento?"
            End If

            vetCpos = New List(Of String)
            ' VerificaConfigAtendente returns the button captions configured for this agenda, or
            ' Nothing. Nothing sends the plain-text greeting below instead of buttons.
            vetCpos = utilBots.VerificaConfigAtendente(NomeAgenda, md, "M")


            If vetCpos IsNot Nothing Then
                '---------------------ENVIO DO BOTÃO INTERATIVO MENU -----------------
                If cmdMetaOficial.EnviarBotoesInterativos(Destino, md, vetCpos, remotoContaID, erro) Then
                    ' '#0001#' is one of the states TrataWebhookMETA handles before the flow file:
                    ' the patient's next '1', '2' or '3' is read against the greeting just sent.
                    obUltimoFluxoProcessado.FluxoUltimoCodigo = "#0001#"
                    obUltimoFluxoProcessado.PacienteNome = nomePaciente
                    obUltimoFluxoProcessado.PacienteCPF = cpf
                    obUltimoFluxoProcessado.PacienteDtNascimento = dtNasc
                    obUltimoFluxoProcessado.FluxoUltimoKeyWord = dadosAgte
                    obUltimoFluxoProcessado.FluxoUltimaMensagemEnviada = md
                    obUltimoFluxoProcessado.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoFluxoProcessado.FluxoUltimaListaEnviada = ""
                    obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
                    GravaUltimoFluxoProcessado(Fone, obUltimoFluxoProcessado)

                Else
                    Return False
                End If

            Else
                '''''''''''''''''''''''''ENVIO DA MENSAGEM FOLLOW UP A PARTIR DA GUIA ABERTA'''''''''''''''''''''''''''''
                MsgSMS = md
                ' The plain-text greeting stores the numeric code '2003'. The next message within
                ' the time window then resumes the flow file only at steps numbered above 2003,
                ' not at a '#' menu.
                If cmdMetaOficial.EnviarMensagem_TextoLivre(Destino, MsgSMS, remotoContaID, erro) Then
                    obUltimoFluxoProcessado.FluxoUltimoCodigo = "2003"
                    obUltimoFluxoProcessado.PacienteNome = nomePaciente
                    obUltimoFluxoProcessado.PacienteCPF = cpf
                    obUltimoFluxoProcessado.PacienteDtNascimento = dtNasc
                    obUltimoFluxoProcessado.FluxoUltimoKeyWord = dadosAgte
                    obUltimoFluxoProcessado.FluxoUltimaMensagemEnviada = MsgSMS
                    obUltimoFluxoProcessado.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoFluxoProcessado.FluxoUltimaListaEnviada = ""
                    obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
                    GravaUltimoFluxoProcessado(Fone, obUltimoFluxoProcessado)


                End If
            End If
        Catch ex As Exception

            ' Any exception after the parse, such as a non-numeric booking code or a failed
            ' lookup, is returned to the caller in erro.
            erro = ex.Message.ToString
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Handles one incoming event in a new or ongoing conversation. After the version and switch
    ''' checks it loads the phone's stored state and serves the '#0001#' and '#0002#' booking menus
    ''' directly. It then decides whether the conversation is new (the 12-hour rule), handles
    ''' REINICIAR, NOVO, '0' and status callbacks, and validates the reply against the attribute the
    ''' last step asked for. Finally it hands over to ProcessaArquivoFluxo. It returns True only
    ''' after the flow file ran; many handled paths return False after replying.
    ''' </summary>
    Public Shared Function TrataWebhookMETA(ByVal vetParametros As String(), ByRef erro As String) As Boolean
        Dim msgErro As String = ""
        Dim isNewAtendimento As Boolean = True
        ' This is the same version gate as in TrataMensagemComAgendamento, but it sits outside any
        ' Try here, so an unparsable version throws to ExecutaTarefaDorreVex's Catch.
        Dim versaoDoctors As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Instalacao", "UltimaVersaoExecutada").Trim
        Dim vetVersao As String() = IIf(versaoDoctors.Contains("."), versaoDoctors.Split("."), Nothing)
        If (vetVersao IsNot Nothing) Then versaoDoctors = vetVersao(0)
        If Integer.Parse(versaoDoctors) < 12 Then
            Dim strErro As String = "Erro versão Do Doctors local!"
            LastEventHadError = True
            LastEventDescription = strErro
            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", DateAndTime.Now.ToString("G") + " - Versão Doctors - " + msgErro)

            Return False
        End If


        Dim phoneMeta As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "METAOFICIAL", "USA_META").ToString.Trim
        Dim contaAgte As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTUsaBotAgendamento").ToString.Trim

        If Not phoneMeta = "1" Then
            Dim strErro As String = "Bot não configurado para Meta."
            LastEventHadError = True
            LastEventDescription = strErro
            msgErro = strErro
            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Configuração do Bot - " + msgErro)
            Return False
        End If
        If Not contaAgte = "-1" Then
            Dim strErro As String = "Bot de Agendamento não está habilitado."
            LastEventHadError = True
            LastEventDescription = strErro
            msgErro = strErro
            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Configuração do Bot - " + msgErro)

            Return False
        End If

        ' The length is checked only after the INI gates. Position 2 must exist, even though only
        ' position 1 is read in this method.
        If vetParametros.Length < 3 Then Return False

        Dim obUltimoFluxoProcessado As New mdlZapAtendimentoAnterior
        Dim dtUtimoAt As New DataTable
        Dim msgDoUsuario As String = vetParametros(1).Trim()

        Dim obMensagemAtual As New Newtonsoft.Json.Linq.JObject

        ' Invalid JSON throws out of this method, because no Try surrounds the parse.
        obMensagemAtual = Newtonsoft.Json.Linq.JObject.Parse(vetParametros(1))

        If obMensagemAtual Is Nothing Then Return False

        Dim Fone As String = getFoneByJson(obMensagemAtual)
        Dim TextoResposta As String = GetTextoResposta(obMensagemAtual)
        Dim WAMID As String = GetWAMID(obMensagemAtual)
        Dim ChatID As String = GetChatID(obMensagemAtual)
        Dim strStatus As String = GetStatusMSG(obMensagemAtual)

        If Not GetRemetentePadrao(msgErro) Then
            erro = MontaErroJson(1, msgErro)
            Return False
        End If

        ' GetAtendimentoAnterior loads the stored rows for Fone into obUltimoFluxoProcessado and
        ' dtUtimoAt. A False result stops processing and puts a JSON-style error in erro.
        If False = utilBots.GetAtendimentoAnterior(Fone, obUltimoFluxoProcessado, dtUtimoAt, msgErro) Then
            erro = MontaErroJson(1, msgErro)
            Return False
        End If

        ' The Else branch at the end of this block handles a state object that came back as
        ' Nothing and starts a fresh one.
        If obUltimoFluxoProcessado IsNot Nothing Then
            obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
            Dim processo As String = ""

            If Not (String.IsNullOrEmpty(obUltimoFluxoProcessado?.FluxoUltimoCodigo)) Then
                processo = obUltimoFluxoProcessado.FluxoUltimoCodigo.Trim()
            End If

            ' Codes wrapped in '#' are the booking menus written by TrataMensagemComAgendamento
            ' and by this Select. Numeric codes come from flow-file steps and bypass it.
            If processo.Contains("#") Then
                Select Case processo
                    ' This is the reply to the greeting. '1' sends the Confirmar/Cancelar/Remarcar
                    ' buttons and moves to '#0002#'. '2' clears the state and sends a redirect
                    ' notice. '3' sends the attendant's WhatsApp link. Any other reply asks again
                    ' and keeps the state.
                    Case "#0001#"
                        Dim vet As String()
                        Dim keyword As String
                        Dim codAgendamento As String
                        'Verificar se o agendamento será confirmado ou cancelado
                        If obUltimoFluxoProcessado.FluxoUltimoKeyWord.Contains(";") Then
                            vet = obUltimoFluxoProcessado.FluxoUltimoKeyWord.Split(";")
                            codAgendamento = vet(0).Trim
                            keyword = vet(1).Trim
                        Else
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro dados agendamento Confirmação")
                            Return False
                        End If

                        If Not (TextoResposta Is Nothing) Then
                            If Not (TextoResposta = "") Then
                                ' GetTextoResposta has already trimmed the value, which is either
                                ' the typed text or the id of the chosen button or list row.
                                ' Either form is compared with '1', '2' and '3'.
                                If TextoResposta.ToString.Trim = "1" Then
                                    'Se for um retorno, a keyword leva a marca RETORNO
                                    If obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = "Retorno" Then
                                        ' Example: keyword 'CARDIO' becomes 'CARDIO;RETORNO'.
                                        ' SendBotoesAgendamento then leaves out the Remarcar
                                        ' button, and the stored keyword becomes
                                        ' '154;CARDIO;RETORNO'.
                                        keyword = keyword + ";RETORNO"
                                    End If

                                    If SendBotoesAgendamento(Fone, keyword, codAgendamento, erro) Then
                                        obUltimoFluxoProcessado.FluxoUltimoCodigo = "#0002#"
                                        obUltimoFluxoProcessado.FluxoUltimoKeyWord = codAgendamento + ";" + keyword
                                        obUltimoFluxoProcessado.FluxoUltimaMensagemEnviada = "Botões de Agendamento"
                                        obUltimoFluxoProcessado.setDataHoraUltimaEntregaDorreVex(Now)
                                        obUltimoFluxoProcessado.FluxoUltimaListaEnviada = ""
                                        obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
                                        GravaUltimoFluxoProcessado(Fone, obUltimoFluxoProcessado)
                                        ' False is returned even though the buttons were sent, so
                                        ' the flow file is not scanned for this message and the
                                        ' caller only writes a debug log line.
                                        Return False
                                    Else
                                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Envio botões confirmação - " + DateAndTime.Now.ToString("G") + msgErro)
                                    End If
                                ElseIf TextoResposta.ToString = "2" Then
                                    ' For '2' the stored state is deleted first, so the next
                                    ' message from this phone finds no previous flow. Processing
                                    ' of this message then continues below the Select with the
                                    ' state still held in memory.
                                    ApagaDadosFluxoByFone(Fone)
                                    If SendMensagemSimples(Fone, "Estamos redirecionado você", erro) Then
                                        isNewAtendimento = True
                                    Else
                                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Encaminhar fluxo - " + DateAndTime.Now.ToString("G") + msgErro)
                                    End If

                                ElseIf TextoResposta.ToString = "3" Then
                                    'Enviar o link da clínica para contato via WhatsApp
                                    Dim foneAtendente As String = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", keyword, "BOTFoneAtendente").Trim
                                    ' keyword is the agenda name and selects the agendas.ini
                                    ' section. BOTFoneAtendente is appended to the link text
                                    ' exactly as read.
                                    Dim msgDirecionandoClinica As String
                                    msgDirecionandoClinica = "Olá!" + vbCrLf + "Para falar com a clínica clique no link abaixo e veja qual opção te atende melhor:" + vbCrLf + _
                                                             "📲 WhatsApp: https://api.whatsapp.com/send?phone=" + foneAtendente

                                    If Not (SendMensagemSimples(Fone, msgDirecionandoClinica, erro)) Then
                                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + msgErro)
                                    Else
                                        '----------------Registrar no Ultimo Fluxo
                                        obUltimoFluxoProcessado.FluxoUltimoCodigo = "2003"
                                        ' The phone moves to the numeric state '2003', so its next
                                        ' message goes to the flow file instead of back into this
                                        ' menu.
                                        obUltimoFluxoProcessado.FluxoUltimoKeyWord = codAgendamento + ";" + keyword
                                        obUltimoFluxoProcessado.FluxoUltimaMensagemEnviada = msgDirecionandoClinica
                                        obUltimoFluxoProcessado.setDataHoraUltimaEntregaDorreVex(Now)
                                        obUltimoFluxoProcessado.FluxoUltimaListaEnviada = ""
                                        obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
                                        GravaUltimoFluxoProcessado(Fone, obUltimoFluxoProcessado)
                                    End If

                                Else
                                    ' An unrecognised reply gets a hint and the stored state stays
                                    ' '#0001#', so the patient can simply answer again.
                                    If Not (SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite o número correspondente a sua escolha⚠️", erro)) Then
                                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + msgErro)
                                    End If
                                    Return False
                                End If
                            End If
                        End If

                    ' This is the reply to the booking buttons: '1' confirms, '2' cancels and '3'
                    ' reopens the flow to rebook. Each goes through
                    ' AtualizarAgendamentoViaWhatsApp, which refuses a booking already confirmed
                    ' or cancelled and says so with a fixed text that is matched below.
                    Case "#0002#"
                        If Not (TextoResposta Is Nothing) Then
                            If Not (TextoResposta = "") Then
                                Dim vet As String()
                                Dim keyword As String
                                Dim codAgendamento As String
                                'Verificar se o agendamento será confirmado ou cancelado
                                If obUltimoFluxoProcessado.FluxoUltimoKeyWord.Contains(";") Then
                                    ' For a Retorno the keyword reads 'code;agenda;RETORNO'.
                                    ' vet(1) is the agenda name and the suffix in vet(2) is
                                    ' dropped, so every later call gets the plain agenda.
                                    vet = obUltimoFluxoProcessado.FluxoUltimoKeyWord.Split(";")
                                    codAgendamento = vet(0).Trim
                                    keyword = vet(1).Trim
                                Else
                                    If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro dados agendamento Confirmação-BOTÕES")
                                    Return False
                                End If

                                Dim msgEnviadaSimNao As String = ""
                                If TextoResposta = "1" Then
                                    If AtualizarAgendamentoViaWhatsApp(codAgendamento, keyword, "confirmar", msgErro) Then
                                        msgEnviadaSimNao = "✅ Seu agendamento na agenda " + keyword + " foi confirmado com sucesso! ✅"
                                        If Not (SendMensagemSimples(Fone, msgEnviadaSimNao, erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If
                                        Return False
                                    ElseIf msgErro = "Agendamento já Confirmado ou Cancelado." Then
                                        msgEnviadaSimNao = "✅ Seu agendamento na agenda " + keyword + " já foi confirmado anteriormente! ✅"
                                        If Not (SendMensagemSimples(Fone, msgEnviadaSimNao, erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If
                                        Return False
                                    Else
                                        If Not (SendMensagemSimples(Fone, "⚠️Houve um problema ao confirmar seu agendamento. Favor entrar em contato com a clínica⚠️", erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If

                                    End If

                                ElseIf TextoResposta = "2" Then
                                    ' For a cancellation AtualizarAgendamentoViaWhatsApp either
                                    ' deletes the booking or updates it, depending on
                                    ' SMSExcluirAgendamentoCancelado for that agenda.
                                    If AtualizarAgendamentoViaWhatsApp(codAgendamento, keyword, "cancelar", msgErro) Then
                                        msgEnviadaSimNao = "✅ Seu agendamento na agenda " + keyword + " foi cancelado! ✅"
                                        If Not (SendMensagemSimples(Fone, msgEnviadaSimNao, erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If
                                        Return False
                                    ElseIf msgErro = "Agendamento já Confirmado ou Cancelado." Then
                                        msgEnviadaSimNao = "✅ Seu agendamento na agenda " + keyword + " já foi cancelado anteriormente! ✅"
                                        If Not (SendMensagemSimples(Fone, msgEnviadaSimNao, erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If
                                        Return False
                                    Else
                                        If Not (SendMensagemSimples(Fone, "⚠️Houve um problema ao confirmar seu agendamento. Favor entrar em contato com a clínica⚠️", erro)) Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                        End If
                                    End If

                                ElseIf TextoResposta = "3" Then
                                    'Continuar o fluxo para remarcar, deixando a KeyWord apenas com o nome da agenda
                                    '''''''''VOLTANDO FLUXO PARA REMARCAR'''''''''
                                    ApagaDadosFluxoByFone(Fone)
                                    ' For '3' the state is deleted first. The call then loads the
                                    ' booking's patient data into obUltimoFluxoProcessado, and the
                                    ' state is saved at flow code 1300 with the agenda name as
                                    ' keyword. The next message therefore resumes the flow file at
                                    ' steps above 1300, where the '0' command is also accepted.
                                    If AtualizarAgendamentoViaWhatsApp(codAgendamento, keyword, "remarcar", msgErro, obUltimoFluxoProcessado) Then
                                        obUltimoFluxoProcessado.FluxoUltimoCodigo = "1300"
                                        obUltimoFluxoProcessado.FluxoUltimoKeyWord = keyword
                                        obUltimoFluxoProcessado.FluxoUltimaMensagemEnviada = "Selecione ou digite o número do médico para o atendimento, ou 0 para voltar ao início do menu."
                                        obUltimoFluxoProcessado.setDataHoraUltimaEntregaDorreVex(Now)
                                        obUltimoFluxoProcessado.FluxoUltimaListaEnviada = ""

                                        obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
                                        GravaUltimoFluxoProcessado(Fone, obUltimoFluxoProcessado)
                                        isNewAtendimento = False
                                        If Not (SendMensagemSimples(Fone, "Estamos redirecionado você ao Bot de atendimento. Envie uma mensagem pra continuar!", erro)) Then
                                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Encaminhar fluxo - " + DateAndTime.Now.ToString("G") + msgErro)
                                        End If
                                    Else

                                        ' The rebooking is refused for a booking that was already
                                        ' confirmed or cancelled, and the patient is told it was
                                        ' already changed.
                                        If msgErro = "Agendamento já Confirmado ou Cancelado." Then
                                            msgEnviadaSimNao = "✅ Seu agendamento na agenda " + keyword + " já foi alterado anteriormente! ✅"
                                            If Not (SendMensagemSimples(Fone, msgEnviadaSimNao, erro)) Then
                                                utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                            End If
                                            Return False
                                        Else
                                            If Not (SendMensagemSimples(Fone, "⚠️Houve um problema ao remarcar seu agendamento. Favor entrar em contato com a clínica⚠️", erro)) Then
                                                utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, msgErro, "")
                                            End If
                                        End If
                                    End If
                                Else

                                    ' Any reply other than '1', '2' or '3' gets a hint. The state
                                    ' is not rewritten, so '#0002#' still applies to the next
                                    ' message.
                                    If Not (SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite o número correspondente a sua escolha⚠️", erro)) Then
                                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + msgErro)
                                    End If
                                End If
                            End If
                        End If
                    Case Else

                End Select
            End If


            '''''''''''''''VERIFICANDO SE HÁ FLUXO ANTERIOR''''''''''''''
            '''''''''''ANALISE DO HORÁRIO COM O ULTIMO ENVIO
            If Not (obUltimoFluxoProcessado.getUltimoFluxoCodigo > 0) Then
                isNewAtendimento = True
            Else
                '''''''''''''''''''VERIFICAR O FLUXO QUE ANTECEDE O ATENDIMENTO COM A CARÊNCIA DE 12 HORAS
                If (System.DateTime.Now.Subtract(obUltimoFluxoProcessado.getDataHoraUltimaEntregaDorreVex).TotalHours > 12 Or System.DateTime.Now.Day.ToString <> obUltimoFluxoProcessado.getDataHoraUltimaEntregaDorreVex.Day.ToString) Then
                    If obUltimoFluxoProcessado.getUltimoFluxoCodigo > 1171 Then 'Começando atendimento novo
                        ' After this call the conversation is not treated as new, so
                        ' ProcessaArquivoFluxo compares step codes with whatever code the call
                        ' left in the object.
                        utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoFluxoProcessado)

                        isNewAtendimento = False
                    Else
                        isNewAtendimento = True

                    End If
                Else
                    ' Inside the window, a known phone with a positive stored code continues where
                    ' it stopped.
                    If Not Fone = "" And obUltimoFluxoProcessado.getUltimoFluxoCodigo > 0 Then
                        'Já há atendimento anterior, deve-se continuar ele
                        isNewAtendimento = False
                    Else
                        isNewAtendimento = True

                    End If
                End If
            End If
        Else
            ' No stored state: a fresh object is created and the reply text read again, so the
            ' flow file starts from its first step.
            isNewAtendimento = True

            obUltimoFluxoProcessado = New mdlZapAtendimentoAnterior
            obUltimoFluxoProcessado.JsonMensagemAtual = obMensagemAtual
            TextoResposta = GetTextoResposta(obMensagemAtual)
        End If

        '''''''''''''''''CASO ENTRE UMA NOVA SOLICITAÇÃO ENCERRANDO UM ATENDIMENTO RECENTE''''''''''''''
        If TextoResposta.ToUpper.Trim = "REINICIAR" Then
            If Not (obUltimoFluxoProcessado.getUltimoFluxoCodigo = 2002) Then
                Dim strMsg As String = ("⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️")

                If Not (SendMensagemSimples(Fone, strMsg, msgErro)) Then
                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Resposta REINICIAR", cmdEnvioWpps.LastErrorCode, msgErro, "")
                End If
                Return False
            End If

        End If

        ' In state 2002, NOVO restarts the flow when BOTPermitirMarcarVariosAgendamentos is '-1'
        ' or '1'. In other states the word is not intercepted here.
        If TextoResposta.ToUpper.Trim = "NOVO" Then
            If obUltimoFluxoProcessado.getUltimoFluxoCodigo = 2002 Then
                Dim Mais_um_agendamento As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirMarcarVariosAgendamentos", "").Trim
                If Mais_um_agendamento = "-1" Or Mais_um_agendamento = "1" Then
                    utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoFluxoProcessado)

                    isNewAtendimento = False

                Else
                    Dim strMsg As String = ("⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️")
                    If Not (SendMensagemSimples(Fone, strMsg, msgErro)) Then
                        utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Resposta NOVO", cmdEnvioWpps.LastErrorCode, msgErro, "")
                    End If
                    Return False
                End If
            End If
        End If

        ' This is reached both by delivery-status callbacks and by message types without readable
        ' text. Only the first kind can reach GravaRoutesWHK, and both return False.
        If TextoResposta.ToString.Trim = "" Then
            If ((obMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0]")) IsNot Nothing) Then

                If strStatus = "" Then
                    strStatus = GetStatusMSG(obMensagemAtual)
                End If

                If (WAMID = "") Then
                    WAMID = CType(obMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].id"), String)

                End If

                If strStatus = "failed" Or strStatus = "F" Then
                    '''''''''''Gravando no routesWHK
                    GravaRoutesWHK(WAMID, ChatID, obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, strStatus)
                    If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Statuses Messages - " + msgErro)
                ElseIf strStatus = "S" Or strStatus = "send" Then
                    GravaRoutesWHK(WAMID, ChatID, obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, strStatus)

                End If
            End If

            Return False
        End If

        ' '0' goes back to the start only while the stored code lies strictly between 1171 and
        ' 1360, for example 1300 after a rebooking, and only when BOTPermitirVoltarOpcoes is '-1'
        ' or '1'. With a code outside that range, '0' is an ordinary reply.
        If (TextoResposta.ToUpper.Trim() = "0") AndAlso (obUltimoFluxoProcessado.getUltimoFluxoCodigo < 1360 And obUltimoFluxoProcessado.getUltimoFluxoCodigo > 1171) Then
            'Opção para voltar ao menu inicial
            Dim menu As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirVoltarOpcoes", "").Trim
            If menu = "-1" Or menu = "1" Then
                utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoFluxoProcessado)
                isNewAtendimento = False
            Else
                Dim strMsg As String = ("⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️")
                If Not (SendMensagemSimples(Fone, strMsg, msgErro)) Then
                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoFluxoProcessado.getUltimoFluxoCodigo.ToString, "Resposta VOLTAR", cmdEnvioWpps.LastErrorCode, msgErro, "")
                End If
                Return False
            End If
        End If

        'Verificando se não é uma nova entrada, para gravar a resposta esperada pelo fluxo anterior.
        If Not isNewAtendimento AndAlso obUltimoFluxoProcessado.UltimoKeyWordFoiRead Then
            Dim atributoEsperadoUltimo As String = obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado
            Dim msgPacienteAtual As String = TextoResposta
            Dim vetCpos As New List(Of String)

            Dim cp As String
            ' For example '@PacienteCPF' becomes 'PACIENTECPF' and '$SimNao' becomes 'SIMNAO' for
            ' the Select. setValueByAtributo still receives the original name with its prefix.
            cp = atributoEsperadoUltimo.ToUpper.Trim.Replace("@", "").Replace("$", "")

            Select Case cp
                ' A yes/no answer is stored as typed. The later IF step with '$SIMNAO' reads the
                ' reply again and decides what counts as yes.
                Case "SIMNAO"
                    obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, msgPacienteAtual)

                Case "PACIENTECPF"
                    If utilGenerics.ValidaCPF(msgPacienteAtual) Then
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, msgPacienteAtual)
                    Else
                        'CPF inválido.
                        If Not SendMensagemSimples(Fone, "⚠️CPF inválido. Favor digitar um CPF válido⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta CPF Errado - " + msgErro)
                        End If
                        Return False
                    End If
                Case "PACIENTENOME"
                    If utilBots.ValidarNome(msgPacienteAtual) Then
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, msgPacienteAtual)
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Favor digitar nome e SOBRENOME sem caracteres especiais⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta SOBRENOME Errado - " + msgErro)
                        End If
                        Return False
                    End If

                Case "PACIENTEDTNASCIMENTO"
                    Dim vetDt As String()
                    'verificar se o formato de data é válido
                    If utilBots.ValidarDataNascimento(msgPacienteAtual) Then
                        ' Accepted dates written with dots are normalised to slashes, so
                        ' 'dd.mm.aaaa' is stored as 'dd/mm/aaaa'.
                        msgPacienteAtual = msgPacienteAtual.Replace(".", "/")
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, msgPacienteAtual)
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Data inválida, favor digitar uma data válida! Exemplo: 02/09/1945 ou 02.09.1945", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta DtNascimento Errado - " + msgErro)
                        End If
                        Return False
                    End If

                Case "TIPOATEND"
                    ' IsNumeric and ValidarListaRecebidaUsuario check the reply against the option
                    ' pairs saved with the last READLIST step. What gets stored is the value
                    ' paired with that number, not the number the patient typed.
                    If IsNumeric(msgPacienteAtual) AndAlso utilBots.ValidarListaRecebidaUsuario(msgPacienteAtual, obUltimoFluxoProcessado) Then
                        Dim tpAt As String = obUltimoFluxoProcessado.GetValueFromKeyValuePair(msgPacienteAtual)
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, tpAt)
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite apenas o número correspondente a sua escolha⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta TIPOATEND Errado - " + msgErro)
                        End If
                        Return False
                    End If

                Case "CONVENIO"
                    Dim convInt As Integer = 0
                    ' The paired value can be a code or a name. A numeric value is used directly,
                    ' and a name is mapped to a code by getCodConvenioByName. The result is stored
                    ' as text only after the reply passes validation.
                    Dim conv As String = obUltimoFluxoProcessado.GetValueFromKeyValuePair(msgPacienteAtual)
                    If Not Integer.TryParse(conv, convInt) Then
                        convInt = utilBots.getCodConvenioByName(conv)
                    End If

                    If IsNumeric(msgPacienteAtual) AndAlso utilBots.ValidarListaRecebidaUsuario(msgPacienteAtual, obUltimoFluxoProcessado) Then
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, convInt.ToString)
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite apenas o número correspondente a sua escolha⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta CONVENIO Errado - " + msgErro)
                        End If
                        Return False
                    End If

                Case "ESPECIALIDADE"
                    Dim cbo As Integer = 0
                    Dim EspecCBOvalue As String = obUltimoFluxoProcessado.GetValueFromKeyValuePair(msgPacienteAtual)

                    ' When the paired value is not numeric, the code is looked up from the
                    ' patient's typed text, not from the paired value.
                    If Not Integer.TryParse(EspecCBOvalue, cbo) Then
                        cbo = utilBots.getCodCBOByName(msgPacienteAtual.Trim)
                    End If

                    If IsNumeric(msgPacienteAtual) AndAlso utilBots.ValidarListaRecebidaUsuario(msgPacienteAtual, obUltimoFluxoProcessado) Then
                        ''Analisando se a especialidade tem restrição de idade
                        If cbo = 225124 Or cbo = 225180 Then
                            Dim idadePaciente As Integer = obUltimoFluxoProcessado.GetIdadePaciente()


                            If (cbo = 225124) And (idadePaciente > 18) Then
                                'Maior que 18 anos
                                SendMensagemSimples(Fone, "⚠️Idade superior à 18 anos, digite 0(zero) para voltar ao início do atendimento.⚠️", erro)
                                Return False
                            ElseIf (cbo = 225180) And (idadePaciente < 60) Then
                                'Menor que 60 anos
                                If Not (SendMensagemSimples(Fone, "⚠️Idade inferior à 60 anos, digite 0(zero) para voltar ao início do atendimento.⚠️", erro)) Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta ESPECIALIDADE Errado -  - " + msgErro)
                                End If

                                Return False
                            End If
                        End If
                        obUltimoFluxoProcessado.setValueByAtributo(obUltimoFluxoProcessado.FluxoUltimoAtributoEsperado, cbo.ToString)
                    Else
                        'Formato inválido.
                        SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite apenas o número correspondente a sua escolha⚠️", erro)
                        Return False
                    End If

                Case "MEDICO"

                    If IsNumeric(msgPacienteAtual) AndAlso utilBots.ValidarListaRecebidaUsuario(msgPacienteAtual, obUltimoFluxoProcessado) Then
                        Dim nomemed As String = obUltimoFluxoProcessado.GetValueFromKeyValuePair(msgPacienteAtual)
                        Dim nomeMedicoLimpo As String = LimpaNomeMedico(nomemed)
                        ' The chosen name is cleaned first, for example 'Dra. X - Clínica' becomes
                        ' 'X', and the agenda is looked up by that cleaned name. Both the MEDICO
                        ' and the AGENDA attributes are stored, the agenda upper-cased.
                        Dim AgendaEscolhida As DoctorsOffice.Util.AgendamentoOnline.AgOnlineResumido = utilBots.GetAgendaNomeByMedico(nomeMedicoLimpo)
                        Dim Agenda As String = AgendaEscolhida.AgendaNome.ToUpper

                        obUltimoFluxoProcessado.setValueByAtributo("MEDICO", nomeMedicoLimpo)
                        obUltimoFluxoProcessado.setValueByAtributo("AGENDA", Agenda)
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite apenas o número correspondente a sua escolha⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + msgErro)
                        End If
                        Return False
                    End If

                Case "HORARIO"
                    If IsNumeric(msgPacienteAtual) AndAlso utilBots.ValidarListaRecebidaUsuario(msgPacienteAtual, obUltimoFluxoProcessado) Then
                        Dim horario As String = obUltimoFluxoProcessado.GetValueFromKeyValuePair(msgPacienteAtual)
                        Dim vigencia As String = ""
                        ' The slot text is split on spaces and needs at least four words. Example:
                        ' 'Seg dd/mm/aaaa às 14:30h' gives dtAgenda 'dd/mm/aaaa' and hora '14:30'.
                        ' With fewer words both stay Nothing. Unlike the other cases, the values
                        ' are set on the properties directly rather than through
                        ' setValueByAtributo.
                        Dim vet As String() = horario.Split(" "c)
                        Dim dtAgenda As String
                        Dim hora As String
                        If vet.Length >= 4 Then
                            Dim diasemana As String = vet(0).Trim
                            dtAgenda = vet(1).Trim
                            hora = vet(3).Replace("h", "").Trim
                        End If
                        obUltimoFluxoProcessado.PacienteUltimaDataEscolhida = dtAgenda
                        obUltimoFluxoProcessado.PacienteUltimoHorarioEscolhido = hora
                    Else
                        'Formato inválido.
                        If Not SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite apenas o número correspondente a sua escolha⚠️", erro) Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Resposta HORÁRIO Errado - " + msgErro)
                        End If
                        Return False
                    End If
            End Select
        End If


        '''''''''''''''BASEADO NA LEITURA DO ARQUIVO DE FLUXO

        If Not (ProcessaArquivoFluxo(Fone, isNewAtendimento, obUltimoFluxoProcessado, erro, obMensagemAtual)) Then
            LastEventHadError = True
            LastEventDescription = erro

            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - ProcessaArquivoFluxo - " + msgErro)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the sender's number from messages[0].from, or "" when the event carries no message,
    ''' as with a status callback.
    ''' </summary>
    Private Shared Function getFoneByJson(ByVal obJson As Newtonsoft.Json.Linq.JObject) As String
        Dim obMsg As Newtonsoft.Json.Linq.JObject = getMessageByJson(obJson)
        If obMsg Is Nothing Then Return ""

        Try
            If (obMsg.SelectToken("from")) IsNot Nothing Then

                Dim token As Newtonsoft.Json.Linq.JToken = obMsg.SelectToken("from")
                Return token.ToString.Trim
            End If

        Catch ex As Exception
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Returns the first message object of the first change, or Nothing for events without
    ''' messages. Every other reader in this class goes through it or through the same
    ''' entry[0].changes[0].value path.
    ''' </summary>
    Private Shared Function getMessageByJson(ByVal obJson As Newtonsoft.Json.Linq.JObject) As Newtonsoft.Json.Linq.JObject
        Try
            If (obJson.SelectToken("entry[0].changes[0].value.messages[0]")) IsNot Nothing Then
                Return obJson.SelectToken("entry[0].changes[0].value.messages[0]")
            Else
                Return Nothing
            End If

        Catch ex As Exception

            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Returns the ID of the business number that received the event. TrataMensagemComAgendamento
    ''' compares it with the default account's ID to pick the reply account.
    ''' </summary>
    Private Shared Function getPhoneIDMessageByJson(ByVal obJson As Newtonsoft.Json.Linq.JObject) As String
        Try
            If (obJson.SelectToken("entry[0].changes[0].value.metadata.phone_number_id")) IsNot Nothing Then
                Dim obRetorno As Newtonsoft.Json.Linq.JToken = obJson.SelectToken("entry[0].changes[0].value.metadata.phone_number_id")
                Return obRetorno.ToString.Trim
            Else
                Return Nothing
            End If

        Catch ex As Exception

            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Returns the upper-cased first letter of statuses[0].status, for example 'delivered' gives
    ''' 'D' and 'read' gives 'R'. It returns "" when there is no status entry. An empty status
    ''' string makes Substring throw, which is caught and also gives "".
    ''' </summary>
    Private Shared Function GetStatusMSG(ByVal JsonMensagemAtual As Newtonsoft.Json.Linq.JObject) As String
        Dim strRetorno As String = ""
        Dim obJson As Newtonsoft.Json.Linq.JObject

        If (JsonMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0]")) Is Nothing Then
            Return ""
        End If

        Try
            If (JsonMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].status")) IsNot Nothing Then
                strRetorno = JsonMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].status").ToString.Trim.Substring(0, 1).ToUpper
            End If

        Catch ex As Exception

            strRetorno = ""

        End Try

        Return strRetorno

    End Function
    ''' <summary>
    ''' Checks the text body first, then the id of a list reply, then the id of a button reply. Any
    ''' other message type, such as media, gives "", and the callers treat that like a status event.
    ''' </summary>
    Private Shared Function GetTextoResposta(ByVal JsonMensagemAtual As Newtonsoft.Json.Linq.JObject) As String
        Dim obMsg As Newtonsoft.Json.Linq.JObject = getMessageByJson(JsonMensagemAtual)
        Dim strRetorno As String = ""

        If obMsg Is Nothing Then Return ""

        Try
            If obMsg.SelectToken("text.body") IsNot Nothing Then
                strRetorno = obMsg.SelectToken("text.body").ToString.Trim
            ElseIf obMsg.SelectToken("interactive.list_reply.id") IsNot Nothing Then
                strRetorno = obMsg.SelectToken("interactive.list_reply.id").ToString.Trim
            ElseIf obMsg.SelectToken("interactive.button_reply.id") IsNot Nothing Then
                strRetorno = obMsg.SelectToken("interactive.button_reply.id").ToString.Trim

            Else
                strRetorno = ""
            End If

        Catch ex As Exception

            strRetorno = ""

        End Try

        Return strRetorno

    End Function
    ''' <summary>
    ''' Returns the message id from messages[0], or "" when the event has no message. The status
    ''' handling above then reads the id from statuses[0] instead.
    ''' </summary>
    Private Shared Function GetWAMID(ByVal JsonMensagemAtual As Newtonsoft.Json.Linq.JObject) As String
        Dim obJson As Newtonsoft.Json.Linq.JObject = getMessageByJson(JsonMensagemAtual)
        If obJson Is Nothing Then Return ""

        Try
            If (obJson.SelectToken("id")) IsNot Nothing Then
                Dim obRetorno As Newtonsoft.Json.Linq.JToken = obJson.SelectToken("id")
                Return obRetorno.ToString.Trim
            Else
                Return Nothing
            End If

        Catch ex As Exception

            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Only status callbacks carry recipient_id, so ChatID is Nothing for ordinary messages and is
    ''' used only when a status is recorded.
    ''' </summary>
    Private Shared Function GetChatID(ByVal JsonMensagemAtual As Newtonsoft.Json.Linq.JObject) As String
        Try
            If JsonMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].recipient_id") IsNot Nothing Then
                Dim obRetorno As Newtonsoft.Json.Linq.JToken = JsonMensagemAtual.SelectToken("entry[0].changes[0].value.statuses[0].recipient_id")
                Return obRetorno.ToString.Trim
            Else
                Return Nothing
            End If

        Catch ex As Exception

            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Fills the Shared remetentePadrao from BOTUsuarioContaResponsavel. In VB a Nothing string
    ''' compares equal to "", so the first call always fills it.
    ''' </summary>
    Private Shared Function GetRemetentePadrao(ByRef erro As String) As Boolean
        Try
            Dim contaResponsavel As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTUsuarioContaResponsavel", "").Trim
            If Not (contaResponsavel = "") AndAlso Not (contaResponsavel Is Nothing) Then
                ' '<GERAL>' sets 'COMUMUSR' on every call. Any other value is taken only while the
                ' field is still empty, so later calls keep the first account read in this
                ' process.
                If contaResponsavel = "<GERAL>" Then
                    remetentePadrao = "COMUMUSR"
                End If
                If remetentePadrao = "" Then remetentePadrao = contaResponsavel.ToString.Trim
                Return True
            Else
                ' erro is appended to, not replaced, so text already in it is kept in front.
                erro += " - GetRemetentePadrao"
                Return False
            End If
        Catch ex As Exception
            erro = ex.Message.ToString
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the flow script fluxozap.ini, read as ISO-8859-1, for one incoming message. Each
    ''' non-blank line not starting with ';' has the form 'code;instruction;parameters[;expected
    ''' attribute[;options[;attributes]]]'. A line runs when the conversation is new or its numeric
    ''' code is higher than the stored last code, and the scan stops after a step that waits for a
    ''' reply or fails. IF steps set a jump target, and lines are skipped until the one with that
    ''' code. A failing step ends the scan but still returns True with erro set; False comes only
    ''' from a missing file or an exception.
    ''' </summary>
    Public Shared Function ProcessaArquivoFluxo(ByVal Fone As String, ByVal isNewAtendimento As Boolean, ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior, ByRef erro As String, ByVal objMensagemAtual As Newtonsoft.Json.Linq.JObject) As Boolean
        Dim PathArquivoFluxoParaAbrir As String = PathArquivoFluxoPadrao
        Dim ComandoFluxo As String = ""
        Dim ProximoCodigoFluxo As String = "0"
        Dim KeyWord As String = ""
        Dim Mensagem As String = ""
        Dim vetFluxo As String()
        Dim msgErroEtapa As String = ""
        Dim ExigeResposta As Boolean = False
        Dim fluxoAnteriorDesvioCodigo As Integer = 0

        If Not System.IO.File.Exists(PathArquivoFluxoParaAbrir) Then 'Fluxo inválido
            erro = MontaErroJson(1, "Arquivo de fluxo nao encontrado")
            Return False
        End If

        Using strm As New IO.StreamReader(PathArquivoFluxoParaAbrir, System.Text.Encoding.GetEncoding("ISO-8859-1"))

            Try
                Dim linha As String
                While Not strm.EndOfStream
                    linha = strm.ReadLine()
                    If linha Is Nothing Then Continue While
                    If linha.ToString.Trim.Length = 0 Then Continue While

                    ' A line whose first non-blank character is ';' is a comment in the script.
                    If (linha.ToString.Trim.Substring(0, 1) = ";") Then Continue While

                    ' A line with fewer than three ';'-separated fields throws on vetFluxo(2),
                    ' which ends the whole scan in the Catch below.
                    vetFluxo = linha.Split(";")

                    ComandoFluxo = vetFluxo(0).Trim
                    'Próximo Fluxo a ser executado
                    ProximoCodigoFluxo = utilBots.getCodigoFluxo(ComandoFluxo)

                    KeyWord = vetFluxo(1).Trim

                    Mensagem = vetFluxo(2).ToString.Trim

                    If (isNewAtendimento) Or ((ProximoCodigoFluxo > 0) AndAlso ProximoCodigoFluxo > obUltimoAtendimento.getUltimoFluxoCodigo()) Then

                        ' After an IF, DesviarPara holds the target code, and every later line is
                        ' skipped until the one with exactly that code. The file is read once from
                        ' top to bottom, so a target that does not appear further down makes the
                        ' rest of the file be skipped.
                        If fluxoAnteriorDesvioCodigo > 0 Then
                            If Not ProximoCodigoFluxo = fluxoAnteriorDesvioCodigo Then
                                Continue While
                            Else
                                fluxoAnteriorDesvioCodigo = 0
                            End If

                        End If

                        If Not ExecutaEtapaFluxo(vetFluxo, Fone, obUltimoAtendimento, ExigeResposta, erro, objMensagemAtual, fluxoAnteriorDesvioCodigo) Then
                            Dim strErro As String = erro + ":Erro ao executar Fluxo!"
                            Exit While
                        Else
                            ' From here on, later lines are compared with the code the step just
                            ' stored. For example, a WRITE at 1000 stores 1000, so the next line
                            ' at 1010 runs.
                            isNewAtendimento = False
                            If ExigeResposta Then
                                'A etapa exige resposta: sai para aguardar a resposta do paciente.
                                Exit While
                            End If
                        End If

                    Else
                        'Ler Prox Etapa, pois esta já foi lida e executada
                        Continue While
                    End If
                End While

                Return True


            Catch ex As Exception

                Dim msgErro As String = ex.Message.ToString + erro + ":Erro Arquivo Fluxo!"
                LastEventHadError = True
                LastEventDescription = msgErro
                Return False
            Finally
                strm.Close()


            End Try

        End Using

    End Function

    ''' <summary>
    ''' Runs one parsed flow line. Field 0 is the code, field 1 the instruction (WRITE, AGENDAR,
    ''' FIM, IF, READTEXT, READLIST or READBUTTON), field 2 its text or expression, and field 3 the
    ''' expected attribute, or the IF's 'true-false' jump codes. It sets EtapaExigeResposta for
    ''' steps that wait for the patient and DesviarPara for IF. When a step succeeds and sets
    ''' values, it becomes the stored last step and the whole state is saved; on failure msgErro is
    ''' copied to erro and False is returned.
    ''' </summary>
    Private Shared Function ExecutaEtapaFluxo(ByVal vetEtapa As String(), ByVal Fone As String, ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior, ByRef EtapaExigeResposta As Boolean, ByRef erro As String, ByVal obMensagemAtual As Newtonsoft.Json.Linq.JObject, ByRef DesviarPara As Integer) As Boolean
        Dim Codigo As String = vetEtapa(0).Trim
        Dim Instrucao As String = vetEtapa(1).Trim
        Dim Parametros As String = vetEtapa(2).Trim
        Dim AtributoEsperado As String
        Dim ListaOpcoesaSeEnviar As String
        Dim ListaAtributoSeSalvar As String

        Dim TextoCabecalhoLista As String
        Dim cpValor As String
        Dim settedValues As Boolean = False
        Dim retValue As Boolean = False
        Dim msgErro As String = ""
        Dim vetListaOpcoes As New List(Of String)
        Dim EstaTemAgendamento As Boolean = False

        EtapaExigeResposta = False

        ' Fields 3 to 5 are optional. When a field is absent its local stays Nothing, so an IF or
        ' READ line without field 3 throws when it uses AtributoEsperado.
        If Not vetEtapa.Length < 4 Then
            AtributoEsperado = vetEtapa(3).Trim
        End If
        If Not vetEtapa.Length < 5 Then
            ListaOpcoesaSeEnviar = vetEtapa(4).Trim
        End If
        If Not vetEtapa.Length < 6 Then
            ListaAtributoSeSalvar = vetEtapa(5).Trim
        End If


        Select Case Instrucao

            Case "WRITE"
                EtapaExigeResposta = False
                ' Macros starting with '@' in the text are expanded from the state, and only when
                ' the text contains '@'.
                If Parametros.Contains("@") Then
                    Parametros = utilBots.ReplaceMacros(Parametros, obUltimoAtendimento)

                End If
                '''Enviar a mensagem(Parametros)
                If SendMensagemSimples(Fone, Parametros, msgErro) Then
                    retValue = True
                    settedValues = True
                Else
                    If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Retorno de mensagem ao paciente - " + msgErro)
                    retValue = False
                    settedValues = False
                End If

            ' GravaAgendamento builds the record from the state and AgendarHorario writes it to
            ' the local agenda. Only after that is the online availability updated, and a failure
            ' there is only logged; it does not fail the step.
            Case "AGENDAR"
                Dim retInteger As Integer 'CodAgendamento
                Dim agenda As CALROLIA.Model.mdlAgendaMedica = New CALROLIA.Model.mdlAgendaMedica
                agenda = GravaAgendamento(obUltimoAtendimento)

                If agenda IsNot Nothing Then
                    'Gravar agendamento na agenda de acordo com o medico escolhido.
                    Dim agendaObj As CALROLIA.Model.mdlAgendaMedica = agenda

                    Dim msg As String = ""
                    If (cmdAgendaMedica.AgendarHorario(agendaObj, msg)) Then
                        'Atualizar dias disponíveis no banco de dados ONLINE
                        If Not utilBots.AtualizaAgendamento(agenda, msgErro, "AGENDAR") Then
                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro RAZIA - " + msgErro)
                        End If

                        retValue = True
                        settedValues = True
                    Else
                        Parametros = "⚠️Erro ao registrar o agendamento. Tente novamente mais tarde ou entre em contato com a clínica para mais informações⚠️"

                        If SendMensagemSimples(Fone, Parametros, msgErro) Then

                        Else
                            msgErro = obUltimoAtendimento.PacienteUltimaAgendaEscolhida

                            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro envio msg de erro ao registrar na agenda - " + msgErro)
                        End If
                        ' After a failed booking, msgErro, and so the erro passed back, holds
                        ' PacienteUltimaAgendaEscolhida, which names the agenda involved in the
                        ' log and for the caller.
                        msgErro = obUltimoAtendimento.PacienteUltimaAgendaEscolhida

                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro ao registrar na agenda - " + msgErro)

                        retValue = False
                        settedValues = False
                    End If

                Else
                    retValue = False
                    settedValues = False
                End If

            ' FIM succeeds once the closing message is sent, and its code is then stored, so later
            ' messages resume after it. The extra-booking hint is sent only for "-1", while the NOVO
            ' command in TrataWebhookMETA also accepts "1".
            Case "FIM"
                Parametros = "✅Tudo OK! Para mais informações entre em contato com: @DADOSCLINICA ."
                ' @DADOSCLINICA in the closing text is replaced with data taken from the state by
                ' ReplaceMacros.
                Parametros = utilBots.ReplaceMacros(Parametros, obUltimoAtendimento)

                If SendMensagemSimples(Fone, Parametros, msgErro) Then
                    retValue = True
                    settedValues = True
                    Dim Mais_um_agendamento As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirMarcarVariosAgendamentos", "").Trim
                    If Mais_um_agendamento = "-1" Then
                        Parametros = "🔁 Deseja agendar outro horário? Digite a palavra 'novo' (sem aspas simples)"

                        If SendMensagemSimples(Fone, Parametros, msgErro) Then

                        End If
                    End If
                Else


                End If


            ' The expression in field 2 is tested in one of three ways. With ' AND ' every '@'
            ' operand needs a stored value, and with ' OR ' one is enough. Otherwise the single
            ' '@' operand must be non-empty, or a '$SIMNAO' operand is matched against the
            ' patient's reply. An IF sets no values, so it is stored as the last step only through
            ' the CPF branch, which returns early.
            Case "IF"

                Dim ValorDoCampo As String = ""
                Dim vetIF As String()
                ' Field 3 'A-B' gives the jump codes, for example '1500-1600' gives AcaoSeTrue
                ' 1500 and AcaoSeFalse 1600. This runs before the Try, so a field without '-' or
                ' with non-numeric parts throws out to ProcessaArquivoFluxo.
                Dim vet As String() = AtributoEsperado.Split("-")
                Dim AcaoSeTrue As Integer = Convert.ToInt32(vet(0))
                Dim AcaoSeFalse As Integer = Convert.ToInt32(vet(1))
                Dim result As Boolean = True
                Dim ComOValorTrue As Boolean = False
                Dim ultimoFluxoCpfPaciente As String = ""
                Dim ultimoFluxoCodFicha As Integer = 0
                Dim ultimoFluxoNomePaciente As String = ""
                Dim ultimoFluxoDtNasc As String = ""
                Dim ultimoFluxoMatricula As String = ""
                Dim ultimoFluxoEmail As String = ""

                EtapaExigeResposta = False
                settedValues = False

                'O atributo esperado traz os desvios no formato "SeVerdadeiro-SeFalso"
                Try
                    If Parametros.ToUpper.Contains(" AND ") Then
                        ' An expression naming both @PACIENTECPF and @PACIENTECODFICHA is handled
                        ' specially. The current reply is taken as a CPF and looked up in guia
                        ' joined with paciente, first exactly as typed and then, when it has no
                        ' '.' or '-', with the mask added.
                        If Parametros.ToUpper.Contains("@PACIENTECPF") And Parametros.ToUpper.Contains("@PACIENTECODFICHA") Then

                            'Identificando paciente na guia pelo CPF
                            Dim sql As String
                            Dim dtUtimoAt As DataTable

                            result = False

                            ' @CPF is replaced by the reply with single quotes doubled, which
                            ' keeps the value inside the SQL string literal.
                            sql = "select CPF, CODPACIENTE, EMAIL, MATRICULA, NOME, DTNASCIMENTO from guia join paciente on paciente.codpaciente=guia.codpaciente where CPF='@CPF'"
                            ultimoFluxoCpfPaciente = GetTextoResposta(obMensagemAtual).Trim

                            If utilGenerics.ValidaCPF(ultimoFluxoCpfPaciente) Then
                                retValue = True

                                dtUtimoAt = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(sql.Replace("@CPF", ultimoFluxoCpfPaciente.Replace("'", "''")))

                                If Not dtUtimoAt Is Nothing AndAlso dtUtimoAt.Rows.Count > 0 Then
                                    If Integer.TryParse(dtUtimoAt.Rows(0)("CODPACIENTE").ToString.Trim, ultimoFluxoCodFicha) Then
                                        ultimoFluxoNomePaciente = dtUtimoAt.Rows(0)("NOME").ToString.Trim
                                        ' Only the first 10 characters of the birth date's text
                                        ' are kept, for example 'dd/MM/yyyy hh:mm:ss' becomes
                                        ' 'dd/MM/yyyy' under the thread culture. A shorter value
                                        ' throws, and the Catch fails the step.
                                        ultimoFluxoDtNasc = dtUtimoAt.Rows(0)("DTNASCIMENTO").ToString.Trim.Substring(0, 10)
                                        ultimoFluxoMatricula = dtUtimoAt.Rows(0)("MATRICULA").ToString.Trim
                                        ultimoFluxoEmail = dtUtimoAt.Rows(0)("EMAIL").ToString.Trim
                                        result = True
                                    End If

                                ElseIf Not (ultimoFluxoCpfPaciente.Contains(".") Or ultimoFluxoCpfPaciente.Contains("-")) Then
                                    'Não foi encontrado paciente pelo CPF sem máscara. Tenta com a máscara padrão
                                    ultimoFluxoCpfPaciente = Left(ultimoFluxoCpfPaciente, 3) + "." + _
                                                             Mid(ultimoFluxoCpfPaciente, 4, 3) + "." + _
                                                             Mid(ultimoFluxoCpfPaciente, 7, 3) + "-" + _
                                                             Global.ZenleTro.UString.Right(ultimoFluxoCpfPaciente, 2)

                                    ' Example: '12345678901' is tried again as '123.456.789-01'.
                                    dtUtimoAt = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(sql.Replace("@CPF", ultimoFluxoCpfPaciente.Replace("'", "''")))

                                    If Not dtUtimoAt Is Nothing AndAlso dtUtimoAt.Rows.Count > 0 Then
                                        If Integer.TryParse(dtUtimoAt.Rows(0)("CODPACIENTE").ToString.Trim, ultimoFluxoCodFicha) Then
                                            ultimoFluxoNomePaciente = dtUtimoAt.Rows(0)("NOME").ToString.Trim
                                            ultimoFluxoDtNasc = dtUtimoAt.Rows(0)("DTNASCIMENTO").ToString.Trim.Substring(0, 10)
                                            ultimoFluxoMatricula = dtUtimoAt.Rows(0)("MATRICULA").ToString.Trim
                                            ultimoFluxoEmail = dtUtimoAt.Rows(0)("EMAIL").ToString.Trim
                                            result = True
                                        End If

                                    End If
                                End If
                            End If

                            ' Only a patient who was found returns here. The state is stored at
                            ' this IF's code with the patient's data, and the jump goes to the
                            ' true target. An invalid or unknown CPF falls through to the generic
                            ' AND test below, which checks the attributes already stored instead.
                            If retValue AndAlso result Then
                                DesviarPara = IIf(result, AcaoSeTrue, AcaoSeFalse)

                                '-----------------ULTIMO FLUXO----------------------
                                obUltimoAtendimento.FluxoUltimoCodigo = Codigo
                                obUltimoAtendimento.FluxoUltimoKeyWord = Instrucao
                                obUltimoAtendimento.FluxoUltimaMensagemEnviada = Parametros
                                obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                                obUltimoAtendimento.PacienteCodFicha = ultimoFluxoCodFicha.ToString
                                obUltimoAtendimento.PacienteCPF = ultimoFluxoCpfPaciente
                                obUltimoAtendimento.PacienteNome = ultimoFluxoNomePaciente
                                obUltimoAtendimento.PacienteMatricula = ultimoFluxoMatricula
                                obUltimoAtendimento.PacienteDtNascimento = ultimoFluxoDtNasc

                                utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)

                                GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)

                                Return True
                            End If
                        End If

                        ''''''''Todos os campos do AND devem estar preenchidos
                        vetIF = Parametros.Split(" ")
                        ' The operands are the space-separated words starting with '@', and
                        ' connector words are passed over. Example: '@PACIENTENOME AND
                        ' @PACIENTECPF' is true only when both values are non-empty. A double
                        ' space produces an empty word, whose Substring(0, 1) throws and fails the
                        ' step.
                        For nx As Integer = 0 To vetIF.Length - 1
                            If vetIF(nx).ToString.Trim.Substring(0, 1) = "@" Then
                                ValorDoCampo = obUltimoAtendimento.getValueByAtributo(vetIF(nx))

                                If ValorDoCampo Is Nothing Then
                                    result = False
                                    Exit For
                                End If
                                If ValorDoCampo.Trim() = "" Then
                                    result = False
                                    Exit For
                                End If
                            ElseIf vetIF(nx).ToString.Trim.Substring(0, 1) = "$" Then
                            End If
                        Next
                        retValue = True
                        DesviarPara = IIf(result, AcaoSeTrue, AcaoSeFalse)

                    ElseIf Parametros.ToUpper.Contains(" OR ") Then
                        ''''''''Basta um dos campos do OR estar preenchido
                        vetIF = Parametros.Split(" ")
                        ' The loop stops at the first '@' operand with a non-blank value, and that
                        ' alone makes the jump go to the true target.
                        For nx As Integer = 0 To vetIF.Length - 1
                            If vetIF(nx).ToString.Trim.Substring(0, 1) = "@" Then
                                ValorDoCampo = obUltimoAtendimento.getValueByAtributo(vetIF(nx))

                                If Not ValorDoCampo Is Nothing Then
                                    If Not (ValorDoCampo.Trim() = "") Then
                                        ComOValorTrue = True
                                        Exit For
                                    End If
                                End If
                            ElseIf vetIF(nx).ToString.Trim.Substring(0, 1) = "$" Then
                            End If
                        Next

                        retValue = True
                        DesviarPara = IIf(ComOValorTrue, AcaoSeTrue, AcaoSeFalse)
                    Else 'Caso seja apenas uma expressão do IF
                        ' Here the whole trimmed parameter is one operand, so '@PACIENTECPF' is
                        ' looked up as a single attribute name.
                        result = False
                        If Parametros.ToString.Trim.Substring(0, 1) = "@" Then
                            ValorDoCampo = obUltimoAtendimento.getValueByAtributo(Parametros.ToString.Trim)

                            If Not ValorDoCampo Is Nothing Then
                                If Not (ValorDoCampo.Trim() = "") Then
                                    result = True
                                End If
                            End If
                        ElseIf Parametros.ToString.Trim.Substring(0, 1) = "$" Then
                            If Parametros.ToString.Trim.ToUpper.Contains("SIMNAO") Then
                                ''''''''AQUI SE FOR AFIRMAÇÃO POSITIVA RESULT=TRUE
                                ValorDoCampo = obUltimoAtendimento.GetTextoResposta()
                                If Not ValorDoCampo Is Nothing Then

                                    If ValorDoCampo.Trim.ToUpper.Contains("SIM") Or ValorDoCampo.Trim.ToUpper.Contains("1") Then
                                        result = True
                                        retValue = True
                                    ElseIf ValorDoCampo.Trim.ToUpper.Contains("NÃO") Or ValorDoCampo.Trim.ToUpper.Contains("NAO") Or ValorDoCampo.Trim.ToUpper.Contains("2") Then

                                        ' A 'no' ends the conversation only when the stored code
                                        ' is 1360, 1101 or 1160. In that case the phone's state is
                                        ' deleted and a closing message is sent.
                                        If obUltimoAtendimento.FluxoUltimoCodigo = "1360" Or obUltimoAtendimento.FluxoUltimoCodigo = "1101" Or obUltimoAtendimento.FluxoUltimoCodigo = "1160" Then
                                            ApagaDadosFluxoByFone(Fone)

                                            Parametros = "Agradecemos por entrar em contato. Seu atendimento será finalizado. Caso tenha mais dúvidas, estaremos à disposição."
                                            If SendMensagemSimples(Fone, Parametros, msgErro) Then
                                                retValue = False
                                                settedValues = False
                                            End If
                                        End If
                                    Else
                                        ' An answer that is neither yes nor no gets this hint, and
                                        ' result stays False, so the false target is set.
                                        Parametros = "Resposta inválida. Por favor, responda com SIM ou NÃO, ou 1 ou 2."
                                        If SendMensagemSimples(Fone, Parametros, msgErro) Then
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        If retValue Then
                            retValue = True


                            DesviarPara = IIf(result, AcaoSeTrue, AcaoSeFalse)
                        Else
                            DesviarPara = IIf(result, AcaoSeTrue, AcaoSeFalse)

                        End If
                    End If

                Catch ex As Exception
                    ' Any exception in the evaluation fails the step, and only the debug log keeps
                    ' the message.
                    msgErro = ex.Message

                    retValue = False
                    settedValues = False
                    If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro IF FLuxo - " + msgErro)
                End Try


            ' Marks the step as waiting, so ProcessaArquivoFluxo stops after it, and records
            ' AtributoEsperado, for example '@PACIENTECPF', as the attribute the next reply must
            ' fill in TrataWebhookMETA.
            Case "READTEXT"
                Dim chaveBD As String = AtributoEsperado.ToString.Trim.Replace("@", "").Replace("$", "")

                EtapaExigeResposta = True
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = AtributoEsperado.ToString.Trim
                If Parametros.Contains("@") Then
                    Parametros = utilBots.ReplaceMacros(Parametros, obUltimoAtendimento)

                End If


                '''Enviar a mensagem(Parametros)
                If SendMensagemSimples(Fone, Parametros, msgErro) Then
                    retValue = True
                    settedValues = True
                Else
                    If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Erro leitura texto do paciente - " + msgErro)
                End If

            ' Builds and sends the list for the attribute named in field 3. vetListaOpcoes holds
            ' the 'key:value' pairs saved with the state, and ValidarListaRecebidaUsuario and
            ' GetValueFromKeyValuePair use them when the reply comes back.
            Case "READLIST"
                Dim cpList As String
                Dim listaRetornada As List(Of String)
                Dim opcoes As List(Of String)
                EtapaExigeResposta = True
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = AtributoEsperado.ToString.Trim

                cpList = AtributoEsperado.ToString.Trim.Replace("@", "").Replace("$", "")

                TextoCabecalhoLista = ""
                cpValor = ""

                If Parametros.Contains("@") Then
                    Parametros = utilBots.ReplaceMacros(Parametros, obUltimoAtendimento)

                End If

                Select Case cpList
                    ' The header 'CONFIRMAÇÃO' makes SendMensagemComOpcoes send buttons instead of
                    ' a list. The saved pairs '1:1' and '2:2' map each answer number to itself.
                    Case "CONFIRMACAO"
                        opcoes = GetListaSimNao()
                        If Not (opcoes Is Nothing) AndAlso opcoes.Count > 0 Then
                            TextoCabecalhoLista = "CONFIRMAÇÃO"
                            cpValor = ";" + Parametros + "; Por favor, escolha uma das opções abaixo:"

                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True
                                'Gravar OpcoesLidas
                                vetListaOpcoes = New List(Of String)
                                vetListaOpcoes.Add("1:1") 'Sim
                                vetListaOpcoes.Add("2:2") 'Não
                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo CONFIRMACAO - " + msgErro)
                            End If
                        End If


                    ' Each entry is split on ':' into key and label, and an entry already present
                    ' is neither sent nor saved a second time.
                    Case "TIPOATEND"
                        listaRetornada = GetListaTipoAtendimento()
                        If Not (listaRetornada Is Nothing) AndAlso listaRetornada.Count > 0 Then
                            Dim VetOpcoes As String()
                            Dim keyValue As String
                            Dim ValorasGravar As String

                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            For Each OpCpo As String In listaRetornada
                                VetOpcoes = OpCpo.Split(":")
                                ValorasGravar = VetOpcoes(0) + ":" + VetOpcoes(1)

                                If Not (opcoes.Contains(ValorasGravar)) Then
                                    opcoes.Add(ValorasGravar)
                                    vetListaOpcoes.Add(VetOpcoes(0) + ":" + VetOpcoes(1))
                                End If

                            Next
                            ' The header uses 'title; body; footer' segments. If the list ever
                            ' goes out as plain text, its middle segment becomes the intro line in
                            ' SendMensagemComOpcoes.
                            TextoCabecalhoLista = "Tipos de Atendimento; " + Parametros + "; Clique para expandir!"
                            cpValor = "Tipos atendimentos;Agendar um(a)"

                            'Solicitar ao paciente que escolha uma das opções enviadas!
                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo TIPOATEND - " + msgErro)
                            End If
                        End If

                    Case "CONVENIO"
                        ' The options depend on the specialty code already chosen. With no result,
                        ' the patient is offered the single option '1:Particular'.
                        listaRetornada = utilBots.GetListaConveniosByEspecialidade(obUltimoAtendimento.getEspecialidadeCBOInteger)
                        TextoCabecalhoLista = "Convênios; " + Parametros + "; Clique para expandir!"
                        cpValor = "Ver convênios;Sou beneficiário de"

                        If Not (listaRetornada Is Nothing) AndAlso listaRetornada.Count > 0 Then
                            '------------------GERAR A LISTA DOS CONVÊNIOS----------------
                            Dim vetOpt As String()
                            Dim keyValue As String
                            Dim ValorasGravar As String

                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            For Each OpCpo As String In listaRetornada
                                vetOpt = OpCpo.Split(":")
                                keyValue = vetOpt(0) + ":" + vetOpt(1)

                                ' The diamond prefix is added only to the text the patient sees.
                                ' The saved pair stays 'key:value', so a reply of '2' still
                                ' matches the key '2'.
                                If Not (opcoes.Contains("🔸" + keyValue)) Then
                                    opcoes.Add("🔸" + keyValue)
                                    vetListaOpcoes.Add(vetOpt(0) + ":" + vetOpt(1))
                                End If

                            Next
                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo CONVENIO - " + msgErro)
                                retValue = False
                                settedValues = False
                            End If
                        Else
                            'Não há convênios cadastrados
                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            opcoes.Add("1:Particular")
                            vetListaOpcoes.Add("1:Particular")

                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                msgErro = erro + " - Envio lista de convênios"
                                retValue = False
                                settedValues = False
                            End If

                        End If
                    Case "ESPECIALIDADE"
                        ' The entries have the form 'key;label;value'. The patient sees key:label
                        ' and the saved pair is key:value; for example '3;Nome;999' is shown as
                        ' '🔸3:Nome' and saved as '3:999', so a reply of '3' resolves to 999.
                        Dim tpPaciente As String = obUltimoAtendimento.PacienteTipoAtendimentoEscolhido.ToString.Trim
                        listaRetornada = utilBots.GetListaEspecialidadesAgOnline(tpPaciente, 0)
                        If Not (listaRetornada Is Nothing) AndAlso listaRetornada.Count > 0 Then

                            Dim vetOpt As String()
                            Dim keyValue As String
                            Dim ValorasGravar As String

                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            For Each OpCpo As String In listaRetornada
                                vetOpt = OpCpo.Split(";")
                                keyValue = vetOpt(0) + ":" + vetOpt(1)

                                opcoes.Add("🔸" + keyValue)
                                vetListaOpcoes.Add(vetOpt(0) + ":" + vetOpt(2))

                            Next

                            TextoCabecalhoLista = "Especialidades; " + Parametros + "; Clique para expandir!"
                            cpValor = "Ver especialidades;Especialista em:"

                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo ESPECIALIDADE - " + msgErro)
                                retValue = False
                                settedValues = False
                            End If
                        Else
                            'Não há especialidades disponíveis
                            Parametros = "Desculpe, não temos especialidades disponíveis no momento. Por favor, tente novamente mais tarde ou entre em contato com a clínica."
                            ' With no specialties the patient is told so and the step fails, so
                            ' the scan ends without advancing the stored step.
                            If SendMensagemSimples(Fone, Parametros, msgErro) Then
                                msgErro = erro + " - Lista de especialidades vazia"
                                retValue = False
                                settedValues = False

                            End If
                        End If

                    Case "MEDICO"
                        '''''''''CARREGAR A LISTA DOS MÉDICOS DISPONÍVEIS PELO CONVÊNIO E ESPECIALIDADE ESCOLHIDOS'''''''''
                        Dim tpPaciente As String = obUltimoAtendimento.PacienteTipoAtendimentoEscolhido.ToString.Trim

                        listaRetornada = New List(Of String)
                        ' Doctors are filtered by the stored insurance code, specialty code, visit
                        ' type and ListaProfissionaisConveniosCBOS, all read from the state.
                        listaRetornada = utilBots.GetMedicosByConvenioEspecialidade(obUltimoAtendimento.getPacienteConvenioInteger.ToString, obUltimoAtendimento.getEspecialidadeCBOInteger, tpPaciente, obUltimoAtendimento.ListaProfissionaisConveniosCBOS)

                        If Not (listaRetornada Is Nothing) AndAlso listaRetornada.Count > 0 Then
                            Dim Parametro As String()

                            Dim vetOpt As String()
                            Dim keyValue As String
                            Dim ValorasGravar As String

                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            For Each OpCpo As String In listaRetornada
                                vetOpt = OpCpo.Split(":")
                                keyValue = vetOpt(0) + ":" + vetOpt(1)

                                opcoes.Add("🔸" + keyValue)
                                vetListaOpcoes.Add(vetOpt(0) + ":" + vetOpt(1))

                            Next
                            TextoCabecalhoLista = "Médicos; " + Parametros + "; Clique para expandir!"
                            cpValor = "Drs(a) disponíveis;Escolho o médico:"

                            If SendMensagemComOpcoes(Fone, TextoCabecalhoLista, cpValor, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo MEDICO - " + msgErro)
                                retValue = False
                                settedValues = False
                            End If
                        Else
                            'Não há médicos disponíveis
                            Parametros = "Desculpe, não temos médicos disponíveis para essa especialidade e convênio no momento. Por favor, tente novamente mais tarde ou entre em contato com a clínica."
                            If SendMensagemSimples(Fone, Parametros, msgErro) Then
                                msgErro = erro + " - Lista de médicos vazia"
                                retValue = False
                                settedValues = False

                            End If
                        End If

                    Case "HORARIO"
                        '''''''''CARREGAR OS HORÁRIOS DISPONÍVEIS DA AGENDA ESCOLHIDA'''''''''
                        Dim agenda As String = obUltimoAtendimento.PacienteUltimaAgendaEscolhida.ToString

                        Dim cpf As String = obUltimoAtendimento.PacienteCPF.ToString
                        Dim foneLimpo As String = obUltimoAtendimento.PacienteFone.ToString
                        ' GetHorariosByAgenda also sets EstaTemAgendamento, passed by reference,
                        ' when the patient's CPF or phone already has a booking in this agenda.
                        ' The empty list then gets its own message below.
                        listaRetornada = utilBots.GetHorariosByAgenda(agenda, cpf, foneLimpo, EstaTemAgendamento)

                        If Not (listaRetornada Is Nothing) AndAlso listaRetornada.Count > 0 Then
                            Dim Parametro As String()

                            Dim vetHoras As String
                            Dim keyValue As String
                            Dim ValorasGravar As String

                            opcoes = New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            For Each OpCpo As String In listaRetornada
                                ' The ';' characters are removed, and the same text is both shown
                                ' and saved. The value TrataWebhookMETA's HORARIO case splits on
                                ' spaces is therefore this string.
                                keyValue = Replace(OpCpo, ";", "")

                                opcoes.Add("🔸" + keyValue)
                                vetListaOpcoes.Add(keyValue)

                            Next

                            ' The slots use their own sender, which fixes the list title and
                            ' button text and ignores the header built in the other READLIST
                            ' cases.
                            If SendListaHorariosAgenda(Fone, Parametros, opcoes, msgErro) Then
                                retValue = True
                                settedValues = True

                            Else
                                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo HORARIO - " + msgErro)
                                retValue = False
                                settedValues = False
                            End If

                        Else
                            'Não há horários disponíveis
                            If EstaTemAgendamento Then
                                Parametros = "⚠️Você já possui um agendamento para este médico. Não é possível realizar um novo agendamento pelo nosso sistema automático. Por favor, entre em contato com a clínica para mais informações.⚠️"
                            Else
                                Parametros = "Desculpe, não temos horários disponíveis para este médico. Por favor, tente novamente mais tarde ou entre em contato com a clínica."
                            End If

                            ' An empty slot list still counts as success but sets no values. Only
                            ' an existing booking stores state 2002 below; otherwise the stored
                            ' step stays where it was.
                            If SendMensagemSimples(Fone, Parametros, msgErro) Then
                                msgErro = erro + " - Lista de horários vazia"
                                retValue = True
                                settedValues = False

                            End If
                        End If

                    Case Else
                        'Erro de comando
                        If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo SELECTCASE - " + msgErro)
                        retValue = False
                        settedValues = False


                End Select

            ' Only marks the step as waiting. Nothing is sent and no attribute is recorded here.
            Case "READBUTTON"

                EtapaExigeResposta = True
            ' An unknown instruction fails the step and is marked as waiting.
            Case Else
                'ERRO
                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo SELECTCASE principal - " + msgErro)
                retValue = False
                settedValues = False
                EtapaExigeResposta = True
        End Select



        ' A step that succeeded and set values becomes the stored last step: its code,
        ' instruction, text, time and option pairs are set, and then the whole state is rewritten
        ' for the phone.
        If retValue Then
            If settedValues Then
                '-----------------GRAVAR OBJETO DO ULTIMO FLUXOZAP----------------------
                obUltimoAtendimento.FluxoUltimoCodigo = Codigo
                obUltimoAtendimento.FluxoUltimoKeyWord = Instrucao
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = Parametros
                obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                obUltimoAtendimento.JsonMensagemAtual = obMensagemAtual

                utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)
                '''''''SALVANDO OS PARÂMETROS DO MENU SE ESCOLHIDO'''''''
                GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)
            Else
                ' A successful step without values stores something only when the patient already
                ' has a booking. The state then moves to 2002, the only code at which REINICIAR
                ' and NOVO are accepted.
                If EstaTemAgendamento Then
                    obUltimoAtendimento.FluxoUltimoCodigo = "2002"
                    obUltimoAtendimento.FluxoUltimoKeyWord = "WRITE"
                    obUltimoAtendimento.FluxoUltimaMensagemEnviada = Parametros
                    obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                    obUltimoAtendimento.JsonMensagemAtual = obMensagemAtual

                    utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)
                    GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)


                End If

            End If

            Return True
        Else
            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - EtapaFluxo obUltimoAtendimento - " + msgErro)

            erro = msgErro
            Return False
        End If


    End Function

    ''' <summary>
    ''' Sends free text from the Shared default account. TratarTelefone is used only to check the
    ''' number, and the raw Destino is what gets sent. An empty result from TratarTelefone, or an
    ''' empty sender, puts an 'erro:' text in ErroMsg and returns False without sending.
    ''' </summary>
    Private Shared Function SendMensagemSimples(ByVal Destino As String, ByVal Mensagem As String, ByRef ErroMsg As String) As Boolean
        Dim GNUM As String = IIf(cmdMetaOficial.TratarTelefone(Destino) <> "", cmdMetaOficial.TratarTelefone(Destino), "erro:Número destinatário inválido!")
        Dim GnumRcpt As String
        GnumRcpt = IIf(remetentePadrao <> "", remetentePadrao, "erro:Conta Meta não selecionada!")

        If GNUM.Trim.ToLower.Contains("erro") Then
            ErroMsg = GNUM
            Return False
        ElseIf GnumRcpt.Trim.ToLower.Contains("erro") Then
            ErroMsg = GnumRcpt
            Return False
        End If

        Dim ret As Boolean = cmdMetaOficial.EnviarMensagem_TextoLivre(Destino, Mensagem, GnumRcpt, ErroMsg)
        If ret Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the form of a menu. The header 'CONFIRMAÇÃO' sends buttons with corpoOpcoes as the
    ''' body. More than 10 options are sent as plain text made of the header's second segment and
    ''' one 'key:label' line per option. Otherwise an interactive list is sent. An empty or Nothing
    ''' list fails with 'Lista de opções vazia', and an option without ':' throws on vdtMedico(1).
    ''' </summary>
    Public Shared Function SendMensagemComOpcoes(ByVal Destino As String, ByVal cabecalho As String, ByVal corpoOpcoes As String, ByVal Opcoes As List(Of String), ByRef ErroMsg As String) As Boolean
        Dim strListaOpcoes As String = ""
        Dim vdtMedico As String()
        Dim GNUM As String = cmdMetaOficial.TratarTelefone(Destino)
        Dim GnumRcpt As String = remetentePadrao
        Dim msgenvio As String
        Dim enviou As Boolean

        If Not (Opcoes Is Nothing) AndAlso Opcoes.Count > 0 Then
            For Each md As String In Opcoes
                vdtMedico = md.Split(":")

                strListaOpcoes += "" + vdtMedico(0).Trim + ":" + vdtMedico(1).Trim + vbCrLf
            Next
        Else
            ErroMsg = "Lista de opções vazia"
            Return False
        End If


        If (cabecalho = "CONFIRMAÇÃO") Then
            Return cmdMetaOficial.EnviarBotoesInterativos(GNUM, corpoOpcoes, Opcoes, GnumRcpt, ErroMsg)
        Else


            ' Example: 11 doctors go out as a numbered text the patient answers by typing, and 10
            ' or fewer go out as an interactive list.
            If Opcoes.Count > 10 Then
                'Listas com mais de 10 opções são enviadas como texto
                If Not (cabecalho Is Nothing) AndAlso Not (cabecalho.Trim = "") Then
                    ' Example: 'Médicos; Escolha o médico; Clique para expandir!' gives ' Escolha
                    ' o médico' as the first line of the text. A header without ';' throws on
                    ' index 1.
                    Dim vetDtMter() As String = cabecalho.Split(";")
                    msgenvio = vetDtMter(1) + vbCrLf + vbCrLf + strListaOpcoes
                Else
                    ErroMsg = "Erro: texto da opção"
                    Return False
                End If

                enviou = cmdMetaOficial.EnviarMensagem_TextoLivre(Destino, msgenvio, GnumRcpt, ErroMsg)


            Else

                enviou = cmdMetaOficial.EnviarListaInterativa(GNUM, cabecalho, corpoOpcoes, Opcoes, GnumRcpt, ErroMsg)

            End If

            If enviou Then Return True Else Return False

        End If
    End Function

    ''' <summary>
    ''' Sends the free slots. More than 10 go out as plain text, and 10 or fewer go to
    ''' EnviarListaInterativa with a fixed title and button text.
    ''' </summary>
    Public Shared Function SendListaHorariosAgenda(ByVal Destino As String, ByVal MensagemInicial As String, ByVal Opcoes As List(Of String), ByRef ErroMsg As String) As Boolean

        Dim strListaOpcoes As String = ""
        Dim vdtMedico As String()
        Dim GNUM As String = cmdMetaOficial.TratarTelefone(Destino)
        Dim GnumRcpt As String = remetentePadrao
        Dim msgenvio As String
        Dim strRet As String
        Dim TituloLista As String
        Dim CorpoLista As String
        Dim btnRodapeLista As String

        If Not (Opcoes Is Nothing) AndAlso Opcoes.Count > 0 Then
            For Each md As String In Opcoes
                strListaOpcoes += md + vbCrLf
            Next
        Else
            ErroMsg = "Lista de horários vazia"
            Return False
        End If

        msgenvio = MensagemInicial + vbCrLf + vbCrLf + strListaOpcoes
        TituloLista = "Agendamento; Horários disponíveis do médico escolhido.; Clique para expandir!"
        btnRodapeLista = "Horários próximos;Agendar"

        If Opcoes.Count > 10 Then
            strRet = cmdMetaOficial.EnviarMensagem_TextoLivre(Destino, msgenvio, GnumRcpt, ErroMsg)
        Else
            ' Unlike SendMensagemComOpcoes, the list goes to the raw Destino rather than to the
            ' number returned by TratarTelefone.
            strRet = cmdMetaOficial.EnviarListaInterativa(Destino, TituloLista, btnRodapeLista, Opcoes, GnumRcpt, ErroMsg)

        End If

        If strRet Then
            ErroMsg = strRet
            Return True

        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Sends the booking action buttons in the order Confirmar, Cancelar and Remarcar from the
    ''' default account. The '#0002#' state handles the replies '1', '2' and '3' that follow them.
    ''' </summary>
    Private Shared Function SendBotoesAgendamento(ByVal Destino As String, ByVal Agenda As String, ByVal CodAgenda As String, ByRef ErroMsg As String) As Boolean
        Dim bodyOpcoes As String = ";Entendi, aqui estão algumas opções deste agendamento para você...;Escolha uma delas para continuar."
        Dim Opcoes As String
        Dim vetOpcoes As New List(Of String)
        Try

            vetOpcoes.Add("Confirmar")
            vetOpcoes.Add("Cancelar")

            'Retornos não podem ser remarcados pelo bot
            If Not Agenda.Contains(";RETORNO") Then
                vetOpcoes.Add("Remarcar")
            End If

            Dim rtBoo As Boolean = cmdMetaOficial.EnviarBotoesInterativos(Destino, bodyOpcoes, vetOpcoes, remetentePadrao, ErroMsg)

            If rtBoo Then
                Return True
            Else
                ' A failed send replaces ErroMsg with a fixed text, so the sender's own error text
                ' is not passed on.
                ErroMsg = "Erro ao enviar botões de agendamento"
                Return False
            End If

        Catch ex As Exception
            ErroMsg = ex.Message.ToString
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Deletes every FLUXOZAP row for the phone. It loads the first match into the Shared
    ''' ormFluxoZap, deletes it, and repeats until GetByFilter finds none. The table is opened first
    ''' if the row object was never created. Errors only set the Shared status fields.
    ''' </summary>
    Private Shared Sub ApagaDadosFluxoByFone(ByVal Fone As String)
        Dim sql As String = "delete from FLUXOZAP where Fone='@FONE'"

        Try
            ' A Nothing phone becomes "", and quotes are doubled so the value stays inside the
            ' filter's string literal.
            Dim foneFiltro As String = If(Fone, "").Replace("'", "''")
            If ormFluxoZap Is Nothing Then
                If AbreArquivos() Then
                    ormFluxoZap = New DoctorsOffice.Util.Orms.ClasseORMFluxoZap
                End If
            End If
            ' GravaUltimoFluxoProcessado closes the table in its Finally, so a later call usually
            ' finds it closed. That is the status-3 case handled just below.
            Dim ret As Boolean = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", "FONE= '" + foneFiltro + "'", "", 0)
            If Not ret Then
                Debug.Print("Erro o deletar fluxo status BTrive=" + dbFluxoZap.LastError.ToString)
                ' Btrieve status 3 means the file is not open. The table is reopened and the search
                ' runs once more.
                If dbFluxoZap.LastError = 3 Then
                    If AbreArquivos() Then
                        ormFluxoZap = New DoctorsOffice.Util.Orms.ClasseORMFluxoZap
                        ret = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", "FONE= '" + foneFiltro + "'", "", 0)
                    End If
                End If
            End If
            ' Each pass deletes the row just loaded and searches again, so the loop ends once no
            ' row for the phone remains.
            While ret
                dbFluxoZap.Delete(ormFluxoZap)
                ret = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", "FONE= '" + foneFiltro + "'", "", 0)
            End While

        Catch ex As Exception
            Dim msgErro As String = ex.Message + " Erro ao apagar FLUXO"
            LastEventHadError = True
            LastEventDescription = msgErro
            Debug.Print(msgErro)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the booking record for AGENDAR from the state without saving it.
    ''' PacienteUltimaAgendaEscolhida is either 'AGENDA' or 'AGENDA;code;user', the form written for
    ''' a rebooking. A rebooking therefore reuses the existing booking code and marking user, and a
    ''' new booking gets code 0 and 'BotMeta'.
    ''' </summary>
    Private Shared Function GravaAgendamento(ByVal obUltimoFluxoProcessado As mdlZapAtendimentoAnterior) As CALROLIA.Model.mdlAgendaMedica
        'Gravar o agendamento...
        'NomeAgenda;CodAtendimento;Usuario
        Try
            Dim NomeFantasiaSMS As String
            Dim agenda As String = obUltimoFluxoProcessado.PacienteUltimaAgendaEscolhida.ToUpper
            Dim CodAgendamento As Integer = 0
            Dim TemFicha As Boolean = False
            ' The agenda's WPPEnviarConfirmacaoAgendamento sets EnviarSMS further down: '-1' gives
            ' 'S', anything else gives "".
            NomeFantasiaSMS = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", agenda.Split(";"c)(0), "WPPEnviarConfirmacaoAgendamento").Trim

            Dim vetAgenda As String()
            Dim DescMedico As String

            If agenda.Contains(";") Then
                vetAgenda = agenda.Split(";")
                agenda = vetAgenda(0)
                ' A non-numeric code throws, and the Catch returns Nothing, which makes the
                ' AGENDAR step fail.
                CodAgendamento = Convert.ToInt32(vetAgenda(1))
                DescMedico = vetAgenda(2)

            Else
                DescMedico = "BotMeta"

            End If
            Dim agenda_Grava As New CALROLIA.Model.mdlAgendaMedica
            agenda_Grava.CodAgendamento = CodAgendamento
            agenda_Grava.UsrMarcacao = DescMedico
            agenda_Grava.NomeAgenda = agenda
            agenda_Grava.Data = obUltimoFluxoProcessado.PacienteUltimaDataEscolhida
            agenda_Grava.Hora = obUltimoFluxoProcessado.PacienteUltimoHorarioEscolhido
            agenda_Grava.Atendente = "BotMeta"
            agenda_Grava.NomePaciente = obUltimoFluxoProcessado.PacienteNome.ToUpper
            agenda_Grava.Telefone = obUltimoFluxoProcessado.getPacienteFoneLimpo
            agenda_Grava.Telefone2 = ""
            agenda_Grava.Email = ""
            agenda_Grava.EnviarSMS = IIf(NomeFantasiaSMS = "-1", "S", "")

            agenda_Grava.CodPaciente = obUltimoFluxoProcessado.PacienteCodFicha
            ' These are custom formats, so the '/' in the date uses the thread culture's
            ' separator. A time such as 14:05 is stored as '14:05'.
            agenda_Grava.DtMarcacao = Date.Now.ToString("dd/MM/yyyy")
            agenda_Grava.HoraMarcacao = Date.Now.ToString("HH") + ":" + Date.Now.ToString("mm")
            agenda_Grava.TemFicha = IIf(TemFicha, -1, 0)
            agenda_Grava.Convenio = obUltimoFluxoProcessado.getPacienteConvenioInteger
            ' Tipo is the first letter of the chosen type, for example 'Consulta' gives 'C' and
            ' 'Retorno' gives 'R', the letter TrataMensagemComAgendamento checks.
            agenda_Grava.Tipo = Left(obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido, 1)


            ' The birth date and CPF are kept as '#DTNASCIMENTO=' and '#CPF=' lines.
            ' TrataMensagemComAgendamento and the rebooking path parse them back, so this format
            ' must match theirs.
            agenda_Grava.Observacao = "#DTNASCIMENTO=" + obUltimoFluxoProcessado.PacienteDtNascimento + vbCrLf + "#CPF=" + obUltimoFluxoProcessado.PacienteCPF + vbCrLf

            Return agenda_Grava

        Catch ex As Exception
            Dim msgErro As String = ex.Message.ToString + " Erro registrar o agendamento!"
            LastEventHadError = True
            LastEventDescription = msgErro
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Saves the state for a phone as one FLUXOZAP row per public readable property, after deleting
    ''' the phone's old rows. Each value is written as its trimmed ToString text, and properties
    ''' whose value is Nothing or whose text is empty get no row. The table is closed in Finally on
    ''' every path.
    ''' </summary>
    Private Shared Sub GravaUltimoFluxoProcessado(ByVal Fone As String, ByRef obUltimoFluxoProcessado As mdlZapAtendimentoAnterior)
        Dim atributo As String = ""
        Dim valor As String = ""
        Dim nRegistros As Integer = 0
        Dim colAntigo As New Collection


        If obUltimoFluxoProcessado Is Nothing OrElse Fone = "" Then Exit Sub
        Try
            Try
                If Not Fone Is Nothing Then
                    ' Phones shorter than 12 characters are not saved; for example a 13-digit
                    ' number is saved and an 11-digit one is not. The table is still closed in
                    ' Finally.
                    If Fone.Length >= 12 Then
                        If AbreArquivos() Then

                            ApagaDadosFluxoByFone(Fone)

                            'Gravando cada propriedade pública como um atributo do fluxo
                            Dim tipoObj As Type = obUltimoFluxoProcessado.GetType()
                            Dim properties As System.Reflection.PropertyInfo() = tipoObj.GetProperties()

                            For Each propertyInfo As Reflection.PropertyInfo In properties
                                If propertyInfo.CanRead AndAlso (propertyInfo.GetGetMethod().IsPublic) Then
                                    ' A new row object per property keeps each Insert separate
                                    ' from the row buffer used by the delete loop.
                                    ormFluxoZap = New DoctorsOffice.Util.Orms.ClasseORMFluxoZap
                                    ormFluxoZap.Fone = Fone

                                    If Not propertyInfo.Name Is Nothing AndAlso Not (propertyInfo.GetValue(obUltimoFluxoProcessado) Is Nothing) Then
                                        atributo = propertyInfo.Name.Trim

                                        valor = propertyInfo.GetValue(obUltimoFluxoProcessado).ToString.Trim

                                        If atributo.Length > 0 AndAlso valor.Length > 0 Then
                                            ormFluxoZap.Atributo = atributo
                                            ormFluxoZap.Valor = valor.ToString
                                            dbFluxoZap.Insert(ormFluxoZap)
                                        End If
                                    End If

                                End If
                            Next
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim msgErro As String = ex.Message.ToString + " Erro ao gravar último fluxo processado!"
                LastEventHadError = True
                LastEventDescription = msgErro
                Debug.Print(msgErro)

            End Try
        Finally
            FechaArquivos()

        End Try
    End Sub


    ''' <summary>
    ''' Only status "S" is written to the routes table. "F" or "failed" is only logged, and any other value
    ''' is ignored.
    ''' </summary>
    Private Shared Sub GravaRoutesWHK(ByVal WAMID As String, ByVal ChatID As String, ByVal CodFluxo As String, ByVal Status As String)

        If Status = "S" Then
            If cmdMetaOficial.gravarEnvioRoutesWHK(WAMID, ChatID, Status, CodFluxo, "", "", "B") Then

            Else
                If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Gravar RoutesWHK - " + LastEventDescription)
            End If
        ElseIf Status = "failed" Or Status = "F" Then
            If Globals.IsModoDebug Then utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", DateAndTime.Now.ToString("G") + " - Status mensagems FAILED - " + LastEventDescription)
        End If

    End Sub

    ''' <summary>
    ''' Applies a patient's confirm, cancel or rebook choice to an existing booking. It loads the
    ''' booking by code and agenda and refuses one already confirmed ('S') or whose observation
    ''' contains 'Confirmado' or 'Cancelado'. Otherwise it copies the booking into a new record and
    ''' changes it for the action. A cancel deletes the booking when SMSExcluirAgendamentoCancelado
    ''' is '-1'; every other case goes through utilBots.AtualizaAgendamento. For 'remarcar' it also
    ''' fills the caller's state with the booking's data.
    ''' </summary>
    Private Shared Function AtualizarAgendamentoViaWhatsApp(CodAgendamento As String, NomeAgenda As String, acao As String, ByRef erroTemp As String, Optional ByRef obUltimoFluxoProcessado As mdlZapAtendimentoAnterior = Nothing) As Boolean
        Try
            Dim atualizado As Boolean = False
            Dim bc As New Global.PribeVio.BtrvCommand("", Principal.Cn)
            Dim agenda As New CALROLIA.Model.mdlAgendaMedica
            Dim ApagaAgendamentoCancel As String = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", NomeAgenda, "SMSExcluirAgendamentoCancelado").Trim
            Dim EnviarConfirmacaoAgendam As String = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", NomeAgenda, "WPPEnviarConfirmacaoAgendamento").Trim
            Dim observacao As String
            Dim PacienteConfirmado As String

            ' A non-numeric code throws, and the Catch returns False with the Shared status set.
            agenda = cmdAgendaMedica.getObjByCodAgendamento(Convert.ToInt32(CodAgendamento), NomeAgenda.ToUpper, bc)
            observacao = If(agenda?.Observacao IsNot Nothing, agenda.Observacao.ToString.Trim, "")
            PacienteConfirmado = If(agenda?.PacienteConfirmado IsNot Nothing, agenda.PacienteConfirmado.ToString.Trim, "")

            If Not agenda Is Nothing Then
                Dim ag As New CALROLIA.Model.mdlAgendaMedica With {.CodAgendamento = Convert.ToInt32(CodAgendamento),
                                               .UsrMarcacao = agenda.UsrMarcacao,
                                               .NomeAgenda = NomeAgenda.ToUpper,
                                               .Data = agenda.Data,
                                               .Hora = agenda.Hora,
                                               .Atendente = agenda.Atendente,
                                               .NomePaciente = agenda.NomePaciente,
                                               .Telefone = agenda.Telefone,
                                               .Telefone2 = "",
                                               .Email = "",
                                               .CodPaciente = agenda.CodPaciente,
                                               .DtMarcacao = agenda.DtMarcacao,
                                               .HoraMarcacao = agenda.HoraMarcacao,
                                               .TemFicha = agenda.TemFicha,
                                               .Convenio = agenda.Convenio,
                                               .Tipo = agenda.Tipo}


                ' Example: a confirm appends '(Confirmado via Bot Whatsapp em ...)' to Observacao,
                ' so any later confirm, cancel or rebook of the same booking stops here with the
                ' fixed text TrataWebhookMETA matches.
                If PacienteConfirmado = "S" Or observacao.Contains("Confirmado") Or observacao.Contains("Cancelado") Then
                    erroTemp = "Agendamento já Confirmado ou Cancelado."
                    Return False
                End If

                Select Case acao.ToUpper

                    Case "CONFIRMAR"
                        ag.PacienteConfirmado = "S"
                        ag.UsrConfirmacao = "MetaBot"
                        ag.DtConfirmacao = Date.Now.ToString("dd/MM/yyyy")
                        ag.HoraConfirmacao = Date.Now.ToString("HH") + ":" + Date.Now.ToString("mm")
                        ag.TemObs = "S"
                        ' The confirmation is kept both in the confirmation fields and as a note
                        ' appended to the existing observation, and TemObs is set to 'S'.
                        ag.Observacao = observacao + vbCrLf + "(Confirmado via Bot Whatsapp em " & DateAndTime.Now.ToString("G") + ")" + vbCrLf

                    Case "CANCELAR"
                        ag.TemObs = "S"
                        ag.Observacao = observacao + vbCrLf + "(Cancelado via Bot Whatsapp em " & DateAndTime.Now.ToString("G") + ")" + vbCrLf
                        ' A cancellation is recorded as Efetivada 'D' plus the appended note.
                        ' Whether the row is then kept or deleted depends on
                        ' SMSExcluirAgendamentoCancelado below.
                        ag.Efetivada = "D"

                    Case "REMARCAR"
                        Dim vetAgenda As String()
                        ' The '#' keys are removed and the text is split on CR, so the first piece
                        ' holds the birth date and the second the CPF line, as GravaAgendamento
                        ' wrote them.
                        Dim obsSemMacros As String = observacao
                        If Not (obsSemMacros = "") Then
                            If obsSemMacros.Contains("#DTNASCIMENTO") Then obsSemMacros = obsSemMacros.Replace("#DTNASCIMENTO=", "")
                            If obsSemMacros.Contains("#CPF") Then obsSemMacros = obsSemMacros.Replace("#CPF=", "")

                            vetAgenda = obsSemMacros.Split(vbCr)
                        End If


                        ' Storing 'AGENDA;code;user' lets GravaAgendamento reuse this booking's
                        ' code and marking user when the flow later reaches AGENDAR.
                        obUltimoFluxoProcessado.PacienteUltimaAgendaEscolhida = NomeAgenda.ToUpper + ";" + CodAgendamento + ";" + agenda.UsrMarcacao
                        obUltimoFluxoProcessado.PacienteNome = agenda.NomePaciente
                        obUltimoFluxoProcessado.PacienteCodFicha = agenda.CodPaciente
                        obUltimoFluxoProcessado.PacienteCodConvenio = agenda.Convenio
                        obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = agenda.Tipo
                        obUltimoFluxoProcessado.PacienteUltimoMedicoEscolhido = NomeAgenda
                        obUltimoFluxoProcessado.PacienteDtNascimento = If(Not (observacao = ""), vetAgenda(0), "")
                        obUltimoFluxoProcessado.PacienteCPF = If(Not (observacao = "") AndAlso vetAgenda.Length > 1, vetAgenda(1), "")

                        If obUltimoFluxoProcessado Is Nothing Then
                            erroTemp = erroTemp + " - Falha ao desmarcar agendamento para remarcar"
                            Return False
                        End If


                    Case Else
                        erroTemp = "Ação inválida para o agendamento."
                        Return False

                End Select

                If Not ag Is Nothing Then
                    ' For any other action, or a cancel without deletion, the changed copy is
                    ' written back through AtualizaAgendamento, which also gets the action name.
                    If acao.ToUpper = "CANCELAR" And ApagaAgendamentoCancel = "-1" Then
                        If utilBots.ExcluirAgendamentoCancelado(ag, erroTemp) Then
                            atualizado = True
                        End If
                    Else
                        If utilBots.AtualizaAgendamento(ag, erroTemp, acao) Then 'OK
                            atualizado = True
                        End If
                    End If

                End If
            Else
                ' The text is appended to erroTemp, so anything the caller already had in it is
                ' kept.
                erroTemp = erroTemp + " - Agendamento não encontrado."
                atualizado = False
            End If

            Return atualizado
        Catch ex As Exception
            ' Failures from the lookup or the update end here. erroTemp is included in the Shared
            ' description but left as it is.
            Dim strErro = ex.Message.ToString + erroTemp + " Erro registrar o agendamento!"
            LastEventHadError = True
            LastEventDescription = strErro
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a small JSON-like text with single quotes. For example (1, 'falha') gives
    ''' {'Status':'1','Mensagem':'falha'}.
    ''' </summary>
    Private Shared Function MontaErroJson(ByVal CodErro As Integer, ByVal Mensagem As String) As String
        Dim erroJs As String = "{'Status':'@status','Mensagem':'@mensagem'}"

        erroJs = erroJs.Replace("@status", CodErro.ToString).Replace("@mensagem", Mensagem.Trim)

        Return erroJs

    End Function
    ''' <summary>
    ''' Keeps the text before the first '-', removes the 'Dr' and 'Dra' title forms in mixed and
    ''' upper case, and collapses double spaces. For example 'Dra. X - Clínica' becomes 'X'.
    ''' </summary>
    Private Shared Function LimpaNomeMedico(ByVal nome As String) As String
        Dim nMedico As String

        If nome.Contains("-") Then
            Dim VetMed = nome.Split("-")
            nome = VetMed(0).Trim
        End If

        nMedico = nome.Replace("Dra. ", "").Replace("Dra.", "").Replace("Dra ", "").Replace("Dra", "").Trim
        nMedico = nMedico.Replace("Dr. ", "").Replace("Dr.", "").Replace("Dr ", "").Trim

        nMedico = nMedico.Replace("DR. ", "").Replace("DR.", "").Replace("DR ", "").Trim
        nMedico = nMedico.Replace("DRA. ", "").Replace("DRA.", "").Replace("DRA ", "").Trim
        nMedico = nMedico.Replace("  ", " ").Trim

        Return nMedico
    End Function

    ''' <summary>
    ''' Button captions for the CONFIRMACAO list. SendMensagemComOpcoes splits each on ':', so '✅:
    ''' Sim' gives the key '✅' and the label 'Sim'.
    ''' </summary>
    Public Shared Function GetListaSimNao() As List(Of String)
        Dim strLista As New List(Of String)


        strLista.Add("✅: Sim")
        strLista.Add("❌: Não")

        Return strLista
    End Function
    ''' <summary>
    ''' The visit types offered by the TIPOATEND list. The numbers before ':' are the keys the
    ''' patient answers with.
    ''' </summary>
    Public Shared Function GetListaTipoAtendimento() As List(Of String)
        Dim strLista As New List(Of String)

        strLista.Add("🔸1: Consulta")
        strLista.Add("🔸2: Retorno")

        Return strLista
    End Function

    ''' <summary>
    ''' Creates dbFluxoZap on first use and points DataBasePath at the DADOS folder. It initialises
    ''' the FLUXOZAP table on every call and opens the table if it is closed. DataBasePath is set
    ''' through the type name, so the change applies to every ClasseDataAccess user.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean
        If dbFluxoZap Is Nothing Then
            dbFluxoZap = New DoctorsOffice.Util.ClasseDataAccess
        End If

        DoctorsOffice.Util.ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbFluxoZap.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.tbFLUXOZap, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) = False Then Return False
        If Not dbFluxoZap.Table Is Nothing Then
            If dbFluxoZap.Table.IsOpen = False Then
                dbFluxoZap.Table.Open("", Global.PribeVio.BtrvTable.eOpenMode.Normal)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Closes the table when it is open. It is called from GravaUltimoFluxoProcessado's Finally, so
    ''' the next ApagaDadosFluxoByFone finds the table closed and reopens it.
    ''' </summary>
    Private Shared Sub FechaArquivos()
        If Not dbFluxoZap Is Nothing AndAlso Not dbFluxoZap.Table Is Nothing Then
            If dbFluxoZap.Table.IsOpen Then
                dbFluxoZap.Table.Close()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Answers the data layer's CreateNewObject request with a new FLUXOZAP row object.
    ''' </summary>
    Private Shared Sub dbFluxoZap_CreateNewObject(ByRef Obj As Object) Handles dbFluxoZap.CreateNewObject
        Obj = New DoctorsOffice.Util.Orms.ClasseORMFluxoZap
    End Sub

    ''' <summary>
    ''' dbConvenio's request is answered with the same FLUXOZAP row type.
    ''' </summary>
    Private Shared Sub dbConvenio_CreateNewObject(ByRef Obj As Object) Handles dbConvenio.CreateNewObject
        Obj = New DoctorsOffice.Util.Orms.ClasseORMFluxoZap
    End Sub

End Class
End Namespace
