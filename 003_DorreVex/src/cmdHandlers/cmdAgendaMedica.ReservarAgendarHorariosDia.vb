Option Strict Off
Option Explicit On

Imports ZenleTro
Imports PribeVio
Imports System.Data.SqlClient
Imports ZenleTro.UData
Imports PribeVio.DAO
Imports Newtonsoft.Json

Imports DoctorsOffice.Util.AgendamentoOnline


Namespace cmdHandlers
Partial Public Class cmdAgendaMedica


#Region "Funções Públicas"

    ''' <summary>
    ''' Reserves a slot in the table named "AGENDA_" plus NomeAgenda. It first checks whether that
    ''' date and time already holds a non-blank patient, then inserts the record and reads back the
    ''' generated CodAgendamento. It returns True only when that code (greater than 0) is found and
    ''' written into regAgenda. It uses the class-level shared cmd rather than opening its own
    ''' command. Any exception, including one from the code lookup, returns False with the exception
    ''' text and the check SQL in msgErro.
    ''' </summary>
    Public Shared Function ReservarHorario(ByVal regAgenda As CALROLIA.Model.mdlAgendaMedica,
                                           Optional ByRef msgErro As String = "") As Boolean

        ' The @NOMEAGENDA, @DATA and @HORA placeholders are replaced as plain text below, so this
        ' string must keep them exactly as written.
        Dim sqlChecaAgenda As String = "select top 1 * from @NOMEAGENDA where data='@DATA' and hora='@HORA'"

        Try
            Dim objDal As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim nomeAgenda As String = "AGENDA_" & regAgenda.NomeAgenda
            Dim data As String = regAgenda.Data
            Dim hora As String = regAgenda.Hora
            ' The table name is spliced into the SQL and cannot be protected by doubling quotes,
            ' so it is checked with NomeAgendaValido before any query is built.
            If Not NomeAgendaValido(nomeAgenda) Then
                Throw New ArgumentException("Nome de agenda inválido!")
            End If

            ' A null Data or Hora becomes an empty string through If(x, ""). Single quotes are
            ' doubled so the values stay inside their SQL literals.
            sqlChecaAgenda = sqlChecaAgenda.Replace("@NOMEAGENDA", nomeAgenda) _
                                           .Replace("@DATA", If(data, "").Replace("'", "''")) _
                                           .Replace("@HORA", If(hora, "").Replace("'", "''"))
            ' A Nothing result means no row exists for that date and time, and the insert goes
            ' ahead without further checks.
            Dim objAgendaAtual As CALROLIA.Model.mdlAgendaMedica = objDal.dbSelectToModel(sqlChecaAgenda)

            If objAgendaAtual IsNot Nothing Then
                ' The slot only counts as taken when the stored row matches both date and time and
                ' its NomePaciente has text after trimming. A row with a blank patient name does
                ' not block the insert.
                If objAgendaAtual.Data = regAgenda.Data AndAlso
                   objAgendaAtual.Hora = regAgenda.Hora AndAlso
                    objAgendaAtual.NomePaciente.Trim.Length > 0 Then
                    ' The setting is read from "<NomeAgenda>.ini" under DiretorioSistema, section
                    ' AGENDA, and defaults to "0" when missing. Any other value, such as "1", lets
                    ' a second patient be inserted into an occupied slot.
                    Dim parametroPermiteMultiplaMarcacao = UIni.INIRead(DiretorioSistema + "\" + regAgenda.NomeAgenda + ".ini", "AGENDA", "PermiteMarcarDoisPacientes", "0")
                    If parametroPermiteMultiplaMarcacao = "0" Then
                        msgErro = AgOnlineErros.getErrorFullDescriptionByCode(8101)
                        Return False
                    End If
                End If
            End If
            ' The real code is only known after the insert, when getCodAgendamentoFromObjeto reads
            ' it back using date, time and patient name.
            regAgenda.CodAgendamento = 0
            Dim codAgend As Integer = 0
            Dim linhasAfetadas As Integer = 0
            linhasAfetadas = objDal.dbInsert(regAgenda)
            ' LastEventDescription is shared status text that callers can read after the call. It
            ' is overwritten by each operation here.
            LastEventDescription = "Linhas afetadas: " & linhasAfetadas.ToString

            If linhasAfetadas > 0 Then
                ' A result of 0 means no row matched date, time and patient name, or the scalar
                ' could not be converted to an integer.
                codAgend = getCodAgendamentoFromObjeto(regAgenda, cmd)
                If codAgend > 0 Then
                    regAgenda.CodAgendamento = codAgend
                    Return True
                Else
                    'Se não achou o novo codigo do agendamento, pode ser que a escrita no arquivo não foi sincrona. Vamos esperar 500ms e pesquisar de novo. Se continuar não achando, é problema maior.
                    Threading.Thread.Sleep(500)
                    ' This is the second and last lookup, made after the 500 ms wait. If it also
                    ' finds nothing, the method returns False even though the row was inserted,
                    ' and msgErro is left unchanged.
                    codAgend = getCodAgendamentoFromObjeto(regAgenda, cmd)
                    If codAgend > 0 Then
                        regAgenda.CodAgendamento = codAgend
                        Return True
                    End If
                    Return False
                End If
            Else
                ' Zero affected rows from dbInsert is reported with this fixed message instead of
                ' an exception.
                msgErro = "Não foi possível fazer a reserva. Código de erro: LATREL"
                Return False
            End If

        Catch ex As Exception
            Debug.Print(ex.ToString)
            ' "<CRLF>" is a literal marker in the message text, not a real line break.
            msgErro = ex.ToString & "<CRLF>SQL usada: " & sqlChecaAgenda
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Inserts every record of colAgendas through one command, resetting each CodAgendamento to 0
    ''' first. It returns the total of rows the DAL reports. Every item must be an mdlAgendaMedica,
    ''' or the cast fails and the method returns 0. If an exception occurs, rows inserted before it
    ''' stay in the table, but the method still returns 0.
    ''' </summary>
    Public Shared Function BloquearHorarioInserindo(colAgendas As Collection) As Integer
        Try
            Dim cmd As New BtrvCommand("", conexao)
            Dim objDalAgenda As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim resposta As Integer = 0
            For Each regAgenda As CALROLIA.Model.mdlAgendaMedica In colAgendas
                regAgenda.CodAgendamento = 0
                resposta += objDalAgenda.dbInsert(regAgenda)
            Next
            cmd.Dispose()

            ' The total counts rows, not records: three records inserted one row each give "Linhas
            ' afetadas: 3".
            LastEventDescription = "Linhas afetadas: " & resposta.ToString
            Return resposta
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Blocks an existing slot by replacing its NomePaciente with cAgendaStringHorarioBloqueado and
    ''' updating it. This only happens when the stored row has the same CodAgendamento and its
    ''' patient name is blank or contains "XXX". It returns the number of updated rows, which is 0
    ''' when nothing qualified or an exception occurred.
    ''' </summary>
    Public Shared Function BloquearHorarioAlterando(ByVal regAgenda As CALROLIA.Model.mdlAgendaMedica) As Integer
        Try
            Dim cmd As New BtrvCommand("", conexao)
            Dim objDalAgenda As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim resposta As Integer = 0

            If regAgenda IsNot Nothing Then
                ' getObjByCodAgendamento throws for a code of 0 or less, or for an invalid name.
                ' That exception is caught below, so the method returns 0.
                Dim registro As CALROLIA.Model.mdlAgendaMedica = getObjByCodAgendamento(regAgenda.CodAgendamento, regAgenda.NomeAgenda, cmd)
                If registro IsNot Nothing Then
                    If registro.CodAgendamento = regAgenda.CodAgendamento Then
                        ' ToUpper makes the "XXX" check case-insensitive, so a name such as "xxx"
                        ' also counts as free to block. Any other non-blank name leaves the row
                        ' untouched and the method returns 0.
                        If registro.NomePaciente.Trim.Length = 0 OrElse registro.NomePaciente.ToUpper.Contains("XXX") Then
                            regAgenda.NomePaciente = cAgendaStringHorarioBloqueado
                            resposta += objDalAgenda.dbUpdate(regAgenda)
                        Else
                            'não posso mudar o horário de agendamento se já existe um paciente naquele horário!
                        End If
                    End If
                End If
            End If
            cmd.Dispose()

            LastEventDescription = "Linhas afetadas: " & resposta.ToString
            Return resposta
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Saves one record on the shared cmd. A CodAgendamento greater than 0 means an update of the
    ''' existing row, and 0 or less means an insert. Success means the DAL reported at least one
    ''' affected row. Exceptions return False, and msgErro is not set here.
    ''' </summary>
    Public Shared Function AgendarHorario(regAgenda As CALROLIA.Model.mdlAgendaMedica,
                                          Optional ByRef msgErro As String = "") As Boolean

        Try
            Dim oDal As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim linhasAfetadas As Integer = 0

            If regAgenda.CodAgendamento > 0 Then
                'Se é uma alteração da agenda
                linhasAfetadas = oDal.dbUpdate(regAgenda)
            Else
                'Se é uma inserção
                linhasAfetadas = oDal.dbInsert(regAgenda)
            End If
            If regAgenda.CodPaciente = 0 Then
                'Evento de cadastro de paciente pela agenda
            End If
            cmd.Dispose()

            LastEventDescription = "Linhas afetadas: " & linhasAfetadas.ToString
            If linhasAfetadas > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Debug.Print(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes an appointment after reading it again by code from its agenda. On a successful
    ''' delete it writes a journal line through RegistraDiarioExclusaoAgenda. A missing row, or one
    ''' that fails the match check, sets msgErro from error code 8103 and returns False.
    ''' </summary>
    Public Shared Function ExcluirAgendamento(ByVal regAgenda As CALROLIA.Model.mdlAgendaMedica,
                                              Optional ByRef msgErro As String = "") As Boolean

        Dim cmd As BtrvCommand = Nothing
        Try
            cmd = New BtrvCommand("", conexao)
            Dim objDalAgenda As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim retorno As Integer = 0
            Dim reg As CALROLIA.Model.mdlAgendaMedica = getObjByCodAgendamento(regAgenda.CodAgendamento, regAgenda.NomeAgenda, cmd)

            If reg IsNot Nothing Then
                ' The row read from the table gets the caller's agenda name so that dbDelete and
                ' the journal line refer to the same agenda.
                reg.NomeAgenda = regAgenda.NomeAgenda
                ' Besides matching the code, either the date or the time must match. For example,
                ' a stored Hora of "08:30" with a requested "08:30" passes even if the dates
                ' differ. The date side compares the request formatted as dd/MM/yyyy with the
                ' first 10 characters of the stored Data. Because And/Or do not short-circuit,
                ' Substring always runs, and a stored Data shorter than 10 characters throws,
                ' which returns False.
                If regAgenda.CodAgendamento = reg.CodAgendamento _
                    And (regAgenda.getDataNormal.ToString("dd/MM/yyyy") = reg.Data.Substring(0, 10) Or regAgenda.Hora = reg.Hora) Then

                    retorno = objDalAgenda.dbDelete(reg)
                    cmd.Dispose()
                    ' Setting cmd to Nothing keeps the Finally block from disposing it a second
                    ' time.
                    cmd = Nothing
                    LastEventDescription = "Linhas afetadas: " & retorno.ToString
                    If retorno > 0 Then
                        ' The journal line is written only after at least one row was actually
                        ' deleted.
                        RegistraDiarioExclusaoAgenda(reg)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    msgErro = AgOnlineErros.getErrorFullDescriptionByCode(8103)
                    Return False
                End If
            Else
                msgErro = AgOnlineErros.getErrorFullDescriptionByCode(8103)
                Return False
            End If

        Catch ex As Exception
            Debug.Print(ex.Message)
            Return False
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Validation happens outside the Try, so an invalid code or a blank agenda name reaches the
    ''' caller as an ArgumentException. Errors inside the Try are caught and return 0. The return
    ''' value is the row count of the last DAL operation, which is the update, or the insert after a
    ''' delete.
    ''' </summary>
    Public Shared Function RemarcarAgendamento(CodAgendamento As Integer,
                                               AgendaAtual As String,
                                               NovaAgenda As String,
                                               NovaData As String,
                                               NovoHorario As String) As Integer
        '08/02/2021 - Implementação inicial
        'Rotina que cuida de reagendamentos, ou seja, quando um paciente já tem um horário marcado,
        'marca outro e cancela o anterior. Se as duas agendas forem a mesma, apenas muda a data, o horario e
        'a dtmarcacao para a data atual. Se as agendas forem diferentes, exclui o já marcado e
        'insere o novo agendamento.

        If CodAgendamento <= 0 Then
            Throw New ArgumentException("Código do Agendamento atual inválido!")
        End If
        If Len(AgendaAtual.Trim) = 0 Then
            Throw New ArgumentException("Nome da Agenda atual não pode ser em branco!")
        End If
        If Len(NovaAgenda.Trim) = 0 Then
            Throw New ArgumentException("Nome da NovaAgenda não pode ser em branco!")
        End If

        LastEventDescription = ""

        Try
            Dim cmd As New BtrvCommand("", conexao)
            Dim objDalAgenda As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim resposta As Integer

            Dim regAntigo As CALROLIA.Model.mdlAgendaMedica = cmdAgendaMedica.getObjByCodAgendamento(CodAgendamento, AgendaAtual, cmd)
            ' The caller's AgendaAtual replaces the name on the loaded row so the comparison below
            ' uses the caller's spelling. The comparison is case-sensitive, so "dra" against "DRA"
            ' takes the delete-and-insert path.
            If regAntigo IsNot Nothing Then regAntigo.NomeAgenda = AgendaAtual

            If regAntigo IsNot Nothing AndAlso regAntigo.NomeAgenda = NovaAgenda Then
                'Neste caso, é o mesmo médico e apenas mudou data e horário
                'Neste caso, não exclui, só atualiza os dados
                regAntigo.Data = NovaData
                regAntigo.Hora = NovoHorario
                ' Rescheduling in the same agenda restarts the booking history: DtMarcacao becomes
                ' today in dd/MM/yyyy, and the alteration and confirmation dates are cleared.
                regAntigo.DtMarcacao = DateTime.Now.ToString("dd/MM/yyyy")
                regAntigo.DtUltimaAlteracao = ""
                regAntigo.DtConfirmacao = ""
                resposta = objDalAgenda.dbUpdate(regAntigo)
                LastEventDescription = LastEventDescription & "Linhas atualizadas: " & resposta.ToString & vbCrLf
            ElseIf regAntigo IsNot Nothing Then
                'Neste caso, é outra agenda.Vai excluir o antigo e inserir o novo!
                Dim regNovo As New CALROLIA.Model.mdlAgendaMedica(regAntigo)
                ' regNovo is built from regAntigo before the delete so the new row keeps the old
                ' appointment's data apart from the fields changed below.
                resposta = objDalAgenda.dbDelete(regAntigo)
                LastEventDescription = LastEventDescription & "Linhas excluídas: " & resposta.ToString & vbCrLf
                ' Exactly one deleted row is required. Any other count throws and the caller gets
                ' 0. LastEventDescription still holds the "Linhas excluídas" line, and no new row
                ' is inserted.
                If resposta = 1 Then
                    'Agora insere o novo registro
                    regNovo.CodAgendamento = 0
                    regNovo.Data = NovaData
                    regNovo.Hora = NovoHorario
                    regNovo.NomeAgenda = NovaAgenda
                    resposta = objDalAgenda.dbInsert(regNovo)
                    LastEventDescription = LastEventDescription & "Linhas inseridas: " & resposta.ToString
                Else
                    Throw New Exception("Não consegui realizar o reagendamento. Erro ao excluir agendamento antigo.")
                End If
            Else
                ' In this case resposta was never assigned, so the method returns 0.
                LastEventHadError = True
                LastEventDescription = "Agendamento não encontrado para reagendamento."
            End If
            cmd.Dispose()
            Return resposta

        Catch ex As Exception
            Debug.Print(ex.Message)
            Return 0
        End Try

    End Function

#End Region

#Region "Funções privadas desta classe"

    ''' <summary>
    ''' Loads one appointment by code. NomeAgenda is accepted with or without the "AGENDA_" prefix
    ''' and in any case: the name is upper-cased, every "AGENDA_" is removed, and the prefix is
    ''' added once, so "agenda_dra" and "DRA" both query AGENDA_DRA. Invalid arguments throw
    ''' ArgumentException. A null cmd returns Nothing and sets LastEventHadError. Query errors are
    ''' rethrown as a plain Exception carrying only the original message.
    ''' </summary>
    Public Shared Function getObjByCodAgendamento(CodAgendamento As Integer,
                                                  NomeAgenda As String,
                                                  cmd As BtrvCommand) As CALROLIA.Model.mdlAgendaMedica

        If CodAgendamento <= 0 Then
            Throw New ArgumentException("Parâmetro CODAGENDAMENTO não pode ser 0!")
        End If
        If Len(NomeAgenda) = 0 Then
            Throw New ArgumentException("Parâmetro NomeAgenda é obrigatório!")
        End If
        If Not NomeAgendaValido("AGENDA_" & NomeAgenda.ToUpper.Replace("AGENDA_", "")) Then
            Throw New ArgumentException("Nome de agenda inválido!")
        End If

        If cmd Is Nothing Then
            LastEventHadError = True
            LastEventDescription = "Parametro Btrvcommand chegou nulo"
            Return Nothing
        End If

        Try
            ' The code is an Integer, so it is inserted into the SQL without quotes.
            Dim sql As String = "SELECT top 1 * from AGENDA_" & NomeAgenda.ToUpper.Replace("AGENDA_", "") & " where CODAGENDAMENTO=" & CodAgendamento.ToString

            Dim objDal As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim reg As CALROLIA.Model.mdlAgendaMedica = objDal.dbSelectToModel(sql)

            Return reg

        Catch ex As Exception
            Debug.Print(ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Tenta achar o código de agendamento do OBJ passado.Funciona assim: obj.data, obj.hora e obj.nomepaciente compõem uma chave única. Com base nisso, vou buscar na agenda que está no objAgenda.nomeagenda!
    ''' </summary>
    ''' <param name="obj">É o objeto a ser procurado</param>
    ''' <param name="cmd">É o conector para a agenda</param>
    Private Shared Function getCodAgendamentoFromObjeto(obj As CALROLIA.Model.mdlAgendaMedica,
                                                        cmd As BtrvCommand) As Integer
        Dim respInteger As Integer
        Dim LastError As Integer
        Dim respStr As String
        ' NomeAgenda is trimmed and upper-cased, and only the patient name has its quotes doubled.
        ' Date, time and patient name together act as the key for finding the row just inserted.
        Dim sql As String = "select top 1 CODAGENDAMENTO from AGENDA_@NOMEAGENDA where data='@DATA' and hora='@HORA' and nomepaciente='@NOMEPACIENTE'"
        sql = sql.Replace("@NOMEAGENDA", obj.NomeAgenda.Trim.ToUpper)
        sql = sql.Replace("@DATA", obj.Data)
        sql = sql.Replace("@HORA", obj.Hora)
        sql = sql.Replace("@NOMEPACIENTE", If(obj.NomePaciente, "").Replace("'", "''"))
        cmd.CommandText = sql
        ' ExecuteScalar runs outside the Try, so a failing query raises to the caller. In
        ' ReservarHorario that exception is caught and returns False. With Option Strict Off the
        ' Object result is converted to String implicitly.
        respStr = cmd.ExecuteScalar

        Try
            ' LastError is read from the connection's table object only to enrich the debug line.
            ' Convert.ToInt32 returns 0 for a Nothing string, and a non-numeric string throws and
            ' also leads to 0.
            LastError = CType(cmd.Connection, BtrvConnection).SQL.Tables("AGENDA_" & obj.NomeAgenda.Trim.ToUpper).LastError
            respInteger = Convert.ToInt32(respStr)
            Return respInteger
        Catch ex As Exception
            Debug.Print("Erro " & LastError.ToString & ": " & ex.ToString)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest CodAgendamento plus one: a highest code of 41 gives 42. On an empty
    ''' table ExecuteScalar gives Nothing, Convert.ToInt32 turns that into 0, and the result is 1.
    ''' </summary>
    Private Shared Function getProximoCodAgendamento(nomeAgenda As String, cmd As BtrvCommand) As Integer

        Dim sql As String = "Select TOP 1 CODAGENDAMENTO FROM AGENDA_" & nomeAgenda.Replace("AGENDA_", "").ToUpper & " order by CODAGENDAMENTO desc"
        cmd.CommandText = sql
        Return Convert.ToInt32(cmd.ExecuteScalar) + 1

    End Function

    Private Shared Function SetUpdateModelAgendaMedica(ByVal reg As CALROLIA.Model.mdlAgendaMedica) As Boolean

    End Function

    ''' <summary>
    ''' Lists the agendas in LISTAAGENDA. TipoRetorno 0 returns the DataTable. Any other value
    ''' returns a String array of the trimmed first column, so with campos "NOMEAGENDA, X" only
    ''' NOMEAGENDA values appear. The return type is undeclared and therefore Object. The command is
    ''' always disposed in Finally, and errors are rethrown carrying only the message.
    ''' </summary>
    Friend Shared Function getTodasAgendas(Optional TipoRetorno As Integer = 0,
                                            Optional campos As String = "*")

        Dim cmd As New BtrvCommand("", conexao)
        Dim resp() As String

        Try

            Dim sql As String = "SELECT " & campos & " from LISTAAGENDA"

            Dim dal As New CALROLIA.DAL.dalAgendaMedica(cmd)
            Dim dt As DataTable = dal.dbSelectToDataTable(sql)

            If TipoRetorno = 0 Then
                Return dt
            End If

            ' The array starts empty so a result with no rows returns a zero-length array instead
            ' of Nothing.
            resp = {}
            Dim lista As New List(Of String)

            If dt IsNot Nothing And dt.Rows.Count > 0 Then

                For i As Integer = 0 To dt.Rows.Count - 1
                    lista.Add(dt.Rows(i)(0).ToString.Trim)
                Next

                resp = lista.ToArray

            End If

            LastEventDescription = "Linhas encontradas: " & resp.Length.ToString

            Return resp

        Catch ex As Exception
            Debug.Print(ex.Message)
            Throw New Exception(ex.Message)
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Exposes the shared _atualizarAgendasOnline flag for reading only. Nothing in this method
    ''' changes it.
    ''' </summary>
    Public Shared Function DeveRefrescarAgendasOnline() As Boolean
        Return _atualizarAgendasOnline
    End Function

    ''' <summary>
    ''' Removes a reservation only if the stored row with the same code still has the same patient
    ''' name, ignoring case. If another name now occupies that code, it returns True without
    ''' deleting, treating the reservation as already gone. It returns False when reg is Nothing,
    ''' the code is 0 or less, the row is missing, nothing was deleted, or an exception occurred.
    ''' </summary>
    Public Shared Function ExcluiReservaOrfa(reg As CALROLIA.Model.mdlAgendaMedica) As Boolean
        Dim resp As Boolean = False
        Dim cmd As BtrvCommand = Nothing
        Try
            If reg IsNot Nothing AndAlso reg.CodAgendamento > 0 Then
                cmd = New BtrvCommand("", conexao)
                Dim dal As New CALROLIA.DAL.dalAgendaMedica(cmd)
                Dim sql As String
                sql = "select * from AGENDA_@NOMEAGENDA where CodAgendamento=@CODAGEND"
                ' The agenda name is upper-cased and gets the "AGENDA_" prefix from the template.
                ' The code is inserted as a number.
                Dim objAgendaReserva As CALROLIA.Model.mdlAgendaMedica = dal.dbSelectToModel(sql.Replace("@NOMEAGENDA", reg.NomeAgenda.ToUpper).Replace("@CODAGEND", reg.CodAgendamento.ToString))
                If objAgendaReserva IsNot Nothing AndAlso objAgendaReserva.CodAgendamento = reg.CodAgendamento Then
                    If objAgendaReserva.CodAgendamento = reg.CodAgendamento AndAlso objAgendaReserva.NomePaciente.ToUpper = reg.NomePaciente.ToUpper Then
                        Dim countExclusao As Integer = dal.dbDelete(reg)
                        If countExclusao > 0 Then
                            resp = True
                        End If
                    ElseIf objAgendaReserva.CodAgendamento = reg.CodAgendamento AndAlso objAgendaReserva.NomePaciente <> reg.NomePaciente Then
                        Return True
                    End If
                End If
            End If

        Catch ex As Exception
            resp = False
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
        Return resp
    End Function

#End Region


#Region "Funções que nao estão sendo usadas mais"

    Private Shared Function getRandomInt32(Optional min As Integer = 1001, Optional max As Integer = 999999)
        Dim intrand As New Random()

        Return intrand.Next(min, max)
    End Function

#End Region

#Region "Registros de eventos"

    ''' <summary>
    ''' Writes a journal line for an appointment cancelled through the web. The line holds
    ''' tab-separated fields: the message, "SMS", the current date as dd/MM/yyyy, the current time
    ''' as HH:mm, "A", and the version text from the main form's label. The placeholders are filled
    ''' only after the whole line is built. The result is handed to utilArquivos.RegistraDiario.
    ''' </summary>
    Private Shared Sub RegistraDiarioExclusaoAgenda(objAgenda As CALROLIA.Model.mdlAgendaMedica)
        Dim Arquivo As String

        ' Grava no aquivo de texto itens em separador tab (Alt+009)

        ' Grava no arquivo
        Arquivo = "Desmarcado da agenda '@NOMEAGENDA paciente '@NOMEPACIENTE' marcado para @DTAGENDAMENTO as @HRAGENDAMENTO por 'Web'" & vbTab & "SMS" & vbTab & Now().ToString("dd/MM/yyyy") & vbTab & Now().ToString("HH:mm") & vbTab & "A" & vbTab & "DorreVex Versao " & Principal.formPrincipal.lbVersao.Text

        Arquivo = Arquivo.Replace("@NOMEAGENDA", objAgenda.NomeAgenda)
        Arquivo = Arquivo.Replace("@NOMEPACIENTE", objAgenda.NomePaciente)
        Arquivo = Arquivo.Replace("@DTAGENDAMENTO", objAgenda.Data)
        Arquivo = Arquivo.Replace("@HRAGENDAMENTO", objAgenda.Hora)

        utilArquivos.RegistraDiario(Arquivo)

    End Sub

    ''' <summary>
    ''' Uses the same tab-separated layout and placeholder filling as RegistraDiarioExclusaoAgenda,
    ''' but the message text records that the patient gave up the appointment.
    ''' </summary>
    Private Shared Sub RegistraDiarioDesistiuAgenda(objAgenda As CALROLIA.Model.mdlAgendaMedica)
        Dim Arquivo As String

        ' Grava no aquivo de texto itens em separador tab (Alt+009)

        ' Grava no arquivo
        Arquivo = "Desistiu de agendamento '@NOMEAGENDA paciente '@NOMEPACIENTE' marcado para @DTAGENDAMENTO as @HRAGENDAMENTO por 'Web'" & vbTab & "SMS" & vbTab & Now().ToString("dd/MM/yyyy") & vbTab & Now().ToString("HH:mm") & vbTab & "A" & vbTab & "DorreVex Versao " & Principal.formPrincipal.lbVersao.Text

        Arquivo = Arquivo.Replace("@NOMEAGENDA", objAgenda.NomeAgenda)
        Arquivo = Arquivo.Replace("@NOMEPACIENTE", objAgenda.NomePaciente)
        Arquivo = Arquivo.Replace("@DTAGENDAMENTO", objAgenda.Data)
        Arquivo = Arquivo.Replace("@HRAGENDAMENTO", objAgenda.Hora)

        utilArquivos.RegistraDiario(Arquivo)

    End Sub

    ''' <summary>
    ''' Handles dbAtendPac.CreateNewObject. The new ClasseORMAtendimentosPaciente instance is
    ''' returned to the event source through the ByRef parameter.
    ''' </summary>
    Private Shared Sub dbAtendPac_CreateNewObject(ByRef Obj As Object) Handles dbAtendPac.CreateNewObject
        Obj = New DoctorsOffice.Util.Orms.ClasseORMAtendimentosPaciente
    End Sub


#End Region

#Region "Funções originárias no Windows"

    ''' <summary>
    ''' Builds the free slots for up to 7 consecutive days. vetParametros(1) is the agenda name, and
    ''' (2) and (3) are the start and end dates. Each day runs GetAgendamentosDoDia,
    ''' GetConfiguracaoAgenda, GetTodosHorariosDeUmDia and MontaHorariosLivresAgenda in that order,
    ''' because each step needs the previous one's output. The result is returned as UTF-8 JSON
    ''' bytes. On failure the error message is returned as UTF-8 bytes instead, and
    ''' LastEventHadError is set.
    ''' </summary>
    Public Shared Function GetHorariosVaziosAgenda(vetParametros As String()) As Byte()
        ' Both thread cultures are set to BrCultureInfo before any parsing, so date conversions
        ' and the dtInicio.ToString keys use that culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Dim trace As String = ""
        Dim vt As String = vetParametros.ToString
        Dim origem As String = "cmdAgendaMedica.vb"
        Dim html As String
        Dim diaTmp As DateTime
        Dim colHorarios As New Collection
        Dim todosHorarios As List(Of String)


        Dim nomeAgenda As String = vetParametros(0)
        Dim Agenda As String = vetParametros(1)
        Dim DataInicio As String = vetParametros(2)
        Dim DataFinal As String = vetParametros(3)

        Dim DiffDias As Integer = 0
        Dim dtInicio As DateTime
        Dim dtFinal As DateTime

        Try
            ' Calcula numero de dias entre o inicio e o final
            If UString.DataInvertida(DataFinal) > UString.DataInvertida(DataInicio) Then
                DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse(UString.DataInvertida(DataInicio), dtInicio)
                DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse(UString.DataInvertida(DataFinal), dtFinal)
                DiffDias = (dtFinal - dtInicio).Days
                DiffDias += 1
                If DiffDias > 7 Then DiffDias = 7
                If DiffDias < 1 Then DiffDias = 1
            ElseIf UString.DataInvertida(DataFinal) = UString.DataInvertida(DataInicio) Then
                DiffDias = 1
            End If

            trace = "0200"
            ' dtInicio is parsed again here because the parse above only runs when the end date is
            ' later. Without this step, equal start and end dates would leave dtInicio unset.
            If DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse( _
                            UString.DataInvertida(DataInicio), dtInicio) = False Then
                LastEventDescription = "Erro ao tentar converter a data '" & DataInicio & "' em DateTime"
                LastEventHadError = True
                Return Text.Encoding.UTF8.GetBytes(LastEventDescription)
            End If

            ' Monta o Select 
            For d As Integer = 1 To DiffDias

                trace = "0205"
                Dim agendamentos As DataTable = cmdAgendaMedica.GetAgendamentosDoDia(Agenda, dtInicio)
                '---------------------------------------------------------
                trace = "0210"
                Dim configs As DataTable = cmdAgendaMedica.GetConfiguracaoAgenda(Agenda, dtInicio)

                trace = "0215"
                todosHorarios = cmdAgendaMedica.GetTodosHorariosDeUmDia(Agenda, dtInicio, configs)

                trace = "0220"
                ' Each day's free slots are keyed by dtInicio.ToString. Because dtInicio advances
                ' one day per pass, the keys never repeat, so Collection.Add does not hit a
                ' duplicate key.
                colHorarios.Add(cmdAgendaMedica.MontaHorariosLivresAgenda(agendamentos,
                                                                          configs,
                                                                          todosHorarios,
                                                                          dtInicio,
                                                                          "*"), dtInicio.ToString)
                dtInicio = dtInicio.AddDays(1)
            Next

            trace = "0230"
            Return Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(colHorarios))

        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return Text.Encoding.UTF8.GetBytes(ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Returns the full schedule of one day for agenda vetParametros(1) and date vetParametros(2).
    ''' It runs the same steps as GetHorariosVaziosAgenda, builds the table with
    ''' MontaAgendaCompleta, wraps it in a DataSet and serializes it with
    ''' utilWebService.DataSetToByteArray. A date that fails to parse, or any exception, returns the
    ''' error text as UTF-8 bytes and sets LastEventHadError.
    ''' </summary>
    Public Shared Function GetAgendaCompletaDia(vetParametros As String()) As Byte()
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Dim trace As String = ""
        Dim vt As String = vetParametros.ToString
        Dim origem As String = "cmdAgendaMedica.vb"
        Dim html As String
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim diaTmp As DateTime
        Dim todosHorarios As List(Of String)


        Dim nomeAgenda As String = vetParametros(0)
        Dim Agenda As String = vetParametros(1)
        Dim data As String = vetParametros(2)
        Dim tipoSaida As String = vetParametros(3)


        Try
            trace = "0200"
            ' Converte a string para DateTime
            If DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse(UString.DataInvertida(data), diaTmp) = False Then
                LastEventDescription = "Erro ao tentar converter a data '" & data & "' em DateTime"
                LastEventHadError = True
                Return Text.Encoding.UTF8.GetBytes(LastEventDescription)
            End If

            trace = "0205"
            Dim agendamentos As DataTable = cmdAgendaMedica.GetAgendamentosDoDia(Agenda, diaTmp)
            '---------------------------------------------------------
            trace = "0210"
            Dim configs As DataTable = cmdAgendaMedica.GetConfiguracaoAgenda(Agenda, diaTmp)

            trace = "0215"
            todosHorarios = cmdAgendaMedica.GetTodosHorariosDeUmDia(Agenda, diaTmp, configs)

            '---------------------------------------------------------

            trace = "0220"
            dt = cmdAgendaMedica.MontaAgendaCompleta(agendamentos, configs, todosHorarios, diaTmp, "*")

            trace = "0225"
            ds.Tables.Add(dt)

            trace = "0230"
            Return utilWebService.DataSetToByteArray(ds)

        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return Text.Encoding.UTF8.GetBytes(ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Returns the appointments of one day, each row carrying its agenda columns plus NomeConvenio.
    ''' The inner join with Convenio leaves out appointments whose Convenio value has no matching
    ''' CodConvenio. Errors are logged through utilLogs with the last trace step and the day, and
    ''' the empty DataTable is returned.
    ''' </summary>
    Public Shared Function GetAgendamentosDoDia(NomeAgenda As String,
                                                Dia As DateTime) As DataTable
        Dim vtDatas() As String
        Dim _auxData As String
        Dim _auxHora As String
        Dim codAgendamento As String
        Dim vtHorario() As String
        Dim vtNome() As String
        Dim vtConfig() As String
        Dim Resp As New DataTable
        Dim trace As String = ""

        Try
            Dim LOCALNOMEAGENDA As String = "AGENDA_" & NomeAgenda.ToUpper
            If Not NomeAgendaValido(LOCALNOMEAGENDA) Then
                Throw New ArgumentException("Nome de agenda inválido!")
            End If
            Dim LOCALWDATA As String = CStr(Dia)

            ' Despite its name, @DataInvertida@ is filled with Dia formatted as dd/MM/yyyy, so the
            ' Data column is matched in that text form.
            Dim templateSQL As String = "SELECT @NomeAgenda@.*, NomeConvenio FROM @NomeAgenda@ JOIN Convenio ON @NomeAgenda@.Convenio=Convenio.CodConvenio WHERE Data='@DataInvertida@' ORDER BY Data"
            trace = "0200"
            Dim Sql As String = templateSQL.Replace("@NomeAgenda@", LOCALNOMEAGENDA).Replace("@DataInvertida@", Dia.ToString("dd/MM/yyyy"))

            trace = "0205"
            ' executa o SQL
            Resp = DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL(Sql)

            Return Resp

        Catch ex As Exception
            utilLogs.EscreveLogErroAgendas("cdmAgendaMedica.vb", "GetAgendamentosDoDia()", NomeAgenda, trace, ex.Message, ex.ToString, "ParametroDia:" & Dia.ToShortDateString)
            Return Resp
        End Try

    End Function

    ''' <summary>
    ''' Returns the agenda's LISTAAGENDA configuration. When Dia is given and a special setting
    ''' exists for that date, the result is merged by ConverteConfigDiaEmConfigDeAgenda. Every
    ''' String cell is then trimmed and has "|" replaced by "&lt;PI&gt;", since the pipe serves as
    ''' an item separator elsewhere. The method returns Nothing when the final table has no rows.
    ''' </summary>
    Public Shared Function GetConfiguracaoAgenda(NomeAgenda As String,
                        Optional ByVal Dia As DateTime = #12:00:00 AM#) As DataTable
        Dim Resp As New DataTable
        Dim RespFinal As DataTable
        Dim numRepeticoes As Integer = 1
        Dim sql As String

        sql = "select * from LISTAAGENDA WHERE nomeagenda='" & NomeAgenda.ToUpper.Replace("'", "''") & "'"
        Resp = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(sql)

        ' The default #12:00:00 AM# is DateTime.MinValue, so passing that value explicitly also
        ' returns the base configuration without the special-day lookup.
        If Dia = #12:00:00 AM# Then
            'Não precisa ter a configuração extra. Retorna a configuração do dia "neutro"
            RespFinal = Resp
        Else
            ' Verifica se esta agenda tem algum Horario especial cadastrado para esta data
            Dim Resp_Especial As DataTable = GetConfiguracaoEspecialDoDia(NomeAgenda, Dia)

            If Resp_Especial IsNot Nothing AndAlso Resp_Especial.Rows.Count > 0 Then
                Dim num As Integer
                If Integer.TryParse(Resp_Especial.Rows(0)("NUMREPETICAOHORARIOS").ToString, num) Then
                    numRepeticoes = num
                End If
                Dim RespFinalConvert As New DataTable
                RespFinalConvert = cmdAgendaMedica.ConverteConfigDiaEmConfigDeAgenda(Resp_Especial, Resp)
                RespFinal = RespFinalConvert
            Else
                ' Caso contrário, devolve rora o Horário Especial
                RespFinal = Resp
            End If
        End If

        ' Modifica os caracteres especiais, que são usados para separar itens
        ' por caracteres dificeis de tratar. No caso há 2 caracteres que nao
        ' podem ser encontrados neste campo: -   | e => Pipe
        If RespFinal IsNot Nothing AndAlso RespFinal.Rows.Count > 0 Then
            Dim i, j As Integer
            Dim s As String
            Dim tipoTabela As System.Type
            For i = 0 To RespFinal.Rows.Count - 1
                For j = 0 To RespFinal.Columns.Count - 1 Step 1
                    tipoTabela = RespFinal.Columns(j).DataType
                    ' Only columns whose type name is "String" are rewritten. Numeric and date
                    ' columns keep their values untouched.
                    If tipoTabela.Name = "String" Then
                        s = RespFinal.Rows(i).Item(j).ToString.Trim
                        RespFinal.Rows(i).Item(j) = s.Replace("|", "<PI>")
                    End If
                Next
            Next
            Return RespFinal
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Looks up the special setting in CONFIGURAHORARIOAG for one agenda and day, matching PERIODO
    ''' as yyyyMMdd text. The query uses NomeAgenda as passed, not upper-cased, with quotes doubled.
    ''' Exceptions are swallowed, and a DataTable is always returned, possibly empty.
    ''' </summary>
    Public Shared Function GetConfiguracaoEspecialDoDia(NomeAgenda As String, Dia As DateTime) As DataTable
        Dim Resp As New DataTable

        Try
            Dim LOCALNOMEAGENDA As String = NomeAgenda.ToUpper
            Dim LOCALWDATA As String = Dia.ToString("yyyyMMdd")
            Dim Sql As String = "select * from CONFIGURAHORARIOAG where AGENDA='" & NomeAgenda.Replace("'", "''") & "' AND PERIODO='" & LOCALWDATA & "'"
            Resp = DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL(Sql)

        Catch ex As Exception
            Dim s As String = ex.ToString
            If Resp Is Nothing Then
                Resp = New DataTable
            End If
        End Try

        Return Resp

    End Function

#End Region

End Class
End Namespace
