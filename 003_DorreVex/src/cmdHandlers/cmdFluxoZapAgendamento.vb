' Drives a WhatsApp appointment bot for incoming messages. ExecutaTarefaDorreVex passes each
' MENSAGEM_RECEBIDA task to VerificaConfirmacaoAgendamento, which checks the outgoing-message
' list. A confirmation sent today to the same phone routes the message to
' TrataMensagemComAgendamento, unless the bot already asked about it today; anything else goes to
' TrataWebhookZAPI. TrataWebhookZAPI loads the phone's saved state, handles confirm, cancel and
' reschedule replies, control words and answer validation, then runs the fluxozap.ini script
' through ProcessaArquivoFluxo and ExecutaEtapaFluxo. State is kept as per-phone attribute/value
' rows in FLUXOZAP and is replaced wholesale by GravaUltimoFluxoProcessado; AbreArquivos opens and
' FechaArquivos closes the two shared tables.
Imports DoctorsOffice.Util
Imports System.IO
Imports DorreVex.CALROLIA.Model
Imports DorreVex.CALROLIA.DAL
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports ZenleTro.UIni
Imports ZenleTro
Imports PribeVio
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.AgendamentoOnline

Namespace cmdHandlers
Public Class cmdFluxoZapAgendamento
    Const cRetornoString As Integer = 0
    Const cRetornoByteArray As Integer = 1
    Const cRetornoDataSet As Integer = 2
    Private Const cpPacienteFone As String = "PacienteFone"
    Private Const cpUltimoFluxoCodigo As String = "UltimoFluxoCodigo"
    Private Const cpUltimoFluxoKeyWord As String = "UltimoFluxoKeyWord"
    Private Const cpUltimoFluxoMensagem As String = "UltimoFluxoMensagem"
    Private Const cpCodUltimaMensagem As String = "CodUltimaMensagem" 'guarda codigo da Ultima mensagem 1 texto 2 Lista(menu) 3 sim/nao etc

    Private Const cpPacienteNome As String = "PacienteNome" 'e a primeira parte do nome
    Private Const cpPacienteCPF As String = "PacienteCPF"
    Private Const cpPacienteConvenio As String = "PacienteConvenio"
    Private Const cpPacienteCodFicha As String = "PacienteCodFicha"
    Private Const cpPacienteMatricula As String = "PacienteMatricula"
    Private Const cpPacienteUltimaMensagem As String = "PacienteUltimaMensagem"
    Private Const cpAgendaEscolhida As String = "AgendaEscolhida"
    Private Const cpCodAgendamento As String = "CodAgendamento"
    Private Const cAgendaStringHorarioBloqueado As String = "XXXX    HORÁRIO NÃO DISPONÍVEL   XXXX"
    Private Const cAgendaStringHorarioReservado As String = "XXXX HORÁRIO RESERVADO WHATSAPP XXXX"
    ''' <summary>
    ''' These fields hold the outcome of the latest processing step and are shared by every caller
    ''' of the class. Many methods below set LastEventHadError and LastEventDescription instead of
    ''' throwing. ExecutaTarefaDorreVex clears them at the start of each task, so they describe only
    ''' the current message.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    Private DoctorsINI As String
    Private AgendasINI As String
    Private DtHoraUltimoProcessamento As DateTime
    Private DtHoraUltimoINICheck As DateTime
    Private ApiKey As String
    Private Shared ultimoFluxoCodigo As Integer
    Private Shared ultimoFluxoKeyWord As String
    Private Shared ultimoFluxoMensagem As String
    ''' <summary>
    ''' dddPadrao is the area code that TratarTelefone puts in front of 8- and 9-digit numbers that
    ''' arrive without one.
    ''' </summary>
    Private Shared dddPadrao As String
    Private NomeFantasiaSMS As String
    Public LastError As Integer
    Public LastErrorDescription As String
    Dim cmd As BtrvCommand
    ''' <summary>
    ''' The data folder is fixed from Principal.DiretorioSistema when the class is first used. The
    ''' flow script fluxozap.ini and the Btrieve tables are all read from the DADOS folder beneath
    ''' it.
    ''' </summary>
    Shared DiretorioSistema As String = Principal.DiretorioSistema
    Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    Shared _atualizarAgendasOnline As Boolean
    Shared PathIniTestesDb As String = DiretorioDadosPublico & "\dbTestesFluxoZap.ini"
    Shared PathArquivoFluxoPadrao As String = DiretorioDadosPublico & "\fluxozap.ini"
    ''' <summary>
    ''' Each instance gets its own Btrieve command on the shared connection Principal.Cn.
    ''' </summary>
    Public Sub New()
        Me.cmd = New BtrvCommand("", Principal.Cn)
    End Sub

    ''' <summary>
    ''' These shared data-access objects are created lazily by AbreArquivos. dbFluxoZap holds the
    ''' per-phone conversation rows and dbListaMsg the outgoing-message list. The CreateNewObject
    ''' handlers at the end of the class supply the ORM instances that these objects fill.
    ''' </summary>
    Public Shared WithEvents dbFluxoZap As ClasseDataAccess
    Public Shared WithEvents dbConvenio As ClasseDataAccess
    Public Shared WithEvents dbListaMsg As ClasseDataAccess
    Public Shared colFluxoZap As Collection
    ''' <summary>
    ''' ormFluxoZap is a shared row buffer. ApagaDadosFluxoByFone uses it as the record to search
    ''' and delete, and GravaUltimoFluxoProcessado replaces it with a fresh instance for every
    ''' attribute it inserts.
    ''' </summary>
    Public Shared ormFluxoZap As ClasseORMFluxoZap
    Public Shared MsgParaDiario As String
    Public Shared AnotarDiario As Boolean

    ''' <summary>
    ''' This is the entry point for a queued task. Only the MENSAGEM_RECEBIDA command is handled,
    ''' and its Parametros text carries the message JSON as the third ';' field. The byte-array
    ''' result is Nothing on every path, so outcomes surface only through the debug log and the
    ''' shared LastEvent fields.
    ''' </summary>
    Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()

        ' The culture is fixed for the whole thread. The Now.ToString("G") stamps and the '/'
        ' separators in the dd/MM/yyyy formats used later take their order and separators from
        ' this culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        ' This is the per-task reset of the shared status fields. They are Shared, so a previous
        ' task's values would otherwise carry over into this one.
        LastEventDescription = String.Empty
        LastEventHadError = False

        MsgParaDiario = String.Empty
        AnotarDiario = False
        _atualizarAgendasOnline = False
        ' A Nothing task returns Nothing before any parsing.
        If Tarefa Is Nothing Then
            Return Nothing
        End If

        ' Example: Parametros 'A;B;{json}' splits into 'A', 'B' and the JSON text. With fewer than
        ' two ';' the array has fewer than three items, and both handlers then return False
        ' without processing.
        Dim vetParametro As String()
        ' vetParametro(2) holds the message JSON: all the text after the second ';', so a ';' inside
        ' the payload stays in it.
        vetParametro = Tarefa.Parametros.Split(New Char() {";"c}, 3)

        Try
            Select Case Tarefa.Comando
                Case "MENSAGEM_RECEBIDA"
                    Dim erro As String = ""


                    ' A True result means VerificaConfirmacaoAgendamento found a confirmation sent
                    ' today to this phone. It has already rewritten vetParametro(2) with the
                    ' CODAGENDAMENTO and NOMEAGENDA fields that TrataMensagemComAgendamento reads.
                    If VerificaConfirmacaoAgendamento(vetParametro, erro) = True Then
                        Dim retAgendaDoctors As Boolean = TrataMensagemComAgendamento(vetParametro, erro)
                        If retAgendaDoctors = False Then
                            ' The handler's erro text goes only to the debug log file; nothing is
                            ' returned to the task queue.
                            If IsModoDebug = True Then
                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Execução Tarefa DorreVex - " & erro)
                            End If
                        End If
                    Else
                        ' Every other message goes through the general conversation handler. This
                        ' includes all replies sent after the bot's own appointment question was
                        ' logged today.
                        Dim retWebhook As Boolean = TrataWebhookZAPI(vetParametro, erro)
                        If retWebhook = False Then
                            If IsModoDebug = True Then
                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Execução Tarefa DorreVex - " & erro)
                            End If
                        End If
                    End If
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Decides which handler gets a message by reading the outgoing-message list. It returns False
    ''' when the bot already replied about an appointment today ('B' rows). It returns True when a
    ''' confirmation ('A' row) was sent today to the same phone. It returns False when nothing
    ''' matches or the table cannot be read. Tables are opened here and always closed in Finally.
    ''' </summary>
    Public Shared Function VerificaConfirmacaoAgendamento(ByRef vetParametro() As String, ByRef erro As String) As Boolean

        Try
            Dim retAgendaDoctors As Boolean
            retAgendaDoctors = False
            Dim whereClause As String = ""
            Dim orderByClause As String = ""
            ' Sent dates are compared as yyyyMMdd text, the same format
            ' TrataMensagemComAgendamento writes into DataEnviou, so only rows sent today count.
            Dim DataHoje As String = Now.ToString("yyyyMMdd")
            Dim resCollection As New Collection
            Dim Fone As String = ""

            Dim obJsonMsgAtual As New JObject

            If Not AbreArquivos() Then
                erro = "Erro ao abrir arquivos de dados."
                Return False
            End If

            ' This check runs after the tables are opened, so even this early return passes
            ' through Finally and FechaArquivos.
            If vetParametro.Length < 3 Then
                Return False
            End If

            ' The JSON is parsed only after the length check. A malformed payload throws into the
            ' Catch.
            obJsonMsgAtual = JObject.Parse(vetParametro(2))
            ' Both the sender's number and each list recipient go through TratarTelefone, so they
            ' compare equal across formats. For example, '(11) 91234-5678' and '5511912345678'
            ' both become '5511912345678'.
            Fone = getFoneByJson(obJsonMsgAtual)
            Fone = TratarTelefone(Fone)
            '*******************************************************
            '***************Olhar mensagens Meta
            '*******************************************************
            whereClause = "TIPO='W' AND STATUS='E' AND TIPOCODDONO='B'"
            ' 'B' rows are the records TrataMensagemComAgendamento inserts after asking its
            ' SIM/NÃO question. A match today means that question was already asked, so this
            ' method answers False and the reply goes to TrataWebhookZAPI.
            If dbListaMsg.GetByFilter(resCollection, True, 50, "*", orderByClause, whereClause, 1) = True Then
                Dim TelDestino As String = ""
                For Each itm As ClasseORMListaEnvioMensagens In resCollection
                    TelDestino = itm.Destinatarios.Trim
                    TelDestino = TratarTelefone(TelDestino)
                    ' DataEnviou must equal today's yyyyMMdd text exactly; a row sent yesterday to
                    ' the same phone does not count.
                    If itm.DataEnviou = DataHoje And TelDestino = Fone Then
                        Return False
                    End If
                Next
            End If

            '*******************************************************
            '***************Olhar mensagens Meta
            '*******************************************************
            whereClause = "(TIPO='W' OR TIPO='M') AND STATUS='E' AND TIPOCODDONO='A'"
            ' 'A' rows are outgoing confirmations tied to an appointment. CodigoDono carries the
            ' appointment code and Remetente the agenda name, and both are copied into the message
            ' JSON on a match.
            If dbListaMsg.GetByFilter(resCollection, True, 50, "*", orderByClause, whereClause, 1) = True Then
                Dim TelDestino As String = ""
                For Each itm As ClasseORMListaEnvioMensagens In resCollection
                    Dim vetDestinatarios As String()
                    ' Destinatarios holds the phone before the first '|'. IIf evaluates both
                    ' branches, so Split runs even when there is no '|'. In that case TelDestino
                    ' keeps the value from the previous row, or "" for the first row.
                    vetDestinatarios = IIf(itm.Destinatarios.Contains("|"), itm.Destinatarios.Split("|"), Nothing)

                    If Not vetDestinatarios Is Nothing Then
                        TelDestino = vetDestinatarios(0)
                    End If

                    TelDestino = TratarTelefone(TelDestino)
                    ' The first match wins. The code and agenda are written into the message JSON,
                    ' and vetParametro(2) is replaced by the re-serialized text. The array is the
                    ' caller's own array, so TrataMensagemComAgendamento receives the enriched
                    ' JSON.
                    If itm.DataEnviou = DataHoje And TelDestino = Fone Then
                        Dim CodAgendamentoEnviado As String = itm.CodigoDono.ToString
                        Dim AgendaEnviada As String = itm.Remetente

                        obJsonMsgAtual("CODAGENDAMENTO") = CodAgendamentoEnviado
                        obJsonMsgAtual("NOMEAGENDA") = AgendaEnviada
                        vetParametro(2) = JsonConvert.SerializeObject(obJsonMsgAtual, Formatting.Indented)
                        retAgendaDoctors = True
                        Exit For
                    End If
                Next
            Else
                ' This branch runs when the 'A' query returns no rows. Status 9 is Btrieve's
                ' end-of-file status, meaning nothing was found. It is cleared so it does not
                ' linger on the shared dbListaMsg object for later calls.
                If dbListaMsg.LastError = 9 Then
                    dbListaMsg.LastError = 0
                    dbListaMsg.LastErrorDescription = ""
                    Return False
                Else
                    dbListaMsg.LastError = dbListaMsg.LastError
                    dbListaMsg.LastErrorDescription = dbListaMsg.LastErrorDescription
                    Return False
                End If
            End If

            ' True only when an 'A' row matched and the JSON was enriched.
            Return retAgendaDoctors

        Catch ex As Exception
            ' A JSON parse failure also lands here. The method then returns False, and
            ' ExecutaTarefaDorreVex tries TrataWebhookZAPI with the same text.
            erro = "erro: FULANO - " & ex.Message.ToString
            Return False
        Finally
            FechaArquivos()
        End Try

    End Function


    ''' <summary>
    ''' Applies a patient's WhatsApp choice to an existing appointment; acao is CONFIRMAR, CANCELAR
    ''' or REMARCAR in any case. A copy of the stored appointment is built, changed for the action
    ''' and handed to utilBots for saving or deletion. Appointments already confirmed or cancelled
    ''' are refused with a fixed text that TrataWebhookZAPI compares literally. Only REMARCAR reads
    ''' obUltimoFluxoProcessado: it fills it with the patient's data so the booking flow can restart
    ''' with them.
    ''' </summary>
    Private Shared Function AtualizarAgendamentoViaWhatsApp(ByVal CodAgendamento As String, ByVal NomeAgenda As String, acao As String, ByRef erroTemp As String, Optional ByRef obUltimoFluxoProcessado As mdlZapAtendimentoAnterior = Nothing) As Boolean
        Try
            Dim Retorno As Boolean = False
            Dim cmdTemp As New BtrvCommand("", Principal.Cn)
            Dim obAgendaMedicaTemp As New CALROLIA.Model.mdlAgendaMedica
            ' '-1' is the value the INI files use for an enabled option (VB True as an integer).
            ' When SMSExcluirAgendamentoCancelado is '-1', a cancellation deletes the appointment
            ' instead of updating it.
            Dim SMSExcluirAgendamentoCancelado As String = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "SMSExcluirAgendamentoCancelado").Trim
            Dim AgWhatsapp As String = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "WPPEnviarConfirmacaoAgendamento").Trim

            ' Convert.ToInt32 throws on a non-numeric code. The Catch then reports the problem
            ' through LastEventDescription and returns False.
            obAgendaMedicaTemp = cmdAgendaMedica.getObjByCodAgendamento(Convert.ToInt32(CodAgendamento), NomeAgenda.ToUpper, cmdTemp)

            ' These extractions tolerate Nothing: a missing appointment or empty fields give "".
            ' The checks below can then work on plain strings.
            Dim ObservacaoAg As String = If(obAgendaMedicaTemp?.Observacao IsNot Nothing, obAgendaMedicaTemp.Observacao.ToString().Trim(), "")
            Dim ConfirmadoAg As String = If(obAgendaMedicaTemp?.PacienteConfirmado IsNot Nothing, obAgendaMedicaTemp.PacienteConfirmado.ToString(), "").Trim()

            If obAgendaMedicaTemp IsNot Nothing Then

                ' A new object is filled from the stored appointment instead of editing the loaded
                ' one. Telefone2 and Email go out empty, and only the fields set in the Select
                ' below change for the chosen action.
                Dim obAgendamento As New mdlAgendaMedica With
                            {.CodAgendamento = Convert.ToInt32(CodAgendamento),
                            .UsrMarcacao = obAgendaMedicaTemp.UsrMarcacao,
                            .NomeAgenda = NomeAgenda.ToUpper,
                             .Data = obAgendaMedicaTemp.Data,
                             .Hora = obAgendaMedicaTemp.Hora,
                             .Atendente = obAgendaMedicaTemp.Atendente,
                             .NomePaciente = obAgendaMedicaTemp.NomePaciente,
                             .Telefone = obAgendaMedicaTemp.Telefone,
                             .Telefone2 = "",
                             .Email = "",
                             .CodPaciente = obAgendaMedicaTemp.CodPaciente,
                             .DtMarcacao = obAgendaMedicaTemp.DtMarcacao,
                             .HoraMarcacao = obAgendaMedicaTemp.HoraMarcacao,
                             .TemFicha = obAgendaMedicaTemp.TemFicha,
                             .Convenio = obAgendaMedicaTemp.Convenio,
                             .Tipo = obAgendaMedicaTemp.Tipo
                             }

                ' This guard stops repeat actions. It ends here when PacienteConfirmado is 'S', or
                ' when the observation already contains 'Confirmado' or 'Cancelado', the text the
                ' CONFIRMAR and CANCELAR branches append. The erroTemp text must stay exactly as
                ' written, because TrataWebhookZAPI tests it with '=' to choose its reply.
                If ConfirmadoAg = "S" Or ObservacaoAg.Contains("Confirmado") Or ObservacaoAg.Contains("Cancelado") Then
                    erroTemp = "Agendamento já Confirmado ou Cancelado."
                    Return False
                End If

                Select Case acao.ToUpper
                    Case "CONFIRMAR"
                        obAgendamento.PacienteConfirmado = "S"
                        obAgendamento.UsrConfirmacao = "ZApiBot"
                        ' The date is stamped as dd/MM/yyyy and the time as HH:mm, built from two
                        ' parts. These are the same formats GravaAgendamento uses for DtMarcacao
                        ' and HoraMarcacao.
                        obAgendamento.DtConfirmacao = System.DateTime.Now.ToString("dd/MM/yyyy")
                        obAgendamento.HoraConfirmacao = System.DateTime.Now.ToString("HH") & ":" & System.DateTime.Now.ToString("mm")
                        obAgendamento.TemObs = "S"
                        ' The '(Confirmado via Bot Whatsapp ...)' line is appended after the
                        ' earlier observation, including its #DTNASCIMENTO and #CPF lines. It
                        ' makes the guard above reject a second confirmation.
                        obAgendamento.Observacao = ObservacaoAg + vbCrLf + "(Confirmado via Bot Whatsapp em " & Now.ToString("G") & ")" & vbCrLf

                    Case "CANCELAR"
                        obAgendamento.TemObs = "S"
                        obAgendamento.Observacao = ObservacaoAg + vbCrLf + "(Cancelado via Bot Whatsapp em " & Now.ToString("G") & ")" & vbCrLf
                        ' Efetivada 'D' marks the appointment as cancelled. The '(Cancelado ...)'
                        ' note likewise blocks later actions through the guard.
                        obAgendamento.Efetivada = "D"
                    Case "REMARCAR"
                        'Temp Para remarcar 
                        Dim NascimentoCPFTemp() As String
                        ' Birth date and CPF are recovered from the observation written by
                        ' GravaAgendamento. The '#DTNASCIMENTO=' and '#CPF=' markers are removed
                        ' and the text is split on vbCrLf, leaving the date first and the CPF
                        ' second.
                        Dim ObservacaoTemp As String = ObservacaoAg
                        Select Case ObservacaoTemp
                            Case ""
                                'Sem Info nascimento CPF
                            Case Else
                                If ObservacaoTemp.Contains("#DTNASCIMENTO") Then
                                    ObservacaoTemp = ObservacaoTemp.Replace("#DTNASCIMENTO=", "")
                                End If
                                If ObservacaoTemp.Contains("#CPF") Then
                                    ObservacaoTemp = ObservacaoTemp.Replace("#CPF=", "")
                                End If
                                NascimentoCPFTemp = ObservacaoTemp.Split(vbCrLf)
                        End Select

                        ' The value is stored as 'AGENDA;code;user', the three-part form
                        ' GravaAgendamento splits back into agenda name, appointment code and
                        ' marking user. For example, 'AGENDA1;1520;USR' makes the later AGENDAR
                        ' step book under code 1520.
                        obUltimoFluxoProcessado.PacienteUltimaAgendaEscolhida = NomeAgenda.ToUpper & ";" & CodAgendamento & ";" & obAgendaMedicaTemp.UsrMarcacao
                        obUltimoFluxoProcessado.PacienteNome = obAgendaMedicaTemp.NomePaciente
                        obUltimoFluxoProcessado.PacienteCodFicha = obAgendaMedicaTemp.CodPaciente
                        obUltimoFluxoProcessado.PacienteCodConvenio = obAgendaMedicaTemp.Convenio
                        obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido = obAgendaMedicaTemp.Tipo
                        obUltimoFluxoProcessado.PacienteUltimoMedicoEscolhido = NomeAgenda

                        ' With an empty observation no split happened, so both values fall back to
                        ' "". A single line yields the birth date with an empty CPF.
                        obUltimoFluxoProcessado.PacienteDtNascimento = If(ObservacaoAg <> "", NascimentoCPFTemp(0), "")
                        obUltimoFluxoProcessado.PacienteCPF = If(ObservacaoAg <> "" AndAlso NascimentoCPFTemp.Length > 1, NascimentoCPFTemp(1), "")

                        If obUltimoFluxoProcessado Is Nothing Then
                            erroTemp = erroTemp + " - Falha ao desmarcar agendamento para remarcar"
                            Return False
                        End If

                    ' Any other action text is refused before anything is saved.
                    Case Else
                        erroTemp = "Ação inválida para o agendamento."
                        Return False
                End Select

                If Not obAgendamento Is Nothing Then
                    ' Only a cancellation with SMSExcluirAgendamentoCancelado enabled deletes the
                    ' appointment. Every other action, REMARCAR included, goes to
                    ' AtualizaAgendamento with the action name.
                    If acao.ToUpper = "CANCELAR" And SMSExcluirAgendamentoCancelado = "-1" Then
                        If utilBots.ExcluirAgendamentoCancelado(obAgendamento, erroTemp) = True Then
                            Retorno = True
                        End If
                    Else
                        If utilBots.AtualizaAgendamento(obAgendamento, erroTemp, acao) = True Then
                            Retorno = True
                        End If
                    End If

                End If
            Else
                ' A missing appointment appends to erroTemp instead of replacing it, so any
                ' earlier text the caller put there is kept.
                erroTemp = erroTemp + " - Agendamento não encontrado."
                Return False
            End If

            Return Retorno
        Catch ex As Exception
            ' Exceptions return False with the message in LastEventDescription. erroTemp is not
            ' changed here, so the caller's literal comparison fails and it sends its generic
            ' problem message.
            Dim erroTempFinal As String = ex.Message.ToString + erroTemp + " Erro registrar o agendamento!"
            LastEventHadError = True
            LastEventDescription = erroTempFinal
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Answers a patient who received an appointment confirmation today. It checks the Doctors
    ''' version and the WhatsApp settings, clears the phone's saved conversation, and loads the
    ''' appointment named by the CODAGENDAMENTO and NOMEAGENDA fields that
    ''' VerificaConfirmacaoAgendamento added. It then asks whether the patient wants to talk about
    ''' it. With an option list configured, state '#0001#' is saved and a 'B' row is logged.
    ''' Otherwise a plain question is sent and state '2003' is saved.
    ''' </summary>
    Public Shared Function TrataMensagemComAgendamento(ByVal vetParametros() As String, ByRef erro As String) As Boolean

        Dim erroTemp As String = ""
        Dim retComunicação As Boolean = True
        Dim obUltimoAtendimento As New mdlZapAtendimentoAnterior
        Dim tableUltimoAtendimento As New DataTable
        Dim vetKeyWordNomeAgenda As New List(Of String)
        Dim CodAgenda As String = ""
        Dim Agenda As String = ""
        Dim TipoAtend As String = ""

        Try
            '***********************************************
            '********Inicio do processamento - Geral Resposta Recebida
            '***********************************************
            Dim respostaRecebida As String = vetParametros(2).Trim
            ' Two JObjects are parsed from the same text. ObjJsonMensagemAtual is stored as the
            ' current message in the saved state; obJsonMsgAtualAgendamento is only read for the
            ' injected appointment fields.
            Dim obJsonMsgAtualAgendamento As New JObject
            Dim ObjJsonMensagemAtual As New JObject
            ObjJsonMensagemAtual = JObject.Parse(vetParametros(2))
            obJsonMsgAtualAgendamento = JObject.Parse(vetParametros(2))

            If vetParametros.Length < 3 Then
                Return False
            End If

            If ObjJsonMensagemAtual Is Nothing Then
                Return False
            End If

            '***********************************************
            '********Validação do ambiente no DoctorsIni
            '***********************************************
            Dim VersaoDoctors As String
            ' Only the major version counts. '12.4.1' gives '12' and passes, while '11.9' gives 11
            ' and stops processing. Text without '.' is parsed whole, and an empty or non-numeric
            ' value throws into the Catch.
            VersaoDoctors = INIRead(DiretorioSistema & "\DOCTORS.INI", "Instalacao", "UltimaVersaoExecutada").Trim
            Dim vetVersao As String() = IIf(VersaoDoctors.Contains("."), VersaoDoctors.Split("."), Nothing)
            If Not vetVersao Is Nothing Then
                VersaoDoctors = vetVersao(0)
            End If

            If Int32.Parse(VersaoDoctors) < 12 Then
                Dim erroStr As String = "Erro versão Do Doctors local!"
                LastEventHadError = True
                LastEventDescription = erroStr
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Versão Doctors - " & erroTemp)
                End If
                Return False
            End If

            Dim ProvedorWhatsApp As String
            Dim BotWhatsAppAgendamentoLigado As String
            ProvedorWhatsApp = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "ProvedorWhatsApp").ToString.Trim
            BotWhatsAppAgendamentoLigado = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTUsaBotAgendamento").ToString.Trim

            ' Both WhatsApp switches in DOCTORS.INI must be '-1'. Any other value, including an
            ' empty one, stops processing with the reason in LastEventDescription.
            If ProvedorWhatsApp <> "-1" Then
                'erro Bot Whapp desligado
                Dim erroStr As String = "Bot não configurado para ZAPI."
                LastEventHadError = True
                LastEventDescription = erroStr
                erroTemp = erroStr
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Configuração do Bot - " & erroTemp)
                End If

                Return False
            End If

            If BotWhatsAppAgendamentoLigado <> "-1" Then
                'erro Bot Whapp desligado
                Dim erroStr As String = "Bot de Agendamento não está habilitado."
                LastEventHadError = True
                LastEventDescription = erroStr
                erroTemp = erroStr
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Configuração do Bot - " & erroTemp)
                End If

                Return False
            End If

            '********************************************************************
            '****************Deletar os dados das chaves até o momento
            '********************************************************************
            Dim Fone As String = getFoneByJson(ObjJsonMensagemAtual)
            Dim TextoRespostaRecebida As String = GetTextoResposta(ObjJsonMensagemAtual)
            ' The phone's previous conversation rows are deleted first, so this reply starts a
            ' fresh state that only the values saved below will fill.
            ApagaDadosFluxoByFone(Fone)

            Dim Foneretorno As String = Fone
            Dim cmdTemp As New BtrvCommand("", Principal.Cn)
            Dim obAgendaMedicaTemp As New CALROLIA.Model.mdlAgendaMedica

            ' These tokens exist only when VerificaConfirmacaoAgendamento injected them; otherwise
            ' CodAgenda and Agenda stay "".
            If obJsonMsgAtualAgendamento.SelectToken("CODAGENDAMENTO") IsNot Nothing Then
                CodAgenda = obJsonMsgAtualAgendamento.SelectToken("CODAGENDAMENTO").ToString.Trim
            End If

            If obJsonMsgAtualAgendamento.SelectToken("NOMEAGENDA") IsNot Nothing Then
                Agenda = obJsonMsgAtualAgendamento.SelectToken("NOMEAGENDA").ToString.Trim
            End If


            ' The key is kept as 'code;agenda', for example '1520;AGENDA1'. TrataWebhookZAPI
            ' splits FluxoUltimoKeyWord on ';' in the '#0001#' state to recover both parts.
            Dim IDAgendamento As String = CodAgenda + ";" & Agenda


            'Verificar uma configuração para evitar que seja disparado em look up de fluxo
            Dim UsaBotAgenda As String = INIRead(DiretorioDadosPublico & "\agendas.ini", Agenda, "BOTUsaBotAgendamento").Trim
            ' Besides the global switch, the agenda's own section in agendas.ini must set
            ' BOTUsaBotAgendamento to '-1'.
            If UsaBotAgenda <> "-1" Then
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Agenda não usa Bot - " & Agenda)
                End If

                Return False
            End If

            Dim NomePacienteTemp As String = ""
            Dim strCPF As String = ""
            Dim strDtNascimento As String = ""
            ApagaDadosFluxoByFone(Fone)

            ' getObjByCodAgendamento may return Nothing. In that case the else branch below still
            ' greets the patient, naming only the agenda.
            obAgendaMedicaTemp = cmdAgendaMedica.getObjByCodAgendamento(Convert.ToInt32(CodAgenda), Agenda.ToUpper, cmdTemp)
            Dim MensagemEnviada As String

            If obAgendaMedicaTemp IsNot Nothing Then
                NomePacienteTemp = obAgendaMedicaTemp.NomePaciente.ToString.Trim

                If obAgendaMedicaTemp.Observacao IsNot Nothing Then
                    ' Observation lines written by GravaAgendamento look like
                    ' '#DTNASCIMENTO=<date>' and '#CPF=<digits>'. Each line is scanned and its
                    ' marker removed. An observation with no vbCrLf is not scanned, which leaves
                    ' both values empty.
                    If obAgendaMedicaTemp.Observacao.Contains(vbCrLf) Then

                        Dim vetItensINI As String()
                        vetItensINI = obAgendaMedicaTemp.Observacao.Split(vbCrLf)
                        Dim Item As String

                        For Each Item In vetItensINI
                            If Item.ToUpper.Contains("#CPF=") Then
                                strCPF = Item.Replace("#CPF=", "").Trim
                            End If
                            If Item.ToUpper.Contains("#DTNASCIMENTO=") Then
                                strDtNascimento = Item.Replace("#DTNASCIMENTO=", "").Trim
                            End If
                        Next

                    End If
                End If

                ' The web type code decides the wording. Code 1 is a Consulta and 3 a Retorno; 0
                ' counts as Retorno only when the stored Tipo is 'R'. Every other code gets the
                ' neutral wording and no type is recorded.
                Dim CodTipoAtendimento = cmdAgendaMedica.GetCodigoTipoAtendimentosWeb(obAgendaMedicaTemp.Tipo)

                If CodTipoAtendimento = 1 Then
                    ' PacienteTipoAtendimentoEscolhido, saved with the state, drives
                    ' TrataWebhookZAPI: a 'Retorno' appointment is offered only Confirmar and
                    ' Cancelar.
                    obUltimoAtendimento.PacienteTipoAtendimentoEscolhido = "Consulta"
                    TipoAtend = "uma Consulta marcada"
                ElseIf CodTipoAtendimento = 3 Then
                    obUltimoAtendimento.PacienteTipoAtendimentoEscolhido = "Retorno"
                    TipoAtend = "um Retorno marcado"
                ElseIf CodTipoAtendimento = 0 AndAlso obAgendaMedicaTemp.Tipo = "R" Then
                    obUltimoAtendimento.PacienteTipoAtendimentoEscolhido = "Retorno"
                    TipoAtend = "um Retorno marcado"
                Else
                    TipoAtend = "um Agendamento marcado"
                End If

                ' The agenda name is shown with its first letter upper-cased and the rest
                ' lower-cased, so 'AGENDA1' becomes 'Agenda1'. An empty name makes Agenda(0) throw
                ' into the Catch.
                MensagemEnviada = "Olá! Identificamos que você já possui " & TipoAtend & " com " & Char.ToUpper(Agenda(0)) & Agenda.Substring(1).ToLower() & " no dia " & obAgendaMedicaTemp.Data & " às " & obAgendaMedicaTemp.Hora & ". Deseja falar sobre este agendamento? Digite SIM para continuar ou NÃO para iniciar atendimento!"
            Else
                MensagemEnviada = "Olá! Identificamos que você já possui um agendamento com " & Char.ToUpper(Agenda(0)) & Agenda.Substring(1).ToLower() & ". Deseja falar sobre este agendamento? Digite SIM para continuar ou NÃO para iniciar atendimento!"
            End If

            vetKeyWordNomeAgenda = New List(Of String)
            ' VerificaConfigAtendente returns the option list for this agenda, or Nothing. Nothing
            ' selects the plain-text branch below.
            vetKeyWordNomeAgenda = utilBots.VerificaConfigAtendente(Agenda, MensagemEnviada, "Z")

            If Not vetKeyWordNomeAgenda Is Nothing Then
                If SendMensagemComOpcoes(Fone, MensagemEnviada, vetKeyWordNomeAgenda, erro) Then

                    ' '#0001#' is one of the '#' codes TrataWebhookZAPI handles before the
                    ' numbered flow. The patient's next reply is read as yes or no about this
                    ' appointment.
                    obUltimoAtendimento.FluxoUltimoCodigo = "#0001#"
                    obUltimoAtendimento.PacienteNome = NomePacienteTemp
                    obUltimoAtendimento.PacienteCPF = strCPF
                    obUltimoAtendimento.PacienteDtNascimento = strDtNascimento
                    obUltimoAtendimento.FluxoUltimoKeyWord = IDAgendamento
                    obUltimoAtendimento.FluxoUltimaMensagemEnviada = MensagemEnviada
                    ' The delivery time feeds the 12-hour and day-change restart check in
                    ' TrataWebhookZAPI.
                    obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                    obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual

                    ' The state is saved first. GravaUltimoFluxoProcessado closes both tables in
                    ' its Finally, which is why AbreArquivos is called again before the insert
                    ' below.
                    GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)

                    ' This 'B' row (type W, status E, sent today, recipient Fone) is what
                    ' VerificaConfirmacaoAgendamento's first query finds. Later messages from this
                    ' phone today therefore bypass this method and go to TrataWebhookZAPI.
                    Dim envioMsg As New DoctorsOffice.Util.Orms.ClasseORMListaEnvioMensagens
                    envioMsg.Tipo = "W"
                    envioMsg.Status = "E"
                    envioMsg.TipoCodDono = "B"
                    envioMsg.CodigoDono = CInt(CodAgenda)
                    envioMsg.Remetente = Agenda
                    envioMsg.Usuario = "DORREVEX"
                    'Montar o telefone
                    envioMsg.Destinatarios = Fone
                    envioMsg.ObsStatus = "Resposta confirmação agendamento"

                    envioMsg.DataCriou = Now.ToString("yyyyMMdd")
                    envioMsg.HoraCriou = Now.ToString("HH:mm")
                    envioMsg.DataEnviou = Now.ToString("yyyyMMdd")
                    envioMsg.HoraEnviou = Now.ToString("HH:mm")
                    envioMsg.Mensagem = MensagemEnviada
                    ' dbListaMsg is reopened here because the previous save closed it. When
                    ' opening fails, the row is not written and no error is reported.
                    If AbreArquivos() Then
                        dbListaMsg.Insert(envioMsg)
                    End If

                Else
                    Return False
                End If

            Else

                ' In the plain-text branch, state '2003' is saved but no 'B' row is written.
                Dim MensagemEnviada1 As String
                MensagemEnviada1 = MensagemEnviada
                If SendMensagemSimples(Fone, MensagemEnviada1, erro) Then

                    obUltimoAtendimento.FluxoUltimoCodigo = "2003"
                    obUltimoAtendimento.PacienteNome = NomePacienteTemp
                    obUltimoAtendimento.PacienteCPF = strCPF
                    obUltimoAtendimento.PacienteDtNascimento = strDtNascimento
                    obUltimoAtendimento.FluxoUltimoKeyWord = IDAgendamento
                    obUltimoAtendimento.FluxoUltimaMensagemEnviada = MensagemEnviada1
                    obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                    obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual

                    GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)

                End If
            End If

        Catch ex As Exception
            ' erro receives the exception text, and Finally closes the tables in every case.
            erro = ex.Message.ToString
            Return False
        Finally
            FechaArquivos()
        End Try


    End Function

    ''' <summary>
    ''' General conversation handler. After the same version and configuration checks as
    ''' TrataMensagemComAgendamento, it loads the phone's saved state through
    ''' utilBots.GetAtendimentoAnterior. It then handles the appointment states '#0001#' and
    ''' '#0002#', decides whether the conversation restarts, applies the control words REINICIAR,
    ''' NOVO and 0, and validates the reply against the attribute the last step asked for. Finally
    ''' it runs ProcessaArquivoFluxo. Most invalid replies get a warning and return False without
    ''' advancing the state, so the same question stays pending.
    ''' </summary>
    Public Shared Function TrataWebhookZAPI(ByVal vetParametros() As String, ByRef erro As String) As Boolean

        Dim erroTemp As String = ""
        Dim isNewAtendimento As Boolean = True
        '***********************************************
        '********Validação do ambiente no DoctorsIni
        '***********************************************
        Dim VersaoDoctors As String
        VersaoDoctors = INIRead(DiretorioSistema & "\DOCTORS.INI", "Instalacao", "UltimaVersaoExecutada").Trim
        Dim vetVersao As String() = IIf(VersaoDoctors.Contains("."), VersaoDoctors.Split("."), Nothing)
        If Not vetVersao Is Nothing Then
            VersaoDoctors = vetVersao(0)
        End If

        ' The same major-version rule applies as in TrataMensagemComAgendamento. Here it sits
        ' outside any Try, so a non-numeric version raises to ExecutaTarefaDorreVex.
        If Int32.Parse(VersaoDoctors) < 12 Then
            Dim erroStr As String = "Erro versão Do Doctors local!"
            LastEventHadError = True
            LastEventDescription = erroStr
            If IsModoDebug = True Then
                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Versão Doctors - " & erroTemp)
            End If

        Else

            Dim ProvedorWhatsApp As String
            Dim BotWhatsAppAgendamentoLigado As String
            ProvedorWhatsApp = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "ProvedorWhatsApp").ToString.Trim
            BotWhatsAppAgendamentoLigado = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTUsaBotAgendamento").ToString.Trim

            ' A failed configuration check only sets the LastEvent fields. Control then reaches
            ' the end of the function without processing the message.
            If ProvedorWhatsApp <> "-1" Then
                'erro Bot Whapp desligado
                Dim erroStr As String = "Bot não configurado para Meta."
                LastEventHadError = True
                LastEventDescription = erroStr
                erroTemp = erroStr
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Configuração Do Bot - " & erroTemp)
                End If

            ElseIf BotWhatsAppAgendamentoLigado <> "-1" Then
                'erro Bot Whapp desligado
                Dim erroStr As String = "Bot de Agendamento não está habilitado."
                LastEventHadError = True
                LastEventDescription = erroStr
                erroTemp = erroStr
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Configuração Do Bot - " & erroTemp)
                End If

            ElseIf vetParametros.Length < 3 Then
                Return False

            Else
                Dim obUltimoAtendimento As New mdlZapAtendimentoAnterior

                Dim tableUltimoAtendimento As New DataTable
                Dim respostaRecebida As String = vetParametros(2).Trim

                Dim ObjJsonMensagemAtual As New JObject

                ObjJsonMensagemAtual = JObject.Parse(vetParametros(2))

                If ObjJsonMensagemAtual Is Nothing Then
                    Return False
                End If

                '********************************************************************
                '***************Verificar retorno de existencia de ultimo atendimento 
                Dim Fone As String = getFoneByJson(ObjJsonMensagemAtual)
                ' TextoRespostaRecebida is the patient's reply as extracted by GetTextoResposta.
                ' It drives the '#' states, the control words and the answer validation below.
                Dim TextoRespostaRecebida As String = GetTextoResposta(ObjJsonMensagemAtual)

                ' GetAtendimentoAnterior fills obUltimoAtendimento from the rows saved for this
                ' phone. A failure returns a MontaErroJson text in erro. A Nothing object
                ' afterwards is treated as a new conversation in the else branch further down.
                If Not utilBots.GetAtendimentoAnterior(Fone, obUltimoAtendimento, tableUltimoAtendimento, erroTemp) Then
                    erro = MontaErroJson(1, erroTemp)
                    Return False
                End If

                If obUltimoAtendimento IsNot Nothing Then
                    obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual
                    ' Codes containing '#' mark the appointment states written by
                    ' TrataMensagemComAgendamento and by the '#0001#' branch. They are handled
                    ' here, before the numbered flow logic.
                    Dim scodigoFluxoUltimoAtendimento As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.FluxoUltimoCodigo), "", obUltimoAtendimento.FluxoUltimoCodigo.Trim)

                    If scodigoFluxoUltimoAtendimento IsNot Nothing AndAlso scodigoFluxoUltimoAtendimento.Contains("#") Then
                        'tratar os fluxos de mensagens com agendamento
                        Select Case scodigoFluxoUltimoAtendimento
                            Case "#0001#"
                                Dim vetUltimoFluxoKeyWordAgenda2() As String
                                Dim CodAgenda2 As String
                                Dim NomeAgenda2 As String

                                ' FluxoUltimoKeyWord must be 'code;agenda' as saved earlier.
                                ' Without ';' the reply cannot be tied to an appointment, so
                                ' processing stops.
                                If obUltimoAtendimento.FluxoUltimoKeyWord.Contains(";") Then
                                    vetUltimoFluxoKeyWordAgenda2 = obUltimoAtendimento.FluxoUltimoKeyWord.Split(";")
                                    CodAgenda2 = vetUltimoFluxoKeyWordAgenda2(0).Trim
                                    NomeAgenda2 = vetUltimoFluxoKeyWordAgenda2(1).Trim
                                Else
                                    If IsModoDebug = True Then
                                        utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Erro dados agendamento Confirmação")
                                    End If
                                    Return False

                                End If


                                ' An empty reply matches none of the answers. It falls through to
                                ' the checks below with the '#0001#' state unchanged.
                                If Not TextoRespostaRecebida Is Nothing AndAlso TextoRespostaRecebida <> "" Then

                                    TextoRespostaRecebida = TextoRespostaRecebida.ToString.Trim

                                    ' Accepted yes answers are '1', 'SIM' or 'S' in any case;
                                    ' accepted no answers are '2', 'NÃO' or 'N'. 'NAO' without the
                                    ' accent is not accepted in this state.
                                    If TextoRespostaRecebida = "1" Or TextoRespostaRecebida.ToUpper = "SIM" Or TextoRespostaRecebida.ToUpper = "S" Then

                                        ' Appending ';RETORNO' to the agenda name makes
                                        ' SendBotoesAgendamento leave out option 3. The suffix is
                                        ' also saved in FluxoUltimoKeyWord, but the '#0002#'
                                        ' branch reads only the first two ';' parts, so it has no
                                        ' effect there.
                                        If obUltimoAtendimento.PacienteTipoAtendimentoEscolhido = "Retorno" Then
                                            'Retorno não oferece a opção de remarcar
                                            NomeAgenda2 += ";RETORNO"
                                        End If

                                        'Gerar as opções do agendamento (confirmar, cancelar e remarcar)
                                        If SendBotoesAgendamento(Fone, NomeAgenda2, CodAgenda2, erro) = True Then
                                            ' State '#0002#' means the option menu was sent; the
                                            ' next reply is handled by the branch below.
                                            obUltimoAtendimento.FluxoUltimoCodigo = "#0002#"
                                            obUltimoAtendimento.FluxoUltimoKeyWord = (CodAgenda2 & ";" & NomeAgenda2)
                                            obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Botões de Agendamento"
                                            obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                                            obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                                            obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual
                                            GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)
                                            Exit Function
                                        Else
                                            If IsModoDebug = True Then
                                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Envio botões confirmação - " & Now.ToString("G") & erroTemp)
                                            End If
                                        End If


                                    ElseIf TextoRespostaRecebida = "2" Or TextoRespostaRecebida.ToUpper = "NÃO" Or TextoRespostaRecebida.ToUpper = "N" Then
                                        'limpar os dados do fluxo do paciente e seguir o atendimento normal
                                        ApagaDadosFluxoByFone(Fone)
                                        ' A no deletes the saved rows and sends a redirect notice.
                                        ' isNewAtendimento is set to True, although the restart
                                        ' checks further down may still change it.
                                        Dim ResultadoEnvio As Boolean
                                        ResultadoEnvio = SendMensagemSimples(Fone, "Estamos redirecionado você", erro)

                                        If ResultadoEnvio = True Then
                                            isNewAtendimento = True
                                        Else
                                            If IsModoDebug = True Then
                                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Encaminhar fluxo - " & Now.ToString("G") & erroTemp)
                                            End If
                                        End If


                                    Else
                                        ' Any other reply sends a reminder and returns False. The
                                        ' '#0001#' state is left untouched, so the next reply is
                                        ' read against the same question.
                                        Dim ResultadoEnvio As Boolean
                                        ResultadoEnvio = SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite o número correspondente a sua escolha⚠️", erro)

                                        If ResultadoEnvio = False Then
                                            If IsModoDebug = True Then
                                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & erroTemp)
                                            End If
                                        End If

                                        Return False
                                    End If
                                End If

                            ' This state handles the reply to the option menu: '1' confirms, '2'
                            ' cancels and '3' reschedules. Only these exact digits count, not the
                            ' words.
                            Case "#0002#"

                                'resposta às opções do agendamento: confirmar, cancelar ou remarcar
                                If Not TextoRespostaRecebida Is Nothing AndAlso TextoRespostaRecebida <> "" Then
                                    TextoRespostaRecebida = TextoRespostaRecebida.ToString.Trim
                                    Dim vetUltimoFluxoKeyWordTemp() As String
                                    Dim CodAgendamentoTemp As String
                                    Dim NomeAgendamentoTemp As String

                                    ' FluxoUltimoKeyWord was saved as 'code;agenda', possibly with
                                    ' ';RETORNO' appended. Parts 0 and 1 give the appointment code
                                    ' and the agenda.
                                    If obUltimoAtendimento.FluxoUltimoKeyWord.Contains(";") Then
                                        vetUltimoFluxoKeyWordTemp = obUltimoAtendimento.FluxoUltimoKeyWord.Split(";")
                                        CodAgendamentoTemp = vetUltimoFluxoKeyWordTemp(0).Trim
                                        NomeAgendamentoTemp = vetUltimoFluxoKeyWordTemp(1).Trim
                                    Else
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & " - Erro dados agendamento Confirmação-BOTÕES")
                                        End If
                                        Return False
                                    End If

                                    Dim msgAoPaciente As String = ""

                                    If TextoRespostaRecebida = "1" Then

                                        'Confirmar
                                        If AtualizarAgendamentoViaWhatsApp(CodAgendamentoTemp, NomeAgendamentoTemp, "confirmar", erroTemp) = True Then
                                            msgAoPaciente = "✅ Seu agendamento na agenda " + NomeAgendamentoTemp + " foi confirmado com sucesso! ✅"

                                            Dim retornoSendMsg As Boolean
                                            retornoSendMsg = SendMensagemSimples(Fone, msgAoPaciente, erro)

                                            If retornoSendMsg = False Then
                                                utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                            End If
                                            ' Exit Function leaves the saved state at '#0002#',
                                            ' since no new state is written after a confirmation.
                                            ' A later '1' therefore hits the guard and gets the
                                            ' 'already confirmed' reply.
                                            Exit Function

                                        Else

                                            ' The literal comparison with
                                            ' AtualizarAgendamentoViaWhatsApp's guard text
                                            ' separates an action already done from a real
                                            ' failure.
                                            If erroTemp = "Agendamento já Confirmado ou Cancelado." Then
                                                msgAoPaciente = "✅ Seu agendamento na agenda " + NomeAgendamentoTemp + " já foi confirmado anteriormente! ✅"

                                                Dim retornoSendMsg As Boolean
                                                retornoSendMsg = SendMensagemSimples(Fone, msgAoPaciente, erro)

                                                If retornoSendMsg = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If
                                                Exit Function

                                            Else
                                                If SendMensagemSimples(Fone, "⚠️Houve um problema ao confirmar seu agendamento. Favor entrar em contato com a clínica⚠️", erro) = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If

                                            End If

                                        End If

                                    ElseIf TextoRespostaRecebida = "2" Then

                                        'Cancelar
                                        If AtualizarAgendamentoViaWhatsApp(CodAgendamentoTemp, NomeAgendamentoTemp, "cancelar", erroTemp) = True Then
                                            ' Cancellation also ends with Exit Function and leaves
                                            ' the state at '#0002#'. A repeated '2' then meets the
                                            ' guard and gets the 'already cancelled' reply.
                                            msgAoPaciente = "✅ Seu agendamento na agenda " + NomeAgendamentoTemp + " foi cancelado! ✅"

                                            Dim retornoSendMsg As Boolean
                                            retornoSendMsg = SendMensagemSimples(Fone, msgAoPaciente, erro)

                                            If retornoSendMsg = False Then
                                                utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                            End If
                                            Exit Function

                                        Else

                                            If erroTemp = "Agendamento já Confirmado ou Cancelado." Then
                                                msgAoPaciente = "✅ Seu agendamento na agenda " + NomeAgendamentoTemp + " já foi cancelado anteriormente! ✅"

                                                Dim retornoSendMsg As Boolean
                                                retornoSendMsg = SendMensagemSimples(Fone, msgAoPaciente, erro)

                                                If retornoSendMsg = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If
                                                Exit Function

                                            Else
                                                If SendMensagemSimples(Fone, "⚠️Houve um problema ao confirmar seu agendamento. Favor entrar em contato com a clínica⚠️", erro) = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If
                                            End If


                                        End If


                                    ElseIf TextoRespostaRecebida = "3" Then

                                        ' The saved rows are cleared before rescheduling. The
                                        ' in-memory obUltimoAtendimento is then refilled with the
                                        ' patient's data by AtualizarAgendamentoViaWhatsApp and
                                        ' saved again with code 1300.
                                        ApagaDadosFluxoByFone(Fone)

                                        'Remarcar - cancela e apresenta o fluxo de marcação novamente
                                        If AtualizarAgendamentoViaWhatsApp(CodAgendamentoTemp, NomeAgendamentoTemp, "remarcar", erroTemp, obUltimoAtendimento) = True Then

                                            ' Code 1300 puts the conversation at the step that
                                            ' asks the patient to choose a doctor, and
                                            ' FluxoUltimoKeyWord now holds only the agenda name.
                                            ' No Exit Function follows, so execution continues
                                            ' into the restart check and ProcessaArquivoFluxo,
                                            ' which goes on with flow lines coded above the stored
                                            ' one.
                                            obUltimoAtendimento.FluxoUltimoCodigo = "1300"
                                            obUltimoAtendimento.FluxoUltimoKeyWord = NomeAgendamentoTemp
                                            obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Selecione ou digite o número Do médico para o atendimento, ou 0 para voltar ao início Do menu."
                                            obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                                            obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                                            obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual
                                            GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)


                                            ' isNewAtendimento False keeps the rescheduled
                                            ' patient's data for the flow instead of starting from
                                            ' its first line.
                                            isNewAtendimento = False
                                            Dim ResultadoEnvio As Boolean
                                            ResultadoEnvio = SendMensagemSimples(Fone, "Estamos redirecionado você ao Bot de atendimento. Envie uma mensagem pra continuar!", erro)

                                            If ResultadoEnvio = False Then
                                                If IsModoDebug = True Then
                                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", "Encaminhar fluxo - " & Now.ToString("G") & erroTemp)
                                                End If
                                            End If

                                        Else

                                            'erro Agendamento
                                            If erroTemp = "Agendamento já Confirmado ou Cancelado." Then
                                                msgAoPaciente = "✅ Seu agendamento na agenda " + NomeAgendamentoTemp + " já foi alterado anteriormente! ✅"

                                                Dim retornoSendMsg As Boolean
                                                retornoSendMsg = SendMensagemSimples(Fone, msgAoPaciente, erro)

                                                If retornoSendMsg = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Cancelamento Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If
                                                Exit Function

                                            Else
                                                If SendMensagemSimples(Fone, "⚠️Houve um problema ao remarcar seu agendamento. Favor entrar em contato com a clínica⚠️", erro) = False Then
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Confirmação Agendamento", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                                                End If

                                            End If

                                        End If
                                    Else
                                        ' Any other reply sends a reminder. Unlike the '#0001#'
                                        ' branch it does not return, so processing continues into
                                        ' the checks and the flow below.
                                        Dim ResultadoEnvio As Boolean
                                        ResultadoEnvio = SendMensagemSimples(Fone, "⚠️Favor selecione uma opção ou digite o número correspondente a sua escolha⚠️", erro)

                                        If ResultadoEnvio = False Then
                                            If IsModoDebug = True Then
                                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoMETA", Now.ToString("G") & erroTemp)
                                            End If
                                        End If
                                    End If

                                End If


                            ' Other '#' codes fall through to the numbered checks unchanged.
                            Case Else

                        End Select

                    End If

                    ' This is the restart rule for numbered states: more than 12 hours since the
                    ' last delivery, or a different day of the month, counts as stale. Example: a
                    ' last delivery at 23:50 and a reply at 00:10 the next day differ in Day, so
                    ' the conversation restarts after only 20 minutes.
                    If obUltimoAtendimento.getUltimoFluxoCodigo > 0 Then
                        'Se o tempo for maior que 12 horas ou já mudou o dia, reinicia o atendimento conforme a etapa em que parou
                        If Now.Subtract(obUltimoAtendimento.getDataHoraUltimaEntregaDorreVex()).TotalHours > 12 Or Now.Day.ToString() <> obUltimoAtendimento.getDataHoraUltimaEntregaDorreVex.Day.ToString() Then
                            ' Stale conversations past code 1171 restart with the phone and data
                            ' already saved, through IniciaAtendimentoComFoneSalvoNoFluxo. Earlier
                            ' ones start over as new.
                            If obUltimoAtendimento.getUltimoFluxoCodigo > 1171 Then
                                utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoAtendimento)
                                isNewAtendimento = False
                            Else
                                isNewAtendimento = True
                            End If
                        Else

                            ' Within the time window, a known phone continues from where it
                            ' stopped.
                            If Fone <> "" And obUltimoAtendimento.getUltimoFluxoCodigo > 0 Then

                                isNewAtendimento = False
                            Else

                                isNewAtendimento = True

                            End If
                        End If

                    Else
                        isNewAtendimento = True
                    End If

                Else
                    isNewAtendimento = True ' não existe atendimento anterior: novo paciente ou novo atendimento
                    ' A blank state object is created so the command checks and the flow below can
                    ' call its methods.
                    obUltimoAtendimento = New mdlZapAtendimentoAnterior
                    obUltimoAtendimento.JsonMensagemAtual = ObjJsonMensagemAtual
                    TextoRespostaRecebida = GetTextoResposta(ObjJsonMensagemAtual)

                End If

                'REINICIAR libera o paciente para um novo atendimento
                If TextoRespostaRecebida.ToUpper.Trim = "REINICIAR" AndAlso obUltimoAtendimento.getUltimoFluxoCodigo <> 2002 Then
                    ' REINICIAR deletes the saved conversation when
                    ' BOTPermitirReiniciarAgendamentos is '-1' or '1'. At code 2002 the word is
                    ' not treated as a command, because NOVO applies there instead.
                    Dim msgendamentos As String = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirReiniciarAgendamentos", "").Trim
                    If msgendamentos = "-1" Or msgendamentos = "1" Then
                        ApagaDadosFluxoByFone(Fone)
                        isNewAtendimento = True
                    Else
                        'comando não permitido
                        Dim erroStr As String = "⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️"
                        If Not SendMensagemSimples(Fone, erroStr, erroTemp) = True Then
                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Resposta REINICIAR", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                        End If
                    End If
                End If

                'NOVO após o fim do fluxo inicia um novo agendamento
                If TextoRespostaRecebida.ToUpper.Trim = "NOVO" AndAlso obUltimoAtendimento.getUltimoFluxoCodigo = 2002 Then
                    ' NOVO counts only at code 2002 and needs BOTPermitirMarcarVariosAgendamentos.
                    ' The FIM step tells patients to type 'novo' when that same setting is '-1'.
                    Dim msgendamentos As String = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirMarcarVariosAgendamentos", "").Trim
                    If msgendamentos = "-1" Or msgendamentos = "1" Then
                        utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoAtendimento)
                        isNewAtendimento = False
                    Else
                        'comando não permitido
                        Dim erroStr As String = "⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️"
                        If Not SendMensagemSimples(Fone, erroStr, erroTemp) = True Then
                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Resposta NOVO", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                        End If

                    End If
                End If

                '0 volta às opções durante a escolha do agendamento
                If TextoRespostaRecebida.ToUpper.Trim = "0" AndAlso obUltimoAtendimento.getUltimoFluxoCodigo < 1360 And obUltimoAtendimento.getUltimoFluxoCodigo > 1171 Then
                    ' '0' goes back only while the code lies strictly between 1171 and 1360, for
                    ' example at 1300 but not at 1360. When the setting is disabled, a warning is
                    ' sent and False returned; other replies continue.
                    Dim msgendamentos As String = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirVoltarOpcoes", "").Trim
                    If msgendamentos = "-1" Or msgendamentos = "1" Then
                        utilBots.IniciaAtendimentoComFoneSalvoNoFluxo(obUltimoAtendimento)
                        isNewAtendimento = False
                    Else
                        'comando não permitido
                        Dim erroStr As String = "⚠️ O comando não está habilitado. Favor entrar em contato com o suporte para mais informações⚠️"
                        If Not SendMensagemSimples(Fone, erroStr, erroTemp) = True Then
                            utilLogs.EscreveLogErroEnvioWPP("cmdFluxoZapAgendamento.vb", "TrataWbhookZAPI", obUltimoAtendimento.getUltimoFluxoCodigo.ToString, "Resposta VOLTAR", cmdEnvioWpps.LastErrorCode, erroTemp, "")
                        End If
                        Return False
                    End If
                End If

                ' Answer validation runs only for a continuing conversation whose last step read
                ' input. The expected attribute, such as '$TIPOATEND' or '@PACIENTECPF', selects
                ' the rule.
                If isNewAtendimento = False Then
                    'Valida a resposta recebida para o atributo esperado
                    If obUltimoAtendimento.UltimoKeyWordFoiRead = True Then
                        Dim TextKeyWord As String
                        Dim textoRecebido As String
                        Dim vetKeyWordTemp As List(Of String)

                        TextKeyWord = obUltimoAtendimento.FluxoUltimoAtributoEsperado
                        textoRecebido = TextoRespostaRecebida

                        vetKeyWordTemp = New List(Of String)

                        Dim itemKeyWord As String
                        ' '@PACIENTECPF' becomes 'PACIENTECPF' and '$TIPOATEND' becomes
                        ' 'TIPOATEND'. Attributes with no case here are not validated and pass
                        ' straight to the flow.
                        itemKeyWord = TextKeyWord.ToUpper.Trim().Replace("@", "").Replace("$", "")

                        Select Case itemKeyWord
                            Case "SIMNAO"
                                ' SIMNAO answers are stored as typed; the flow's IF step decides
                                ' later whether they mean yes or no.
                                obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, TextoRespostaRecebida)
                            Case "PACIENTECPF"
                                ' Each rejected answer sends a warning and returns False before
                                ' ProcessaArquivoFluxo runs. The stored state and the pending
                                ' question therefore stay as they were.
                                If utilGenerics.ValidaCPF(TextoRespostaRecebida) = True Then
                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, TextoRespostaRecebida)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️CPF inválido. Favor digitar um CPF válido⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta CPF Errado - " & erroTemp)
                                        End If
                                    End If
                                    Return False
                                End If
                            Case "PACIENTENOME"
                                If utilBots.ValidarNome(TextoRespostaRecebida) = True Then
                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, TextoRespostaRecebida)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Favor digitar nome e SOBRENOME sem caracteres especiais⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta SOBRENOME Errado - " & erroTemp)
                                        End If
                                    End If

                                    Return False
                                End If
                            Case "PACIENTEDTNASCIMENTO"
                                If utilBots.ValidarDataNascimento(TextoRespostaRecebida) = True Then
                                    ' Dotted dates are accepted and normalized, so dd.MM.yyyy is
                                    ' stored as dd/MM/yyyy.
                                    TextoRespostaRecebida = TextoRespostaRecebida.Replace(".", "/")
                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, TextoRespostaRecebida)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Data inválida, favor digitar uma data válida! Exemplo: 02/09/1945 ou 02.09.1945", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta DtNascimento Errado - " & erroTemp)
                                        End If
                                    End If
                                    Return False
                                End If
                            Case "TIPOATEND"
                                ' The reply must be a number and one of the options saved with the
                                ' list, as checked by ValidarListaRecebidaUsuario. The stored
                                ' value is that option's saved value, not the digit typed.
                                If IsNumeric(TextoRespostaRecebida) = True AndAlso utilBots.ValidarListaRecebidaUsuario(TextoRespostaRecebida, obUltimoAtendimento) = True Then
                                    Dim ValorSelecionado As String = obUltimoAtendimento.GetValueFromKeyValuePair(TextoRespostaRecebida)
                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, ValorSelecionado)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Favor digitar apenas o número correspondente a sua escolha⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta TIPOATEND Errado - " & erroTemp)
                                        End If
                                    End If
                                    Return False
                                End If
                            Case "CONVENIO"
                                Dim CodigoConvenio As Integer = 0
                                ' The option's saved value may be a numeric code or a name; a name
                                ' is turned into a code by getCodConvenioByName. This lookup runs
                                ' before the reply is validated, but its result is stored only
                                ' when validation passes.
                                Dim ValorConvenio As String = obUltimoAtendimento.GetValueFromKeyValuePair(TextoRespostaRecebida)
                                If Not Integer.TryParse(ValorConvenio, CodigoConvenio) Then
                                    CodigoConvenio = utilBots.getCodConvenioByName(ValorConvenio)
                                End If

                                If IsNumeric(TextoRespostaRecebida) = True AndAlso utilBots.ValidarListaRecebidaUsuario(TextoRespostaRecebida, obUltimoAtendimento) = True Then
                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, CodigoConvenio.ToString)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Favor digitar apenas o número correspondente a sua escolha⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta CONVENIO Errado - " & erroTemp)
                                        End If
                                    End If

                                    Return False
                                End If

                            Case "ESPECIALIDADE"
                                Dim IdadePaciente As Integer

                                Dim CodigoCBO As Integer = 0
                                ' READLIST ESPECIALIDADE saves pairs as 'number:code', so the
                                ' value normally parses as an integer code. Otherwise the typed
                                ' text is looked up by name.
                                Dim ValorCBO As String = obUltimoAtendimento.GetValueFromKeyValuePair(TextoRespostaRecebida)

                                If Not Integer.TryParse(ValorCBO, CodigoCBO) Then
                                    CodigoCBO = utilBots.getCodCBOByName(TextoRespostaRecebida.Trim)
                                End If

                                If IsNumeric(TextoRespostaRecebida) = True AndAlso utilBots.ValidarListaRecebidaUsuario(TextoRespostaRecebida, obUltimoAtendimento) = True Then

                                    ' Two codes carry age rules: 225124 is refused for patients
                                    ' older than 18, and 225180 for patients younger than 60.
                                    ' Example: age 20 with 225124 gets the over-18 warning, and
                                    ' the question stays open.
                                    If CodigoCBO = 225124 Or CodigoCBO = 225180 Then

                                        IdadePaciente = obUltimoAtendimento.GetIdadePaciente
                                        Debug.Print("Idade: " & IdadePaciente.ToString)

                                        If CodigoCBO = 225124 And IdadePaciente > 18 Then
                                            SendMensagemSimples(Fone, "⚠️Idade superior à 18 anos, corrigir idade ou alterar especialidade⚠️", erro)
                                            Return False
                                        End If

                                        If CodigoCBO = 225180 And IdadePaciente < 60 Then
                                            If Not SendMensagemSimples(Fone, "⚠️Idade inferior à 60 anos, corrigir idade ou alterar especialidade⚠️", erro) = True Then
                                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta ESPECIALIDADE Errado -  - " & erroTemp)
                                            End If
                                            Return False
                                        End If
                                    End If

                                    obUltimoAtendimento.setValueByAtributo(obUltimoAtendimento.FluxoUltimoAtributoEsperado, CodigoCBO.ToString)
                                Else
                                    SendMensagemSimples(Fone, "⚠️Favor digitar apenas o número correspondente a sua escolha⚠️", erro)
                                    Return False
                                End If

                            Case "MEDICO"
                                If IsNumeric(TextoRespostaRecebida) = True AndAlso utilBots.ValidarListaRecebidaUsuario(TextoRespostaRecebida, obUltimoAtendimento) = True Then
                                    ' The chosen doctor's name loses its suffix and title in
                                    ' LimpaNomeMedico and is then resolved to an agenda. Both
                                    ' MEDICO and AGENDA are stored, the agenda upper-cased.
                                    Dim NomeMedicoSorteado As String = obUltimoAtendimento.GetValueFromKeyValuePair(TextoRespostaRecebida)
                                    Dim NomeMedicoLimpo As String = LimpaNomeMedico(NomeMedicoSorteado)
                                    Dim AgendaMedicoSorteado As AgOnlineResumido = utilBots.GetAgendaNomeByMedico(NomeMedicoLimpo)
                                    Dim AgendaMedicoSorteadoNome As String = AgendaMedicoSorteado.AgendaNome.ToUpper
                                    'Nome do Médico 
                                    obUltimoAtendimento.setValueByAtributo("MEDICO", NomeMedicoLimpo)
                                    'Agenda 
                                    obUltimoAtendimento.setValueByAtributo("AGENDA", AgendaMedicoSorteadoNome)
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Favor digitar apenas o número correspondente a sua escolha⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & erroTemp)
                                        End If
                                    End If
                                    Return False
                                End If

                            Case "HORARIO"
                                If IsNumeric(TextoRespostaRecebida) = True AndAlso utilBots.ValidarListaRecebidaUsuario(TextoRespostaRecebida, obUltimoAtendimento) = True Then
                                    Dim HORARIOSorteado As String = obUltimoAtendimento.GetValueFromKeyValuePair(TextoRespostaRecebida)

                                    Dim DataSorteada As String = ""
                                    Dim vetDataHora As String()

                                    Dim strPrimeiraParte As String
                                    Dim strSegundaParte As String
                                    Dim strTerceiraParte As String
                                    ' The chosen slot text is split on single spaces: token 1 is
                                    ' the date, and token 3 with 'h' removed is the time. Fewer
                                    ' than four tokens leave both unset, so Nothing is stored.
                                    vetDataHora = HORARIOSorteado.Split(" ")
                                    If vetDataHora.Length >= 4 Then
                                        strPrimeiraParte = vetDataHora(0).Trim() 'Segunda-feira
                                        strSegundaParte = vetDataHora(1).Trim() '25/12/2023
                                        strTerceiraParte = vetDataHora(3).Replace("h", "").Trim() '14:30
                                    End If

                                    ' The date and time go straight into
                                    ' PacienteUltimaDataEscolhida and
                                    ' PacienteUltimoHorarioEscolhido, which GravaAgendamento uses
                                    ' for the booking.
                                    obUltimoAtendimento.PacienteUltimaDataEscolhida = strSegundaParte
                                    obUltimoAtendimento.PacienteUltimoHorarioEscolhido = strTerceiraParte
                                Else
                                    If Not SendMensagemSimples(Fone, "⚠️Favor digitar apenas o número correspondente a sua escolha⚠️", erro) = True Then
                                        If IsModoDebug = True Then
                                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Resposta HORÁRIO Errado - " & erroTemp)
                                        End If
                                    End If

                                    Return False
                                End If

                            Case Else

                        End Select
                    End If
                End If

                ' The flow runs for every message that got this far. New conversations start at
                ' the first line of fluxozap.ini; continuing ones resume after the stored code.
                If ProcessaArquivoFluxo(Fone, isNewAtendimento, obUltimoAtendimento, erro, ObjJsonMensagemAtual) Then
                Else
                    ' A flow failure is reported only through the LastEvent fields and the debug
                    ' log; the patient gets no message from here.
                    Dim erroStr As String = "Erro ao processar Arquivo Fluxo!"
                    LastEventHadError = True
                    LastEventDescription = erroStr
                    If IsModoDebug = True Then
                        utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - ProcessaArquivoFluxo - " & erroTemp)
                    End If
                End If

            End If
        End If

    End Function


    ''' <summary>
    ''' The sender number is the top-level 'phone' property as the provider sent it, trimmed, or ""
    ''' when missing. It is not normalized here.
    ''' </summary>
    Private Shared Function getFoneByJson(ByVal obJson As JObject) As String
        Return getValueFromJson(obJson, "phone")

    End Function


    ''' <summary>
    ''' Normalizes a Brazilian phone number to 55, area code and a 9-digit mobile number. It removes
    ''' punctuation and spaces, drops a leading trunk 0 or 55, adds a missing ninth digit or area
    ''' code, and puts 55 back in front. Example: '(11) 8765-4321' becomes '1187654321', then
    ''' '11987654321', then '5511987654321'. Lengths below 11 other than 8, 9 or 10 return an error
    ''' text instead of throwing.
    ''' </summary>
    Private Shared Function TratarTelefone(ByVal Telefone As String) As String

        Dim resp As String = ""
        Dim TelTratado As String

        ' Empty input, or input made only of punctuation, returns "".
        If Telefone = "" Then
            Return ""

        Else
            TelTratado = Telefone
            TelTratado = TelTratado.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "")
            TelTratado = TelTratado.Trim

            If TelTratado = "" Then
                Return ""
            Else
                ' An 11-digit number starting with 0 is a trunk-prefixed 10-digit number.
                ' '01187654321' becomes '1187654321' and gets the ninth digit below.
                If TelTratado.Length = 11 Then

                    If TelTratado.Substring(0, 1) = "0" Then
                        TelTratado = TelTratado.Remove(0, 1)
                    End If
                End If

                ' A 55 prefix is removed first so the length rules below see only the area code
                ' and number; it is added back at the end. For example, '551187654321' becomes
                ' '1187654321'.
                If TelTratado.Length >= 12 Then
                    If TelTratado.Substring(0, 2) = "55" Then
                        TelTratado = TelTratado.Remove(0, 2)
                    End If
                End If

                If TelTratado.Length < 11 Then

                    If TelTratado.Length = 10 Then
                        'DDD + celular sem o nono dígito
                        Dim DDDTemp As String = ""

                        ' The 9 goes after the two-digit area code: '1187654321' becomes '11' +
                        ' '9' + '87654321'.
                        DDDTemp = TelTratado.Substring(0, 2)
                        TelTratado = TelTratado.Remove(0, 2)
                        TelTratado = DDDTemp + "9" + TelTratado

                    Else
                        ' With a two-digit dddPadrao, both the 8-digit and the 9-digit branch
                        ' produce 11 digits, which then receive the 55 prefix.
                        If TelTratado.Length = 8 Then

                            'Telefone sem DDD: acrescenta o DDD padrão e o nono dígito
                            TelTratado = dddPadrao + "9" + TelTratado
                        Else
                            If TelTratado.Length = 9 Then

                                'Telefone sem DDD já com o nono dígito: acrescenta o DDD padrão
                                TelTratado = dddPadrao + TelTratado
                            Else
                                ' Any other length below 11, such as 7 digits, returns this text
                                ' instead of a number, and callers compare it like a phone.
                                Return "Erro; Numero de telefone com formato incorreto"

                            End If
                        End If
                    End If
                End If

                ' A 12-digit result starting with 0 loses that 0, so '011987654321' becomes
                ' '11987654321'.
                If TelTratado.Length = 12 Then

                    If TelTratado.Substring(0, 1) = "0" Then
                        TelTratado = TelTratado.Remove(0, 1)
                    End If
                End If

                ' Only 11-digit results receive 55. Longer results, such as 13 digits not
                ' beginning with 55, are returned as cleaned.
                If TelTratado.Substring(0, 2) <> "55" And TelTratado.Length = 11 Then
                    TelTratado = "55" & TelTratado
                End If

                Return TelTratado
            End If

        End If

    End Function

    ''' <summary>
    ''' Scans only top-level properties, matching the name case-sensitively, and returns the value's
    ''' text trimmed. Nested objects come back as their JSON text, and a missing name gives "".
    ''' </summary>
    Private Shared Function getValueFromJson(ByVal obJson As JObject, ByVal Atributo As String) As String

        For Each elem As Newtonsoft.Json.Linq.JProperty In obJson.Properties
            If elem.Name = Atributo Then
                Return elem.Value.ToString.Trim
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Extracts what the patient typed or selected. The order is listResponseMessage.message, else
    ''' text.message, then a top-level 'message', then the list reply's message, selectedRowId and
    ''' title. Any exception yields "" and sets the shared LastEvent fields.
    ''' </summary>
    Private Shared Function GetTextoResposta(ByVal JsonMensagemAtual As JObject) As String

        If JsonMensagemAtual Is Nothing Then Return ""
        Dim TextoResposta As String = ""

        Try
            Dim tokenTemp As JToken = Nothing
            ' TryGetValue only proves that the key exists; the nested 'message' is then read
            ' directly.
            If JsonMensagemAtual.TryGetValue("listResponseMessage", tokenTemp) Then
                TextoResposta = JsonMensagemAtual("listResponseMessage")("message").ToString().Trim

            ElseIf JsonMensagemAtual.TryGetValue("text", tokenTemp) Then
                TextoResposta = JsonMensagemAtual("text")("message").ToString().Trim
            End If

            If TextoResposta = "" Then
                If Not JsonMensagemAtual("message") Is Nothing Then
                    TextoResposta = JsonMensagemAtual("message").ToString().Trim
                End If
            End If

            ' Reached only when no source above gave text. The list reply's remaining fields are
            ' tried in the order message, selectedRowId, title.
            If TextoResposta = "" Then
                If Not JsonMensagemAtual("listResponseMessage") Is Nothing Then

                    If Not JsonMensagemAtual("listResponseMessage")("message") Is Nothing Then
                        TextoResposta = JsonMensagemAtual("listResponseMessage")("message").ToString().Trim
                    End If

                    If TextoResposta = "" Then
                        If Not JsonMensagemAtual("listResponseMessage")("selectedRowId") Is Nothing Then
                            TextoResposta = JsonMensagemAtual("listResponseMessage")("selectedRowId").ToString().Trim
                        End If
                    End If

                    If TextoResposta = "" Then
                        If Not JsonMensagemAtual("listResponseMessage")("title") Is Nothing Then
                            TextoResposta = JsonMensagemAtual("listResponseMessage")("title").ToString().Trim
                        End If
                    End If


                End If
            Else
                ' As soon as an earlier source gave text, it is returned here.
                Return TextoResposta
            End If
        Catch ex As Exception
            Dim erro As String = ex.Message & " Erro ao obter texto de resposta"
            LastEventHadError = True
            LastEventDescription = erro
            Debug.Print(erro)
            TextoResposta = ""
        End Try

        Return TextoResposta

    End Function

    ''' <summary>
    ''' Each non-comment line has the form 'code;KEYWORD;param1[;param2[;param3[;agenda]]]'. After
    ''' each completed step the stored code rises to that step's code, so lines must be in ascending
    ''' code order; a later line with a lower or equal code is skipped. The method returns False
    ''' only when the file is missing or reading throws. A failing step just stops the loop, and
    ''' True is still returned.
    ''' </summary>
    Public Shared Function ProcessaArquivoFluxo(ByVal Fone As String, ByVal isNewAtendimento As Boolean, ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior, ByRef erro As String, ByVal objMensagemAtual As JObject) As Boolean
        ' Percorre o arquivo fluxozap.ini executando as etapas do fluxo.
        ' Em um atendimento novo o fluxo começa do primeiro item; caso contrário
        ' só são executadas as etapas com código maior que o do último fluxo processado.
        Dim EnderecoArquivoFluxo As String = PathArquivoFluxoPadrao
        Dim FluxoEtapaCodigo As String = ""
        ' FluxoEtapaCodigoNumeral is a String holding the number's text; CDbl converts it for each
        ' comparison.
        Dim FluxoEtapaCodigoNumeral As String = 0
        Dim FluxoEtapaKeyWord As String = ""
        Dim FluxoEtapaParametro01 As String = ""
        Dim FluxoEtapaParametro02 As String = ""
        Dim FluxoEtapaParametro03 As String = ""
        Dim parcialProc As Boolean = False
        ' DesviarPara holds a pending IF jump across loop iterations; 0 means no jump is pending.
        Dim DesviarPara As Integer = 0
        Dim RetornoOK As Boolean

        Dim ArquivoFluxoZapExiste As Boolean = File.Exists(EnderecoArquivoFluxo)

        ' Without fluxozap.ini in DADOS nothing can run, and erro gets a MontaErroJson text.
        If ArquivoFluxoZapExiste = False Then

            erro = MontaErroJson(1, "Arquivo de fluxo nao encontrado")
            Return False
        End If


        ' ISO-8859-1 reads the accented Portuguese text in fluxozap.ini as written. Both the Using
        ' block and the Finally close the reader.
        Using leitura As New StreamReader(EnderecoArquivoFluxo, System.Text.Encoding.GetEncoding("ISO-8859-1"))

            Try

                Do While leitura.EndOfStream = False

                    Dim linha As String = leitura.ReadLine

                    If linha Is Nothing OrElse linha.ToString.Trim.Length = 0 Then
                        'vai pra próxima leitura
                    Else
                        'verificar se é um comentário
                        If linha.ToString.Trim.Substring(0, 1) = ";" Then
                            ' Lines whose first non-blank character is ';' are comments, as in the
                            ' INI files.
                            Continue Do
                        Else
                            Dim vetorPalavras() As String
                            vetorPalavras = linha.Split(";")

                            ' Fields are split on every ';', so step texts cannot contain ';'
                            ' themselves. A line with fewer than three fields throws and ends
                            ' processing through the Catch.
                            FluxoEtapaCodigo = vetorPalavras(0).Trim
                            ' getCodigoFluxo turns the code field into the number used for
                            ' ordering and jumps. ExecutaEtapaFluxo saves the raw field text as
                            ' FluxoUltimoCodigo.
                            FluxoEtapaCodigoNumeral = CStr(utilBots.getCodigoFluxo(FluxoEtapaCodigo))
                            FluxoEtapaKeyWord = vetorPalavras(1).Trim
                            FluxoEtapaParametro01 = vetorPalavras(2).Trim

                            ' A line runs when the conversation is new, or when its positive code
                            ' is above the last stored code. isNewAtendimento turns False after
                            ' the first successful step, so from then on only higher codes run.
                            If isNewAtendimento = True Or (CDbl(FluxoEtapaCodigoNumeral) > 0 AndAlso CDbl(FluxoEtapaCodigoNumeral) > obUltimoAtendimento.getUltimoFluxoCodigo) Then

                                'se existe um desvio de fluxo em aberto, pula as etapas até encontrar o código de destino
                                If DesviarPara > 0 AndAlso DesviarPara <> CDbl(FluxoEtapaCodigoNumeral) Then
                                    ' An IF step sets DesviarPara. Because the file is read once
                                    ' from top to bottom, only a target below the IF can be
                                    ' reached; an earlier target makes every remaining line be
                                    ' skipped. Example: an IF with '1200-1300' whose clause is
                                    ' false skips lines until the 1300 line, which then runs and
                                    ' clears the jump.
                                    Continue Do
                                End If

                                If DesviarPara > 0 AndAlso DesviarPara = CDbl(FluxoEtapaCodigoNumeral) Then
                                    ' voltamos a partir do ponto de desvio
                                    DesviarPara = 0
                                End If

                                ' READTEXT and READLIST set parcialProc to True. After their
                                ' question is sent, the loop stops until the next message arrives.
                                RetornoOK = ExecutaEtapaFluxo(vetorPalavras, Fone, obUltimoAtendimento, parcialProc, erro, objMensagemAtual, DesviarPara)

                                If RetornoOK = True Then
                                    'sempre que está aguardando uma resposta do paciente sai do loop e retorna
                                    isNewAtendimento = False

                                    If parcialProc = True Then Exit Do

                                Else
                                    Dim Msg As String = "Erro ao executar Fluxo!"
                                    Debug.Print(Msg)
                                    ' A failing step stops the run without undoing state saved by
                                    ' earlier steps, and the function still returns True.
                                    Exit Do
                                End If

                            Else

                                ' não processa o mesmo codigo de fluxo já executado 
                                Continue Do

                            End If

                        End If
                    End If
                Loop

                Return True

            Catch ex As Exception
                Dim erroLocal As String = ex.Message.ToString & " Erro Arquivo Fluxo!"
                LastEventHadError = True
                LastEventDescription = erroLocal
                Debug.Print(erroLocal)
            Finally
                leitura.Close()
            End Try

        End Using


    End Function

    ''' <summary>
    ''' Executes one flow line and reports whether it succeeded. EtapaExigeResposta tells the caller
    ''' to stop and wait for the patient, and DesviarPara passes back an IF's jump target. Completed
    ''' steps save the conversation state with this line's code, keyword and text, plus the list
    ''' options offered. The next reply is validated against those options.
    ''' </summary>
    Private Shared Function ExecutaEtapaFluxo(ByVal vetEtapa() As String, ByVal Fone As String, ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior, ByRef EtapaExigeResposta As Boolean, ByRef erro As String, ByVal obMensagemAtual As JObject, ByRef DesviarPara As Integer) As Boolean

        Dim FluxoEtapaKeyWord As String

        Dim FluxoEtapaCodigoNumeral As String
        Dim FluxoEtapaParametro01 As String
        Dim FluxoEtapaParametro02 As String
        Dim FluxoEtapaParametro03 As String
        Dim AgendaMedica As String

        ' vetEtapa(0) is saved unconverted as FluxoUltimoCodigo. Positions 3 to 5 are optional and
        ' stay Nothing when absent.
        FluxoEtapaCodigoNumeral = vetEtapa(0).Trim
        FluxoEtapaKeyWord = vetEtapa(1).Trim
        FluxoEtapaParametro01 = vetEtapa(2).Trim
        ' This is reset first; only READ steps and unknown keywords set it back to True.
        EtapaExigeResposta = False
        Dim RetornoOK As Boolean = False
        Dim RetornoCompletOK As Boolean = False
        Dim RetornoMsg As String = ""

        Dim vetListaOpcoes As New List(Of String)
        Dim bIdMensagemJaEnviado As Boolean = False

        If vetEtapa.Length >= 4 Then FluxoEtapaParametro02 = vetEtapa(3).Trim
        If vetEtapa.Length >= 5 Then FluxoEtapaParametro03 = vetEtapa(4).Trim
        If vetEtapa.Length >= 6 Then AgendaMedica = vetEtapa(5).Trim


        Select Case FluxoEtapaKeyWord

            Case "WRITE"
                EtapaExigeResposta = False

                ' '@' marks macros such as @PACIENTECPF or @DADOSCLINICA, which
                ' utilBots.ReplaceMacros fills from the conversation data.
                If FluxoEtapaParametro01.Contains("@") = True Then
                    FluxoEtapaParametro01 = utilBots.ReplaceMacros(FluxoEtapaParametro01, obUltimoAtendimento)
                End If

                If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then
                    RetornoOK = True
                    RetornoCompletOK = True
                Else
                    If IsModoDebug = True Then
                        utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Retorno de mensagem ao paciente - " & RetornoMsg)
                    End If
                    RetornoOK = False
                    RetornoCompletOK = False
                End If

            ' AGENDAR books the slot chosen earlier. GravaAgendamento builds the appointment from
            ' the saved choices and AgendarHorario writes it. A failing AtualizaAgendamento
            ' afterwards is only logged, and the step still counts as completed.
            Case "AGENDAR"

                Dim agendamento As New CALROLIA.Model.mdlAgendaMedica

                agendamento = GravaAgendamento(obUltimoAtendimento)

                If Not agendamento Is Nothing Then

                    Dim MotivoResposta As String = ""

                    If cmdAgendaMedica.AgendarHorario(agendamento, MotivoResposta) = True Then

                        If utilBots.AtualizaAgendamento(agendamento, RetornoMsg, "AGENDAR") = False Then
                            If IsModoDebug = True Then
                                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Erro RAZIA - " & RetornoMsg)
                            End If
                        End If

                        RetornoOK = True
                        RetornoCompletOK = True
                    Else
                        ' On a failed booking, the chosen agenda text becomes the log text and the
                        ' returned error.
                        RetornoMsg = obUltimoAtendimento.PacienteUltimaAgendaEscolhida
                        If IsModoDebug = True Then
                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Erro ao registrar na agenda - " & RetornoMsg)
                        End If
                        RetornoOK = False
                        RetornoCompletOK = False
                    End If

                Else
                    RetornoOK = False
                    RetornoCompletOK = False
                End If


            ' FIM sends a fixed closing text, plus the 'novo' hint when
            ' BOTPermitirMarcarVariosAgendamentos is '-1'. It never sets RetornoOK, so the step
            ' reports False, saves no state, and ProcessaArquivoFluxo stops reading.
            Case "FIM"
                FluxoEtapaParametro01 = "✅Tudo OK! Para mais informações entre em contato com: @DADOSCLINICA ."
                FluxoEtapaParametro01 = utilBots.ReplaceMacros(FluxoEtapaParametro01, obUltimoAtendimento)

                If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then
                    Dim PermitirNovaMarcacao As String
                    'Verificar se o usuário pode fazer novos agendamentos; se sim pergunta se ele quer digitar novo para reiniciar o processo
                    PermitirNovaMarcacao = INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "BOTPermitirMarcarVariosAgendamentos", "").Trim

                    If PermitirNovaMarcacao = "-1" Then
                        FluxoEtapaParametro01 = "🔁 Deseja agendar outro horário? Digite a palavra 'novo' (sem aspas simples)"

                        If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then

                        End If

                    End If

                Else

                End If
            ' IF evaluates param1 and sets DesviarPara to one of the two codes in param2, written
            ' as 'yes-no'. For example, '1300-1400' jumps to 1300 when true and to 1400 when
            ' false. param2 is parsed before the Try, so a missing or non-numeric value throws
            ' into ProcessaArquivoFluxo's Catch. IF normally saves no state; only the CPF lookup
            ' below does.
            Case "IF"

                'Parâmetro 01: cláusula a testar; parâmetro 02: códigos de desvio "sim-não"
                Dim itemKeyWord As String = ""
                Dim vetItensINI As String()
                Dim vetFluxoDesvio() As String = FluxoEtapaParametro02.Split("-")
                Dim FluxoDesvioSim As Integer = Convert.ToInt32(vetFluxoDesvio(0))
                Dim FluxoDesvioNao As Integer = Convert.ToInt32(vetFluxoDesvio(1))
                Dim respostaRecebidaBit As Boolean = True
                Dim ExisteOresults As Boolean = False

                Dim respostaRecebidad As String = ""

                Dim IDBancoBuscaIF As Integer = 0
                Dim NomeBuscaIF As String = ""
                Dim DtNascBuscaIF As String = ""
                Dim MatriculaBuscaIF As String = ""
                Dim EmailBKFoneBuscaIF As String = ""

                EtapaExigeResposta = False
                RetornoCompletOK = False

                Try

                    ' Clauses are split on single spaces. AND requires every @ token to have a
                    ' non-empty value, while OR needs any one. The words AND and OR are skipped
                    ' because they start with neither '@' nor '$'. A doubled space creates an
                    ' empty token whose Substring(0, 1) throws, and the Catch then fails the step.
                    If FluxoEtapaParametro01.ToUpper.Contains(" AND ") Then


                        ' A clause naming both @PACIENTECPF and @PACIENTECODFICHA treats the
                        ' current reply as a CPF and looks the patient up. A valid CPF with a
                        ' matching row fills CPF, file code, name, MATRICULA and birth date, saves
                        ' the state and returns True with the yes jump. Otherwise evaluation falls
                        ' through to the generic AND check.
                        If FluxoEtapaParametro01.ToUpper.Contains("@PACIENTECPF") And FluxoEtapaParametro01.ToUpper.Contains("@PACIENTECODFICHA") Then
                            'realiza a busca do paciente pelo CPF
                            respostaRecebidaBit = False
                            Dim sqlbusca As String
                            ' '@CPF' is a placeholder in the SQL text, replaced below; it is not
                            ' one of the flow's @ macros.
                            sqlbusca = "select CPF, CODPACIENTE, EMAIL, MATRICULA, NOME, DTNASCIMENTO from guia join paciente on paciente.codpaciente=guia.codpaciente where CPF='@CPF'"
                            respostaRecebidad = GetTextoResposta(obMensagemAtual)
                            respostaRecebidad = respostaRecebidad.Trim()

                            If utilGenerics.ValidaCPF(respostaRecebidad) = True Then

                                RetornoOK = True

                                ' Single quotes in the CPF are doubled before it is placed in the
                                ' SQL text. ValidaCPF has already accepted the value at this
                                ' point.
                                Dim tbgenericas As DataTable = dalGenerics.getDataTableFromSQL(sqlbusca.Replace("@CPF", respostaRecebidad.Replace("'", "''")))

                                If Not tbgenericas Is Nothing Then

                                    If tbgenericas.Rows.Count > 0 Then
                                        If Integer.TryParse(tbgenericas.Rows(0)("CODPACIENTE").ToString.Trim, IDBancoBuscaIF) Then
                                            NomeBuscaIF = tbgenericas.Rows(0)("NOME").ToString.Trim
                                            ' The birth date keeps the first ten characters of the
                                            ' column's text, the date part of a date-time string.
                                            ' A shorter value throws into the Catch.
                                            DtNascBuscaIF = tbgenericas.Rows(0)("DTNASCIMENTO").ToString.Trim().Substring(0, 10)
                                            MatriculaBuscaIF = tbgenericas.Rows(0)("MATRICULA").ToString.Trim
                                            EmailBKFoneBuscaIF = tbgenericas.Rows(0)("EMAIL").ToString.Trim

                                            respostaRecebidaBit = True
                                        End If
                                    End If
                                End If

                            End If

                            ' respostaRecebidaBit is True only when a row with a numeric
                            ' CODPACIENTE was found, so the IIf below always picks the yes code.
                            If RetornoOK = True AndAlso respostaRecebidaBit = True Then
                                DesviarPara = IIf(respostaRecebidaBit = True, FluxoDesvioSim, FluxoDesvioNao)
                                obUltimoAtendimento.FluxoUltimoCodigo = FluxoEtapaCodigoNumeral
                                obUltimoAtendimento.FluxoUltimoKeyWord = FluxoEtapaKeyWord
                                obUltimoAtendimento.FluxoUltimaMensagemEnviada = FluxoEtapaParametro01
                                obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                                obUltimoAtendimento.PacienteCodFicha = IDBancoBuscaIF.ToString
                                obUltimoAtendimento.PacienteCPF = respostaRecebidad
                                obUltimoAtendimento.PacienteNome = NomeBuscaIF
                                obUltimoAtendimento.PacienteMatricula = MatriculaBuscaIF
                                obUltimoAtendimento.PacienteDtNascimento = DtNascBuscaIF

                                utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)

                                GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)

                                Return True
                            End If
                        End If

                        ' Generic AND: the first @ token with a missing or blank value sets the no
                        ' branch and stops the scan.
                        vetItensINI = FluxoEtapaParametro01.Split(" ")

                        For itemINI As Integer = 0 To vetItensINI.Length - 1

                            If vetItensINI(itemINI).ToString.Trim.Substring(0, 1) = "@" Then
                                itemKeyWord = obUltimoAtendimento.getValueByAtributo(vetItensINI(itemINI))

                                If itemKeyWord Is Nothing Then
                                    respostaRecebidaBit = False
                                    Exit For
                                Else
                                    If itemKeyWord.Trim() = "" Then
                                        respostaRecebidaBit = False
                                        Exit For
                                    End If
                                End If

                            Else
                                If vetItensINI(itemINI).ToString.Trim.Substring(0, 1) = "$" Then

                                End If
                            End If

                        Next

                        RetornoOK = True
                        DesviarPara = IIf(respostaRecebidaBit = True, FluxoDesvioSim, FluxoDesvioNao)

                    ElseIf FluxoEtapaParametro01.ToUpper.Contains(" OR ") Then
                        ' Generic OR: the first @ token with a non-blank value selects the yes
                        ' branch; if none is found, the no branch is taken.
                        vetItensINI = FluxoEtapaParametro01.Split(" ")
                        For itemINI As Integer = 0 To vetItensINI.Length - 1

                            If vetItensINI(itemINI).ToString.Trim.Substring(0, 1) = "@" Then
                                itemKeyWord = obUltimoAtendimento.getValueByAtributo(vetItensINI(itemINI))

                                If itemKeyWord Is Nothing Then

                                Else
                                    If itemKeyWord.Trim() = "" Then

                                    Else
                                        ExisteOresults = True
                                        Exit For
                                    End If
                                End If
                            Else
                                If vetItensINI(itemINI).ToString.Trim.Substring(0, 1) = "$" Then

                                End If
                            End If
                        Next

                        RetornoOK = True
                        DesviarPara = IIf(ExisteOresults = True, FluxoDesvioSim, FluxoDesvioNao)

                    Else
                        'Se for somente um item e existir desvia para o SIM, caso contrário para o NÃO
                        respostaRecebidaBit = False

                        ' Single-term clause: an @ attribute with a non-empty value takes the yes
                        ' branch, and a missing or blank value takes the no branch.
                        If FluxoEtapaParametro01.ToString.Trim.Substring(0, 1) = "@" Then

                            itemKeyWord = obUltimoAtendimento.getValueByAtributo(FluxoEtapaParametro01.ToString.Trim)


                            If itemKeyWord Is Nothing Then
                                'o valor do parâmetro não existe: segue pelo código do NÃO
                            Else
                                If itemKeyWord.Trim() <> "" Then
                                    respostaRecebidaBit = True
                                End If
                            End If

                        Else
                            If FluxoEtapaParametro01.ToString.Trim.Substring(0, 1) = "$" Then

                                ' $SIMNAO reads the reply through the conversation object's
                                ' GetTextoResposta and matches with Contains, testing yes first.
                                ' 'sim', '1' and even '21' count as yes; 'não', 'nao' and '2'
                                ' count as no. Anything else sends a hint and takes the no branch.
                                If FluxoEtapaParametro01.ToString.Trim.ToUpper.Contains("SIMNAO") Then

                                    itemKeyWord = obUltimoAtendimento.GetTextoResposta()

                                    If itemKeyWord Is Nothing Then

                                    Else
                                        If itemKeyWord.Trim.ToUpper.Contains("SIM") Or itemKeyWord.Trim.ToUpper.Contains("1") Then

                                            respostaRecebidaBit = True
                                            RetornoOK = True

                                        ElseIf itemKeyWord.Trim.ToUpper.Contains("NÃO") Or itemKeyWord.Trim.ToUpper.Contains("NAO") Or itemKeyWord.Trim.ToUpper.Contains("2") Then
                                            ' A no at code 1360 also ends the conversation: the
                                            ' saved rows are deleted and a farewell is sent.
                                            If obUltimoAtendimento.FluxoUltimoCodigo = "1360" Then
                                                ApagaDadosFluxoByFone(Fone)
                                                FluxoEtapaParametro01 = "Agradecemos por entrar em contato. Seu atendimento será finalizado. Caso tenha mais dúvidas, estaremos à disposição."
                                                If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then
                                                    RetornoOK = False
                                                    RetornoCompletOK = False
                                                End If
                                            End If

                                        Else
                                            FluxoEtapaParametro01 = "Resposta inválida. Por favor, responda com SIM ou NÃO, ou 1 ou 2."
                                            If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then

                                            End If
                                        End If

                                    End If
                                End If

                            End If

                        End If

                        ' RetornoOK is set to True here regardless of the branches above, so a
                        ' single-term IF reports success unless an exception occurred.
                        RetornoOK = True
                        DesviarPara = IIf(respostaRecebidaBit = True, FluxoDesvioSim, FluxoDesvioNao)

                    End If

                Catch ex As Exception
                    ' Any exception fails the step, with its message returned as erro.
                    RetornoMsg = ex.Message
                    RetornoOK = False
                    RetornoCompletOK = False
                    If IsModoDebug = True Then
                        utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Erro IF FLuxo - " & RetornoMsg)
                    End If
                End Try

            ' READTEXT asks a free-text question: param1 is the prompt and param2 the attribute to
            ' fill, for example '@PACIENTECPF'. Storing param2 in FluxoUltimoAtributoEsperado
            ' tells TrataWebhookZAPI how to validate the next reply.
            Case "READTEXT"
                Dim nomekeyword As String = FluxoEtapaParametro02.ToString.Trim.Replace("@", "").Replace("$", "")
                EtapaExigeResposta = True
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = FluxoEtapaParametro02.ToString.Trim
                If FluxoEtapaParametro01.Contains("@") = True Then
                    FluxoEtapaParametro01 = utilBots.ReplaceMacros(FluxoEtapaParametro01, obUltimoAtendimento)
                End If
                If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then
                    RetornoOK = True
                    RetornoCompletOK = True
                Else
                    If IsModoDebug = True Then
                        utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - Erro leitura texto do paciente - " & RetornoMsg)
                    End If
                End If

            ' READLIST sends a numbered list selected by param2 and keeps the offered options in
            ' vetListaOpcoes. These are saved with the state, checked later by
            ' ValidarListaRecebidaUsuario and read back by GetValueFromKeyValuePair.
            Case "READLIST"

                EtapaExigeResposta = True
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = FluxoEtapaParametro02.ToString.Trim

                'Monta a lista de opções a ser enviada ao paciente
                Dim nomekeyword As String = FluxoEtapaParametro02.ToString.Trim.Replace("@", "").Replace("$", "")

                If FluxoEtapaParametro01.Contains("@") = True Then
                    FluxoEtapaParametro01 = utilBots.ReplaceMacros(FluxoEtapaParametro01, obUltimoAtendimento)
                End If


                ' nomekeyword is param2 without '@' and '$', so '$CONVENIO' becomes 'CONVENIO'.
                Select Case nomekeyword
                    Case "CONFIRMACAO"
                        Dim Opcoes As List(Of String)
                        Opcoes = GetListaSimNao()
                        If Opcoes IsNot Nothing AndAlso Opcoes.Count > 0 Then
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, Opcoes, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                                vetListaOpcoes = New List(Of String)
                                ' The saved pairs map each digit to itself, so the stored answer
                                ' is '1' or '2'.
                                vetListaOpcoes.Add("1:1")
                                vetListaOpcoes.Add("2:2")
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo CONFIRMACAO - " & RetornoMsg)
                                End If
                            End If
                        End If

                    Case "TIPOATEND"
                        Dim TiposAtendimentoList As List(Of String)

                        TiposAtendimentoList = GetListaTipoAtendimento()
                        If TiposAtendimentoList IsNot Nothing AndAlso TiposAtendimentoList.Count > 0 Then
                            Dim TiposAtendimentoListAgora As New List(Of String)
                            Dim keyValue As String
                            vetListaOpcoes = New List(Of String)
                            Dim vetItemList As String()
                            For Each itemList As String In TiposAtendimentoList

                                ' Options are split on ':' and each key:value is kept once. For
                                ' '🔸1: Consulta' the key is '🔸1' and the value ' Consulta';
                                ' SendMensagemComOpcoes trims both when formatting.
                                vetItemList = itemList.Split(":")
                                keyValue = vetItemList(0) + ":" + vetItemList(1)
                                If TiposAtendimentoListAgora.Contains(keyValue) = False Then
                                    TiposAtendimentoListAgora.Add(keyValue)
                                    vetListaOpcoes.Add(vetItemList(0) + ":" + vetItemList(1))
                                End If

                            Next

                            ' The de-duplicated list is both sent and saved as the valid options.
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, TiposAtendimentoListAgora, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo TIPOATEND - " & RetornoMsg)
                                End If
                            End If
                        End If

                    Case "CONVENIO"
                        'Lista os convênios cadastrados para a especialidade escolhida
                        Dim ConvenioListFiltradoEspecialidade As List(Of String)
                        ' The convênio list comes from the specialty code chosen earlier. The
                        ' emoji is added only to the displayed text; the saved pair stays
                        ' 'key:value'.
                        ConvenioListFiltradoEspecialidade = utilBots.GetListaConveniosByEspecialidade(obUltimoAtendimento.getEspecialidadeCBOInteger)

                        If ConvenioListFiltradoEspecialidade IsNot Nothing AndAlso ConvenioListFiltradoEspecialidade.Count > 0 Then
                            Dim ConvenioListAgora As New List(Of String)
                            vetListaOpcoes = New List(Of String)
                            Dim vetItemList As String()
                            Dim keyValue As String
                            For Each itemList As String In ConvenioListFiltradoEspecialidade
                                vetItemList = itemList.Split(":")
                                keyValue = vetItemList(0) + ":" + vetItemList(1)

                                If ConvenioListAgora.Contains(keyValue) = False Then
                                    ConvenioListAgora.Add("🔸" + keyValue)
                                    vetListaOpcoes.Add(vetItemList(0) + ":" + vetItemList(1))
                                End If

                            Next
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, ConvenioListAgora, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo CONVENIO - " & RetornoMsg)
                                End If
                                RetornoOK = False
                                RetornoCompletOK = False
                            End If
                        Else
                            'nenhuma lista retornada: exibe somente a opção particular
                            ConvenioListFiltradoEspecialidade = New List(Of String)
                            vetListaOpcoes = New List(Of String)

                            ' The fallback offers the single option '1:Particular', both on screen
                            ' and in the saved pairs.
                            ConvenioListFiltradoEspecialidade.Add("1:Particular")
                            vetListaOpcoes.Add("1:Particular")
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, ConvenioListFiltradoEspecialidade, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True

                            Else
                                RetornoOK = False
                                RetornoCompletOK = False
                            End If
                        End If


                    Case "ESPECIALIDADE"
                        'Verifica o tipo de atendimento
                        Dim tipoAtend As String
                        tipoAtend = obUltimoAtendimento.PacienteTipoAtendimentoEscolhido.ToString.Trim
                        Dim EspecialidadesList As List(Of String)
                        EspecialidadesList = utilBots.GetListaEspecialidadesAgOnline(tipoAtend, 0)

                        ' An empty specialty list fails the step without sending anything to the
                        ' patient.
                        If EspecialidadesList IsNot Nothing AndAlso EspecialidadesList.Count > 0 Then
                            Dim EspecialidadesListAgora As New List(Of String)
                            vetListaOpcoes = New List(Of String)

                            Dim vetItemList As String()
                            Dim keyValue As String
                            For Each itemList As String In EspecialidadesList
                                ' Specialty entries are ';'-separated with at least three parts.
                                ' The screen shows part 1 and the saved pair holds part 2, so
                                ' '1;NAME;CODE' shows '🔸1:NAME' and saves '1:CODE'.
                                ' TrataWebhookZAPI then parses CODE as the specialty code.
                                vetItemList = itemList.Split(";")
                                keyValue = vetItemList(0) + ":" + vetItemList(1)
                                EspecialidadesListAgora.Add("🔸" + keyValue)
                                vetListaOpcoes.Add(vetItemList(0) + ":" + vetItemList(2))

                            Next
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, EspecialidadesListAgora, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo ESPECIALIDADE - " & RetornoMsg)
                                End If
                                RetornoOK = False
                                RetornoCompletOK = False
                            End If
                        Else
                            RetornoOK = False
                            RetornoCompletOK = False
                        End If

                    Case "MEDICO"
                        'Verifica o tipo de atendimento
                        Dim tipoAtend As String
                        tipoAtend = obUltimoAtendimento.PacienteTipoAtendimentoEscolhido.ToString.Trim
                        Dim MedicosList As New List(Of String)
                        ' Doctors are filtered by the chosen convênio, specialty and attendance
                        ' type, and ListaProfissionaisConveniosCBOS is passed along from the
                        ' conversation data.
                        MedicosList = utilBots.GetMedicosByConvenioEspecialidade(CInt(obUltimoAtendimento.getPacienteConvenioInteger().ToString), obUltimoAtendimento.getEspecialidadeCBOInteger, tipoAtend, obUltimoAtendimento.ListaProfissionaisConveniosCBOS)
                        If MedicosList IsNot Nothing AndAlso MedicosList.Count > 0 Then
                            Dim MedicosListAgora As New List(Of String)
                            vetListaOpcoes = New List(Of String)

                            Dim vetItemList As String()
                            Dim keyValue As String
                            For Each itemList As String In MedicosList
                                vetItemList = itemList.Split(":")
                                keyValue = vetItemList(0) + ":" + vetItemList(1)
                                MedicosListAgora.Add("🔸" + keyValue)
                                vetListaOpcoes.Add(vetItemList(0) + ":" + vetItemList(1))

                            Next
                            If SendMensagemComOpcoes(Fone, FluxoEtapaParametro01, MedicosListAgora, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo MEDICO - " & RetornoMsg)
                                End If

                                RetornoOK = False
                                RetornoCompletOK = False
                            End If
                        Else
                            'Sem médico para esse tipo de consulta e convênio
                            FluxoEtapaParametro01 = "Desculpe, não temos médicos disponíveis para essa especialidade e convênio no momento. Por favor, tente novamente mais tarde ou entre em contato com a clínica."
                            ' With no doctor available, the apology is sent but the step still
                            ' reports failure. ProcessaArquivoFluxo stops, and the saved state
                            ' stays at the previous step.
                            If SendMensagemSimples(Fone, FluxoEtapaParametro01, RetornoMsg) Then

                                RetornoOK = False
                                RetornoCompletOK = False

                            End If

                        End If

                    Case "HORARIO"
                        ' Slots are looked up by the chosen agenda, the CPF and the phone.
                        ' bIdMensagemJaEnviado is passed to the lookup and is the flag that the
                        ' state-saving code at the end checks.
                        Dim MedicosAgendas As String = obUltimoAtendimento.PacienteUltimaAgendaEscolhida.ToString
                        Dim MedicosCPF As String = obUltimoAtendimento.PacienteCPF.ToString
                        Dim MedicosFone As String = obUltimoAtendimento.PacienteFone.ToString

                        Dim HorariosList As List(Of String)
                        HorariosList = utilBots.GetHorariosByAgenda(MedicosAgendas, MedicosCPF, MedicosFone, bIdMensagemJaEnviado)

                        ' An empty slot list fails the step without sending anything from here.
                        If HorariosList IsNot Nothing AndAlso HorariosList.Count > 0 Then
                            Dim HorariosListAgora As New List(Of String)
                            vetListaOpcoes = New List(Of String)

                            For Each itemList As String In HorariosList

                                ' ';' is removed from each slot, so the text holds only the
                                ' display form that TrataWebhookZAPI later splits on spaces.
                                HorariosListAgora.Add("🔸" + Replace(itemList, ";", ""))
                                vetListaOpcoes.Add(Replace(itemList, ";", ""))

                            Next
                            ' Slot lists go out through SendListaHorariosAgenda, which joins lines
                            ' differently from SendMensagemComOpcoes.
                            If SendListaHorariosAgenda(Fone, FluxoEtapaParametro01, HorariosListAgora, RetornoMsg) Then
                                RetornoOK = True
                                RetornoCompletOK = True
                            Else
                                If IsModoDebug = True Then
                                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo HORARIO - " & RetornoMsg)
                                End If
                                RetornoOK = False
                                RetornoCompletOK = False
                            End If
                        Else
                            RetornoOK = False
                            RetornoCompletOK = False
                        End If

                    ' An unknown list name fails the step.
                    Case Else
                        If IsModoDebug = True Then
                            utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo SELECTCASE - " & RetornoMsg)
                        End If

                        RetornoOK = False
                        RetornoCompletOK = False

                End Select


            ' READBUTTON only marks the step as waiting. RetornoOK stays False, so the step
            ' reports failure and saves nothing.
            Case "READBUTTON"


                EtapaExigeResposta = True

            ' An unknown keyword fails the step.
            Case Else
                If IsModoDebug = True Then
                    utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo SELECTCASE principal - " & RetornoMsg)
                End If

                RetornoOK = False
                RetornoCompletOK = False
                EtapaExigeResposta = True
        End Select

        ' Completed steps save the full state under this line's code, so the next message resumes
        ' after it. The offered options are attached by setListaKeyValueASalvar before saving.
        If RetornoOK = True Then
            If RetornoCompletOK = True Then
                obUltimoAtendimento.FluxoUltimoCodigo = FluxoEtapaCodigoNumeral
                obUltimoAtendimento.FluxoUltimoKeyWord = FluxoEtapaKeyWord
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = FluxoEtapaParametro01
                obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                obUltimoAtendimento.JsonMensagemAtual = obMensagemAtual
                utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)
                GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)

            Else
                ' A step that succeeded without completing saves state only when
                ' bIdMensagemJaEnviado was raised. It is then saved under code 2002 with keyword
                ' WRITE, the code at which TrataWebhookZAPI accepts NOVO and does not treat
                ' REINICIAR as a command.
                If bIdMensagemJaEnviado = True Then
                    obUltimoAtendimento.FluxoUltimoCodigo = "2002"
                    obUltimoAtendimento.FluxoUltimoKeyWord = "WRITE"
                    obUltimoAtendimento.FluxoUltimaMensagemEnviada = FluxoEtapaParametro01
                    obUltimoAtendimento.setDataHoraUltimaEntregaDorreVex(Now)
                    obUltimoAtendimento.FluxoUltimaListaEnviada = ""
                    obUltimoAtendimento.JsonMensagemAtual = obMensagemAtual
                    utilBots.setListaKeyValueASalvar(obUltimoAtendimento, vetListaOpcoes)
                    GravaUltimoFluxoProcessado(Fone, obUltimoAtendimento)
                End If

            End If

            Return True

        Else
            If IsModoDebug = True Then
                utilLogs.EscreveLogEmArquivo("ChamadasFluxoZAPI", Now.ToString("G") & " - EtapaFluxo obUltimoAtendimento - " & RetornoMsg)
            End If

            ' erro receives the last provider or failure text, which may be empty.
            erro = RetornoMsg
            Return False

        End If

    End Function

    ''' <summary>
    ''' Sends text through cmdEnvioWpps.EnviarMensagemDeTexto and judges the outcome by the reply
    ''' text: any occurrence of 'erro', in any case, means failure. ErroMsg receives the reply in
    ''' both cases, so a caller's erro holds provider text even after success.
    ''' </summary>
    Private Shared Function SendMensagemSimples(ByVal Destino As String, ByVal Mensagem As String, ByRef ErroMsg As String) As Boolean
        Dim RetornoMsg As String = cmdEnvioWpps.EnviarMensagemDeTexto(Destino, Mensagem)

        If RetornoMsg.Trim().ToLower.Contains("erro") Then
            ErroMsg = RetornoMsg
            Return False
        Else
            ErroMsg = RetornoMsg
            Return True
        End If
    End Function

    ''' <summary>
    ''' Formats each 'key:value' option as 'key: value' on its own line, after the prompt and a
    ''' blank line, and sends it as plain text. Only the first two ':' parts are used, so '1:A:B'
    ''' shows as '1: A'. An option without ':' throws IndexOutOfRangeException. An empty or Nothing
    ''' list fails without sending.
    ''' </summary>
    Public Shared Function SendMensagemComOpcoes(ByVal Destino As String, ByVal MensagemInicial As String, ByVal Opcoes As List(Of String), ByRef ErroMsg As String) As Boolean
        Dim ListaOpcoes As String = ""
        Dim vetOpcaoItens As String()
        Dim retMsg As String
        If Opcoes IsNot Nothing AndAlso Opcoes.Count > 0 Then
            For Each itemOpcoes As String In Opcoes
                vetOpcaoItens = itemOpcoes.Split(":")
                ListaOpcoes += vetOpcaoItens(0).Trim + ": " + vetOpcaoItens(1).Trim + vbCrLf
            Next
        Else
            ErroMsg = "Lista de opções vazia"
            Return False
        End If
        Dim MensagemTemp As String

        MensagemTemp = MensagemInicial & vbCrLf & vbCrLf & ListaOpcoes
        retMsg = cmdEnvioWpps.EnviarMensagemDeTexto(Destino, MensagemTemp)

        If retMsg.Trim().ToLower.Contains("erro") Then
            ErroMsg = retMsg
            Return False
        Else
            ErroMsg = retMsg
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sends the appointment menu whose digits the '#0002#' branch of TrataWebhookZAPI interprets:
    ''' 1 Confirmar, 2 Cancelar, 3 Remarcar. Option 3 is left out when the agenda text carries
    ''' ';RETORNO'.
    ''' </summary>
    Private Shared Function SendBotoesAgendamento(ByVal Destino As String, ByVal Agenda As String, ByVal CodAgenda As String, ByRef ErroMsg As String) As Boolean
        'Manda uma mensagem com as opções de agendamento que o paciente pode escolher
        Dim Mensagem As String = "Entendi, aqui estão algumas opções deste agendamento para você...Escolha uma delas para continuar." & vbCrLf
        Dim List As New List(Of String)
        Try

            List.Add("1:Confirmar")
            List.Add("2:Cancelar")
            If Agenda.Contains(";RETORNO") Then

            Else
                List.Add("3:Remarcar")
            End If
            If SendMensagemComOpcoes(Destino, Mensagem, List, ErroMsg) Then
            Else
                ErroMsg = "Erro ao enviar botões de agendamento"
                Return False
            End If

            Return True
        Catch ex As Exception
            ErroMsg = ex.Message.ToString
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Joins the slot lines with a backslash followed by n, because VB string literals have no
    ''' escape sequences. The prompt is separated by vbCrLf lines, and the same 'erro' rule as
    ''' SendMensagemSimples decides success.
    ''' </summary>
    Public Shared Function SendListaHorariosAgenda(ByVal Destino As String, ByVal MensagemInicial As String, ByVal Opcoes As List(Of String), ByRef ErroMsg As String) As Boolean
        Dim ListaOpcoes As String = ""
        If Opcoes IsNot Nothing AndAlso Opcoes.Count > 0 Then
            For Each itemOpcoes As String In Opcoes
                ListaOpcoes += itemOpcoes & "\n"
            Next
        Else
            ErroMsg = "Lista de horários vazia"
            Return False
        End If
        Dim MensagemTemp As String

        MensagemTemp = MensagemInicial & vbCrLf & vbCrLf & ListaOpcoes
        Dim RetornoMsg = cmdEnvioWpps.EnviarMensagemDeTexto(Destino, MensagemTemp)

        If RetornoMsg.Trim().ToLower.Contains("erro") Then
            ErroMsg = RetornoMsg
            Return False
        Else
            ErroMsg = RetornoMsg
            Return True
        End If

    End Function

    ''' <summary>
    ''' Deletes every FLUXOZAP row for a phone by fetching the first match into ormFluxoZap and
    ''' deleting it, repeating until the search fails. The phone is matched exactly as given, so
    ''' saving and deleting must use the same phone text. Errors only set the LastEvent fields, and
    ''' the tables are left open.
    ''' </summary>
    Private Shared Sub ApagaDadosFluxoByFone(ByVal Fone As String)
        Dim sql As String
        sql = "delete from FLUXOZAP where Fone='@FONE'"

        Try


            ' Tables are opened here only when ormFluxoZap has not been created yet. Otherwise an
            ' earlier AbreArquivos is relied on, and the status-3 retry below reopens a table
            ' Btrieve reports as not open.
            If ormFluxoZap Is Nothing Then
                If AbreArquivos() Then
                    ormFluxoZap = New ClasseORMFluxoZap
                End If

            End If

            ' Quotes in the phone are doubled so the literal in the filter stays intact.
            Dim filtroFone As String = "FONE= '" & If(Fone, "").Replace("'", "''") & "'"
            Dim achou As Boolean = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", filtroFone, "", 0)

            If achou = False Then
                Debug.Print("Erro o deletar fluxo status BTrive=" & dbFluxoZap.LastError.ToString)
                ' With status 3 the files are reopened and the search retried once.
                If dbFluxoZap.LastError = 3 Then
                    If AbreArquivos() Then
                        ormFluxoZap = New ClasseORMFluxoZap
                        achou = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", filtroFone, "", 0)
                    End If

                End If

            End If
            ' Each pass deletes the row just found and searches again; the loop ends when no row
            ' matches.
            Do While achou = True
                dbFluxoZap.Delete(ormFluxoZap)
                achou = dbFluxoZap.GetByFilter(ormFluxoZap, True, 0, "*", filtroFone, "", 0)
            Loop

        Catch ex As Exception
            Dim erro As String = ex.Message & " Erro ao apagar FLUXO"
            LastEventHadError = True
            LastEventDescription = erro
            Debug.Print(erro)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the saved state back to the previous question: 1180 to 1100 (yes/no), 1190 to 1180
    ''' (attendance type), 1200 to 1190 (specialty), 1300 to 1200 (convênio) and 1350 to 1300
    ''' (doctor). It restores the keyword, the prompt and the expected attribute. Other codes are
    ''' left unchanged, and the object is only modified, not saved.
    ''' </summary>
    Private Shared Sub VoltarEtapaFLuxo(ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior)

        Dim Etapa As String = obUltimoAtendimento.FluxoUltimoCodigo

        Select Case Etapa

            Case "1180"
                obUltimoAtendimento.FluxoUltimoKeyWord = "READTEXT"
                obUltimoAtendimento.FluxoUltimoCodigo = 1100
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = "O seu nome é @PACIENTEPRIMEIRONOME e o seu CPF é @PACIENTECPF ?\n Estas informações estão corretas? Responda 'sim' ou 'não'.;$SIMNAO"
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$SIMNAO"

            Case "1190"
                obUltimoAtendimento.FluxoUltimoKeyWord = "READLIST"
                obUltimoAtendimento.FluxoUltimoCodigo = 1180
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Digite apenas o número correspondente ao tipo de seu atendimento."
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$TIPOATEND"

            Case "1200"
                obUltimoAtendimento.FluxoUltimoKeyWord = "READLIST"
                obUltimoAtendimento.FluxoUltimoCodigo = 1190
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Digite o número para qual especialidade você quer seu agendamento."
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$ESPECIALIDADE"

            Case "1300"
                obUltimoAtendimento.FluxoUltimoKeyWord = "READLIST"
                obUltimoAtendimento.FluxoUltimoCodigo = 1200
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Digite o número do seu convênio."
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$CONVENIO"

            Case "1350"
                obUltimoAtendimento.FluxoUltimoKeyWord = "READLIST"
                obUltimoAtendimento.FluxoUltimoCodigo = 1300
                obUltimoAtendimento.FluxoUltimaMensagemEnviada = "Digite o número do médico que deseja fazer sua consulta."
                obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$MEDICO"

            Case Else


        End Select

    End Sub

    ''' <summary>
    ''' Builds, without saving, the appointment to book from the conversation's choices.
    ''' PacienteUltimaAgendaEscolhida is either a plain agenda name, giving code 0 and user BotZAPI,
    ''' or 'AGENDA;code;user' as written by the reschedule path. The second form reuses that
    ''' appointment code and marking user. Returns Nothing when anything throws.
    ''' </summary>
    Private Shared Function GravaAgendamento(ByVal obUltimoFluxoProcessado As mdlZapAtendimentoAnterior) As CALROLIA.Model.mdlAgendaMedica
        'Monta o agendamento com os parâmetros escolhidos pelo paciente (agenda, horário, convênio etc.)
        Try

            ' The value is upper-cased before splitting, so the user part of 'AGENDA;code;user' is
            ' upper-cased too.
            Dim AgendaMed As String = obUltimoFluxoProcessado.PacienteUltimaAgendaEscolhida.ToUpper
            Dim CodigoAgendamentoAgenda As Integer = 0
            Dim paciente_tem_ficha As Boolean = False
            ' A WPPEnviarConfirmacaoAgendamento value of '-1' in the agenda's section sets
            ' EnviarSMS to 'S'.
            Dim enviarSMS As String = INIRead(DiretorioDadosPublico & "\agendas.ini", AgendaMed, "WPPEnviarConfirmacaoAgendamento").Trim
            Dim usrMarcacao As String = "BotZAPI"

            If AgendaMed.Contains(";") Then
                Dim vetAgenda() As String
                vetAgenda = AgendaMed.Split(";")
                AgendaMed = vetAgenda(0)
                ' Example: 'AGENDA1;1520;USR' gives agenda AGENDA1, code 1520 and user USR. Fewer
                ' than three parts, or a non-numeric code, throw and yield Nothing.
                CodigoAgendamentoAgenda = Convert.ToInt32(vetAgenda(1))
                usrMarcacao = vetAgenda(2)

            End If

            ' TemFicha is always 0 because paciente_tem_ficha stays False. Tipo keeps the first
            ' letter of the chosen type, 'C' for Consulta or 'R' for Retorno, and that 'R' is what
            ' TrataMensagemComAgendamento checks. The observation stores the '#DTNASCIMENTO=' and
            ' '#CPF=' lines that TrataMensagemComAgendamento and the reschedule path parse back.
            Dim obAgendamento As New mdlAgendaMedica With
                            {.CodAgendamento = CodigoAgendamentoAgenda,
                              .UsrMarcacao = usrMarcacao,
                            .NomeAgenda = AgendaMed.ToUpper,
                             .Data = obUltimoFluxoProcessado.PacienteUltimaDataEscolhida,
                             .Hora = obUltimoFluxoProcessado.PacienteUltimoHorarioEscolhido,
                             .Atendente = usrMarcacao,
                             .NomePaciente = obUltimoFluxoProcessado.PacienteNome.ToUpper,
                             .Telefone = obUltimoFluxoProcessado.getPacienteFoneLimpo,
                             .Telefone2 = "",
                             .Email = "",
                             .EnviarSMS = IIf(enviarSMS = "-1", "S", ""),
                             .CodPaciente = obUltimoFluxoProcessado.PacienteCodFicha,
                             .DtMarcacao = Date.Now.ToString("dd/MM/yyyy"),
                             .HoraMarcacao = Date.Now.ToString("HH") & ":" & Date.Now.ToString("mm"),
                             .TemFicha = IIf(paciente_tem_ficha = True, -1, 0),
                             .Convenio = obUltimoFluxoProcessado.getPacienteConvenioInteger,
                             .Tipo = Left(obUltimoFluxoProcessado.PacienteTipoAtendimentoEscolhido, 1),
                             .Observacao = "#DTNASCIMENTO=" & obUltimoFluxoProcessado.PacienteDtNascimento & vbCrLf & "#CPF=" & obUltimoFluxoProcessado.PacienteCPF & vbCrLf
            }
            Return obAgendamento

        Catch ex As Exception
            Dim erro As String = ex.Message.ToString + " Erro registrar o agendamento!"
            LastEventHadError = True
            LastEventDescription = erro
            Debug.Print(erro)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Replaces a phone's saved conversation. The old rows are deleted, then each public readable
    ''' property of the state object is inserted as one FLUXOZAP row: Fone, Atributo set to the
    ''' property name, Valor set to the value text. Values that are Nothing or empty get no row.
    ''' Tables are closed in Finally, so callers that need them afterwards must call AbreArquivos
    ''' again.
    ''' </summary>
    Private Shared Sub GravaUltimoFluxoProcessado(ByVal Fone As String, ByRef obUltimoFluxoProcessado As mdlZapAtendimentoAnterior)
        'Grava cada propriedade pública do atendimento como um registro atributo/valor do telefone
        Dim Keys As String = ""
        Dim Values As String = ""

        Dim aux As Integer = 0
        Dim resCollection As New Collection

        ' A Nothing state or an empty phone returns before the Try, so nothing is deleted and
        ' FechaArquivos does not run.
        If obUltimoFluxoProcessado Is Nothing OrElse Fone = "" Then
            Return
        Else

            ' Phones shorter than 12 characters are not saved. For example, '5511987654321' (13
            ' characters) is saved, while '11987654321' (11) is skipped without an error; the
            ' tables are still closed in Finally.
            Try
                'Apaga as informações deste telefone antes de gravar as novas
                If Not Fone Is Nothing AndAlso Fone.Length >= 12 Then
                    If AbreArquivos() Then
                        ApagaDadosFluxoByFone(Fone)

                        Dim t As Type = obUltimoFluxoProcessado.GetType
                        Dim propertyInfo As System.Reflection.PropertyInfo() = t.GetProperties()

                        For Each pInfo In propertyInfo

                            If pInfo.CanRead AndAlso pInfo.GetGetMethod.IsPublic Then

                                ormFluxoZap = New ClasseORMFluxoZap
                                ormFluxoZap.Fone = Fone
                                ' Values are read through reflection, which calls every public
                                ' getter. A getter that throws aborts the remaining inserts
                                ' through the Catch.
                                If Not pInfo.Name Is Nothing AndAlso Not pInfo.GetValue(obUltimoFluxoProcessado, Nothing) Is Nothing Then
                                    Keys = pInfo.Name.Trim
                                    ' Each value is stored as its trimmed ToString text.
                                    Values = pInfo.GetValue(obUltimoFluxoProcessado, Nothing).ToString.Trim
                                    If Keys.Length > 0 AndAlso Values.Length > 0 Then
                                        ormFluxoZap.Atributo = Keys
                                        ormFluxoZap.Valor = Values.ToString
                                        dbFluxoZap.Insert(ormFluxoZap)
                                    End If
                                End If
                            End If
                        Next


                    End If
                End If
            Catch ex As Exception
                Dim erro As String = ex.Message.ToString + " Erro ao gravar último fluxo processado!"
                LastEventHadError = True
                LastEventDescription = erro
                Debug.Print(erro)
            Finally
                FechaArquivos()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds a status/message text with single quotes. For example, (1, 'Arquivo de fluxo nao
    ''' encontrado') gives {'Status':'1','Mensagem':'Arquivo de fluxo nao encontrado'}. The message
    ''' is inserted as is, only trimmed.
    ''' </summary>
    Private Shared Function MontaErroJson(ByVal CodErro As Integer, ByVal Mensagem As String) As String
        Dim erro As String = "{'Status':'@status','Mensagem':'@mensagem'}"

        Return erro.Replace("@status", CodErro.ToString).Replace("@mensagem", Mensagem.Trim)


    End Function

    ''' <summary>
    ''' Keeps the text before the first '-' and removes the titles Dr and Dra in the listed
    ''' spellings, dotted or not, in title and upper case. It then turns double spaces into single
    ''' ones once. Example: 'Dra. Nome Sobrenome - Especialidade' becomes 'Nome Sobrenome'. The
    ''' replacements apply anywhere in the name, not only at its start.
    ''' </summary>
    Private Shared Function LimpaNomeMedico(ByVal nome As String) As String
        'Tirar as palavras Dra ,Dra. Dr , Dr. 

        If nome.Contains("-") Then
            Dim vetNome() As String
            vetNome = nome.Split("-")
            nome = vetNome(0).Trim()
        End If

        Dim nomelimpo As String = nome.Replace("Dra. ", "").Replace("Dra.", "").Replace("Dra ", "").Replace("Dra", "").Trim()
        nomelimpo = nomelimpo.Replace("Dr. ", "").Replace("Dr.", "").Replace("Dr ", "").Trim()
        nomelimpo = nomelimpo.Replace("DR. ", "").Replace("DR.", "").Replace("DR ", "").Trim()
        nomelimpo = nomelimpo.Replace("DRA. ", "").Replace("DRA.", "").Replace("DRA ", "").Trim()
        nomelimpo = nomelimpo.Replace("  ", " ").Trim()

        Return nomelimpo

    End Function

    ''' <summary>
    ''' Display options for a yes/no question. The emoji comes before the digit, so it becomes part
    ''' of the key when the text is split on ':'.
    ''' </summary>
    Public Shared Function GetListaSimNao() As List(Of String)

        Dim listasimnao As List(Of String) = New List(Of String)

        listasimnao.Add("✅1: Sim")
        listasimnao.Add("❌2: Não")

        Return listasimnao

    End Function

    ''' <summary>
    ''' Fixed attendance types, Consulta as 1 and Retorno as 2. GravaAgendamento later keeps only
    ''' the first letter of the chosen value.
    ''' </summary>
    Public Shared Function GetListaTipoAtendimento() As List(Of String)

        Dim TiposAtendimentolist As List(Of String) = New List(Of String)

        TiposAtendimentolist.Add("🔸1: Consulta")
        TiposAtendimentolist.Add("🔸2: Retorno")

        Return TiposAtendimentolist

    End Function

#Region "Banco de dados TRabalhos"
    ''' <summary>
    ''' Prepares both shared tables under the DADOS folder. dbFluxoZap is created once but
    ''' initialized on every call, then its table is opened if closed. dbListaMsg is created and
    ''' initialized only on first use; later calls only reopen its table when closed. Returns False
    ''' only when an Init fails.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean
        If dbFluxoZap Is Nothing Then


            dbFluxoZap = New ClasseDataAccess()


        End If
        ' DataBasePath is a shared ClasseDataAccess setting, so it is set again before each Init.
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbFluxoZap.Init(TabelasDoctors.enumTabelasDoctors.FluxoZap, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) = False Then
            Return False
        Else
            ' Init runs on each call; the table is then opened only if it is not already open.
            If Not dbFluxoZap.Table Is Nothing AndAlso Not dbFluxoZap.Table.IsOpen Then
                dbFluxoZap.Table.Open()
            End If
        End If

        ' dbListaMsg is initialized only when it is first created; later calls just reopen its
        ' table below.
        If dbListaMsg Is Nothing Then


            dbListaMsg = New ClasseDataAccess()

            If dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen Then
                ClasseDataAccess.DataBasePath = Principal.DiretorioSistema & "\DADOS"
                If dbListaMsg.Init(TabelasDoctors.enumTabelasDoctors.ListaEnvioMensagens_do, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) = False Then
                    Return False
                End If

            End If

        End If

        If Not dbListaMsg Is Nothing AndAlso Not dbListaMsg.Table Is Nothing AndAlso Not dbListaMsg.Table.IsOpen Then
            dbListaMsg.Table.Open()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Closes both tables when they exist. The objects stay alive, so AbreArquivos can reopen them.
    ''' A failure closing the message list is logged instead of raised.
    ''' </summary>
    Private Shared Sub FechaArquivos()

        If Not dbFluxoZap Is Nothing AndAlso Not dbFluxoZap.Table Is Nothing Then
            If dbFluxoZap.Table.IsOpen Then dbFluxoZap.Table.Close()
        End If


        If Not dbListaMsg Is Nothing Then
            Try
                dbListaMsg.CloseTable()
            Catch ex As Exception
                utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps.vb", "FecharTabelas - ListaMensagens", "C01", "Erro ao fechar tabela lstmsg.dat", 0, ex.Message(), "")
            End Try
        End If


    End Sub

    ''' <summary>
    ''' The data layer raises CreateNewObject when it needs an empty record to fill: dbFluxoZap rows
    ''' are ClasseORMFluxoZap and dbListaMsg rows are ClasseORMListaEnvioMensagens.
    ''' </summary>
    Private Shared Sub dbFluxoZap_CreateNewObject(ByRef Obj As Object) Handles dbFluxoZap.CreateNewObject
        Obj = New ClasseORMFluxoZap
    End Sub
    Private Shared Sub dbConvenio_CreateNewObject(ByRef Obj As Object) Handles dbConvenio.CreateNewObject
        Obj = New ClasseORMFluxoZap
    End Sub

    Private Shared Sub dbListaMsg_CreateNewObject(ByRef Obj As Object) Handles dbListaMsg.CreateNewObject
        Obj = New ClasseORMListaEnvioMensagens
    End Sub
#End Region
End Class
End Namespace
