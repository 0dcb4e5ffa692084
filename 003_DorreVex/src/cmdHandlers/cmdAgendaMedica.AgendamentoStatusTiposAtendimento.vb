' Books, confirms and changes the status of appointments held in per-agenda tables named
' AGENDA_<name>, and keeps the matching visit-type link rows in AtendimentoPaciente in step.
' AbreArquivos and FechaArquivos bracket the shared dbAtendimentoPaciente accessor, which
' AtualizarTiposAtendimentoAgendamento uses to delete and reinsert the links. AtendPacDelete and
' AtendPacInsert work through a separate dbAtendPac accessor. The status routines share one
' sequence: load the row by a sanitized table name, change fields, call dbUpdate, record the
' change through utilArquivos.dbRegistraAlteracaoAgenda, and post a
' "Tipo=...;NomeAgenda=...;Agendamento=..." message to "#AGENDA". Results go back as "sucesso;..."
' or "erro;..." strings, or as a DataSet for the SMS confirmation.
Imports ZenleTro
Imports PribeVio
Imports DorreVex.CALROLIA.Model
Imports DorreVex.CALROLIA.DAL
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Utils


Namespace cmdHandlers
Partial Public Class cmdAgendaMedica

   ''' <summary>
   ''' Supplies a fresh ClasseORMAtendimentosPaciente whenever the shared accessor raises
   ''' CreateNewObject. The For Each in AtualizarTiposAtendimentoAgendamento casts every item it
   ''' gets back to this type.
   ''' </summary>
   Private Shared Sub dbAtendimentoPaciente_CreateNewObject(ByRef Obj As Object) Handles dbAtendimentoPaciente.CreateNewObject
      Obj = New ClasseORMAtendimentosPaciente
   End Sub

   ''' <summary>
   ''' Creates the shared accessor on first use and sets the shared DataBasePath to the public data
   ''' directory. It then runs Init for the AtendimentoPaciente table as a server database. It
   ''' returns False only when Init fails. DataBasePath is shared by all ClasseDataAccess instances,
   ''' so AtendPacInsert and AtendPacDelete, which point it at DiretorioSistema\DADOS, change it for
   ''' this accessor too.
   ''' </summary>
   Private Shared Function AbreArquivos() As Boolean
      If dbAtendimentoPaciente Is Nothing Then dbAtendimentoPaciente = New ClasseDataAccess
      ClasseDataAccess.DataBasePath = DiretorioDadosPublico
      If dbAtendimentoPaciente.Init(TabelasDoctors.enumTabelasDoctors.kAtendimentoPaciente, ClasseDataAccess.enumDataBaseType.kDataBaseServidor, Nothing) = False Then
         Return False
      End If
      ' Opens the table only when a table object exists and is closed, so repeated calls leave an
      ' already open table as it is.
      If dbAtendimentoPaciente.Table IsNot Nothing Then
         If dbAtendimentoPaciente.Table.IsOpen = False Then
            dbAtendimentoPaciente.Table.Open("", BtrvTable.eOpenMode.Normal)
         End If
      End If
      Return True

   End Function

   ''' <summary>
   ''' Closes the shared table when it is open and swallows any exception. The accessor object
   ''' itself is kept, so the next AbreArquivos call reuses it.
   ''' </summary>
   Private Shared Sub FechaArquivos()
      Try
         If dbAtendimentoPaciente IsNot Nothing Then
            If dbAtendimentoPaciente.Table IsNot Nothing Then
               If dbAtendimentoPaciente.Table.IsOpen = True Then
                  dbAtendimentoPaciente.Table.Close()
               End If
            End If
         End If
      Catch ex As Exception
      End Try
   End Sub


#Region "Atualiza tabela de atendimentos com informacao dos tipos de atendimentos"

   ''' <summary>
   ''' Replaces the visit-type links of one appointment. It first deletes every TIPOVINCULO 'A' row
   ''' for this MEDICO and CODITEMVINCULO, then inserts one row for each TipoAtendimento whose name
   ''' appears in Tipos. It returns False when the files cannot be opened, when any delete or insert
   ''' fails, or on an exception. A failed delete still lets the inserts run.
   ''' </summary>
   Private Shared Function AtualizarTiposAtendimentoAgendamento(CodAgendamento As String, NomeAgenda As String, CodPaciente As Integer, CodConvenio As Integer, Data As String, Tipos As String) As Boolean
      '*************************************************************************************************************
      '' atualiza os tipos de atendimento deste agendamento no vinculo de atendimentos
      '*************************************************************************************************************
      Dim retorno As Boolean
      Dim DtTipos As New DataTable

      ' Builds an OR filter from the comma-separated names, trimming each one and doubling its
      ' quotes. For example, "Consulta, Exame" becomes "TipoAtendimento='Consulta' or
      ' TipoAtendimento='Exame'". A single name takes the Else branch.
      Dim f1 As String = ""
      If Tipos.Contains(",") Then
         Dim ListaTipos As String() = Tipos.Split(",")
         For Each parte In ListaTipos
            If f1 = "" Then
               f1 = "TipoAtendimento='" + parte.Trim.Replace("'", "''") + "'"
            Else
               f1 = f1 + " or TipoAtendimento='" + parte.Trim.Replace("'", "''") + "'"
            End If
         Next
      Else
         f1 = "TipoAtendimento='" + Tipos.Trim.Replace("'", "''") + "'"
      End If

      ' Runs before the Try, so an exception from this lookup reaches the caller instead of
      ' becoming False.
      DtTipos = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select CodTipoAtendimento from TipoAtendimento WHERE " & f1)

      Try
         ' When opening fails, Exit Try leaves retorno at its default of False.
         If AbreArquivos() = False Then Exit Try
         retorno = True
         '' apaga antes os atendimentos agendados que estao como tipo 'A' p/ este agendamento
         Dim ListaApagar As New Collection
         ' Integer.Parse throws on a non-numeric CodAgendamento, and the Catch turns that into
         ' False. The remaining GetByFilter arguments are passed as they stand.
         If dbAtendimentoPaciente.GetByFilter(ListaApagar, True, 0, "*", "TIPOVINCULO = 'A' AND MEDICO='" & Replace(NomeAgenda, "'", "''") & "' AND CODITEMVINCULO = " & Integer.Parse(CodAgendamento), "", 4) Then
            For Each RegPaciente As ClasseORMAtendimentosPaciente In ListaApagar
               If dbAtendimentoPaciente.Delete(RegPaciente) = False Then
                  retorno = False

               End If
            Next
         Else
         End If

         ' One record object is filled per lookup row and then replaced by a new instance, so each
         ' Insert gets its own object. CodAtendPaciente is reset to 0 every time.
         Dim ClassePac As New ClasseORMAtendimentosPaciente
         For Each dr As DataRow In DtTipos.Rows
            ClassePac.CodAtendPaciente = 0
            ClassePac.TipoVinculo = "A"
            ClassePac.CodItemVinculo = Integer.Parse(CodAgendamento)
            ClassePac.CodTipoAtendimento = Integer.Parse(dr.Item("CodTipoAtendimento").ToString)
            ClassePac.CodPaciente = CodPaciente
            ClassePac.CodConvenio = CodConvenio

            ' A date containing "/" is converted with UString.DataInvertida. Any other string is
            ' stored unchanged.
            If Data.Contains("/") Then
               ClassePac.DataAtendimento = UString.DataInvertida(Data)
            Else
               ClassePac.DataAtendimento = Data
            End If
            ' The inserted rows carry the agenda name in uppercase.
            ClassePac.Medico = NomeAgenda.ToUpper
            If dbAtendimentoPaciente.Insert(ClassePac) = False Then
               retorno = False

            End If
            ClassePac = New ClasseORMAtendimentosPaciente
         Next
         ' Closes the table after all inserts. A later AbreArquivos call reopens it.
         FechaArquivos()
      Catch ex As Exception
         retorno = False
      End Try
      Return retorno
   End Function

#End Region

#Region "AtualizaStatusAgendamento"
   ''' <summary>
   ''' Books a slot from the positional parametros array. Index 0 is the user, 2 the agenda, 3 the
   ''' date, 4 the hour, 6 the patient name, 7 and 8 the phones, 9 the e-mail, 11 the convênio, 12
   ''' the appointment code, 13 the patient code, 14 the comma-separated visit types, 15 the note
   ''' and 16 the change list. A non-numeric code makes Convert.ToInt32 throw, which returns
   ''' "erro;Erro ao salvar agendamento ...".
   ''' </summary>
   Private Shared Function EfetuarAgendamento(parametros() As String) As String
      Dim Retorno As String = ""
      Try
         ' TemFicha is -1 when CodPaciente is above 0, otherwise 0. Tipo stores the types with "/"
         ' in place of commas, so "Consulta,Exame" becomes "Consulta/Exame", while the comma form
         ' in parametros(14) goes to AtualizarTiposAtendimentoAgendamento. HoraMarcacao joins the
         ' hour and minute into a value such as "14:05".
         Dim RegAgendamento As New mdlAgendaMedica With {
            .CodAgendamento = Convert.ToInt32(parametros(12)),
            .CodPaciente = Convert.ToInt32(parametros(13)),
            .Convenio = Convert.ToInt32(parametros(11)),
            .Data = parametros(3),
            .Email = parametros(9),
            .Hora = parametros(4),
            .DtMarcacao = Date.Now.ToString("dd/MM/yyyy"),
            .HoraMarcacao = Date.Now.ToString("HH") & ":" & Date.Now.ToString("mm"),
            .NomeAgenda = parametros(2),
            .NomePaciente = parametros(6).ToUpper(),
            .Observacao = parametros(15),
            .Telefone = parametros(7),
            .Telefone2 = parametros(8),
            .TemFicha = IIf(.CodPaciente > 0, -1, 0),
            .Tipo = parametros(14).Replace(",", "/"),
            .UsrMarcacao = parametros(0)
         }
         ' AgendarHorario writes its message into Retorno. On failure that message gets the
         ' "erro;" prefix. On success the visit-type links are rewritten, and the success text
         ' does not depend on their Boolean result.
         If AgendarHorario(RegAgendamento, Retorno) Then
            ' Atualiza Tipos Atendimentos na tabela de atendimentos
            AtualizarTiposAtendimentoAgendamento(RegAgendamento.CodAgendamento.ToString, RegAgendamento.NomeAgenda, RegAgendamento.CodPaciente, Integer.Parse(CStr(RegAgendamento.Convenio)), RegAgendamento.Data, parametros(14).ToString)

            Dim strRetorno As String = ""
            ' Records the change for this agenda, date and hour, and sets the shared
            ' _atualizarAgendasOnline flag so the online agendas are refreshed.
            utilArquivos.dbRegistraAlteracaoAgenda(RegAgendamento.NomeAgenda, RegAgendamento.Data, RegAgendamento.Hora)
            _atualizarAgendasOnline = True
            Retorno = "sucesso;Horario agendado com sucesso"

            ' The key is the trimmed uppercase agenda name, an underscore and the code. For agenda
            ' " sala1" and code 42 it is "SALA1_42". Removing it drops the pending reservation
            ' once the booking is saved.
            Dim Chave As String = RegAgendamento.NomeAgenda.ToUpper.Trim + "_" + RegAgendamento.CodAgendamento.ToString
            If Principal.listReservas IsNot Nothing Then
               If Principal.listReservas.ContainsKey(Chave) Then
                  Principal.listReservas.Remove(Chave)
               End If
            End If
            ''' Inclusao 15/08/2018 para registrar no Diario alteracao via WEB na tabela DIARIO:
            Dim ParamObservacao As String = parametros(16)
            ' Scans parametros(16) split on ";" and takes the first segment containing
            ' "HouveAlteracao". It keeps the text after its first "-", which is split on "|". Each
            ' non-empty field becomes one tab-separated diary line: the field, the user, the date,
            ' the time, "A" and a fixed label. For example, "x;HouveAlteracao-Hora|Data" writes
            ' lines for "Hora" and "Data".
            Dim LinhaRegistro As String = ""

            If ParamObservacao <> "" Then
               If ParamObservacao.Contains("HouveAlteracao") Then
                  Dim PartesObservacao() As String = ParamObservacao.Split(";")
                  For i As Integer = 0 To PartesObservacao.Length - 1
                     If PartesObservacao(i) <> "" Then
                        If PartesObservacao(i).Contains("HouveAlteracao") Then
                           ' A segment without "-" makes Split("-")(1) throw. The outer Catch then
                           ' returns "erro;Erro ao salvar agendamento ...", although the booking
                           ' is already stored.
                           Dim ParteCorreta As String = PartesObservacao(i).Split("-")(1)
                           Dim ListaCampos As String() = ParteCorreta.Split("|")
                           If ListaCampos.Length > 0 Then
                              For x As Integer = 0 To ListaCampos.Length - 1
                                 If ListaCampos(x) <> "" Then
                                    LinhaRegistro = ListaCampos(x) + vbTab + parametros(0).ToString + vbTab + Now.ToString("dd/MM/yyyy") + vbTab + Now.ToString("HH:mm") + vbTab + "A" + vbTab + "DorreVex Versao 4.10"
                                    utilArquivos.RegistraDiario(LinhaRegistro)
                                 End If
                              Next
                           End If
                           ' Only the first HouveAlteracao segment is processed.
                           Exit For
                        End If
                     End If
                  Next
               End If
            End If

            ' Fim 15/08/2018

         Else
            Retorno = "erro;" & Retorno
         End If

      Catch ex As Exception
         Retorno = "erro;Erro ao salvar agendamento " + ex.Message
      End Try
      Return Retorno
   End Function

   ''' <summary>
   ''' Deletes an appointment's visit-type links with direct SQL. It checks first that a matching
   ''' row exists, then issues the delete. It returns True only when the delete reports affected
   ''' rows. When no row matches, the query yields Nothing, or an exception is caught, control
   ''' reaches End Function, and the Boolean function returns its default of False.
   ''' </summary>
   Private Shared Function AtendPacDelete(NomeAgenda As String, CodAgendamento As Integer) As Boolean
      ''' Removido conexao NoServidor pois esta query so se aplica em bancos SQLEXPRESS ou SQl SERVER
      dbAtendPac = New ClasseDataAccess
      ClasseDataAccess.DataBasePath = Principal.DiretorioSistema + "\DADOS"

      Try
         ' Verifica se registro existe p/ ser ecluido
         Dim query As String = "select top 1 * from AtendimentoPaciente where TIPOVINCULO='A' AND MEDICO='@NOMEAGENDA' AND CODITEMVINCULO=@CODAGENDAMENTO"
         ' The placeholders are replaced as plain text, with quotes in the name doubled. For code
         ' 42 the condition reads CODITEMVINCULO=42.
         query = query.Replace("@NOMEAGENDA", Replace(NomeAgenda, "'", "''")).Replace("@CODAGENDAMENTO", CodAgendamento.ToString)
         Dim dt As DataTable = dalGenerics.getDataTableFromSQL(query)
         If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
               query = "delete from AtendimentoPaciente where TIPOVINCULO='A' AND MEDICO='@NOMEAGENDA' AND CODITEMVINCULO=@CODAGENDAMENTO"
               ' The delete matches the uppercase form of the name, the form that
               ' AtualizarTiposAtendimentoAgendamento stores.
               query = query.Replace("@NOMEAGENDA", NomeAgenda.ToUpper.Replace("'", "''")).Replace("@CODAGENDAMENTO", CodAgendamento.ToString)
               Dim retorno As Integer = dalGenerics.DeleteFromSQL(query)
               If retorno > 0 Then
                  Return True
               Else
                  Return False
               End If
            End If
         End If
      Catch ex As Exception
      Finally
         ' The Finally block runs on every Return path, so CloseTable is always called on the new
         ' accessor.
         If dbAtendPac IsNot Nothing Then
            dbAtendPac.CloseTable()
         End If
      End Try

   End Function

   ''' <summary>
   ''' Inserts one link row for an appointment. It maps the web visit-type code through
   ''' Principal.getTipoAtendimentoByTipoWeb, dates the row today as an eight-digit yyyyMMdd string,
   ''' and stores the agenda name as given. It returns the result of Insert, or False when Init
   ''' fails or an exception occurs, for example when the lookup returns Nothing.
   ''' </summary>
   Private Shared Function AtendPacInsert(regAgenda As mdlAgendaMedica, codTipoAtendimentoWeb As Integer, codConvenio As Integer, isPaciente As Boolean, Optional msgErro As String = "") As Boolean
      Dim RegAtend As New ClasseORMAtendimentosPaciente
      Dim RegTipoAtend As New ClasseORMTipoAtendimento

      dbAtendPac = New ClasseDataAccess
      ClasseDataAccess.DataBasePath = Principal.DiretorioSistema + "\DADOS"

      Try
         RegTipoAtend = Principal.getTipoAtendimentoByTipoWeb(codTipoAtendimentoWeb)

         RegAtend.CodAtendPaciente = 0
         RegAtend.TipoVinculo = "A"
         RegAtend.CodItemVinculo = regAgenda.CodAgendamento
         RegAtend.CodTipoAtendimento = RegTipoAtend.CodTipoAtendimento
         RegAtend.CodPaciente = regAgenda.CodPaciente
         RegAtend.DataAtendimento = Now.ToString("yyyyMMdd")
         RegAtend.CodConvenio = codConvenio
         RegAtend.Medico = regAgenda.NomeAgenda

         ' Init is called only after the record is built, and the Finally block closes the table
         ' whichever way the method returns.
         If dbAtendPac.Init(TabelasDoctors.enumTabelasDoctors.kAtendimentoPaciente, ClasseDataAccess.enumDataBaseType.kDataBaseServidor, Nothing) = True Then
            Return dbAtendPac.Insert(RegAtend)
         Else
            Return False
         End If

      Catch ex As Exception
         Return False
      Finally
         If dbAtendPac IsNot Nothing Then
            dbAtendPac.CloseTable()
         End If
      End Try
   End Function

   ''' <summary>
   ''' Sets Efetivada to NovoStatus on one appointment, prepends a desistance note, saves the row,
   ''' records the change and posts a "Tipo=Cancelamento" message. A ParamOrigem of "RESPOSTASMS",
   ''' in any case and with spaces trimmed, marks a patient reply. Such a reply is refused when
   ''' PacienteConfirmado is already filled, and after saving it may trigger a reply SMS.
   ''' </summary>
   Private Shared Function SetAlteraStatusAgendamento(nomeAgenda As String, codAgend As Integer, NovoStatus As String, Optional ParamOrigem As String = "") As String
      Dim DsRetorno As New DataSet
      Dim HoraBR As String = Now.ToString("dd/MM/yyyy")
      Dim HoraLocal As String = Now.ToString("HH:mm")

      Dim FoiResposta As Boolean = IIf(ParamOrigem.ToUpper.Trim = "RESPOSTASMS", True, False)

      Try
         Dim dal As New dalAgendaMedica(cmd)
         Dim RegAgenda As mdlAgendaMedica
         Dim CodParam As Integer = 0

         ' The table name keeps only the letters, digits and underscores of the uppercase agenda
         ' name, so "sala 1-b" reads from AGENDA_SALA1B. The row is accepted only when its
         ' CodAgendamento equals the requested code.
         Dim SQL As String = "select * from AGENDA_" & New String(nomeAgenda.ToUpper.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c).ToArray) & " where CodAgendamento=" + codAgend.ToString
         RegAgenda = dal.dbSelectToModel(SQL)

         If RegAgenda IsNot Nothing AndAlso RegAgenda.CodAgendamento = codAgend Then
            If FoiResposta Then
               If RegAgenda.PacienteConfirmado.ToUpper.Trim <> "" Then
                  Return "erro;Agendamento ja foi confirmado/cancelado."
               End If
            End If
            ' The trimmed uppercase name is written back into the model, and the update, change
            ' record and message all use this form.
            RegAgenda.NomeAgenda = nomeAgenda.Trim.ToUpper
            RegAgenda.Efetivada = NovoStatus

            RegAgenda.DtUltimaAlteracao = HoraBR
            RegAgenda.HoraUltimaAlteracao = HoraLocal

            ' The note is prepended only when "Desistiu" is absent, so repeated calls do not stack
            ' it. There is no separator before the old text.
            If RegAgenda.Observacao.Trim.Contains("Desistiu") = False Then
               RegAgenda.Observacao = "(Desistiu via Link de confirmação em " & Now.ToString("dd/MM") & " às " & Now.ToString("HH:mm") & ")" & RegAgenda.Observacao
            End If

            ' dbUpdate's result is used as a Boolean here, so any nonzero value counts as success.
            If dal.dbUpdate(RegAgenda) Then
               ' The reply SMS, the diary entry and the change record sit in their own Try, so a
               ' failure there still lets the message be posted and success be returned.
               Try
                  If FoiResposta Then
                     If DeveEnviarSMSRespostaDaResposta(RegAgenda.NomeAgenda.ToUpper) Then
                        EnviarSMSRespostaDaResposta(RegAgenda, False)
                     End If
                  End If
                  '******************************************************************************************************************************************
                  '************************************* REGISTRA DIARIO ************************************************************************************
                  '******************************************************************************************************************************************
                  RegistraDiarioDesistiuAgenda(RegAgenda)
                  utilArquivos.dbRegistraAlteracaoAgenda(RegAgenda.NomeAgenda, RegAgenda.Data, RegAgenda.Hora)
               Catch ex As Exception

               End Try

               '******************************************************************************************************************************************
               '************************************* INSERE MENSAGEM PARA AGENDA************************************************************************
               '******************************************************************************************************************************************
               Try
                  ' EstacaoOrigem is assigned twice, and the later agenda name is the value
                  ' stored. The message text comes out as, for example,
                  ' "Tipo=Cancelamento;NomeAgenda=SALA1;Agendamento=42".
                  Dim newMsgCancelamento As New ClasseORMMensagens
                  With newMsgCancelamento
                     .DataEnvio = Now.ToString("yyyyMMdd")
                     .DataMensagem = Now.ToString("yyyyMMdd")
                     .Urgente = "N"
                     .ValidaSomenteHoje = "N"
                     .ReceberRecibo = "N"
                     .EstacaoOrigem = "DORREVEX"
                     .Destino = "#AGENDA"
                     .TipoDestino = "U"
                     .Origem = "DORREVEX"
                     .Lida = "N"
                     .EstacaoOrigem = RegAgenda.NomeAgenda
                     .HoraEnvio = Now.ToString("HH:mm")
                     .HoraMensagem = Now.ToString("HH:mm")
                     .Mensagem = "Tipo=Cancelamento" & ";NomeAgenda=" & RegAgenda.NomeAgenda & ";Agendamento=" & RegAgenda.CodAgendamento.ToString
                  End With
                  cmdMensagens.InsertMensagem(newMsgCancelamento)
               Catch ex As Exception

               End Try

               Return "sucesso;Registro alterado com sucesso"
            Else
               Return "erro;Não foi possível atualizar os dados do agendamento"
            End If
         Else
            Return "erro;Não foi possível obter os dados do agendamento"
         End If
      Catch ex As Exception
         Return "erro;" & ex.Message
      End Try
   End Function

   ''' <summary>
   ''' A patient's answer from another channel (e.g. Meta's buttons): the appointment gets
   ''' NovoStatus in Efetivada, the note Observacao before its old text, and Origem as who
   ''' answered, with the date and time; with InsereMensagem the desk gets a Confirmacao ("C") or
   ''' Cancelamento message. Results are "sucesso;..." or "erro;...".
   ''' </summary>
   Public Shared Function SetAlteraStatusAgendamento_EX(nomeAgenda As String, codAgend As Integer, NovoStatus As String, Observacao As String, InsereMensagem As Boolean, Origem As String) As String
      Try
         Dim dal As New dalAgendaMedica(cmd)
         ' Uses the same sanitizing of the table name as SetAlteraStatusAgendamento, with no check
         ' of whether the appointment was already answered.
         Dim SQL As String = "select * from AGENDA_" & New String(nomeAgenda.ToUpper.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c).ToArray) & " where CodAgendamento=" + codAgend.ToString
         Dim RegAgenda As mdlAgendaMedica = dal.dbSelectToModel(SQL)
         If RegAgenda Is Nothing OrElse RegAgenda.CodAgendamento <> codAgend Then Return "erro;Não foi possível obter os dados do agendamento"

         RegAgenda.NomeAgenda = nomeAgenda.Trim.ToUpper
         RegAgenda.Efetivada = NovoStatus
         ' Origem is stored as the confirming user. The confirmation date and time also become the
         ' last-change date and time, so they always match.
         RegAgenda.UsrConfirmacao = Origem
         RegAgenda.DtConfirmacao = Now.ToString("dd/MM/yyyy")
         RegAgenda.HoraConfirmacao = Now.ToString("HH:mm")
         RegAgenda.DtUltimaAlteracao = RegAgenda.DtConfirmacao
         RegAgenda.HoraUltimaAlteracao = RegAgenda.HoraConfirmacao
         ' The caller's text is prepended without a separator, so it must carry its own spacing.
         RegAgenda.Observacao = Observacao & RegAgenda.Observacao
         ' A zero or negative result from dbUpdate stops here, before any change is recorded or
         ' any message is posted.
         If dal.dbUpdate(RegAgenda) <= 0 Then Return "erro;Não foi possível atualizar os dados do agendamento"

         utilArquivos.dbRegistraAlteracaoAgenda(RegAgenda.NomeAgenda, RegAgenda.Data, RegAgenda.Hora)
         If InsereMensagem Then
            Dim Msg As New ClasseORMMensagens
            With Msg
               .DataEnvio = Now.ToString("yyyyMMdd")
               .DataMensagem = Now.ToString("yyyyMMdd")
               .Urgente = "N"
               .ValidaSomenteHoje = "N"
               .ReceberRecibo = "N"
               .EstacaoOrigem = RegAgenda.NomeAgenda
               .Destino = "#AGENDA"
               .TipoDestino = "U"
               .Origem = "DORREVEX"
               .Lida = "N"
               .HoraEnvio = Now.ToString("HH:mm")
               .HoraMensagem = Now.ToString("HH:mm")
               ' Only the status "C" produces a Confirmacao message. Every other status produces
               ' Cancelamento.
               .Mensagem = "Tipo=" & IIf(NovoStatus = "C", "Confirmacao", "Cancelamento") & ";NomeAgenda=" & RegAgenda.NomeAgenda & ";Agendamento=" & RegAgenda.CodAgendamento.ToString
            End With
            cmdMensagens.InsertMensagem(Msg)
         End If
         Return "sucesso;Registro alterado com sucesso"
      Catch ex As Exception
         Return "erro;" & ex.Message
      End Try
   End Function

   ''' <summary>
   ''' The web visit-type code (TipoAtendimento.Tipo: 1 consulta, 3 retorno) of an appointment's
   ''' Tipo, which holds its CodTipoAtendimento. A Tipo that is no number, like "R", or a code
   ''' not in the table gives 0.
   ''' </summary>
   Public Shared Function GetCodigoTipoAtendimentosWeb(Tipo As String) As Integer
      ' IsNumeric is checked before CInt, so a Tipo such as "R" returns 0 instead of throwing.
      If Not IsNumeric(Tipo) Then Return 0
      ' listaTiposAtendimentos is a shared cache filled on first use. Later calls reuse it without
      ' querying again.
      If listaTiposAtendimentos Is Nothing OrElse listaTiposAtendimentos.Count = 0 Then
         Dim dt As DataTable = dalGenerics.getDataTableFromSQL("select * from TipoAtendimento")
         If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then listaTiposAtendimentos = New ClasseORMTipoAtendimento().ConverteDataTableToList(dt)
      End If
      For Each tp As ClasseORMTipoAtendimento In listaTiposAtendimentos
         ' The first entry whose CodTipoAtendimento matches wins, and its Tipo value is returned.
         If tp.CodTipoAtendimento = CInt(Tipo) Then Return tp.Tipo
      Next
      Return 0
   End Function
#End Region

#Region "Set Confirma Agendamento SMS"
   ''' <summary>
   ''' Confirms an appointment answered by link or SMS. It sets PacienteConfirmado to "S",
   ''' UsrConfirmacao to "SMS" whatever Origem holds, and stamps the confirmation and change times.
   ''' After saving, it records the change, posts a Confirmacao message and may send a reply SMS. It
   ''' returns a DataSet holding the reread row plus a NOMEMEDICO column. Errors use "erro:" with a
   ''' colon, through utilGeral.CriaDataSetRetorno.
   ''' </summary>
   Private Shared Function SetConfirmaAgendamentoSMS(AgendaNome As String, CodAgendamento As Integer, Origem As String) As DataSet
      Dim DsRetorno As New DataSet
      Dim HoraBR As String = Now.ToString("dd/MM/yyyy")
      Dim HoraLocal As String = Now.ToString("HH:mm")
      Dim dtPaciente As New DataTable
      Dim dtMedico As New DataTable


      Dim FoiResposta As Boolean = IIf(Origem.ToUpper.Trim = "RESPOSTASMS", True, False)

      Try
         Dim dal As New dalAgendaMedica(cmd)
         Dim RegAgenda As mdlAgendaMedica
         Dim CodParam As Integer = 0

         Dim SQL As String = "select * from AGENDA_" & New String(AgendaNome.ToUpper.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c).ToArray) & " where CodAgendamento=" + CodAgendamento.ToString
         RegAgenda = dal.dbSelectToModel(SQL)
         If RegAgenda IsNot Nothing AndAlso RegAgenda.CodAgendamento = CodAgendamento Then
            If FoiResposta Then
               If RegAgenda.PacienteConfirmado.ToUpper.Trim <> "" Then
                  Return utilGeral.CriaDataSetRetorno("erro:Agendamento ja foi confirmado/cancelado.")
               End If
            End If
            RegAgenda.NomeAgenda = AgendaNome.ToUpper.Trim
            RegAgenda.PacienteConfirmado = "S"
            RegAgenda.UsrConfirmacao = "SMS"
            RegAgenda.DtConfirmacao = HoraBR
            RegAgenda.HoraConfirmacao = HoraLocal

            RegAgenda.DtUltimaAlteracao = HoraBR
            RegAgenda.HoraUltimaAlteracao = HoraLocal

            ' The note is added once only, and never after a cancel note. It follows existing text
            ' after a space, or stands alone when the field is blank.
            If RegAgenda.Observacao.Trim.Contains("Confirmado") = False AndAlso RegAgenda.Observacao.Trim.Contains("Cancelado") = False Then
               If RegAgenda.Observacao.Trim.Length > 0 Then
                  RegAgenda.Observacao = RegAgenda.Observacao + " (Confirmado via Link de confirmação em " & Now.ToString("dd/MM") & " às " & Now.ToString("HH:mm") & ")"
               Else
                  RegAgenda.Observacao = "(Confirmado via Link de confirmação em " & Now.ToString("dd/MM") & " às " & Now.ToString("HH:mm") & ")"
               End If
            End If

            ' Only a positive dbUpdate result counts as a confirmed save.
            If dal.dbUpdate(RegAgenda) > 0 Then
               '************************************************************************************************************************x
               '' Registra alteracao
               utilArquivos.dbRegistraAlteracaoAgenda(RegAgenda.NomeAgenda, RegAgenda.Data, RegAgenda.Hora)
               '************************************************************************************************************************x
               '' Insere msg
               Try
                  Dim MsgConfirmacao As New ClasseORMMensagens
                  With MsgConfirmacao
                     .DataEnvio = Now.ToString("yyyyMMdd")
                     .DataMensagem = Now.ToString("yyyyMMdd")
                     .Urgente = "N"
                     .ValidaSomenteHoje = "N"
                     .ReceberRecibo = "N"
                     .EstacaoOrigem = "DORREVEX"
                     .Destino = "#AGENDA"
                     .TipoDestino = "U"
                     .Origem = "DORREVEX"
                     .Lida = "N"
                     .HoraEnvio = Now.ToString("HH:mm")
                     .HoraMensagem = Now.ToString("HH:mm")
                     .Mensagem = "Tipo=Confirmacao" & ";NomeAgenda=" & RegAgenda.NomeAgenda & ";Agendamento=" & RegAgenda.CodAgendamento.ToString
                  End With
                  cmdMensagens.InsertMensagem(MsgConfirmacao)
               Catch ex As Exception
               End Try
               '' ENVIAR SMS SE FOR AGENDA PRO, FIM

               If FoiResposta Then
                  If DeveEnviarSMSRespostaDaResposta(RegAgenda.NomeAgenda.ToUpper) Then
                     EnviarSMSRespostaDaResposta(RegAgenda, True)
                  End If
               End If
               ' Rereads the appointment with the same SQL, so the returned row shows the values
               ' just saved.
               dtMedico = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from medico")
               dtPaciente = dal.dbSelectToDataTable(SQL)
               If dtPaciente IsNot Nothing AndAlso dtPaciente.Rows.Count > 0 Then
                  '' limpar \n da observacao do paciente p/ evitar erro na hora de incluir como excel
                  Try
                     ' Only line feeds are turned into spaces, and only in the first row. Any
                     ' error, such as a missing column, is ignored.
                     Dim Obs As String = dtPaciente.Rows(0).Item("Observacao").ToString
                     dtPaciente.Rows(0).Item("Observacao") = Obs.Replace(vbLf, " ")
                  Catch ex As Exception

                  End Try

                  ' Matches medico.CODIGO against the agenda name without regard to case and
                  ' copies the first matching NOME. With no match, NOMEMEDICO stays empty.
                  dtPaciente.Columns.Add("NOMEMEDICO", Type.GetType("System.String"))
                  '' Busca nome p/ exibir no app
                  For Each drMedico As DataRow In dtMedico.Rows
                     If drMedico("CODIGO").ToString.ToLower = RegAgenda.NomeAgenda.ToLower Then
                        dtPaciente.Rows(0).Item("NOMEMEDICO") = drMedico("NOME").ToString
                        Exit For
                     End If
                  Next
                  DsRetorno.Tables.Add(dtPaciente)
                  Return DsRetorno
               Else
                  ' Used when the reread returns no row. The save itself has already succeeded at
                  ' this point.
                  Return utilGeral.CriaDataSetRetorno("sucesso:Registro alterado com sucesso")
               End If
            Else
               Return utilGeral.CriaDataSetRetorno("erro:Não foi possível confirmar o agendamento")
            End If
         Else
            Return utilGeral.CriaDataSetRetorno("erro:Não foi possível obter os dados do agendamento")
         End If
      Catch ex As Exception
         ' ex.ToString includes the stack trace, where the string-returning methods send only
         ' ex.Message.
         Return utilGeral.CriaDataSetRetorno("erro:" & ex.ToString)
      End Try
   End Function
#End Region

#Region "Obter Tipos Atendimentos Agendamento"
   ''' <summary>
   ''' Reads back the type names of an appointment's links. It takes the link codes, builds an OR
   ''' filter and joins the names with "/". Codes 2 and 5 give "codtipoatendimento = 2 or
   ''' codtipoatendimento = 5", which yields something like "Consulta/Exame" in the order the
   ''' database returns the rows. It returns "" when there are no links. An exception is written to
   ''' the console, and whatever f2 held at that point is returned.
   ''' </summary>
   Private Shared Function Obter_TiposAtendimentosAgendamento(CodAgendamento As String, NomeAgenda As String) As String
      Dim DtTipos As New DataTable
      Dim DtTipos2 As New DataTable

      Dim f1 As String = ""
      Dim f2 As String = ""

      Try
         DtTipos = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select CodTipoAtendimento from AtendimentoPaciente WHERE TipoVinculo='A' AND Medico='" & Replace(NomeAgenda, "'", "''") & "' AND CodItemVinculo=" & Integer.Parse(CodAgendamento))

         For Each dr As DataRow In DtTipos.Rows
            If f1 = "" Then
               f1 = "codtipoatendimento = " & dr.Item("CodTipoAtendimento").ToString
            Else
               f1 = f1 + " or codtipoatendimento = " & dr.Item("CodTipoAtendimento").ToString
            End If
         Next

         ' Pega os nomes dos tipos
         If f1 <> "" Then
            DtTipos2 = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select TipoAtendimento from tipoatendimento where " & f1)

            For Each dr As DataRow In DtTipos2.Rows
               If f2 = "" Then
                  f2 = dr.Item("TipoAtendimento").ToString
               Else
                  ' The "/" separator matches the form that EfetuarAgendamento stores in the
                  ' appointment's Tipo field.
                  f2 = f2 + "/" + dr.Item("TipoAtendimento").ToString
               End If
            Next
         Else
            Return ""
         End If

      Catch ex As Exception
         Console.WriteLine(ex.Message)
      End Try
      Return f2
   End Function

#End Region


End Class
End Namespace
