' Helpers for the medical agenda commands: filtering insurers by what a professional attends,
' deciding on and queueing the automatic SMS reply after a patient confirms or cancels, looking up
' ANS insurer names, and removing an orphan reservation. GetConveniosByProfissional runs one
' PROFISSIONALCONVENIO query per candidate insurer. The SMS pair runs in order:
' DeveEnviarSMSRespostaDaResposta checks the shared SMS flags and the agenda's INI section, and
' then EnviarSMSRespostaDaResposta inserts a pending row into the message list instead of sending.
' ExcluiReservaOrfaEx reads the row back from the agenda's own table before deleting it.
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Utils
Imports ZenleTro

Namespace cmdHandlers

    Partial Public Class cmdAgendaMedica

        ''' <summary>
        ''' Returns, in row order, the insurer codes from dtConvenios that the professional attends;
        ''' Nothing for either input gives an empty collection. Rows whose CodConvenio does not
        ''' parse as an integer are skipped, and a code repeated in dtConvenios is added once per
        ''' occurrence.
        ''' </summary>
        Private Shared Function GetConveniosByProfissional(Profiss As DorreVex.CALROLIA.Model.mdlProfissional, dtConvenios As DataTable) As Collection
            Dim ColRet As Collection = New Collection
            Dim CodConv As Integer
            Dim SQL As String
            Dim CodProfiss As Integer
            Dim dt As DataTable
            If Profiss Is Nothing OrElse dtConvenios Is Nothing Then
                Return ColRet
            End If
            SQL = "select top 1 * from PROFISSIONALCONVENIO where CODCONVENIO=@CodConv AND CODPROFISSIONAL=@CodProfiss"
            CodProfiss = Profiss.CodProfissional
            For Each Lin As DataRow In dtConvenios.Rows
                If Integer.TryParse(Lin("CodConvenio").ToString.Trim, CodConv) Then
                    dt = Nothing
                    ' Both placeholders are filled with parsed integers, so insurer " 12 " and
                    ' professional 5 give ...CODCONVENIO=12 AND CODPROFISSIONAL=5.
                    dt = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL.Replace("@CodConv", CodConv.ToString).Replace("@CodProfiss", CodProfiss.ToString))
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only an explicit N, in any case and after trimming, excludes the
                        ' insurer; a blank or any other ATENDE value counts as attending.
                        If dt.Rows(0)("ATENDE").ToString.Trim.ToUpper <> "N" Then
                            If dt.Rows(0)("CODPROFISSIONAL").ToString.Trim = Profiss.CodProfissional.ToString Then
                                ColRet.Add(CodConv)
                            End If
                        End If
                    End If
                End If
            Next
            Return ColRet
        End Function

        ''' <summary>
        ''' True only when SMS is not disabled, an SMS contract exists and the agenda's INI section
        ''' sets SMSEnviarRespostaDaResposta to anything other than 0; any exception, such as a
        ''' Nothing NomeAgenda, yields False.
        ''' </summary>
        Public Shared Function DeveEnviarSMSRespostaDaResposta(NomeAgenda As String) As Boolean
            Dim env As String
            Try
                If SMSDesativado = True Then Return False
                If TemContratoSMS = False Then Return False
                NomeAgenda = NomeAgenda.ToUpper
                ' The INI section is the upper-cased name without its prefix, so agenda_clinica1
                ' reads section CLINICA1; a missing key defaults to 0, which means off.
                NomeAgenda = NomeAgenda.Replace("AGENDA_", "")
                env = UIni.INIRead(AgendasINI, NomeAgenda, "SMSEnviarRespostaDaResposta", "0").Trim
                If env = "0" Then Return False

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Queues the reply instead of sending it: it inserts a row with Status P and Tipo S,
        ''' linked to the appointment through CodigoDono and TipoCodDono A. ConfirmouCancelamento
        ''' True selects the confirmation texts and False the cancellation texts. Exceptions are
        ''' logged under command 0200 and not rethrown.
        ''' </summary>
        Public Shared Sub EnviarSMSRespostaDaResposta(reg As DorreVex.CALROLIA.Model.mdlAgendaMedica, ConfirmouCancelamento As Boolean)
            Dim codComando As String = "0200"
            Dim sms As DorreVex.cmdEnvioSMS = New cmdEnvioSMS
            Dim orm As ClasseORMListaEnvioMensagens
            Dim db As ClasseDataAccess

            Dim msg As String
            Try
                orm = New ClasseORMListaEnvioMensagens
                orm.IDSeq = 0
                orm.Assunto = IIf(ConfirmouCancelamento, "Resposta aut. após Paciente confirmar agendamento", "Resposta aut. após Paciente cancelar agendamento").ToString
                orm.CodigoDono = reg.CodAgendamento
                orm.CodPaciente = reg.CodPaciente
                orm.DataCriou = Now.ToString("yyyyMMdd")
                ' The recipient is the phone passed through getSomenteNumerosFromString, then a
                ' pipe, then the trimmed patient name.
                orm.Destinatarios = utilGeral.getSomenteNumerosFromString(reg.Telefone) & "|" & reg.NomePaciente.Trim
                orm.HoraCriou = Now.ToString("HH:mm")
                orm.Mensagem = IIf(ConfirmouCancelamento, "Seu agendamento foi confirmado. Obrigado!", "Seu agendamento foi cancelado. Obrigado!").ToString
                orm.Usuario = "DORREVEX"

                orm.Status = "P"
                orm.Tipo = "S"
                orm.TipoCodDono = "A"
                orm.Remetente = reg.NomeAgenda.ToUpper
                msg = ""
                If sms.dbListaMsg.Insert(orm) = False Then
                    msg = sms.dbListaMsg.LastErrorDescription
                End If
            Catch ex As Exception
                utilLogs.EscreveLogErroAgendas("cmdAgendaMedica.vb", "EnviarSMSRespostaDaResposta()", codComando, "Erro ao tentar enviar SMS resposta da Resposta", reg.CodAgendamento, ex.ToString, "")
            End Try

        End Sub

        Private Shared Function GetNomeConvenioByCodANS(codconv As Integer) As String
            Try
                Return utilConvenioANS.getNomeANSByCodANS(codconv)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Shared Function GetNomeConvenioNaoANS(codconv As Integer) As String
            Return Nothing
        End Function

        ''' <summary>
        ''' True when the reservation row was deleted, or when the same CodAgendamento now holds
        ''' another patient, which tells the caller to try another slot. It is False for Nothing or
        ''' non-positive codes, an invalid agenda name, no matching row, a delete affecting no rows,
        ''' or any exception.
        ''' </summary>
        Public Shared Function ExcluiReservaOrfaEx(reg As DorreVex.CALROLIA.Model.mdlAgendaMedica) As Boolean
            Dim res As Boolean = False
            Try
                If Not reg Is Nothing AndAlso reg.CodAgendamento > 0 Then
                    Dim cmdSql As Global.PribeVio.BtrvCommand
                    Dim dalAG As CALROLIA.DAL.dalAgendaMedica
                    Dim sqlag As String
                    Dim regAG As CALROLIA.Model.mdlAgendaMedica
                    Dim X As Integer
                    cmdSql = New Global.PribeVio.BtrvCommand("", conexao)
                    dalAG = New CALROLIA.DAL.dalAgendaMedica(cmdSql)
                    Dim nomeTabela As String = reg.NomeAgenda.ToUpper
                    ' The name is checked before it is spliced into the table name; for example,
                    ' clinica1 becomes AGENDA_CLINICA1.
                    If Not NomeAgendaValido(nomeTabela) Then Return False
                    sqlag = "select * from AGENDA_@NOMEAGENDA where CodAgendamento=@CODAGEND"
                    regAG = dalAG.dbSelectToModel(sqlag.Replace("@NOMEAGENDA", nomeTabela).Replace("@CODAGEND", reg.CodAgendamento.ToString))
                    If Not regAG Is Nothing AndAlso regAG.CodAgendamento = reg.CodAgendamento Then
                        ' Ownership is decided by patient name: the row is deleted only when the
                        ' stored NomePaciente equals the one in reg.
                        If regAG.CodAgendamento = reg.CodAgendamento AndAlso regAG.NomePaciente = reg.NomePaciente Then
                            'é nossa reserva, pode remover esta reserva
                            X = dalAG.dbDelete(reg)
                            If X > 0 Then res = True
                        ElseIf regAG.CodAgendamento = reg.CodAgendamento AndAlso regAG.NomePaciente <> reg.NomePaciente Then
                            'existe um agendamento de outro paciente no lugar onde estava nosso agendamento
                            Return True 'diz para o cliente para tentar outro horário
                        End If
                    End If

                End If
            Catch ex As Exception
                res = False
            End Try
            Return res

        End Function

    End Class

End Namespace
