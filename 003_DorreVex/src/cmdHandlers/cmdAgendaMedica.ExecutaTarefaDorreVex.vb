Imports DorreVex.CALROLIA
Imports DorreVex.CALROLIA.Model
Imports DorreVex.PribeVio
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.Principal
Imports DorreVex.CALROLIA.Banco
Imports System.Data.odbc
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Utils
Imports DoctorsOffice.Util.AgendamentoOnline
Imports ZenleTro
Imports Newtonsoft.Json

Namespace cmdHandlers
Partial Public Class cmdAgendaMedica

#Region "Agenda Medica"
    ''' <summary>
    ''' Runs one remote task: it splits Tarefa.Parametros on ";", chooses a branch by Tarefa.Comando
    ''' and returns the reply as bytes. Most replies are UTF-8 text that starts with "sucesso;" or
    ''' "erro;". Some are JSON, and some are a DataSet converted by
    ''' utilWebService.DataSetToByteArray. The method returns Nothing when Tarefa is Nothing, when
    ''' the outer Catch runs, for MARCAR_SMSENVIADOS, and when AGENDAMENTOS_SMS fails. An unknown
    ''' command gets an empty array instead.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()
        ' Date.TryParse, Convert and the ToString date formats below all use the thread culture.
        ' Fixing it to the Brazilian culture makes day/month text parse the same way on every
        ' call.
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo
        ' These are Shared fields, so they outlive a single call. Resetting them here stops a
        ' single-agenda filter, an error flag or a diary note left by an earlier task from
        ' carrying into this one.
        AgOnlineIsAgendaUnicaBuscar = False
        AgOnlineNomeAgendaUnicaBuscar = ""
        LastEventDescription = String.Empty
        LastEventHadError = False

        'esta propriedade MsgParaDiario é setada onde for criada a mensagem a ser enviada. (Dim x as clasemensagem, x.mensagem=" Fulano cancelou....", cmdmensagens.insertmensagem(x) )
        MsgParaDiario = String.Empty

        'esta proprieda AnotarDiario é setada na rotina de ExcluirAgendamento para enviar a mensagem de que foi cancelado o agendamento. E o sistema anota no arquivo diario do dia a mesma mensagem
        AnotarDiario = False
        ' Only the booking, blocking-by-reservation and deletion branches set this flag to True.
        ' Every other command leaves it False.
        _atualizarAgendasOnline = False

        ' A Nothing task skips all work, and the function falls through to its end returning
        ' Nothing.
        If Tarefa Is Nothing Then

        Else
            NOMEAGENDA = ""
            ' Parameters are positional and have no escaping. Index 0 is the user, index 2 the
            ' agenda name, index 3 the date and index 4 the time. A ";" inside a value shifts
            ' every later field. A missing index throws, and the outer Catch turns that into a
            ' Nothing reply.
            Dim ParametrosArray As String() = Tarefa.Parametros.Split(";")

            ' Any exception that no inner Try catches is recorded in LastEventDescription and
            ' LastEventHadError. The method then returns Nothing, not an "erro;" string.
            Try
                Dim ag As New mdlAgendaMedica
                Select Case Tarefa.Comando
                    ' This branch holds a slot by writing the reserved-slot placeholder as the
                    ' patient name. On success the client receives "sucesso;" followed by the
                    ' appointment code. The model is also remembered in listReservas, so
                    ' RENOVAR_RESERVA and AGENDAR_HORARIO can find it later.
                    Case "RESERVAR_HORARIO"

                        Dim retorno As String = ""

                        Try
                            ag = New mdlAgendaMedica
                            ag.Data = ParametrosArray(3)
                            ag.Hora = ParametrosArray(4)
                            ag.NomeAgenda = ParametrosArray(2)
                            ag.Atendente = ParametrosArray(0)
                            ag.UsrMarcacao = ParametrosArray(0)
                            ag.NomePaciente = cAgendaStringHorarioReservado
                            ag.DtUltimaAlteracao = DateAndTime.Now.ToString("dd/MM/yyyy")
                            ag.HoraUltimaAlteracao = DateAndTime.Now.ToString("HH:mm")

                            ' The success text reads ag.CodAgendamento after this call, so the
                            ' code returned to the client is whatever value the model holds once
                            ' ReservarHorario has run.
                            If ReservarHorario(ag, retorno) Then

                                ' The change is recorded for this agenda, date and time before the
                                ' reply is built, whatever happens in the in-memory bookkeeping
                                ' that follows.
                                utilArquivos.dbRegistraAlteracaoAgenda(ag.NomeAgenda, ag.Data, ag.Hora)
                                _atualizarAgendasOnline = True
                                retorno = "sucesso;" & ag.CodAgendamento.ToString
                                Dim _keyReserva As String
                                Try

                                    ' The reservation key is the trimmed, uppercased agenda name,
                                    ' an underscore and the code. For example, agenda "clin1" with
                                    ' code 57 gives "CLIN1_57". Every other branch must build the
                                    ' key the same way to find this entry.
                                    _keyReserva = ag.NomeAgenda.ToUpper.Trim & "_" & ag.CodAgendamento.ToString
                                    ' Remove followed by Add replaces an entry that already
                                    ' exists, so reserving the same key twice keeps only the
                                    ' newest model. Dictionary.Add alone would throw on the
                                    ' duplicate.
                                    If listReservas.ContainsKey(_keyReserva) Then
                                        listReservas.Remove(_keyReserva)
                                        listReservas.Add(_keyReserva, ag)
                                    Else
                                        listReservas.Add(_keyReserva, ag)
                                    End If
                                Catch ex7 As Exception
                                End Try
                            Else
                                ' Failure text is "erro;", the fixed marker and whatever message
                                ' ReservarHorario wrote into retorno. The error is also published
                                ' through the Shared event fields.
                                retorno = "erro; 'BROGANA' " & retorno
                                LastEventHadError = True
                                LastEventDescription = retorno
                            End If
                        Catch ex As Exception
                            ' An exception during the reservation is reported in the reply text
                            ' only. LastEventHadError is not set on this path.
                            retorno = "erro; 'SCARGILL' " & ex.ToString
                        End Try
                        Return System.Text.Encoding.UTF8.GetBytes(retorno)
                    ' Index 5 must be the numeric appointment code. Convert.ToInt32 throws on
                    ' anything else, and the outer Catch then returns Nothing.
                    Case "EXCLUIR_AGENDAMENTO"
                        ag = New mdlAgendaMedica
                        ag.Data = ParametrosArray(3)
                        ag.Hora = ParametrosArray(4)
                        ag.NomeAgenda = ParametrosArray(2)
                        ag.Atendente = ParametrosArray(0)
                        ag.UsrMarcacao = ParametrosArray(0)
                        ag.CodAgendamento = Convert.ToInt32(ParametrosArray(5))

                        Dim retorno As String = ""
                        ' ExcluirAgendamento can write its own message into retorno. The generic
                        ' success text is used only when that message is blank.
                        If ExcluirAgendamento(ag, retorno) Then

                            'instrução de excluirAtendpac: Temos que retirar o 'Bloqueia' e deixar na mesma linha em que esta, nem sera necessario alterar nenhuma informação do Atendpac
                            AtendPacDelete(ag.NomeAgenda, ag.CodAgendamento)
                            ' The AtendPac entry for the same agenda and code is removed before
                            ' this flag is raised.
                            _atualizarAgendasOnline = True
                            If retorno.Trim.Length = 0 Then
                                retorno = "sucesso;Horário excluído com sucesso"
                            End If
                            Try
                                Dim MsgDesmarcadoAgendaSMS As String
                                If ag.Atendente.ToLower.Contains("sms") Then
                                    'texto abaixo tem aspas simples. Quando imprimir, precisa vir com aspas triplas
                                    MsgDesmarcadoAgendaSMS = "Desmarcado da agenda '@NOMEAGENDA' paciente '@NOMEPACIENTE' marcado para @DATAAGENDADA às @HORAAGENDADA por 'SMS Online' Marta 01/03/2004 14:53 A"
                                End If

                                ' This bookkeeping sits inside a Try whose errors are ignored, so
                                ' a failure here still returns the success reply.
                                utilArquivos.dbRegistraAlteracaoAgenda(ag.NomeAgenda, ag.Data, ag.Hora)

                                Dim _keyReserva As String
                                _keyReserva = ag.NomeAgenda.ToUpper.Trim & "_" & ag.CodAgendamento.ToString
                                ' Dropping the reservation key makes a later RENOVAR_RESERVA for
                                ' this code fail with DRA_8103.
                                If listReservas.ContainsKey(_keyReserva) Then
                                    listReservas.Remove(_keyReserva)
                                End If
                            Catch ex5 As Exception
                            End Try
                            Return System.Text.Encoding.UTF8.GetBytes(retorno)
                        Else
                            ' A failed deletion still returns bytes, with "erro;" placed before
                            ' the message ExcluirAgendamento produced.
                            retorno = "erro;" & retorno
                            Return System.Text.Encoding.UTF8.GetBytes(retorno)

                        End If
                    ' Index 4 holds a comma-separated list of times. For example, "08:00,08:30"
                    ' builds two models with the same agenda, date and user, each carrying the
                    ' blocked-slot placeholder name. The whole collection then goes to
                    ' BloquearHorarioInserindo in one call.
                    Case "BLOQUEAR_HORARIO"
                        'este carinha vai receber os horarios separados por virgula

                        Dim AgendasParaBloquear As New Collection
                        ' An empty index 4 still yields one element, an empty string, so one model
                        ' with an empty time is sent.
                        Dim horarios = ParametrosArray(4).Split(",")

                        For Each hor In horarios
                            ag = New mdlAgendaMedica
                            ag.Data = ParametrosArray(3)
                            ag.Hora = hor
                            ag.NomeAgenda = ParametrosArray(2)
                            ag.Atendente = ParametrosArray(0)
                            ag.UsrMarcacao = ParametrosArray(0)
                            ag.NomePaciente = cAgendaStringHorarioBloqueado
                            AgendasParaBloquear.Add(ag)
                        Next
                        'assim como na rotina acima ao carregar diretamente. Envia-se a coleção de Agendas 
                        Return System.Text.Encoding.UTF8.GetBytes(BloquearHorarioInserindo(AgendasParaBloquear).ToString())
                    ' This branch blocks a slot that already holds an appointment, passing one
                    ' model to BloquearHorarioAlterando and returning its text unchanged.
                    Case "BLOQUEAR_HORARIO_AGENDADO"

                        Dim bloqueioParaExcluir As Integer

                        Dim agAlterando As New mdlAgendaMedica
                        agAlterando.Data = ParametrosArray(3)
                        agAlterando.Hora = ParametrosArray(4)
                        agAlterando.NomeAgenda = ParametrosArray(2)
                        agAlterando.Atendente = ParametrosArray(0)
                        ' The code at index 5 is parsed leniently. Text that does not parse leaves
                        ' CodAgendamento at the model's default instead of throwing.
                        If Integer.TryParse(ParametrosArray(5), bloqueioParaExcluir) Then
                            agAlterando.CodAgendamento = bloqueioParaExcluir
                        End If

                        Return System.Text.Encoding.UTF8.GetBytes(BloquearHorarioAlterando(agAlterando))

                    ' Removing a block reuses the appointment deletion routine through its
                    ' single-argument overload. The result's ToString is sent back, with no
                    ' "sucesso;" or "erro;" prefix.
                    Case "REMOVER_BLOQUEIO"
                        ag = New mdlAgendaMedica
                        ag.Data = ParametrosArray(3)
                        ag.Hora = ParametrosArray(4)
                        ag.NomeAgenda = ParametrosArray(2)
                        ag.Atendente = ParametrosArray(0)
                        ag.UsrMarcacao = ParametrosArray(0)
                        ag.CodAgendamento = Convert.ToInt32(ParametrosArray(5))

                        Return System.Text.Encoding.UTF8.GetBytes(ExcluirAgendamento(ag).ToString)
                    Case "AGENDAR_HORARIO_MEUDOC"

                        ' The entire parameter array is handed over, so EfetuarAgendamento decides
                        ' its own field positions.
                        Return System.Text.Encoding.UTF8.GetBytes(EfetuarAgendamento(ParametrosArray))

                    ' Field layout for this branch: 5 is the CPF, 6 the name, 7 and 8 the phones,
                    ' 9 the e-mail, 10 the birth date as dd/MM/yyyy and 11 the ANS number. The
                    ' optional fields are 12 for the slot code, 13 for the patient code and 14 for
                    ' the web type code. Each optional field is read only when the array is long
                    ' enough, so shorter messages still work.
                    Case "AGENDAR_HORARIO"

                        Dim retorno As String = ""

                        Dim ctrlSalvar As Boolean = False

                        Dim NomeCliente As String = ParametrosArray(6)
                        Dim DataNascimento = ParametrosArray(10)
                        Dim DataNascimentoEnviada As String

                        Dim posHora As Integer = 0
                        Dim posCodPaciente As Integer = 0
                        Dim posCodTipo As Integer = 0
                        Dim TipoAtendimento As String = ""

                        'Em 08/11/2023 resolvemos criar as novas posições para Hora, CodPaciente, Tipo. A partir da posição 12

                        If ParametrosArray.Length >= 13 Then
                            ' posHora is later stored as ag.CodAgendamento, so it carries the code
                            ' of the slot to book rather than a time. It stays 0 when absent or
                            ' not numeric.
                            Int32.TryParse(ParametrosArray(12), posHora)
                            If ParametrosArray.Length >= 14 Then
                                Int32.TryParse(ParametrosArray(13), posCodPaciente)

                                If ParametrosArray.Length >= 15 Then
                                    'Aqui vamos tentar achar a descrição do Tipo de Atendimento, para nunca enviar certo, para o atendpac um ID de tipo que não seja o medico.tipo
                                    If Int32.TryParse(ParametrosArray(14), posCodTipo) Then
                                        ' The numeric web type is turned into a TipoAtendimento
                                        ' description. When no match is found, the description
                                        ' stays empty and only posCodTipo is passed on.
                                        Dim objTipoAtendimento As Orms.ClasseORMTipoAtendimento = getTipoAtendimentoByTipoWeb(posCodTipo)
                                        If Not objTipoAtendimento Is Nothing Then
                                            TipoAtendimento = objTipoAtendimento.TipoAtendimento
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        Try
                            ' The birth date is reordered from day/month/year to yyyyMMdd. For
                            ' example, parts 16, 12 and 1972 give "19721216", which matches how
                            ' the patient table's year and month-day columns are joined below.
                            ' Text with fewer than three parts throws, and the Catch leaves the
                            ' value empty.
                            Dim tmp = DataNascimento.Split("/")
                            DataNascimentoEnviada = tmp(2) & tmp(1) & tmp(0)
                            If DataNascimento.Length = 8 Then

                                Dim dateNascimentoPac As Date
                                'esse Try deu casa em 30/07/2023 enviando DatNasc vazia "" e ocorreu erro de System.FormatExceptoni
                                If utilGeral.getDataNormalParse(DataNascimentoEnviada, dateNascimentoPac) Then
                                    Dim _hoje, _dtNascimentoPac As Integer
                                    _hoje = Integer.Parse(Now.ToString("yyyyMMdd"))
                                    _dtNascimentoPac = Integer.Parse(dateNascimentoPac.ToString("yyyyMMdd"))
                                    ' Two yyyyMMdd numbers are subtracted and divided by 10000 to
                                    ' approximate the age in years. For example, a difference of
                                    ' 140000 gives 14, which counts as under 18.
                                    Dim idade As Integer = (_hoje - _dtNascimentoPac) / 10000
                                    If idade < 18 Then
                                        ctrlSalvar = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            DataNascimentoEnviada = ""
                        End Try

                        Dim _achouPaciente As Boolean = False
                        Dim _batido As Boolean = False
                        ' The CPF and birth-date lookup runs only when the caller sent no patient
                        ' code. When no match is found, the booking goes ahead with code 0 and
                        ' TemFicha 0.
                        If posCodPaciente = 0 Then

                            Try
                                Dim SQLCPF = "select top 3 guia.CPF, guia.CODPACIENTE, paciente.nome, paciente.AnoNascimento, paciente.MesDiaNascimento " _
                                             & "from guia join paciente on paciente.codpaciente=guia.codpaciente where guia.cpf='@cpf'"
                                Dim dalPac As New dalPaciente(cmd)
                                Dim dt As New DataTable

                                ' The first search uses only the CPF's digits, so no quote can
                                ' reach the SQL text. The second search uses the formatted CPF
                                ' with its quotes doubled, and it runs only when the first returns
                                ' zero rows.
                                Dim sqlAchouCPF = SQLCPF.Replace("@cpf", utilGeral.getSomenteNumerosFromString(ParametrosArray(5)))
                                dt = dalPac.dbSelectToDataTable(sqlAchouCPF)
                                If Not dt Is Nothing AndAlso Not dt.Rows.Count > 0 Then
                                    'procurar de novo e tentar achar com o CPF Formatado
                                    sqlAchouCPF = SQLCPF.Replace("@cpf", Replace(utilGeral.FormataCPF(ParametrosArray(5)), "'", "''"))
                                    dt = dalPac.dbSelectToDataTable(sqlAchouCPF)
                                End If
                                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                    Dim dtNascPac As String = ""
                                    ' With exactly one row, the patient is accepted only when the
                                    ' stored year and month-day join to the same yyyyMMdd as the
                                    ' birth date that was sent. The stored name replaces the typed
                                    ' one only when it is not blank.
                                    If dt.Rows.Count = 1 Then
                                        'aqui temos que pegar a data de Nasc que esta no banco e comparar com a enviada
                                        'então, no Banco vem 1972 e 1216 e monta-se 19721216
                                        Dim AnoNasc, DiaMesNasc As String
                                        Try
                                            DiaMesNasc = dt.Rows(0).Item("paciente.MesDiaNascimento").ToString.Trim
                                            AnoNasc = dt.Rows(0).Item("paciente.AnoNascimento").ToString.Trim
                                            dtNascPac = AnoNasc & DiaMesNasc
                                            If dtNascPac = DataNascimentoEnviada Then
                                                _batido = True
                                            End If
                                        Catch ex As Exception
                                            _batido = False
                                        End Try


                                        If _batido Then
                                            ' Integer.TryParse leaves posCodPaciente at 0 when the
                                            ' stored code is not numeric. TemFicha is still marked
                                            ' as found, because _achouPaciente is set regardless.
                                            Integer.TryParse(dt.Rows(0).Item("guia.CODPACIENTE"), posCodPaciente)
                                            _achouPaciente = True
                                            If Len(dt.Rows(0).Item("paciente.nome").ToString.Trim.ToUpper) > 0 Then
                                                NomeCliente = dt.Rows(0).Item("paciente.nome").ToString.Trim.ToUpper
                                            End If
                                        End If
                                    Else
                                        ' With two or three rows, the first row whose name is
                                        ' longer than five characters, has at least two words and
                                        ' has a matching birth date wins. Rows that fail those
                                        ' checks are skipped.
                                        For Each r As DataRow In dt.Rows
                                            Dim NomePac As String = r.Item("paciente.nome").ToString.Trim.ToUpper
                                            Dim pedacos = NomePac.Split(" ")
                                            If NomePac.Length > 5 AndAlso pedacos.Length >= 2 Then
                                                Try
                                                    Dim AnoNasc, DiaMesNasc As String
                                                    DiaMesNasc = r.Item("paciente.MesDiaNascimento").ToString.Trim
                                                    AnoNasc = r.Item("paciente.AnoNascimento").ToString.Trim
                                                    dtNascPac = AnoNasc & DiaMesNasc
                                                    If dtNascPac = DataNascimentoEnviada Then
                                                        _batido = True
                                                    End If
                                                Catch ex As Exception
                                                    _batido = False
                                                End Try


                                                If _batido Then
                                                    Integer.TryParse(r.Item("guia.CODPACIENTE"), posCodPaciente)
                                                    _achouPaciente = True
                                                    NomeCliente = NomePac
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        'Aqui estamos tentando setar o Convenio do agendamento feito pelo SMS ou Whatsapp
                        'O CodConvenio a ser setado no atendpac é buscado em TISSConvenio pelo RegistroANS informado
                        'Os convenios particulares têm RegistroANS = 99999
                        Dim NomeCodigoCampo As String = "ObterCodigoConvenioByANS"
                        ' ANSNumeroInformado holds the ANS registration sent at index 11.
                        ' CodConvenioWeb receives the matching CodConvenio and stays 0 when
                        ' nothing matches.
                        Dim ANSNumeroInformado As Integer = 0
                        Dim CodConvenioWeb As Short = 0
                        Dim SetarCodConvenioParticularWeb As Boolean = False

                        If ParametrosArray.Length >= 12 Then
                            'ParametrosArray(11) = NumeroANS do convenio
                            Try
                                If Integer.TryParse(ParametrosArray(11), ANSNumeroInformado) Then
                                    Dim sqlSite As String = "select CodConvenio, RegistroANS, MostrarAgendamentoONLine from TISSConvenio join Convenio on TISSConvenio.CodConvenio=Convenio.CodConvenio"
                                    Dim dtConvTiss As DataTable = dalGenerics.getDataTableFromSQL(sqlSite)
                                    ' Both branches compare the sent number with each RegistroANS
                                    ' stripped to its digits. Only rows with
                                    ' MostrarAgendamentoONLine equal to "S" are considered, and
                                    ' the first match wins. The 99999 branch also records that a
                                    ' private-plan row was found.
                                    If ANSNumeroInformado <> 99999 Then
                                        If Not dtConvTiss Is Nothing AndAlso dtConvTiss.Rows.Count > 0 Then
                                            Dim NumeroANSConvenio As Integer = 0
                                            For Each r As DataRow In dtConvTiss.Rows
                                                Try
                                                    If r.Item("MostrarAgendamentoONLine").ToString.Trim = "S" Then
                                                        If Integer.TryParse(utilGeral.getSomenteNumerosFromString(r.Item("RegistroANS").ToString), NumeroANSConvenio) Then
                                                            If NumeroANSConvenio = ANSNumeroInformado Then
                                                                Short.TryParse(r.Item("CodConvenio").ToString, CodConvenioWeb)
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    ' An error on one row is logged with posHora as the
                                                    ' reference, and the loop goes on to the next row.
                                                    utilLogs.EscreveLogErroAgendas("cmdAgendaMedica.vb", "ExecutaTarefaDorreVex:AGENDAR_HORARIO", NomeCodigoCampo, "Erro ao procurar Convenio por CodANS", posHora, ex.Message, "")
                                                End Try
                                            Next
                                        End If
                                    Else
                                        'aqui buscamos o convenio particular no banco. foi definido que todos os convs Particulares terão RegistroANs = 99999
                                        If Not dtConvTiss Is Nothing AndAlso dtConvTiss.Rows.Count > 0 Then
                                            Dim NumeroANSConvenio As Integer = 0
                                            For Each r As DataRow In dtConvTiss.Rows
                                                Try
                                                    If r.Item("MostrarAgendamentoONLine").ToString.Trim = "S" Then
                                                        If Integer.TryParse(utilGeral.getSomenteNumerosFromString(r.Item("RegistroANS").ToString), NumeroANSConvenio) Then
                                                            If NumeroANSConvenio = ANSNumeroInformado Then
                                                                Short.TryParse(r.Item("CodConvenio").ToString, CodConvenioWeb)
                                                                SetarCodConvenioParticularWeb = True
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    utilLogs.EscreveLogErroAgendas("cmdAgendaMedica.vb", "ExecutaTarefaDorreVex:AGENDAR_HORARIO", NomeCodigoCampo, "Erro ao procurar Convenio por CodANS", posHora, ex.Message, "")
                                                End Try
                                            Next
                                            'quando for 99999 e nenhum convenio particular for achado, levar sempre para o convenio particular web

                                            If Not SetarCodConvenioParticularWeb AndAlso ANSNumeroInformado = 99999 Then
                                                'este numero 1 eh o CodConvenio do ParticularWeb
                                                CodConvenioWeb = 1
                                            End If
                                        End If

                                    End If
                                End If
                            Catch ex As Exception
                                utilLogs.EscreveLogErroAgendas("cmdAgendaMedica.vb", "ExecutaTarefaDorreVex:AGENDAR_HORARIO", NomeCodigoCampo, "Erro ao procurar Convenio por CodANS", posHora, ex.Message, "")
                            End Try

                        End If


                        'Aqui estamos tentando setar o MedTipo dentro no AgendamentoWeb que vem dentro da Coleção ag. posCodTipo 
                        If posCodTipo > 0 Then

                        End If


                        ' The model is built from scratch here, not taken from listReservas. Its
                        ' name is uppercased, and the spaces are removed from both phone numbers.
                        ag = New mdlAgendaMedica
                        ag.CodAgendamento = posHora
                        ag.UsrMarcacao = ParametrosArray(0)
                        ag.NomeAgenda = ParametrosArray(2)
                        ag.Data = ParametrosArray(3)
                        ag.Hora = ParametrosArray(4)
                        ag.Atendente = ParametrosArray(0)
                        ag.NomePaciente = NomeCliente.ToUpper
                        ag.Telefone = ParametrosArray(7).Replace(" ", "")
                        ag.Telefone2 = ParametrosArray(8).Replace(" ", "")
                        ag.Email = ParametrosArray(9)
                        ' posCodPaciente is either the value sent at index 13 or the one found by
                        ' the CPF lookup, and 0 otherwise.
                        ag.CodPaciente = posCodPaciente
                        ag.DtMarcacao = Date.Now.ToString("dd/MM/yyyy")
                        ag.HoraMarcacao = Date.Now.ToString("HH") & ":" & Date.Now.ToString("mm")
                        ' TemFicha uses -1 for a patient found in the database and 0 otherwise.
                        ag.TemFicha = IIf(_achouPaciente, -1, 0)
                        ag.Convenio = CodConvenioWeb
                        ag.Tipo = TipoAtendimento

                        retorno = ""
                        ' After a successful booking, the code creates the AtendPac entry with the
                        ' type, the insurance plan and the found flag. It then records the agenda
                        ' change and posts an internal message, and releases the reservation.
                        If AgendarHorario(ag, retorno) Then
                            Dim CodParcInterno As String = ""
                            AtendPacInsert(ag, posCodTipo, CodConvenioWeb, _achouPaciente, CodParcInterno)
                            utilArquivos.dbRegistraAlteracaoAgenda(ag.NomeAgenda, ag.Data, ag.Hora)
                            _atualizarAgendasOnline = True
                            retorno = "sucesso;Horário agendado com sucesso"

                            Dim objMens As New Orms.ClasseORMMensagens
                            With objMens
                                .DataEnvio = DateAndTime.Now.ToString("yyyyMMdd")
                                .DataMensagem = DateAndTime.Now.ToString("yyyyMMdd")
                                .Urgente = "N"
                                .ValidaSomenteHoje = "N"
                                .ReceberRecibo = "N"
                                .EstacaoOrigem = "DORREVEX"
                                .Destino = "#AGENDA"
                                .TipoDestino = "U"
                                .Origem = "DORREVEX"
                                .Lida = "N"
                                .HoraEnvio = DateAndTime.Now.ToString("HH:mm")
                                .HoraMensagem = DateAndTime.Now.ToString("HH:mm")
                                ' This second assignment replaces the "DORREVEX" value set a few
                                ' lines above, so the stored origin station is the trimmed agenda
                                ' name.
                                .EstacaoOrigem = ag.NomeAgenda.Trim
                                ' The message body uses key=value pairs separated by ";". For
                                ' example, agenda CLIN1 with code 57 gives
                                ' "Tipo=AgendamentoWeb;NomeAgenda=CLIN1;Agendamento=57".
                                .Mensagem =
                                    "Tipo=AgendamentoWeb;" &
                                    "NomeAgenda=" & ag.NomeAgenda & ";" &
                                    "Agendamento=" & ag.CodAgendamento.ToString
                            End With
                            cmdMensagens.InsertMensagem(objMens)

                            Dim _keyReserva As String = ag.NomeAgenda.ToUpper.Trim & "_" & ag.CodAgendamento.ToString
                            ' The reservation key is removed because the slot now holds a real
                            ' appointment. Unlike the other branches, this one checks listReservas
                            ' for Nothing first.
                            If Not listReservas Is Nothing AndAlso listReservas.ContainsKey(_keyReserva) Then
                                listReservas.Remove(_keyReserva)
                            End If
                        Else
                            retorno = "erro;" & retorno
                        End If
                        Return System.Text.Encoding.UTF8.GetBytes(retorno)
                    Case "REMARCAR_AGENDAMENTO"
                        ' The code at index 5 must be numeric, or the outer Catch returns Nothing.
                        ' The new date and time come from indexes 6 and 7.
                        Dim CodAgendamento As Integer = Convert.ToInt32(ParametrosArray(5))
                        Dim NomeAgenda As String = ParametrosArray(2)
                        Dim NovaData As String = ParametrosArray(6)
                        Dim NovaHora As String = ParametrosArray(7)
                        Dim PermitirAlteraAtendPac As String = ParametrosArray(8) 'Permite alterar AtendPac, sem perguntar, alterar o atendente e o usrmarcação criando a obsevação 
                        ' The same agenda name is passed for both agenda arguments, so the
                        ' appointment moves within one agenda. Index 8 is read but not passed on.
                        Return System.Text.Encoding.UTF8.GetBytes(RemarcarAgendamento(CodAgendamento, NomeAgenda, NomeAgenda, NovaData, NovaHora).ToString)
                    ' Index 2 lists agenda names separated by commas. Index 3 holds one date or
                    ' two dates separated by a comma, and a single date serves as both start and
                    ' end. The reply is a serialized DataSet rather than text.
                    Case "AGENDAMENTOS_SMS"
                        Try
                            Dim agens As New mdlAgendaMedica
                            agens.NomeAgenda = ParametrosArray(2)
                            agens.Data = ParametrosArray(3)
                            agens.Hora = ParametrosArray(4)

                            If Not agens.NomeAgenda Is Nothing AndAlso agens.NomeAgenda.Trim.Length > 0 Then
                                Dim agenas = agens.NomeAgenda.Split(",")

                                If Not agens.Data Is Nothing AndAlso agens.Data.Trim.Length > 0 Then

                                    Dim dats = agens.Data.Split(",")
                                    Dim dataIni As String = dats(0)
                                    Dim dataFim As String = If(dats.Length > 1, dats(1), dats(0))
                                    Dim hora As String = agens.Hora

                                    ' An extra comma-separated date after the first two is
                                    ' ignored, because only dats(0) and dats(1) are read.
                                    Return utilWebService.DataSetToByteArray(ObtemAgendamentosParaSMS(agenas, dataIni, dataFim, hora, ""))
                                Else
                                    Return System.Text.Encoding.UTF8.GetBytes("Parâmetro 'Datas_Inicial_Final' chegou vazio. Nenhuma data a buscar")
                                End If
                            Else
                                Return System.Text.Encoding.UTF8.GetBytes("Parâmetro 'Agendas' chegou vazio. Nenhuma agenda a retornar")
                            End If


                        Catch ex As Exception
                            LastEventHadError = True
                            LastEventDescription = "Erro em 'CmdAgendaMedica.AGENDAMENTOS_SMS': " & ex.ToString
                        End Try
                    ' This command has no body, so the function returns Nothing for it.
                    Case "MARCAR_SMSENVIADOS"
                    Case "GET_AGENDAS_ONLINE_UNICA"

                        Dim dati As Date
                        ' The date is parsed with the Brazilian culture set at the top. Unparsable
                        ' text falls back to today.
                        If Not Date.TryParse(ParametrosArray(2), dati) Then
                            dati = Date.Now
                        End If

                        ' Only a message with exactly four fields switches on the single-agenda
                        ' filter. The filter is read through Shared fields, which every call
                        ' resets at the top.
                        If ParametrosArray.Length = 4 Then
                            AgOnlineIsAgendaUnicaBuscar = True
                            AgOnlineNomeAgendaUnicaBuscar = ParametrosArray(3).ToUpper.Trim
                        End If

                        ' The clinic's display name is read from the Empresa section of
                        ' DOCTORS.INI, with an empty default. It is passed into the summary list,
                        ' which is serialized to JSON.
                        Dim NomeFantasia As String = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "NomeFantasia", "").Trim
                        Dim listaObjRetorno As New List(Of AgOnlineResumido)
                        listaObjRetorno = getListaAgendasResumido(dati, NomeFantasia, "")
                        Dim jsonAgUnica As String
                        jsonAgUnica = JsonConvert.SerializeObject(listaObjRetorno)
                        Return System.Text.Encoding.UTF8.GetBytes(jsonAgUnica)

                    ' This branch returns the same summary JSON as the single-agenda command, but
                    ' never sets the filter, so every agenda is included.
                    Case "GET_AGENDAS_ONLINE"

                        Dim dat As Date
                        If Not Date.TryParse(ParametrosArray(2), dat) Then
                            dat = Date.Now
                        End If
                        Dim relResumido As New List(Of AgOnlineResumido)
                        Dim NomeFantasia As String = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "NomeFantasia", "").Trim
                        relResumido = getListaAgendasResumido(dat, NomeFantasia, "")
                        Dim json As String
                        json = JsonConvert.SerializeObject(relResumido)
                        Return System.Text.Encoding.UTF8.GetBytes(json)

                    ' Renewal touches only the in-memory listReservas and never the database. It
                    ' works only while the key created by RESERVAR_HORARIO is still present.
                    Case "RENOVAR_RESERVA"

                        Dim CodAgendamento As Integer
                        ' A non-numeric code yields the full DRA_8103 description as the reply.
                        If Not Integer.TryParse(ParametrosArray(5), CodAgendamento) Then
                            Dim msg = AgOnlineErros.getErrorFullDescriptionByCode(AgOnlineErros.Erros.DRA_8103)

                            Return System.Text.Encoding.UTF8.GetBytes(msg)
                        End If

                        ag = New mdlAgendaMedica
                        With ag
                            .CodAgendamento = CodAgendamento
                            .Data = ParametrosArray(3)
                            .Hora = ParametrosArray(4)
                            .NomeAgenda = ParametrosArray(2)
                            .Atendente = ParametrosArray(0)
                            .UsrMarcacao = ParametrosArray(0)
                            .NomePaciente = cAgendaStringHorarioReservado
                            .DtUltimaAlteracao = DateAndTime.Now.ToString("dd/MM/yyyy")
                            .HoraUltimaAlteracao = DateAndTime.Now.ToString("HH:mm")
                        End With
                        Dim msgErro As String = ""
                        Try

                            Dim _keyReserva As String = ag.NomeAgenda.ToUpper.Trim & "_" & ag.CodAgendamento.ToString
                            If Not listReservas.ContainsKey(_keyReserva) Then
                                Dim msgErr1 = AgOnlineErros.getErrorFullDescriptionByCode(AgOnlineErros.Erros.DRA_8103)

                                Return System.Text.Encoding.UTF8.GetBytes(msgErr1)
                            Else
                                ' The stored model is replaced with a fresh one whose last-change
                                ' date and time are now.
                                listReservas.Remove(_keyReserva)
                                listReservas.Add(_keyReserva, ag)
                            End If
                            msgErro = "sucesso;Horário renovado com sucesso"

                        Catch ex2 As Exception

                        End Try
                        ' When the Try above throws, msgErro is still empty, so the reply is an
                        ' empty byte array.
                        Return System.Text.Encoding.UTF8.GetBytes(msgErro)


                    Case "GET_DADOS_AGENDAMENTO_SMS"
                        Dim CodAgendamento As Integer
                        ' This command reads the appointment code from index 3, not index 5 as the
                        ' booking branches do.
                        If Not Integer.TryParse(ParametrosArray(3), CodAgendamento) Then
                            Dim msg = AgOnlineErros.getErrorFullDescriptionByCode(AgOnlineErros.Erros.DRA_8103)

                            Return System.Text.Encoding.UTF8.GetBytes(msg)
                        End If
                        ' Only the code, the agenda and the user are filled in. The other fields
                        ' are blanked before ObtemDadosAgendamentoDataSet looks up the
                        ' appointment.
                        ag = New mdlAgendaMedica
                        With ag
                            .CodAgendamento = CodAgendamento
                            .Data = ""
                            .Hora = ""
                            .NomeAgenda = ParametrosArray(2)
                            .Atendente = ParametrosArray(0)
                            .UsrMarcacao = ParametrosArray(0)
                            .NomePaciente = ""
                            .DtUltimaAlteracao = ""
                            .HoraUltimaAlteracao = ""
                        End With
                        Dim SetConfirmaAgendamentoSMS As DataSet = New DataSet
                        SetConfirmaAgendamentoSMS = ObtemDadosAgendamentoDataSet(ag)
                        Return utilWebService.DataSetToByteArray(SetConfirmaAgendamentoSMS)
                    Case "SET_CONFIRMA_AGENDAMENTO_SMS"
                        Dim CodAgendamento As Integer
                        If Not Integer.TryParse(ParametrosArray(3), CodAgendamento) Then
                            Dim msg = AgOnlineErros.getErrorFullDescriptionByCode(AgOnlineErros.Erros.DRA_8103)

                            Return System.Text.Encoding.UTF8.GetBytes(msg)
                        End If
                        ' Index 1 carries the name that is passed together with the agenda and
                        ' code to SetConfirmaAgendamentoSMS.
                        Dim Agenda As String = ParametrosArray(2)
                        Dim Nome As String = ParametrosArray(1)
                        Return utilWebService.DataSetToByteArray(SetConfirmaAgendamentoSMS(Agenda, CodAgendamento, Nome))
                    Case "ALTERAR_STATUS"

                        ' Index 4 names the field to change, index 3 is the code and index 1 is
                        ' the new value, trimmed before use.
                        Dim campo As String = ParametrosArray(4)
                        Dim CodAgendamento As Integer
                        If Not Integer.TryParse(ParametrosArray(3), CodAgendamento) Then
                            Dim msg = AgOnlineErros.getErrorFullDescriptionByCode(AgOnlineErros.Erros.DRA_8103)
                            Return System.Text.Encoding.UTF8.GetBytes(msg)
                        End If

                        Dim Agenda As String = ParametrosArray(2)
                        Dim Status As String = SetAlteraStatusAgendamento(Agenda, CodAgendamento, campo, ParametrosArray(1).Trim)
                        Return System.Text.Encoding.UTF8.GetBytes(Status)
                    Case "GET_AGENDA_DIA"

                        ' The whole array is passed on, and the helper builds the byte reply
                        ' itself.
                        Return GetAgendaCompletaDia(ParametrosArray)
                    Case "GET_HORA_LIVRE_DIA"

                        Return GetHorariosVaziosAgenda(ParametrosArray)

                    Case Else
                        ' An unknown command gets an empty array instead of Nothing, so the caller
                        ' can tell it apart from a failed task.
                        Return System.Text.Encoding.UTF8.GetBytes("")
                End Select


            Catch ex As Exception
                ' The full exception text, including the stack trace, goes into
                ' LastEventDescription. Nothing is returned after this.
                LastEventDescription = ex.ToString
                LastEventHadError = True
                Debug.Print(ex.ToString)
            End Try
        End If
    End Function

#End Region

End Class
End Namespace
