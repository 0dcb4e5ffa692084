' Queues outgoing SMS rows in a shared message-list table and later sends them through an SMS
' gateway's HTTP API. Rows enter the queue from serialized tasks, from a birthday pass, and from
' an appointment-confirmation pass that first gets a short confirmation link from a URL-shortening
' service. The queue pass reads pending SMS rows, expands message macros, saves each row as sent,
' and only then calls the gateway, turning the row to failed on some replies. Every table read and
' write goes through one shared data-access handle that is opened on demand and closed again after
' the pending-row read.
Imports PribeVio
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports ZenleTro
Imports DorreVex.CALROLIA.DAL


''' <summary>
''' Instance members hold settings read when the instance is built (default area code, trade name,
''' API key, ini paths). The table handle and the last-event status are Shared, so every instance
''' and the shared task entry points see the same table and the same status values.
''' </summary>
Public Class cmdEnvioSMS

    ''' <summary>
    ''' Template for the full confirmation link. getUrlCompletaConfirmacaoAgendamento swaps each
    ''' brace token with String.Replace, so a token left out of this text never appears in the
    ''' result, and a token written twice is filled twice.
    ''' </summary>
    Dim UrlConfirmacaoAgendamentoPadrao As String = "https://agenda.example/AgConfirma/{NS}/{AGENDA}/{CODAGENDAMENTO}/{FONE}/{EXC}"

    ''' <summary>
    ''' Built once when the instance is created from Principal.Cn, then handed to the appointment
    ''' lookup in the queue pass and to each dalAgendaMedica this instance creates, so those calls
    ''' share it.
    ''' </summary>
    Dim cmd As New Global.PribeVio.BtrvCommand("", Principal.Cn)

    ''' <summary>
    ''' One handle for the whole process. AbreConexoes creates it on first use and (re)opens its
    ''' table, and getSMSByStatus and FecharTabelas close it. The CreateNewObject handler at the end
    ''' supplies the row objects it fills collections with.
    ''' </summary>
    Public Shared WithEvents dbListaMsg As ClasseDataAccess


        ''' <summary>
        ''' Set by getSMSByStatus. It stays 0 when the data layer reports code 9, which that method
        ''' treats as an empty result. It is 900 when the table cannot be opened and 800 on an
        ''' exception; any other value is copied from the data layer.
        ''' </summary>
        Public LastError As Integer = 0
    Public LastErrorDescription As String = ""

    ''' <summary>
    ''' Shared status of the last task call, reset by ExecutaTarefaDorreVex and filled by
    ''' ColocaSMSFilaPendentes. 8000 marks an exception and 1 a failed table open; anything else is
    ''' the data layer's own code.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    ''' <summary>
    ''' Evaluated once per instance and passed to every AjustaTelefoneCelular call, so a change to
    ''' the setting behind getDDDPadrao takes effect only in a new instance.
    ''' </summary>
    Dim dddPadrao As String = getDDDPadrao()

    ''' <summary>
    ''' DtHoraUltimoProcessamento is stamped at the start of every queue pass. DtHoraUltimoINICheck
    ''' is stamped whenever the pass refreshes the ini-based settings.
    ''' </summary>
    Dim DtHoraUltimoProcessamento As DateTime = Date.MinValue
    Dim DtHoraUltimoINICheck As DateTime = Date.MinValue

    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body, so these paths must
    ''' stay above NomeFantasiaSMS and ApiKey. getNomeFantasiaSMS and getAPIKey read DoctorsINI
    ''' while those fields initialize; placing them above these paths would make them read with an
    ''' unset path.
    ''' </summary>
    Dim DoctorsINI As String = Principal.DiretorioSistema + "\doctors.ini"
    Dim AgendasINI As String = Principal.DiretorioSistema + "\dados\agendas.ini"

    ''' <summary>
    ''' Cached copies, refreshed inside ProcessaFilaDeSMSPendentes when IsTimeToUpdateINI(0.1)
    ''' returns True. Between refreshes, ReplaceMacrosGerais and every gateway call use these
    ''' values, not the file.
    ''' </summary>
    Dim NomeFantasiaSMS As String = getNomeFantasiaSMS()
    Dim ApiKey As String = getAPIKey()

    ''' <summary>
    ''' Created on demand by ProcessaSMSConfirmacaoAgendamento around the shared command, and kept
    ''' for later appointments handled by the same instance.
    ''' </summary>
    Dim dbAgendaMedica As CALROLIA.DAL.dalAgendaMedica

    ''' <summary>
    ''' Opens the shared table up front. The Boolean result is not checked here; setUpdateSMS checks
    ''' the table state again before writing.
    ''' </summary>
    Public Sub New()
        AbreConexoes()
    End Sub

    Public Enum enumTipoMensagem
        eSMS
        eEmail
    End Enum

    ''' <summary>
    ''' Kept in step with getStatusStringByEnum, which turns these into the one-letter STATUS codes
    ''' P, E, C and F stored in the table.
    ''' </summary>
    Public Enum enumTipoStatus
        ePendentes
        eEnviados
        eCancelados
        eFalharam
    End Enum

    ''' <summary>
    ''' Entry point for serialized tasks: resets the shared status, dispatches on Tarefa.Comando and
    ''' returns the UTF-8 bytes of the reply text. Only ColocaSMSFilaPendentes is handled. Any other
    ''' command reaches the end of the function without a Return, so VB hands back Nothing for the
    ''' byte array.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(Tarefa As ServicosDoctors.ClasseTarefa) As Byte()

        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        ' Starts as a single apostrophe, which is what the error text shows if reading
        ' Tarefa.Comando itself throws inside the Try.
        Dim comando As String = "'"
        Dim Param() As String = Tarefa.Parametros.Split(";")

        Try
            comando = Tarefa.Comando

            Select Case Tarefa.Comando
                Case "ColocaSMSFilaPendentes"
                    Return System.Text.Encoding.UTF8.GetBytes(ColocaSMSFilaPendentes(Tarefa.Parametros))
                Case Else

            End Select

        Catch ex As Exception
            ' An exception inside the dispatch becomes the text "erro; Exception no comando ..."
            ' with code 8000. It is returned as bytes instead of being rethrown, so the task
            ' runner receives a reply rather than an error.
            LastEventHadError = True
            LastEventDescription = "erro; Exception no comando " & comando & ". " + ex.Message
            LastErrorCode = 8000

            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try

    End Function

    Public dtGeralMedicos As DataTable

    ''' <summary>
    ''' One pass over the queue. TotalObtidoDaFila receives the number of rows read.
    ''' TotalEnviadosDaFila is only ever incremented, never reset, so a value passed in counts
    ''' toward the support-installation cap of 10 below. Each row goes through the schedule check,
    ''' optional appointment-macro expansion, general macros, a save as sent and then the gateway
    ''' call. Rows skipped with Continue For keep their pending status in the table and come back on
    ''' the next pass.
    ''' </summary>
    Public Function ProcessaFilaDeSMSPendentes(Optional ByRef TotalEnviadosDaFila As Integer = 0,
                                               Optional ByRef TotalObtidoDaFila As Integer = 0) As Boolean

        ' Checkpoint code written into each error log entry, so a logged failure can be placed
        ' within this method. It is updated before every step that can fail.
        Dim PontoDeControleComWhere As String = ""
        Dim PontoDeControleId As String = ""

        Dim Colecao As Collection
        Dim DeveEnviarEsseSMS As Boolean = False
        ' Both strings are fixed-width and zero-padded (yyyyMMdd, HH:mm), so ordinal string
        ' comparison orders them like the values they stand for: "09:30" sorts before "10:05".
        ' They are taken once, so every row in the pass is judged against the same moment.
        Dim DataAtual As String = Now.ToString("yyyyMMdd")
        Dim HoraAtual As String = Now.ToString("HH:mm")

        Dim MsgRetornoAPI As String = ""

        Try
            DtHoraUltimoProcessamento = Now

            Colecao = New Collection

            PontoDeControleComWhere = "0500"
            ' False means either no pending rows (LastError reset to 0) or a read error; only the
            ' latter is logged, and the loop then runs over whatever the collection holds.
            ' getSMSByStatus closes the shared table in its Finally, which is why setUpdateSMS
            ' checks and reopens it before the first write below.
            Dim s As Boolean = getSMSByStatus(enumTipoStatus.ePendentes, Colecao)
            If s = False Then
                If LastError > 0 And LastError <> 9 Then
                    Dim msgErro As String = "Erro ao obter os SMS pendentes de envio"
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                    "getSMSByStatus",
                                                    PontoDeControleComWhere,
                                                    msgErro,
                                                    0,
                                                    LastErrorDescription,
                                                    "")

                End If
            End If

            ' Fills dtGeralMedicos when it is empty. Its result does not stop the pass.
            s = VerificaListaMedicos()
            If s = False Then
            End If

            PontoDeControleComWhere = "0505"
            ' Counts every row read, including rows later skipped by the status, type or schedule
            ' checks.
            TotalObtidoDaFila = Colecao.Count

            Dim Orm As ClasseORMListaEnvioMensagens

            ' Each row has its own Try, so an exception while handling one row is logged with that
            ' row's IDSeq and the loop moves on to the next.
            For Each Orm In Colecao
                Try

                    ' Rows are re-checked for pending status and SMS type even though the read
                    ' filter asked for them, so a row of any other kind in the collection is
                    ' passed over untouched.
                    If Orm.Status <> "P" Then Continue For
                    If Orm.Tipo <> "S" Then Continue For

                    DeveEnviarEsseSMS = False

                    ' The send counter is an Int16. Stopping increments at 32759 keeps it below
                    ' the type's limit of 32767, so a row sent very many times cannot overflow.
                    ' The new value is written only if the row is saved as sent.
                    Dim QntEnviosAtualizada As Int16 = Orm.QntEnvios
                    If QntEnviosAtualizada < 32759 Then QntEnviosAtualizada += 1

                    '-- validando se data e hora é menor que agora então eu envio
                    If Orm.DataEnviar.Length = 0 Then
                        DeveEnviarEsseSMS = True
                    ElseIf DataAtual >= Orm.DataEnviar Then 'se eu grvo a data como 2011 eu envio antes que ano 2012
                        If Orm.HoraEnviar.Length = 0 Then
                            DeveEnviarEsseSMS = True
                        ElseIf HoraAtual >= Orm.HoraEnviar Then
                            DeveEnviarEsseSMS = True
                        End If
                    End If

                    ' On a support installation that is really sending (not log mode), at most 10
                    ' messages go out per pass. TotalEnviadosDaFila includes the caller's starting
                    ' value, and rows over the cap stay pending.
                    If IsNsSuporte() AndAlso Not SMSModoLog Then
                        If TotalEnviadosDaFila >= 10 Then
                            DeveEnviarEsseSMS = False
                        End If
                    End If


                    If DeveEnviarEsseSMS Then

                        PontoDeControleComWhere = "0510"

                        Dim ParametrosSpecificosMacros As String = ""


                        ' Appointment-owned rows (TipoCodDono "A") whose text contains "@" get
                        ' appointment-specific macros. This needs a positive appointment code in
                        ' CodigoDono and the agenda name in Remetente. Other rows go straight to
                        ' the general macros with an empty list.
                        If Orm.TipoCodDono.ToUpper = "A" Then

                            If Orm.Mensagem.Contains("@") Then
                                If Orm.CodigoDono > 0 AndAlso Orm.Remetente.Trim.Length > 0 Then

                                    PontoDeControleComWhere = "0515"

                                    Dim dt As DataTable = dalMemoryTables.getDataTableBySQL("select CODIGO, NOME from medico")

                                    PontoDeControleComWhere = "0520"

                                    ' Looks up the appointment by its code within the agenda named
                                    ' in Remetente. Nothing leads to the log-and-skip branch
                                    ' further down.
                                    Dim objAg As CALROLIA.Model.mdlAgendaMedica = cmdHandlers.cmdAgendaMedica.getObjByCodAgendamento(Orm.CodigoDono,
                                                                                                                            Orm.Remetente,
                                                                                                                            cmd)

                                    If objAg IsNot Nothing Then

                                        PontoDeControleComWhere = "0525"

                                        ' A lookup that returns a different appointment code is
                                        ' logged, and the row is skipped before any write. It
                                        ' stays pending and is tried again next pass.
                                        If objAg.CodAgendamento <> Orm.CodigoDono Then

                                            Dim msgErro As String = "Objeto Agendamento não cofere com Objeto SMS"
                                            Dim msgErrodetalhe As String = "objAg.CodAgendamento diferente de objSMS.CodDono  " & cmdHandlers.cmdAgendaMedica.LastEventDescription
                                            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                                            "ProcessaFilaDeSMSPendentes",
                                                                            PontoDeControleComWhere.ToString,
                                                                            msgErro,
                                                                            Orm.IDSeq,
                                                                            msgErrodetalhe,
                                                                            "")

                                            Continue For

                                        End If

                                        PontoDeControleComWhere = "0530"

                                        Dim mGeral As String = Orm.Mensagem

                                        Dim urlSemCalroliaApi = "http://short.example/u/@keyUrlShort"

                                        ' The patient name is normalized once here. The simple
                                        ' name below is the first space-separated word of that
                                        ' same text.
                                        Dim mNomeCompleto As String = utilGenerics.getStringNormalizada(objAg.NomePaciente.ToString.Trim)

                                        PontoDeControleComWhere = "0535"

                                        Dim nomeSplit() As String = mNomeCompleto.Split(" ")
                                        Dim mNomeSimples As String = nomeSplit(0)
                                        Dim mDataAg As String = objAg.Data
                                        Dim mHora As String = objAg.Hora.ToUpper
                                        ' Looks for a doctor whose code equals the agenda name.
                                        ' With the second argument True, it then tries the first
                                        ' owner listed on that agenda.
                                        Dim mNomeMedico As String = getNomeMedicoByAgenda(Orm.Remetente.ToUpper, True)
                                        Dim mLink As String = ""
                                        Dim mProtocolo As String = ""
                                        Dim mkeyurlShort As String = ""

                                        PontoDeControleComWhere = "0540"

                                        ' Builds the full confirmation link with exclusion off,
                                        ' using the appointment's own code and phone. The
                                        ' shortener then turns that link into a key.
                                        mLink = getUrlCompletaConfirmacaoAgendamento(Principal.NS,
                                                                                    Orm.Remetente,
                                                                                    objAg.CodAgendamento,
                                                                                    objAg.Telefone,
                                                                                    False)
                                        PontoDeControleComWhere = "0545"

                                        mProtocolo = getUrlCurtaCalroliaApi(mLink)
                                        PontoDeControleComWhere = "0550"

                                        mProtocolo = mProtocolo.Replace("""", "")

                                        ' After the quotes are stripped, a good shortener reply
                                        ' reads "sucesso:KEY", and splitting on ":" gives exactly
                                        ' two parts. For example, "sucesso:ab12" gives key "ab12",
                                        ' and mProtocolo becomes the short-link template with that
                                        ' key. A reply without "sucesso", or with more than one
                                        ' ":", leaves the key empty and mProtocolo holding the raw
                                        ' reply.
                                        If mProtocolo.Contains("sucesso") Then
                                            PontoDeControleComWhere = "0555"
                                            Dim partes() As String = mProtocolo.Split(":")
                                            If UBound(partes) = 1 Then
                                                mkeyurlShort = partes(1).Trim
                                                mProtocolo = urlSemCalroliaApi.Replace("@keyUrlShort", mkeyurlShort)
                                            End If
                                        End If
                                        ' Without a key, a text that carries the link stays
                                        ' pending, to be tried again on a later run.
                                        If mkeyurlShort.Length = 0 AndAlso Orm.Mensagem.Contains("@LinkAgendamento") Then Continue For

                                        PontoDeControleComWhere = "0560"

                                        ' Pairs are "macro=value" joined by "|" and applied in
                                        ' this order by ReplaceMacrosGerais. A value containing
                                        ' "=" is not substituted, and a value containing "|" is
                                        ' cut at that character. @Protocolo expands to
                                        ' "Protocolo:" plus the key, which is empty when no key
                                        ' was obtained.
                                        ParametrosSpecificosMacros =
                                        "@NomePacienteSimples=" & mNomeSimples &
                                        "|@PrimeiroNomeMedico=" & getPrimeiroNomeMedico(mNomeMedico) &
                                        "|@NomeCompletoPaciente=" & mNomeCompleto &
                                        "|@NomeMedico=" & utilGenerics.getStringNormalizada(mNomeMedico) &
                                        "|@DataAg=" & mDataAg &
                                        "|@HoraAg=" & mHora &
                                        "|@LinkAgendamento=" & mProtocolo &
                                        "|@Protocolo=Protocolo:" & mkeyurlShort
                                    Else

                                        ' No appointment found: the failure is logged with the
                                        ' lookup's own last description, and the row stays pending
                                        ' for the next pass.
                                        Dim msgErro As String = "Falha ao tentar encontrar um Agendamento para SMS"
                                        Dim msgErrodetalhe As String = "Chamou cmdAgendaMedica.getObjByCodAgendament e não retornou o Agendamento. " + cmdHandlers.cmdAgendaMedica.LastEventDescription
                                        utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                                        "ProcessaFilaDeSMSPendentes",
                                                                        PontoDeControleComWhere.ToString,
                                                                        msgErro,
                                                                        Orm.IDSeq,
                                                                        msgErrodetalhe,
                                                                        "")
                                        Continue For

                                    End If

                                End If
                            End If


                        End If

                        PontoDeControleComWhere = "0565"

                        ' For rows without appointment macros, ParametrosSpecificosMacros is still
                        ' empty, so only @NomeFantasia, @DataAtual and @HoraAtual are filled. The
                        ' expanded text replaces Mensagem in the object and is saved with it
                        ' below.
                        Orm.Mensagem = ReplaceMacrosGerais(Orm.Mensagem, ParametrosSpecificosMacros)

                        PontoDeControleComWhere = "0570"

                        ' The row is stamped and saved as sent (E) with the raised counter before
                        ' the gateway is called, so a later pass does not pick it up again
                        ' whatever happens during the send. Only the reply check below can turn it
                        ' into failed (F).
                        Orm.DataEnviou = Now.ToString("yyyyMMdd")
                        Orm.HoraEnviou = Now.ToString("HH:mm")
                        Orm.Status = "E"
                        Orm.ObsStatus = "Enviado automaticamente via DorreVex"
                        Orm.QntEnvios = QntEnviosAtualizada

                        PontoDeControleComWhere = "0575"

                        ' If this save fails, nothing is sent and the row stays pending in the
                        ' table. The error is logged from the shared handle's last error.
                        Dim R = setUpdateSMS(Orm)

                        If R Then
                            PontoDeControleComWhere = "0580"

                            ' A successful send, or a log-mode record, raises TotalEnviadosDaFila,
                            ' which feeds the support cap above.
                            If EnviaSMS(Orm, MsgRetornoAPI) Then
                                TotalEnviadosDaFila += 1
                            Else
                                '-- tratar erro de envio
                                '-- verificar retorno da API se está incorreto o telefone aqui não envio mais
                                PontoDeControleComWhere = "0585"
                                ' A reply without "200" marks the row failed, so it is not
                                ' retried. The reply is stored as ObsStatus with quotes and
                                ' apostrophes removed. A reply containing "200" leaves the row as
                                ' sent. The invalid-phone text from EnviaSMS has no "200", so that
                                ' row ends as failed.
                                If MsgRetornoAPI.ToLower.Contains("200") = False Then
                                    '-- Se deu erro eu coloco o status direto como falhado  para não reenviar
                                    Orm.Status = "F"
                                    Orm.ObsStatus = MsgRetornoAPI.Replace("""", "").Replace("'", "").Trim
                                    setUpdateSMS(Orm)
                                End If
                            End If
                        Else
                            Dim msgErro As String = dbListaMsg.LastError.ToString & ": " & dbListaMsg.LastErrorDescription
                            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS",
                                                            "setUpdateSMS",
                                                            PontoDeControleComWhere,
                                                            "Erro ao tentar Update em ListaEnvioMensagens",
                                                            Orm.IDSeq,
                                                            msgErro,
                                                            "")
                            Continue For
                        End If

                        PontoDeControleComWhere = "0590"

                        ' Pauses 300 ms after every row whose save succeeded, spacing successive
                        ' gateway calls within a pass.
                        Threading.Thread.Sleep(300)
                    End If


                Catch ex As Exception

                    Dim msgErro As String = "Falha ao processar um ObjSMS individual"

                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                    "ProcessaFilaDeSMSPendentes",
                                                    PontoDeControleComWhere.ToString,
                                                    msgErro,
                                                    Orm.IDSeq,
                                                    ex.ToString,
                                                    "")
                End Try
            Next


        Catch ex As Exception

            Dim msgErro As String = "Falha geral na tarefa de processar SMS Pendentes"

            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                            "ProcessaFilaDeSMSPendentes",
                                            PontoDeControleComWhere.ToString,
                                            msgErro,
                                            0,
                                            ex.ToString,
                                            "")

        End Try

        ' Runs outside the queue Try, so settings and balance are still refreshed after the queue
        ' part has thrown.
        Try

            PontoDeControleComWhere = "0595"

            ' When it is time, the check moment is stamped first. Then the cached trade name and
            ' API key are re-read, and the credit balance is fetched with the new key.
            If IsTimeToUpdateINI(0.1) Then

                PontoDeControleComWhere = "0600"

                DtHoraUltimoINICheck = Now
                NomeFantasiaSMS = getNomeFantasiaSMS()
                ApiKey = getAPIKey()

                PontoDeControleComWhere = "0605"
                AtualizaSaldoSMS()

            End If

        Catch ex As Exception

            Dim msgErro As String = "Falha ao fazer UPDATEINI"

            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                            "ProcessaFilaDeSMSPendentes",
                                            PontoDeControleComWhere,
                                            msgErro,
                                            0,
                                            ex.ToString,
                                            "")

        End Try

    End Function

    ''' <summary>
    ''' Params must open with the JSON of one queue row, read whole (a ";" in its texts included);
    ''' anything after it is ignored. Type, status and creation date/time are always overwritten.
    ''' The reply is "Sucess" also when s(0) is empty, and "Error" when the row is not queued, with
    ''' the details in LastEventHadError, LastEventDescription and LastErrorCode.
    ''' </summary>
    Public Shared Function ColocaSMSFilaPendentes(Params As String) As String

        ' Split only feeds the emptiness check. s(0) is the text before the first ";", so Params
        ' starting with ";" is taken as empty.
        Dim s() As String = Split(Params, ";")
        Dim resp As String = ""

        Dim Orm As New ClasseORMListaEnvioMensagens
        Try
            If Not IsNothing(s) Then
                If s(0) <> "" Then
                    ' CheckAdditionalContent = False makes the deserializer stop after the first
                    ' complete JSON value instead of failing on the trailing text.
                    Orm = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClasseORMListaEnvioMensagens)(Params, New Newtonsoft.Json.JsonSerializerSettings With {.CheckAdditionalContent = False})
                    Orm.Tipo = "S"
                    Orm.Status = "P"
                    Orm.DataCriou = Now.ToString("yyyyMMdd")
                    Orm.HoraCriou = Now.ToString("HH:mm")

                    ' A Shared entry point can run before any instance has opened the table, so it
                    ' opens the table itself before inserting.
                    Dim t = AbreConexoes()
                    If t = False Then

                        LastEventDescription = "Erro ao abrir conexão"
                        LastEventHadError = True
                        LastErrorCode = 1

                        Return "Error"
                    End If

                    ' An insert failure copies the data layer's code and text into the shared
                    ' status.
                    Dim v = dbListaMsg.Insert(Orm)
                    If v = False Then
                        LastEventDescription = dbListaMsg.LastErrorDescription
                        LastEventHadError = True
                        LastErrorCode = dbListaMsg.LastError
                        Return "Error"
                    End If
                End If
            End If
        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            LastErrorCode = 8000
            Return "Error"
        End Try

        Return "Sucess"

    End Function

    ''' <summary>
    ''' Makes three tries at a non-empty doctor table: the cached one, a fresh read from memory, and
    ''' a read after forcing AtualizarTabelaMedicos. It returns False only when all three come back
    ''' empty.
    ''' </summary>
    Private Function VerificaListaMedicos() As Boolean

        If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count = 0 Then
            dtGeralMedicos = dalMemoryTables.getTodosMedicos

            If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count = 0 Then
                MemoryTableDoctors.AtualizarTabelaMedicos("")
                dtGeralMedicos = dalMemoryTables.getTodosMedicos
                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count = 0 Then
                    Return False
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Turns an agenda name into a doctor's name. The agenda name is trimmed, upper-cased and
    ''' compared with each doctor's trimmed, upper-cased Codigo; the first match gives its
    ''' normalized Nome. With TambemBuscarPorNomeDono set and no match, the first comma-separated
    ''' entry of the agenda's Dono field in ListaAgenda is matched the same way, so Dono "AB1, CD2"
    ''' tries "AB1" only. Returns "" when nothing matches and a single apostrophe when anything
    ''' throws.
    ''' </summary>
    Private Function getNomeMedicoByAgenda(NomeAgenda As String,
                                           Optional TambemBuscarPorNomeDono As Boolean = False) As String

        Dim NomeRet As String = ""
        Dim NA As String = ""
        Dim SQL_ByNomeProprietario As String = "select * from ListaAgenda where NomeAgenda='@NomeAgenda'"

        NomeAgenda = NomeAgenda.Trim.ToUpper

        Try

            Dim dt As DataTable = dalMemoryTables.getTodosMedicos

            For Each dtRow As DataRow In dt.Rows

                '-- buscando pelo agendaName em medico.dbf
                NA = dtRow.Item("Codigo").ToString.Trim.ToUpper
                If NA = NomeAgenda Then
                    NomeRet = utilGenerics.getStringNormalizada(dtRow.Item("Nome").ToString.Trim)
                    Exit For

                End If

            Next

            If NomeRet = "" AndAlso TambemBuscarPorNomeDono Then

                ' Apostrophes in the agenda name are doubled so the name stays inside the SQL
                ' string literal.
                Dim dtSub As DataTable = dalMemoryTables.getDataTableBySQL(SQL_ByNomeProprietario.Replace("@NomeAgenda", NomeAgenda.Replace("'", "''")))
                Dim NomeProp As String = ""

                If dtSub IsNot Nothing AndAlso dtSub.Rows IsNot Nothing AndAlso dtSub.Rows.Count > 0 Then

                    Dim a() As String = dtSub.Rows(0).Item("Dono").ToString.Trim.Split(",")
                    NomeProp = a(0).Trim.ToUpper

                    For Each dtRow As DataRow In dt.Rows

                        NA = dtRow.Item("Codigo").ToString.Trim.ToUpper
                        If NA = NomeProp Then
                            NomeRet = utilGenerics.getStringNormalizada(dtRow.Item("Nome").ToString.Trim)
                            Exit For
                        End If

                    Next

                End If

            End If

        Catch ex As Exception
            NomeRet = "'"
        End Try

        Return NomeRet

    End Function

    ''' <summary>
    ''' Asks the gateway for the balance with the cached key. The ini is written only when the reply
    ''' is a plain integer, together with the date and time of the update. Any other reply leaves
    ''' the stored balance and its timestamp unchanged.
    ''' </summary>
    Public Sub AtualizaSaldoSMS()

        Dim MsgRetornoComtele As String = ""

        If getSaldoCreditosComtele(ApiKey, MsgRetornoComtele) Then
            Dim saldo As Integer
            If Integer.TryParse(MsgRetornoComtele, saldo) Then
                INIWrite(DoctorsINI, "SMS", "SaldoCreditos", saldo.ToString)
                INIWrite(DoctorsINI, "SMS", "DataAtualizouCreditos", Now.ToString("yyyyMMdd"))
                INIWrite(DoctorsINI, "SMS", "HoraAtualizouCreditos", Now.ToString("HH:mm"))

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads SMS rows with the given status into colecao. Returns True only when the data layer
    ''' returns rows. An empty result (code 9) and every failure both return False, and LastError
    ''' tells them apart. The table is closed in Finally on every path, success included, so a
    ''' caller that writes afterwards must reopen it.
    ''' </summary>
    Public Function getSMSByStatus(St As enumTipoStatus,
                                   ByRef colecao As Collection) As Boolean

        Dim flt As String = "TIPO='S' AND STATUS='@STATUS'"
        Dim StrData As String = Now.ToString("yyyyMMdd")
        Dim StrStatus As String = getStatusStringByEnum(St)

        LastErrorDescription = ""
        LastError = 0
        Dim r As Boolean

        Dim t = AbreConexoes()
        If t = False Then
            LastError = 900
            LastErrorDescription = "Não foi possível abrir o banco de dados"
            Return False
        End If


        Try

            ' The status letter replaces @STATUS. getStatusStringByEnum gives "" for an unmapped
            ' value, which yields STATUS=''.
            flt = flt.Replace("@STATUS", StrStatus)
            r = dbListaMsg.GetByFilter(colecao, True, 50, "*", flt, "", 1)
            If r Then
                Return True
            Else
                If dbListaMsg.LastError = 9 Then
                    LastError = 0
                    LastErrorDescription = ""
                    Return False
                Else
                    LastError = dbListaMsg.LastError
                    LastErrorDescription = dbListaMsg.LastErrorDescription
                    Return False
                End If
            End If

        Catch ex As Exception
            LastError = 800
            LastErrorDescription = ex.Message
            Return False
        Finally
            FecharTabelas()
        End Try


    End Function

    ''' <summary>
    ''' Saves one row through the shared handle, reopening the table first when it is missing or
    ''' closed. Every failure, whether a returned False or an exception, is logged with the row's
    ''' IDSeq and reported as False. The logged checkpoint is the fixed tag plus ":etapa1" or
    ''' ":excecao".
    ''' </summary>
    Public Function setUpdateSMS(orm As ClasseORMListaEnvioMensagens) As Boolean

        Dim t As String = "WIKOLIA"

        If dbListaMsg Is Nothing OrElse dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen Then
            If Not AbreConexoes() Then
                Return False
            End If
        End If


        Try

            If dbListaMsg.Update(orm) = False Then
                Dim ErrorDescr As String = dbListaMsg.LastError.ToString & ": " & dbListaMsg.LastErrorDescription
                utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS",
                                                                    "setUpdateSMS",
                                                                    t & ":etapa1",
                                                                    "Erro ao tentar Update em ListaEnvioMensagens",
                                                                    orm.IDSeq,
                                                                    ErrorDescr,
                                                                    "")
                Return False
            End If

        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS",
                                                           "setUpdateSMS",
                                                           t & ":excecao",
                                                           "Erro ao tentar Update em ListaEnvioMensagens",
                                                           orm.IDSeq,
                                                           ex.ToString,
                                                           "")
            Return False

        End Try


        Return True
    End Function

    ''' <summary>
    ''' Saves each row on its own. Failures are logged by the single-row overload and not reported
    ''' back, and later rows are still tried.
    ''' </summary>
    Public Sub setUpdateSMS(lista As List(Of ClasseORMListaEnvioMensagens))

        If lista.Count > 0 Then
            For Each orm As ClasseORMListaEnvioMensagens In lista
                setUpdateSMS(orm)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sends one row's message, using only the part of Destinatarios before the first "|" (the
    ''' confirmation pass stores "phone|NAME"). That part is normalized with the instance's default
    ''' area code. Fewer than 11 characters after normalizing gives the invalid-phone reply without
    ''' calling the gateway. Returns True when the reply contains "sucesso" in any case.
    ''' </summary>
    Public Function EnviaSMS(ByRef orm As ClasseORMListaEnvioMensagens,
                             ByRef MsgRetornoAPI As String) As Boolean


        Dim nomeCompletoPaciente As String = ""

        Dim arrDestinarios() As String = orm.Destinatarios.Split("|")
        Dim fone As String = AjustaTelefoneCelular(arrDestinarios(0).Trim, dddPadrao)

        ' Preset to "sucesso" so that log mode, which makes no call, counts as a success. A real
        ' send overwrites it with the gateway's reply or an "erro;" text.
        MsgRetornoAPI = "sucesso"

        If fone.Trim.Length >= 11 Then

            If Not SMSModoLog Then
                ' The agenda name and appointment code end up in the sender field that
                ' EnviaSMSComteleV2 builds.
                MsgRetornoAPI = EnviaSMSComteleV2(ApiKey, fone, orm.Remetente.Trim.ToUpper, orm.CodigoDono.ToString, orm.Mensagem.Trim)
            Else
                Try
                    Dim logs As String = ""

                    ' Log mode records the row as a "IDSeq":json, fragment instead of sending.
                    ' Errors while writing the log are swallowed, so they do not turn into a send
                    ' failure.
                    logs = """" & orm.IDSeq.ToString & """:" & utilWebService.ConvertClasseClienteToJson(orm) & ","

                    utilLogs.RegistraEnvioSMSModoLog(logs)

                Catch ex As Exception

                End Try
            End If

        Else
            MsgRetornoAPI = "erro;telefone inválido, SMS não enviado."
        End If

        If MsgRetornoAPI.ToLower.Contains("sucesso") = True Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Applies the same phone rule, log-mode handling and success test as EnviaSMS, but to fields
    ''' supplied by the caller. Nothing here touches the queue table.
    ''' </summary>
    Public Function EnviaSMS_V2(Mensagem As String,
                                Destinatarios As String,
                                Remetente As String,
                                CodigoAgendamento As String,
                                ByRef MsgRetornoAPI As String) As Boolean

        Dim nomeCompletoPaciente As String = ""

        Dim arrDestinarios() As String = Destinatarios.Split("|")
        Dim fone As String = AjustaTelefoneCelular(arrDestinarios(0).Trim, dddPadrao)

        MsgRetornoAPI = "sucesso"

        If fone.Trim.Length >= 11 Then
            If Not SMSModoLog Then
                MsgRetornoAPI = EnviaSMSComteleV2(ApiKey, fone, Remetente.Trim.ToUpper, CodigoAgendamento.ToString, Mensagem.Trim)
            Else
                Try
                    Dim logs As String = ""

                    ' In log mode only the appointment code, recipients and agenda are recorded,
                    ' not the message text.
                    logs = "Erro envio de SMS de pesquisa: " &
                            "Codigo do agendamento: " & CodigoAgendamento.ToString &
                            " | Destinarios: " & Destinatarios.ToString &
                            " | Agenda: " & Remetente.ToString

                    utilLogs.RegistraEnvioSMSModoLog(logs)

                Catch ex As Exception

                End Try
            End If

        Else
            MsgRetornoAPI = "erro;telefone inválido, SMS não enviado."
        End If

        If MsgRetornoAPI.ToLower.Contains("sucesso") = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Queues one birthday SMS per patient whose MesDiaNascimento equals the argument, then sets
    ''' when the next run should happen. totalEnviado counts queued rows plus rows deliberately
    ''' skipped: unparsable code, no valid mobile, or already queued today. It therefore reaches the
    ''' row count only when every patient was handled.
    ''' </summary>
    Public Function ProcessaSMSAniversariantes(MesDiaAniversario As String) As String

        Dim msgRet As String = ""
        Dim totalEnviado As Integer = 0
        Dim dt As DataTable
        Dim campos As String = "CodPaciente,Nome,DtNascimento,AnoNascimento,MesDiaNascimento,Sexo,Fone,TipoFone,FoneIndicacao,FoneAdicional,TipoFoneAdicional,EnviarMalaDireta,DtUltimaConsulta"
        Dim SQL As String = "select " & campos & " from paciente where MesDiaNascimento='@MesDiaNasc' order by DtUltimaConsulta desc"
        Dim FoneEnviar As String
        Dim MacrosToReplace As String = ""

        Dim OrmSMS As ClasseORMListaEnvioMensagens
        Dim TextoSMSAniversariante As String = INIRead(DoctorsINI, "SMS", "TextoSMSAniversarioPadrao", "").Trim
        Dim nomeCompleto As String = ""
        Dim arrNome() As String
        Dim NomeSimples As String = ""
        Dim iCodPaciente As Integer
        Dim nomeFantasia As String
        Dim totalAniversariantesHoje As Integer = 0

        ' Apostrophes in the argument are doubled before it is placed in the SQL literal.
        dt = DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL.Replace("@MesDiaNasc", Replace(MesDiaAniversario, "'", "''")))

        Dim DataProxima As Date

        If Not dt Is Nothing Then

            totalAniversariantesHoje = dt.Rows.Count
            nomeFantasia = getNomeFantasiaSMS()

            If dt.Rows.Count > 0 Then
                ' Rows come newest-consultation first, so when the support cap stops queuing, the
                ' patients with the oldest consultations are the ones that wait.
                For Each dr As DataRow In dt.Rows

                    Try

                        ' Support cap: past 10, rows are skipped without being counted, so the
                        ' totals differ and the run is retried in an hour.
                        If IsNsSuporte() AndAlso Not SMSModoLog Then
                            If totalEnviado >= 10 Then
                                Continue For
                            End If
                        End If

                        iCodPaciente = 0
                        ' A patient code that is not an integer is counted as handled and skipped,
                        ' so it cannot keep the day open.
                        If Not Integer.TryParse(dr.Item("CodPaciente").ToString.Trim, iCodPaciente) Then
                            totalEnviado += 1
                            Continue For
                        End If


                        ' Tries Fone, then FoneAdicional, then FoneIndicacao, and uses the first
                        ' one IsFoneCelularValido accepts. With none valid, the patient counts as
                        ' handled and is skipped.
                        FoneEnviar = ""
                        FoneEnviar = dr.Item("Fone").ToString.Trim
                        If Not IsFoneCelularValido(FoneEnviar) Then
                            FoneEnviar = dr.Item("FoneAdicional").ToString.Trim
                            If Not IsFoneCelularValido(FoneEnviar) Then
                                FoneEnviar = dr.Item("FoneIndicacao").ToString.Trim
                                If Not IsFoneCelularValido(FoneEnviar) Then
                                    totalEnviado += 1
                                    Continue For
                                End If
                            End If
                        End If

                        ' Checked against today's date, not the argument. A row with this patient
                        ' code, remetente ANIVERSARIO and creation date today means the greeting
                        ' is already queued.
                        If SmsJaEnviadoAniversario(CodPaciente:=dr.Item("CodPaciente"), DataNiver:=Now.ToString("yyyyMMdd")) Then
                            totalEnviado += 1
                            Continue For
                        End If

                        nomeCompleto = getStringNormalizada(dr.Item("Nome").ToString.Trim)
                        arrNome = nomeCompleto.Split(" ")
                        NomeSimples = arrNome(0)

                        ' @NomeFantasia here takes the value read at the start of this call.
                        ' ReplaceMacrosGerais substitutes @NomeFantasia from the cached field
                        ' before it applies this list, so the cached value is the one that ends up
                        ' in the text.
                        MacrosToReplace = "@NomePacienteSimples=" & NomeSimples &
                                          "|@NomeCompletoPaciente=" & nomeCompleto &
                                          "|@NomeFantasia=" & nomeFantasia

                        ' The send date and hour are left empty, so the queue pass sends the row
                        ' on its first run. Remetente "ANIVERSARIO" and the creation date are what
                        ' SmsJaEnviadoAniversario matches later.
                        OrmSMS = New ClasseORMListaEnvioMensagens
                        With OrmSMS
                            .IDSeq = 0
                            .Tipo = "S"
                            .Status = "P"
                            .DataCriou = Now.ToString("yyyyMMdd")
                            .HoraCriou = Now.ToString("HH:mm")
                            .Usuario = "DORREVEX"
                            .CodigoDono = iCodPaciente       'codigo do paciente
                            .CodPaciente = iCodPaciente      'codigo do paciente
                            .Destinatarios = FoneEnviar
                            .DataEnviar = ""
                            .HoraEnviar = ""
                            .DataEnviou = ""
                            .HoraEnviou = ""
                            .QntEnvios = 0
                            .Urgente = "N"
                            .Assunto = "Mensagem de Aniversário"
                            .Remetente = "ANIVERSARIO"
                            .MotivoMensagem = ClasseORMListaEnvioMensagens.enumMotivosMsgSMS.eAniversario
                            .TipoCodDono = "P"
                            .EnviarDiaUtil = "N"
                            .Mensagem = ReplaceMacrosGerais(TextoSMSAniversariante, MacrosToReplace)
                        End With

                        ' This insert uses the shared handle as it stands. A failed insert is not
                        ' counted, which makes the totals differ and brings a retry in an hour.
                        If dbListaMsg.Insert(OrmSMS) = True Then
                            totalEnviado += 1
                        End If

                    Catch ex As Exception
                        ' An exception on one patient leaves it uncounted and moves on to the
                        ' next.
                        Continue For
                    Finally

                    End Try

                Next
            End If

        End If

        ' When every row was handled, the next run is tomorrow at 11:01:01; otherwise it is in 60
        ' minutes. For example, 12 birthdays with 10 queued and 2 without a mobile gives 12 = 12,
        ' so the next run is tomorrow. With 11 queued and 1 failed insert, 11 ≠ 12 brings a retry
        ' in an hour. With no rows, or no table, both totals are 0 and the next run is tomorrow.
        If totalEnviado = totalAniversariantesHoje Then
            DataProxima = Now.AddDays(1)
            ProximaDataHoraProcessarSMSAniversarios = New Date(DataProxima.Year, DataProxima.Month, DataProxima.Day, 11, 1, 1)
        Else
            DataProxima = Now.AddMinutes(60)
            ProximaDataHoraProcessarSMSAniversarios = DataProxima
        End If

        Return "Enviados " & totalEnviado.ToString & " SMS para aniversariantes do dia."

    End Function

    ''' <summary>
    ''' Queues confirmation SMS for upcoming appointments, one agenda configuration at a time. Each
    ''' configuration's agenda names, split on "|", are queried from
    ''' SMSConfirmaAgendaProximaDataBuscar to an end date. Each appointment not yet marked, not
    ''' already queued and with a usable short link gets a queue row, and is then marked EnviarSMS
    ''' "E" in its agenda table. Returns per-configuration lines plus a total; ExecucaoSemErros is
    ''' False only when an exception ends the run.
    ''' </summary>
    Public Function ProcessaSMSConfirmacaoAgendamento(ByRef ExecucaoSemErros As Boolean) As String

        Try
            Dim msgRet As String = ""
            Dim totalEnviado As Integer = 0
            Dim totalEnviadoLoop As Integer = 0
            Dim colecao As New Collection
            Dim UrlParaEncurtar As String = ""
            Dim ProtocoloURL As String = ""
            Dim OrmSMS As ClasseORMListaEnvioMensagens
            Dim FoneEnviar As String = ""
            Dim StrCodAgendamento As String = ""
            Dim nomeCompletoPaciente As String = ""
            Dim DataAg As String = ""
            Dim HorAg As String = ""
            Dim NomeAgendaProv As String = ""
            Dim NomeMedicoAtende As String = ""
            Dim UrlOriginal As String = ""
            Dim codAgendamentoByURL As String = "'"
            Dim nomeSimplesPaciente As String = ""
            Dim NomeAgendaProp As String = ""
            Dim StrFoneEnviarSMS As String = ""
            Dim nomesAgenda() As String
            Dim dtIniSemana As Date
            Dim dtfimSemana As Date
            Dim dtFimDiaSeguinte As Date


            ' Each item holds one agenda's confirmation-SMS settings, including its text, phone
            ' option, exclusion flag and next date to search.
            colecao = cmdHandlers.cmdAgendaMedica.getListaAgendasEnviarSMSConfirmacaoAgendamento("*")
            '-- foreach nas configurações de sms de confirmação de agendamento de cada agenda
            For Each ConfigAgendaSMS As mdlAgendaSMSConfig In colecao

                totalEnviadoLoop = 0
                NomeAgendaProp = ""

                '-- foreach nas proprias agendas que pertencem a centralizada de presencial ou Online
                nomesAgenda = ConfigAgendaSMS.NomeAgenda.Split("|")

                dtIniSemana = ConfigAgendaSMS.SMSConfirmaAgendaProximaDataBuscar
                dtfimSemana = ConfigAgendaSMS.SMSConfirmaAgendaProximaDataBuscar
                dtFimDiaSeguinte = ConfigAgendaSMS.SMSConfirmaAgendaProximaDataBuscar.AddDays(1)

                ' Once 10 rows have been queued in total on a real-sending support installation,
                ' remaining configurations are skipped, and the inner check caps each
                ' configuration at 10 as well. For example, a first configuration that queues 10
                ' makes totalEnviado 10, and every later configuration is skipped.
                If IsNsSuporte() AndAlso Not SMSModoLog Then
                    If totalEnviado >= 10 Then
                        Continue For
                    End If
                End If

                Dim dtAgendamentosEnviarSMS As DataSet
                Dim EnviarSMS As String
                Dim partesNomeCompletoPaciente() As String

                ' With business-day sending on and today a Friday, the end of the range moves to
                ' three days from now, so appointments up to then are picked up in this run.
                ' Otherwise start and end are the same day.
                If ConfigAgendaSMS.SMSConfirmaAgendaEnviarDiaUtil Then
                    If Now.DayOfWeek = DayOfWeek.Friday Then dtfimSemana = Now.AddDays(3)
                End If

                dtAgendamentosEnviarSMS = cmdHandlers.cmdAgendaMedica.ObtemAgendamentosParaSMS(nomesAgenda,
                                                                               ConfigAgendaSMS.SMSConfirmaAgendaProximaDataBuscar.ToString("dd/MM/yyyy"),
                                                                                dtfimSemana.ToString("dd/MM/yyyy"), "L", "")
                '-- dados do agendamento para confirmação do agendamento
                If dtAgendamentosEnviarSMS IsNot Nothing AndAlso dtAgendamentosEnviarSMS.Tables.Count > 0 AndAlso dtAgendamentosEnviarSMS.Tables(0).Rows.Count > 0 Then

                    For Each dr As DataRow In dtAgendamentosEnviarSMS.Tables(0).Rows

                        If IsNsSuporte() AndAlso Not SMSModoLog Then
                            If totalEnviadoLoop >= 10 Then
                                Continue For
                            End If
                        End If

                        EnviarSMS = dr.Item("EnviarSMS").ToString.Trim

                        ' "N" (patient no longer wants SMS) or "E" (already marked by this pass
                        ' earlier) in EnviarSMS skips the appointment.
                        If EnviarSMS.Contains("N") Or EnviarSMS.Contains("E") Then
                            '-- se o SMS já foi enviado ou se o cliente não quiser mais receber

                            Continue For

                        End If

                        Dim iCodAgendamento As Integer = 0
                        Dim iCodPac As Integer = 0

                        Integer.TryParse(dr.Item("CODPACIENTE").ToString.Trim, iCodPac)
                        Dim splitUrlCurta() As String = Nothing
                        UrlOriginal = "http://short.example/u/@keyUrlShort"

                        StrCodAgendamento = dr.Item("CODAGENDAMENTO").ToString.Trim
                        NomeAgendaProv = dr.Item("NOMEAGENDA").ToString.Trim

                        ' A non-numeric appointment code is skipped. A numeric one is also checked
                        ' against the queue table, a second guard in case marking the appointment
                        ' "E" below did not take effect.
                        If Integer.TryParse(StrCodAgendamento, iCodAgendamento) Then
                            If SmsJaEnviadoParaAgendamento(NomeAgendaProv, iCodAgendamento) Then
                                Continue For
                            End If
                        Else
                            Continue For
                        End If

                        nomeCompletoPaciente = getStringNormalizada(dr.Item("NOMEPACIENTE").ToString.Trim)

                        partesNomeCompletoPaciente = nomeCompletoPaciente.Split(" ")
                        nomeSimplesPaciente = partesNomeCompletoPaciente(0)

                        ' Both numbers are normalized before the option picks one, so the
                        ' 11-character checks there see normalized numbers.
                        Dim FoneCelular1 As String = AjustaTelefoneCelular(dr.Item("TELEFONE").ToString.Trim, dddPadrao)
                        Dim FoneCelular2 As String = AjustaTelefoneCelular(dr.Item("TELEFONE2").ToString.Trim, dddPadrao)

                        ' IIf evaluates both branches, so getNomeMedicoByAgenda runs even when
                        ' NOMEMEDICO is filled; its result is then discarded.
                        NomeMedicoAtende = IIf(dr.Item("NOMEMEDICO").ToString.Trim.Length > 0,
                                                dr.Item("NOMEMEDICO").ToString.Trim.ToUpper,
                                                getNomeMedicoByAgenda(NomeAgendaProv.ToUpper, True))

                        ' The date text is cut to its first 10 characters. A shorter value throws,
                        ' and the outer Try then ends the whole run with ExecucaoSemErros False.
                        DataAg = dr.Item("DATA").ToString.Trim.Substring(0, 10)
                        HorAg = dr.Item("HORA").ToString.Trim.ToUpper


                        ' The configuration's option decides which phone is used, and the
                        ' configuration also supplies the exclude-on-cancel flag for the link.
                        FoneEnviar = getFoneEnviarSMSConfirmaAgendamento(FoneCelular1, FoneCelular2, ConfigAgendaSMS.SMSConfirmaAgendaFoneAEnviar)

                        '-- criando o link completo que sera usado para encurtar com o serviço do calrolia
                        '-- esse link podera ser capturado pelo servidor de url para realizar o agendamento
                        UrlParaEncurtar = getUrlCompletaConfirmacaoAgendamento(Principal.NS, NomeAgendaProv, StrCodAgendamento, FoneEnviar, ConfigAgendaSMS.SMSConfirmaAgendaExcluirAoCancelar)

                        '-- descartar a URL que esta no SQL e trocar pela url encurtada que eu obtive pela API
                        ProtocoloURL = getUrlCurtaCalroliaApi(UrlParaEncurtar)

                        '-- remove o indesejavel char de riscas que vem do serviço que encurta o link
                        ProtocoloURL = ProtocoloURL.Replace("""", "")

                        ' Only a reply that has no "erro", contains "sucesso" and splits on ":"
                        ' into exactly two parts yields a key. Anything else skips the appointment
                        ' without writing, so it is tried again on a later run.
                        If Not ProtocoloURL.Contains("erro") Then

                            If ProtocoloURL.Contains("sucesso") Then
                                splitUrlCurta = ProtocoloURL.Split(":")
                                If UBound(splitUrlCurta) = 1 Then
                                    codAgendamentoByURL = splitUrlCurta(1)
                                    UrlOriginal = UrlOriginal.Replace("@keyUrlShort", codAgendamentoByURL)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If

                            OrmSMS = New ClasseORMListaEnvioMensagens

                            ' Macros are expanded now, at queue time, from the configuration's
                            ' original text. The queue pass repeats the appointment lookup only if
                            ' an "@" is still in the text.
                            Dim DadosMsgMacro As String = "@NomePacienteSimples=" & nomeSimplesPaciente &
                                        "|@PrimeiroNomeMedico=" & getPrimeiroNomeMedico(NomeMedicoAtende) &
                                        "|@NomeCompletoPaciente=" & nomeCompletoPaciente &
                                        "|@NomeMedico=" & utilGenerics.getStringNormalizada(NomeMedicoAtende) &
                                        "|@DataAg=" & DataAg &
                                        "|@HoraAg=" & HorAg &
                                        "|@Protocolo=Protocolo:" & codAgendamentoByURL &
                                        "|@LinkAgendamento=" & UrlOriginal

                            With OrmSMS
                                .IDSeq = 0
                                .Usuario = "DORREVEX"
                                .Assunto = "Geracao SMS confirmacao de agendamento automatico"
                                .Tipo = "S"
                                .Status = "P"
                                .Remetente = NomeAgendaProv
                                .CodigoDono = iCodAgendamento
                                .TipoCodDono = "A"
                                .Urgente = "N"
                                .DataCriou = Now.ToString("yyyyMMdd")
                                .HoraCriou = Now.ToString("HH:mm")
                                .CodPaciente = iCodPac
                                ' Stored as "phone|NAME"; EnviaSMS reads only the part before "|".
                                .Destinatarios = FoneEnviar & "|" & nomeCompletoPaciente.ToUpper
                                .Mensagem = ReplaceMacrosGerais(ConfigAgendaSMS.SMSConfirmaAgendaTextoOriginal, DadosMsgMacro)
                            End With


                            If dbListaMsg.Insert(OrmSMS) = True Then
                                totalEnviadoLoop += 1

                                ' Marks the appointment in its agenda table AGENDA_<NAME>. The
                                ' code goes in unquoted, which works because it passed
                                ' Integer.TryParse above.
                                Dim AgendaSQL As String = "AGENDA_" & NomeAgendaProv.ToUpper
                                Dim SQL As String = "select top 1 * from @AgendaMedica where codagendamento=@codAgendamento"
                                Dim dt As New DataTable

                                If dbAgendaMedica Is Nothing Then
                                    dbAgendaMedica = New CALROLIA.DAL.dalAgendaMedica(cmd)
                                End If

                                dt = dbAgendaMedica.dbSelectToDataTable(SQL.Replace("@AgendaMedica", AgendaSQL).Replace("@codAgendamento", StrCodAgendamento))

                                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                                    Dim objAgenda As New CALROLIA.Model.mdlAgendaMedica(dt.Rows(0))

                                    ' The row is written back only when it is the same
                                    ' appointment. The update's result is not checked; the
                                    ' queue-table guard above still prevents a second message if
                                    ' the update did not apply.
                                    If objAgenda IsNot Nothing AndAlso objAgenda.CodAgendamento = iCodAgendamento Then

                                        objAgenda.NomeAgenda = NomeAgendaProv.ToUpper
                                        objAgenda.EnviarSMS = "E"

                                        If dbAgendaMedica Is Nothing Then
                                            dbAgendaMedica = New CALROLIA.DAL.dalAgendaMedica(cmd)
                                        End If

                                        Dim RetornoUpdateSQL As Integer = 0

                                        RetornoUpdateSQL = dbAgendaMedica.dbUpdate(objAgenda)

                                    End If

                                End If

                            End If

                        End If

                    Next

                End If

                ' Adds one line per configuration, each closed by "|", followed at the end by the
                ' grand total with the finish time.
                msgRet &= "Enviados " & totalEnviadoLoop.ToString & " SMS de confirmação de agendamento da agenda " & ConfigAgendaSMS.NomeAgenda & " dia " & ConfigAgendaSMS.SMSConfirmaAgendaProximaDataBuscar.ToString("dd/MM/yyyy") & "|"
                totalEnviado += totalEnviadoLoop

            Next

            msgRet += "Total de SMS de confirmação de agendamento enviados: " & totalEnviado.ToString & " - concluído ás " & Now.ToString("dd/MM/yyyy HH:mm:ss")

            ExecucaoSemErros = True

            Return msgRet

        Catch ex As Exception
            ExecucaoSemErros = False
            Return "erro: 'MALINA' " & ex.Message
        End Try

    End Function


    ''' <summary>
    ''' True means do not queue. That happens when a matching row exists, when the lookup fails with
    ''' anything other than code 9 (not found), or when it throws. Errors are logged, and a lookup
    ''' problem skips the appointment on this run.
    ''' </summary>
    Private Function SmsJaEnviadoParaAgendamento(NomeAgenda As String, CodAgendamento As Integer) As Boolean

        Dim flt As String = "CODIGODONO=@codAg@ AND REMETENTE='@remetente@'"
        Dim colecao As New Collection
        Dim orm As New ClasseORMListaEnvioMensagens
        Dim Filtro As String = flt.Replace("@codAg@", CodAgendamento.ToString).Replace("@remetente@", NomeAgenda)

        Try

            Dim r = dbListaMsg.GetByFilter(orm, True, 1, "*", Filtro, "", 7)

            If r = True Then
                ' Fields of the returned row are compared again, the agenda name without regard to
                ' case.
                If orm.CodigoDono = CodAgendamento AndAlso orm.Remetente.ToUpper = NomeAgenda.ToUpper Then
                    Return True
                Else
                    Return False
                End If
            Else
                If dbListaMsg.LastError = 9 Then
                    Return False
                Else
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                       "SmsJaEnviadoParaAgendamento()",
                                                       "",
                                                       "Erro #" & dbListaMsg.LastError.ToString & " ao fazer GetByFilter",
                                                       CodAgendamento.ToString,
                                                       "Erro na agenda " & NomeAgenda & " - " & dbListaMsg.LastErrorDescription,
                                                       "")
                    Return True

                End If
            End If

        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                               "SmsJaEnviadoParaAgendamento()",
                                               "",
                                               "Erro excecao ao fazer GetByFilter",
                                               CodAgendamento.ToString,
                                               "Erro na agenda " & NomeAgenda & " - " & ex.Message,
                                               "")
            Return True
        End Try

    End Function

    ''' <summary>
    ''' True only when the read succeeds. Not-found and every read error alike give False, so a
    ''' failing lookup lets the greeting be queued.
    ''' </summary>
    Private Function SmsJaEnviadoAniversario(CodPaciente As Integer, DataNiver As String) As Boolean

        Dim flt As String = "CODIGODONO=@codPac@ AND REMETENTE='ANIVERSARIO' AND DATACRIOU='@hoje@'"
        Dim colecao As New Collection
        Dim orm As New ClasseORMListaEnvioMensagens
        Dim Filtro As String = flt.Replace("@codPac@", CodPaciente.ToString).Replace("@hoje@", DataNiver)
        Dim r As Boolean

        r = dbListaMsg.GetByFilter(orm, True, 1, "*", Filtro, "", 7)
        If r = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Fills the confirmation template: the serial reduced to its digits, and the agenda name and
    ''' phone as given. The appointment code is followed by "-" and its check digits from
    ''' getDigVerificadorDuploMod11, so code "1234" becomes "1234-" plus those digits. The last
    ''' token becomes "exc=s" or "exc=n".
    ''' </summary>
    Private Function getUrlCompletaConfirmacaoAgendamento(NumSerie As String,
                                                          AgendaName As String,
                                                          CodAgendamento As String,
                                                          Fone As String,
                                                          Excluir As Boolean) As String

        Dim UrlCompleta As String = UrlConfirmacaoAgendamentoPadrao
        Dim NumSerieNumeros As String = getNumerosFromString(NumSerie)
        Dim CodAgendaCalculoDV As String = CodAgendamento & "-" & DoctorsOffice.Util.Utils.utilDV.getDigVerificadorDuploMod11(CodAgendamento)

        UrlCompleta = UrlCompleta.Replace("{NS}", NumSerieNumeros)
        '-- o site carrega todos os medicos e verifica se a agenda é de um médico e vice versa
        UrlCompleta = UrlCompleta.Replace("{AGENDA}", AgendaName)
        UrlCompleta = UrlCompleta.Replace("{CODAGENDAMENTO}", CodAgendaCalculoDV)
        UrlCompleta = UrlCompleta.Replace("{FONE}", Fone)
        UrlCompleta = UrlCompleta.Replace("{EXC}", IIf(Excluir, "exc=s", "exc=n"))

        Return UrlCompleta

    End Function

    ''' <summary>
    ''' 0 always returns Fone1 and 1 always Fone2, even when empty. 2 returns Fone1 if it is exactly
    ''' 11 characters, otherwise Fone2. Any other value prefers Fone2 the same way, otherwise Fone1;
    ''' for example, option 3 with a 10-character Fone2 returns Fone1 unchecked.
    ''' </summary>
    Private Function getFoneEnviarSMSConfirmaAgendamento(Fone1 As String,
                                                         Fone2 As String,
                                                         Opcao As Integer) As String

        Select Case Opcao

            Case 0 '-- Esta configuração em agenda.ini deve estar como = 0 para enviar o SMS fone1 mesmo que o fone2 seja nulo ou vazio

                Return Fone1

            Case 1 '-- Esta configuração em agenda.ini deve estar como = 1 para enviar o SMS fone2 mesmo que o fone1 seja nulo ou vazio

                Return Fone2

            Case 2 '-- Esta configuração em agenda.ini deve estar como = 2 para enviar o SMS somente no fone válidento celular

                If Fone1.Length = 11 Then
                    Return Fone1
                Else
                    Return Fone2
                End If

            Case Else

                If Fone2.Length = 11 Then
                    Return Fone2
                Else
                    Return Fone1
                End If

        End Select

    End Function

    ''' <summary>
    ''' Asks the shortening service for a key for LinkCompleto. The base address comes from
    ''' DORREVEX_URL_ENCURTADOR when set and has "urlshort" appended directly, so an override must
    ''' end with "/". The private key, link and expiry go into the query as given; the default
    ''' expiry is the text "null". Returns the raw reply, or "erro;" plus the message when anything
    ''' throws; callers parse "sucesso:KEY".
    ''' </summary>
    Public Function getUrlCurtaCalroliaApi(LinkCompleto As String,
                                      Optional DtValidade As String = "null") As String

        Dim keyApi As String = AgendamentoOnline.AgOnlineKeys.getAPIPESPrivateKey
        Dim html As String = ""
        Dim UrlForEncode = System.Uri.EscapeUriString(LinkCompleto)
        Dim UrlPost As String = If(Environment.GetEnvironmentVariable("DORREVEX_URL_ENCURTADOR"), "http://agenda.example/api/") & "urlshort{@AllParams@}"

        UrlPost = UrlPost.Replace("{@AllParams@}", "?apikey=@apikey@&url=@LinkCompleto@&dtvalidade=@dtvalidade@")
        UrlPost = UrlPost.Replace("@apikey@", keyApi)
        UrlPost = UrlPost.Replace("@LinkCompleto@", LinkCompleto)
        UrlPost = UrlPost.Replace("@dtvalidade@", DtValidade)

        Try
            ' The body is the ASCII bytes of the full URL, and ContentLength is set to that same
            ' byte count.
            Dim DadosArray() As Byte = Text.Encoding.ASCII.GetBytes(UrlPost)

            Dim request As Net.WebRequest = Net.WebRequest.Create(UrlPost)

            '' Set the Method property of the request to POST.
            request.Method = "POST"
            '' Set the ContentLength property of the WebRequest.
            request.ContentLength = DadosArray.Length
            'Write the data to the request stream.
            Using dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(DadosArray, 0, DadosArray.Length)
            End Using
            'Get the response.
            html = ""

            Using response As Net.WebResponse = request.GetResponse()
                Using dataStream As IO.Stream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Using reader As New IO.StreamReader(dataStream)
                        'Read the content.
                        html = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            html = "erro;" & ex.Message
        End Try


        Return html

    End Function

    ''' <summary>
    ''' Returns the last segment after the final "/", trimmed. For example, ".../u/ab12" gives
    ''' "ab12", and a trailing "/" gives "".
    ''' </summary>
    Public Function GetCodeFromUrlCurta(urlCurta As String) As String

        Dim r() As String = urlCurta.Split("/")

        Return r(UBound(r)).Trim
    End Function

    ''' <summary>
    ''' Sends through the older query-string endpoint. The key, a fixed sender, the receivers and
    ''' the content go into the URL as given, and the same URL text is posted as the body. Returns
    ''' the raw reply. Only WebException is turned into an "erro;" text; other exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function EnviaSMSComtele(key As String,
                                    foneDestino As String,
                                    mensagem As String) As String


        Dim Html As String = ""

        Dim sender As String = "DorreVex:AutoEnvio"
        Dim receivers As String = foneDestino
        Dim content As String = mensagem


        Dim UrlPost As String = "https://sms.comtele.com.br/api/{@key@}/sendmessage?sender={@sender@}&receivers={@receivers@}&content={@content@}"

        Try

            ' Both settings are process-wide on ServicePointManager, so they also apply to every
            ' later request this process makes.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            UrlPost = UrlPost.Replace("{@key@}", key) _
                             .Replace("{@sender@}", sender) _
                             .Replace("{@receivers@}", receivers) _
                             .Replace("{@content@}", content)

            Dim DadosArray() As Byte = Text.Encoding.ASCII.GetBytes(UrlPost)

            Dim request As Net.WebRequest = Net.WebRequest.Create(UrlPost)

            '' Set the Method property of the request to POST.
            request.Method = "POST"
            '' Set the ContentLength property of the WebRequest.
            request.ContentLength = DadosArray.Length
            'Write the data to the request stream.
            Using dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(DadosArray, 0, DadosArray.Length)
            End Using
            'Get the response.
            Html = ""

            Using response As Net.WebResponse = request.GetResponse()
                Using dataStream As IO.Stream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Using reader As New IO.StreamReader(dataStream)
                        'Read the content.
                        Html = reader.ReadToEnd()
                    End Using
                End Using
            End Using

            Return Html

            '{"Success":true,"Object":[{"status":"S","erro":0}]}

        Catch ex As System.Net.WebException

            Html = "erro;" + ex.Message
            Return Html

        End Try

    End Function

    ''' <summary>
    ''' Sender is "&lt;serial digits&gt;_&lt;AGENDA&gt;_&lt;code&gt;". Receivers is the number after
    ''' AjustaTelefoneCelular. The JSON body is built by text replacement; the message goes in as a
    ''' JSON string, its quotes, backslashes and line breaks escaped.
    ''' </summary>
    Public Function EnviaSMSComteleV2(key As String,
                                      foneDestino As String,
                                      NomeAgenda As String,
                                      CodAgendamento As Integer,
                                      mensagem As String) As String

        ' The number is normalized again here with the instance's default area code, and this
        ' result, not foneDestino, goes into Receivers.
        Dim fone As String = AjustaTelefoneCelular(foneDestino, dddPadrao)

        Dim Html As String = ""

        Dim sender As String = "DorreVex:AutoEnvio"
        Dim receivers As String = foneDestino
        Dim content As String = mensagem

        Dim url As String = UrlApiSMS() & "v2/send"

        ' The slots are filled in the order sender, receivers, content. The message is inserted
        ' last, so marker text inside it is not replaced by a later step.
        Dim SenderSlot As String = """Sender"":""@NS@_@AGENDA@_@CODAGENDAMENTO@"""
        SenderSlot = SenderSlot.Replace("@NS@", getNumerosFromString(NumeroSerieSistema)).Replace("@AGENDA@", NomeAgenda.Trim.ToUpper).Replace("@CODAGENDAMENTO@", CodAgendamento.ToString)
        Dim RecepientsSlot As String = """Receivers"":""@DESTINATARIOS@"""
        RecepientsSlot = RecepientsSlot.Replace("@DESTINATARIOS@", fone)
        Dim ContentSlot As String = """Content"":@MENSAGEM@"
        ' JsonConvert.ToString returns the message already wrapped in quotes and escaped, which is
        ' why the content slot has no quotes of its own. In the sender and receivers slots the
        ' values go in unescaped.
        ContentSlot = ContentSlot.Replace("@MENSAGEM@", Newtonsoft.Json.JsonConvert.ToString(mensagem.Trim))

        Dim QueryString As String = "{@SENDER_SLOT@,@RECEIVERS_SLOT@,@CONTENT_SLOT@}"
        QueryString = QueryString.Replace("@SENDER_SLOT@", SenderSlot) _
                                .Replace("@RECEIVERS_SLOT@", RecepientsSlot) _
                                .Replace("@CONTENT_SLOT@", ContentSlot)

        Try

            ' UTF-8 here, unlike the ASCII bodies of the other two requests, so accented
            ' characters in the message keep their bytes.
            Dim DadosArray() As Byte = Text.Encoding.UTF8.GetBytes(QueryString)

            Dim request As Net.WebRequest = Net.WebRequest.Create(url)
            request.Method = "POST"
            request.ContentLength = DadosArray.Length
            ' The key travels in the auth-key header, and the body is the JSON built above.
            request.Headers.Add("auth-key", key)
            request.ContentType = "application/json"

            Using dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(DadosArray, 0, DadosArray.Length)
            End Using

            Html = ""
            Using response As Net.WebResponse = request.GetResponse()
                Using dataStream As IO.Stream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Using reader As New IO.StreamReader(dataStream)
                        'Read the content.
                        Html = reader.ReadToEnd()
                    End Using
                End Using
            End Using

            Return Html

        Catch ex As Exception
            ' Debug.Print writes only in builds with DEBUG defined. Callers see the returned text.
            Debug.Print(ex.ToString)
            Html = "erro;" & ex.Message
            Return Html
        End Try

        '{"Success":true,"Object":[{"status":"S","erro":0}]}

    End Function

    ''' <summary>The SMS gateway's API address: the setting DORREVEX_URL_SMS points it elsewhere (e.g. this machine).</summary>
    Public Shared Function UrlApiSMS() As String
        ' Both "v2/send" and "<key>/balance" are appended directly, so an override must end with
        ' "/".
        Return If(Environment.GetEnvironmentVariable("DORREVEX_URL_SMS"), "https://sms.comtele.com.br/api/")
    End Function

    ''' <summary>
    ''' Fetches the credit balance with a GET to "&lt;key&gt;/balance". It returns True with the raw
    ''' reply in MsgRetornoAPI whenever any reply arrives. On an exception it returns False with the
    ''' message, which is also logged. AtualizaSaldoSMS decides whether the reply is usable.
    ''' </summary>
    Public Function getSaldoCreditosComtele(key As String,
                                            ByRef MsgRetornoAPI As String) As Boolean

        Dim Url As String = UrlApiSMS() & "{@key@}/balance"
        Url = Url.Replace("{@key@}", key)

        Dim objRequest As Net.HttpWebRequest

        objRequest = Net.WebRequest.Create(Url)
        objRequest.ContentType = "application/json"

        Try

            ' Installs the process-wide certificate callback before the request goes out.
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate

            Dim objResponse As Net.WebResponse = objRequest.GetResponse()
            Dim stream As System.IO.Stream = objResponse.GetResponseStream()
            Dim readStream As New System.IO.StreamReader(stream)
            Dim json As String = readStream.ReadToEnd()

            MsgRetornoAPI = json

            readStream.Close()


            Return True

        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb",
                                                "getSaldoCreditosComtele()",
                                                "000",
                                                "Erro ao conectar ao servidor de SMS",
                                                "000",
                                                ex.Message,
                                                "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts a server certificate only when the framework reports no SSL policy errors. Assigning
    ''' it replaces any callback set elsewhere in the process.
    ''' </summary>
    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object,
                                                     ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                                                     ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                                     ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None

    End Function

    ''' <summary>
    ''' Maps the status enum to the STATUS letter; a value outside the enum gives "".
    ''' </summary>
    Private Function getStatusStringByEnum(en As enumTipoStatus) As String

        Select Case en
            Case enumTipoStatus.ePendentes
                Return "P"
            Case enumTipoStatus.eFalharam
                Return "F"
            Case enumTipoStatus.eEnviados
                Return "E"
            Case enumTipoStatus.eCancelados
                Return "C"
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Creates the shared handle on first call and opens ListaEnvioMensagens when no table is open.
    ''' DataBasePath is Shared on ClasseDataAccess and is set to the DADOS folder before each open,
    ''' which affects every other user of that class too. Returns False only when Init fails.
    ''' </summary>
    Public Shared Function AbreConexoes() As Boolean

        If dbListaMsg Is Nothing Then
            dbListaMsg = New ClasseDataAccess
        End If


        If dbListaMsg.Table Is Nothing OrElse
           Not dbListaMsg.Table.IsOpen Then
            ClasseDataAccess.DataBasePath = Principal.DiretorioSistema & "\DADOS"
            If dbListaMsg.Init(TabelasDoctors.enumTabelasDoctors.ListaEnvioMensagens, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) = False Then
                Return False
            End If
        End If

        Return True

    End Function

    Public Function ReplaceMacrosGerais(mensagem As String,
                                         Optional MacrosToReplace As String = "") As String

        Dim msg As String = mensagem

        msg = msg.Replace("@NomeFantasia", NomeFantasiaSMS)
        msg = msg.Replace("@DataAtual", Now.ToString("dd/MM/yyyy"))
        msg = msg.Replace("@HoraAtual", Now.ToString("HH:mm"))

        If MacrosToReplace <> "" Then
            Dim VetMacros() As String = MacrosToReplace.Trim.Split("|")
            Dim VetMacro As String
            Dim v() As String

            For Each VetMacro In VetMacros

                v = Nothing
                v = VetMacro.Trim.Split("=")

                If UBound(v) = 1 Then
                    msg = msg.Replace(v(0), v(1))
                End If

            Next

        End If

        ' The times "TT:TT", "MM:MM" and "NN:NN" mark a fill-in appointment. Double spaces are
        ' collapsed first, then "as <marker>" or "às <marker>" becomes " (encaixe)". A marker
        ' without one of those words before it stays in the text.
        If msg.Contains("TT:TT") Or msg.Contains("MM:MM") Or msg.Contains("NN:NN") Then

            Dim encaixe As String = " (encaixe)"

            ' One Replace pass halves each run of spaces rather than removing it: three spaces
            ' become two.
            msg = msg.Replace("  ", " ")

            msg = msg.Replace("as TT:TT", encaixe) _
                    .Replace("as MM:MM", encaixe) _
                    .Replace("as NN:NN", encaixe)


            msg = msg.Replace("às TT:TT", encaixe) _
           .Replace("às MM:MM", encaixe) _
           .Replace("às NN:NN", encaixe)

        End If

        Return msg

    End Function

    ''' <summary>
    ''' Returns the first word, or the first two words when the first contains "dr" in any case,
    ''' each normalized. The test matches those letters anywhere in the word, not only in a title,
    ''' so an ordinary first name containing them also yields two words. Any exception returns the
    ''' whole name normalized.
    ''' </summary>
    Private Function getPrimeiroNomeMedico(nome As String) As String

        Try
            nome = nome.Replace("  ", " ").Trim
            Dim s() As String = nome.Split(" ")
            If s(0).Trim.ToLower.Contains("dr") Then

                If s.Length >= 2 Then

                    Return utilGenerics.getStringNormalizada(s(0)) & " " & utilGenerics.getStringNormalizada(s(1))

                Else

                    Return utilGenerics.getStringNormalizada(s(0))

                End If
            Else

                Return utilGenerics.getStringNormalizada(s(0))

            End If
        Catch ex As Exception
            Return utilGenerics.getStringNormalizada(nome)
        End Try

    End Function

    ''' <summary>
    ''' Prefers NomeFantasiaSMS in the SMS section and falls back to NomeFantasia in the Empresa
    ''' section. Both are trimmed, and the result is "" when neither is set.
    ''' </summary>
    Private Function getNomeFantasiaSMS() As String

        Dim nomeFantasia As String
        nomeFantasia = INIRead(DoctorsINI, "SMS", "NomeFantasiaSMS", "").Trim
        '-- busca o nome fantasia no SMS se não encontrar vou buscar no cadastro da empresa
        If nomeFantasia = "" Then
            nomeFantasia = INIRead(DoctorsINI, "Empresa", "NomeFantasia", "").Trim
        End If
        Return nomeFantasia

    End Function

    ''' <summary>
    ''' Support installations use the fixed key in the code; others read Apikey from the SMS
    ''' section, untrimmed.
    ''' </summary>
    Public Function getAPIKey() As String

        If IsNsSuporte() Then
            Return "YOUR_SUPPORT_SMS_API_KEY"
        Else
            Return INIRead(DoctorsINI, "SMS", "Apikey", "")
        End If

    End Function

    ''' <summary>
    ''' Close errors are swallowed, so callers such as the Finally in getSMSByStatus do not fail on
    ''' closing.
    ''' </summary>
    Public Sub FecharTabelas()

        If dbListaMsg IsNot Nothing Then
            Try
                dbListaMsg.CloseTable()
            Catch ex As Exception

            End Try
        End If

    End Sub


    ''' <summary>
    ''' Supplies a new ClasseORMListaEnvioMensagens whenever the shared handle raises
    ''' CreateNewObject. The queue loop iterates the filled collection as that type.
    ''' </summary>
    Private Shared Sub dbListaMsg_CreateNewObject(ByRef Obj As Object) Handles dbListaMsg.CreateNewObject
        Obj = New ClasseORMListaEnvioMensagens
    End Sub
End Class
