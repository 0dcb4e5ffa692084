' Builds the data behind the online booking listing and the patient message and survey lists of
' cmdAgendaMedica. getListaAgendasResumido goes through each agenda enabled for online booking,
' finds its professional in the profissionais and medico tables, attaches accepted health plans
' with their ANS registration numbers, and groups upcoming free slots by date into
' AgOnlineResumido objects. ObtemAgendamentosParaSMS and ObtemAgendamentosParaPesquisa query each
' per-agenda AGENDA_ table for a date range. They pass the rows through LimpaAgendamentosXXXX,
' CriaColunasMedicoAgenda and CriaColunaCodAgendamentoDV in that order, then merge everything into
' one table. Outcomes are reported through the shared LastEventHadError and LastEventDescription
' rather than by throwing.
Imports System.Collections
Imports System.Data
Imports System.Text

Imports DoctorsOffice.Util
Imports System.Collections.Generic
Imports System.Threading.Thread
Imports DoctorsOffice.Util.Utils
Imports PribeVio
Imports ZenleTro.UIni
Imports DorreVex.CALROLIA.Model
Imports DorreVex.CALROLIA.DAL
Imports ZenleTro
Imports DoctorsOffice.Util.AgendamentoOnline

Namespace cmdHandlers
Partial Public Class cmdAgendaMedica

    ''' <summary>
    ''' Returns one AgOnlineResumido per processed agenda, or an empty list when online booking is
    ''' not enabled. DataAPartir is where the free-slot search starts, NomeClinica is copied into
    ''' every result, and Fones falls back to the INI phone when empty. A failure inside one agenda
    ''' stops the loop, so agendas already added are returned and later ones are not. A failure
    ''' outside the loop returns whatever was collected up to that point.
    ''' </summary>
    Public Shared Function getListaAgendasResumido(ByVal DataAPartir As Date, Optional ByVal NomeClinica As String = "", Optional ByVal Fones As String = "") As Generic.List(Of AgOnlineResumido)
        ' The dd/MM/yyyy strings built below and the Date.TryParse of slot dates depend on the
        ' thread culture, so both cultures are set before any work starts.
        System.Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Dim qtyAgendas As Integer = 0
        Dim Saida As New Generic.List(Of AgOnlineResumido)
        Dim agendaResumo As AgOnlineResumido

        Dim objAgOnline As New ClasseAgendaMedica
        Dim dtAgendas As New DataTable
        Dim dtUnidades As New DataTable
        Dim dtMedicos As New DataTable
        Dim dtMedicoImagem As New DataTable
        Dim dtConvenios As New DataTable
        Dim HorariosLivresGeral As New Collection
        Dim colConvenios As New Collection
        Dim medico As mdlProfissional
        Dim idMedico As String

        Try
            ' Returning here still runs the Finally block, so Finalizar is called on the object
            ' created above.
            If Not ChecaExisteAgendamentoOnline() Then Return Saida
            objAgOnline.DiretorioSistema = DiretorioSistema
            objAgOnline.DiretorioDados = DiretorioSistema & "\DADOS"

            ' Opens the agenda object with patient access; AlterarAgendaAtual later points it at
            ' each agenda in turn.
            objAgOnline.Init("", "", ClasseAgendaMedica.enumTipoAcessoAgenda.Paciente)
            dtAgendas = getListaAgendasComAgendamentoOnline("*")
            dtMedicos = getListaProfissionais("*")
            ' Despite its name, dtUnidades holds the medico table; it is used both to confirm that
            ' an agenda owner is a doctor and to read that doctor's SEXO.
            dtUnidades = dalGenerics.getDataTableFromSQL("select * from medico")
            ' Only plans with STATUSCONVENIO 'N' that are flagged for online booking are kept, and
            ' this table filters what GetConveniosByProfissional returns.
            dtConvenios = dalGenerics.getDataTableFromSQL("select * from convenio where STATUSCONVENIO = 'N' AND MOSTRARAGENDAMENTOONLINE='S'")

            ' The INI phone is read only when the caller passed an empty string, so a
            ' caller-supplied value always wins.
            If Fones.Length = 0 Then Fones = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "Fone1", "").Trim

            For Each drAgenda As DataRow In dtAgendas.Rows
                Try
                    agendaResumo = New AgOnlineResumido
                    medico = Nothing
                    ' Both are reset for every agenda, so a professional or plan list found for
                    ' the previous agenda cannot leak into this one.
                    colConvenios = Nothing
                    ' The trimmed, upper-cased name is the key for the single-agenda filter and
                    ' also serves as the doctor id for doctor agendas.
                    agendaResumo.AgendaNome = drAgenda("NomeAgenda").ToString.Trim.ToUpper
                    ' In single-agenda mode every other agenda is skipped before any lookup, so at
                    ' most the matching agenda is returned.
                    If AgOnlineIsAgendaUnicaBuscar Then
                        If agendaResumo.AgendaNome <> AgOnlineNomeAgendaUnicaBuscar Then Continue For
                    End If
                    agendaResumo.NumeroSerie = utilGeral.getSomenteNumerosFromString(Principal.NS)
                    agendaResumo.Convenios = New Generic.List(Of AgOnlineConvenioANS)
                    ' Semicolons become commas so the Split below handles owner lists written with
                    ' either separator.
                    agendaResumo.AgendaDono = drAgenda("Dono").ToString.Trim.ToUpper.Replace(";", ",")
                    agendaResumo.ClinicaNome = NomeClinica
                    agendaResumo.ClinicaFones = Fones
                    ' Only "S" after trimming and upper-casing counts, so " s " gives True and an
                    ' empty column gives False.
                    agendaResumo.IsAgendaMedico = IIf(drAgenda("PossuiMedico").ToString.Trim.ToUpper = "S", True, False)

                    ' Must run before ObterColecaoConveniosAgenda and
                    ' ObterHorariosLivresAgendaOnLine, which both act on the current agenda.
                    objAgOnline.AlterarAgendaAtual(agendaResumo.AgendaNome, ClasseAgendaMedica.enumTipoAcessoAgenda.Paciente)

                    Dim DtPesquisaFinal As Date = Now.AddMonths(7)
                    Dim Periodo As String = Now.ToString("dd/MM/yyyy") & "," & DtPesquisaFinal.ToString("dd/MM/yyyy")


                    Dim AchouMedico As Boolean = False
                    Dim IDMED As String = ""
                    ' A doctor agenda is identified by its own name; any other agenda is linked to
                    ' a doctor only through its first owner.
                    If agendaResumo.IsAgendaMedico Then
                        AchouMedico = True
                        IDMED = agendaResumo.AgendaNome.Trim.ToUpper
                    Else
                        'Se a agenda não for de médico, aí tenta achar se o seu dono é um médico, na tabela MEDICO.
                        Dim ArrDonos() As String = Split(agendaResumo.AgendaDono, ",")
                        If ArrDonos.Length > 0 Then
                            ' Only the first owner is checked: for "JOAO,MARIA" the id is "JOAO",
                            ' and it counts only if it equals a trimmed, upper-cased Codigo in the
                            ' medico table.
                            IDMED = ArrDonos(0)
                            For Each drMed As DataRow In dtUnidades.Rows
                                If drMed("Codigo").ToString.ToUpper.Trim = IDMED Then
                                    AchouMedico = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If AchouMedico Then
                        qtyAgendas += 1
                        ' When the profissionais table has rows but none matches IDMED, no doctor
                        ' fields are filled and medico stays Nothing, which also leaves the plan
                        ' list empty below.
                        If dtMedicos IsNot Nothing AndAlso dtMedicos.Rows.Count > 0 Then
                            For Each drMed As DataRow In dtMedicos.Rows
                                idMedico = drMed("USUARIO").ToString.Trim.ToUpper
                                If idMedico = IDMED Then
                                    ' medico keeps this object after the loop, because
                                    ' GetConveniosByProfissional needs it further down.
                                    medico = New mdlProfissional(drMed)

                                    ' Fetches the row holding the resume code, the full curriculum
                                    ' code and the photo code for this professional.
                                    dtMedicoImagem = getUsuarioCurriculoFoto(idMedico)
                                    If medico IsNot Nothing Then
                                        With agendaResumo
                                            .MedicoNome = utilWebService.UCaseNomes(medico.NomeProfissional)
                                            ' Combines registration and its state, e.g. CRM
                                            ' "12345" with UFCRM "SP" gives "12345/SP".
                                            .MedicoCRM = medico.CRM & "/" & medico.UFCRM
                                            .UFCod = utilGeral.getUFCodBySigla(medico.UF.ToString.Trim.ToUpper)
                                            .UFDesc = medico.UF.ToUpper
                                            .CidadeDesc = medico.Municipio
                                            .CidadeCod = medico.IBGE
                                            .MedicoEspecCodCBO = medico.CBOS
                                            ' The specialty text is looked up from the CBO code,
                                            ' so both fields always come from the same code.
                                            .MedicoEspecDesc = utilCBO.getDescricaoCBOByCod(medico.CBOS)
                                            .ClinicaEndereco = medico.getEnderecoCompleto

                                            ' Sex comes from the first medico row whose CODIGO
                                            ' equals the professional's USUARIO.
                                            For Each drUnidade As DataRow In dtUnidades.Rows
                                                If drUnidade("CODIGO").ToString.Trim.ToUpper = idMedico.ToUpper Then
                                                    .MedicoSexo = drUnidade("SEXO").ToString.Trim.ToUpper
                                                    Exit For
                                                End If
                                            Next

                                            ' Problems reading the resume or photo are only
                                            ' printed, so the agenda is still listed without them.
                                            Try
                                                If dtMedicoImagem IsNot Nothing AndAlso dtMedicoImagem.Rows.Count > 0 Then
                                                    Dim CodObsCurriculum As Integer = 0
                                                    Dim CodObsCurriculumResumido As Integer = 0
                                                    Dim MedicoFoto As Integer = 0
                                                    ' TryParse leaves 0 for an empty or non-numeric
                                                    ' value, and 0 means the resume lookup is skipped.
                                                    Integer.TryParse(dtMedicoImagem.Rows(0)("CodObsCurriculumResumido").ToString, CodObsCurriculumResumido)
                                                    If CodObsCurriculumResumido > 0 Then
                                                        Dim tObs As New mdlObsGeral
                                                        tObs = getObsGeralByCod(CodObsCurriculumResumido)
                                                        If tObs IsNot Nothing Then
                                                            ' Line breaks become HTML breaks, so the resume text
                                                            ' can be shown directly in a page.
                                                            .MedicoCurriculoResumo = tObs.Observacao.Replace(vbCrLf, "<br/>")
                                                        End If

                                                    End If

                                                    Integer.TryParse(dtMedicoImagem.Rows(0)("CodObsCurriculum").ToString, CodObsCurriculum)
                                                    ' Only the code of the full curriculum is passed on;
                                                    ' it stays 0 when the column is empty or not
                                                    ' numeric.
                                                    .MedicoCurriculoCompletoCod = CodObsCurriculum

                                                    Integer.TryParse(dtMedicoImagem.Rows(0)("Foto").ToString, MedicoFoto)
                                                    ' The photo is passed on by its code, with 0 when
                                                    ' absent.
                                                    .MedicoCodImagem = MedicoFoto
                                                End If
                                            Catch ex As Exception
                                                Debug.Print(ex.Message)
                                            End Try
                                        End With
                                    Else
                                        Dim codTemp As Integer
                                        With agendaResumo
                                            .MedicoNome = utilWebService.UCaseNomes(drMed("NomeProfissional").ToString.Trim)
                                            .MedicoCRM = drMed("CRM").ToString.Trim
                                            .UFCod = utilGeral.getUFCodBySigla(drMed("UF").ToString.Trim.ToUpper)
                                            .UFDesc = drMed("UF").ToString.Trim.ToUpper
                                            .CidadeDesc = drMed("Municipio").ToString.Trim
                                            If Integer.TryParse(drMed("IBGE").ToString.Trim, codTemp) Then .CidadeCod = codTemp
                                            If Integer.TryParse(drMed("CBOS").ToString.Trim, codTemp) Then .MedicoEspecCodCBO = codTemp
                                        End With
                                    End If
                                    ' Stops at the first professional whose USUARIO matches, so
                                    ' duplicates further down are ignored.
                                    Exit For
                                End If
                            Next
                        Else
                            ' With an empty profissionais table, the agenda row supplies the name,
                            ' and EspecialidadeAgenda fills both the resume and the specialty.
                            agendaResumo.MedicoNome = drAgenda("DescrMedico").ToString.Trim
                            agendaResumo.MedicoCurriculoResumo = drAgenda("EspecialidadeAgenda").ToString.Trim
                            agendaResumo.MedicoEspecDesc = drAgenda("EspecialidadeAgenda").ToString.Trim
                        End If
                    Else
                        ' Agendas with no identifiable doctor are described from the agenda row
                        ' alone, in the same way as above.
                        agendaResumo.MedicoNome = drAgenda("DescrMedico").ToString.Trim
                        agendaResumo.MedicoCurriculoResumo = drAgenda("EspecialidadeAgenda").ToString.Trim
                        agendaResumo.MedicoEspecDesc = drAgenda("EspecialidadeAgenda").ToString.Trim
                    End If

                    qtyAgendas += 1

                    ' Doctor agendas use the plans configured on the agenda itself. Other agendas
                    ' use the plans of the owner doctor, filtered by dtConvenios, and only when
                    ' that doctor was found. Otherwise colConvenios stays Nothing and Convenios
                    ' stays empty.
                    If agendaResumo.IsAgendaMedico Then
                        colConvenios = objAgOnline.ObterColecaoConveniosAgenda(ClasseAgendaMedica.enumAgendaTipoConvenios.Todos, ClasseAgendaMedica.enumTipoRetornoColecoes.Descricoes)
                    ElseIf AchouMedico Then
                        If Not medico Is Nothing Then
                            colConvenios = GetConveniosByProfissional(medico, dtConvenios)
                        End If
                    End If

                    'Adiciona convênios
                    Dim dtTemp As DataTable = New DataTable
                    If colConvenios IsNot Nothing Then
                        ' Entries that do not parse as an Integer are skipped; each numeric code
                        ' is looked up in TissConvenio for its ANS registration.
                        For Each col As Object In colConvenios
                            Dim CodDoctorsConv As Integer = 0
                            Dim cANSnovo As New AgOnlineConvenioANS
                            If Integer.TryParse(col, CodDoctorsConv) Then
                                cANSnovo.CodDoctors = CodDoctorsConv
                                dtTemp = dalGenerics.getDataTableFromSQL("select REGISTROANS from TissConvenio where CODCONVENIO=" + CodDoctorsConv.ToString)
                                If dtTemp IsNot Nothing AndAlso dtTemp.Rows.Count > 0 Then
                                    For Each dr As DataRow In dtTemp.Rows
                                        ' The registration is reduced by
                                        ' getSomenteNumerosFromString, and the result must parse
                                        ' as an Integer or the row is skipped.
                                        Dim gsmNumer As String = utilGeral.getSomenteNumerosFromString(dr("REGISTROANS").ToString.Trim)
                                        Dim CodANSint As Integer = 0
                                        If Integer.TryParse(gsmNumer, CodANSint) Then
                                            ' A fresh object per TissConvenio row means a plan
                                            ' with several registration rows is added once per
                                            ' row, each with its own CodANS.
                                            cANSnovo = New AgOnlineConvenioANS
                                            cANSnovo.CodDoctors = CodDoctorsConv
                                            cANSnovo.CodANS = CodANSint
                                            cANSnovo.NomeConvenio = getNomeConvenioByCodANS(CodANSint)
                                            ' A plan is published only when a non-empty name is
                                            ' found for its ANS code, so unmatched codes never
                                            ' reach the result.
                                            If cANSnovo IsNot Nothing AndAlso cANSnovo.NomeConvenio IsNot Nothing AndAlso cANSnovo.NomeConvenio.Length > 0 Then
                                                agendaResumo.Convenios.Add(cANSnovo)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                        Next
                    End If

                    ' Free slots are searched from DataAPartir onward over upcoming working days
                    ' at any time of day; the result is a Collection of ClasseHorarioAgenda.
                    HorariosLivresGeral = objAgOnline.ObterHorariosLivresAgendaOnLine(ClasseAgendaMedica.enumPreferenciaData.ProximosDiasUteis,
                                                                            DataAPartir.ToString("dd/MM/yyyy"),
                                                                            ClasseAgendaMedica.enumPreferenciaHorario.Todos,
                                                                            "",
                                                                            7,
                                                                            100,
                                                                            90,
                                                                            0)

                    Dim contaDias As Integer = 0
                    ' Groups slots by date: the first slot of a date creates its DataLivre, and
                    ' later slots on that date are appended with ";".
                    Dim dicDatas As New Dictionary(Of Date, DataLivre)
                    agendaResumo.ProximosHorarios = New Generic.List(Of DataLivre)
                    If HorariosLivresGeral IsNot Nothing AndAlso HorariosLivresGeral.Count > 0 Then
                        Dim dataTemp As Date
                        For Each horario As ClasseHorarioAgenda In HorariosLivresGeral
                            If Date.TryParse(horario.Data, dataTemp) Then
                                If Not dicDatas.ContainsKey(dataTemp) Then
                                    ' contaDias counts distinct dates in the order met, so only
                                    ' the first date ever reaches the ProximoDiaHora branch.
                                    contaDias += 1
                                    Dim aNew As New DataLivre
                                    aNew.Data = dataTemp
                                    aNew.HorasLivres = horario.Hora.Trim
                                    dicDatas.Add(dataTemp, aNew)

                                    If contaDias = 1 Then
                                        ' Expects "HH:mm": "14:30" on the first date gives that
                                        ' date at 14:30. Any other shape leaves ProximoDiaHora
                                        ' unset.
                                        Dim ArrHoras() As String = horario.Hora.Trim.Split(":")
                                        If ArrHoras.Length = 2 Then
                                            Dim dd, mm As Integer
                                            If Integer.TryParse(ArrHoras(0), dd) AndAlso Integer.TryParse(ArrHoras(1), mm) Then
                                                agendaResumo.ProximoDiaHora = New Date(dataTemp.Year, dataTemp.Month, dataTemp.Day, dd, mm, 0)
                                            End If
                                        End If
                                    End If
                                Else
                                    Dim auxHoras As DataLivre = dicDatas((dataTemp))
                                    ' Appends to the stored DataLivre itself, e.g. slots "08:00"
                                    ' then "08:30" on one day give "08:00;08:30".
                                    auxHoras.HorasLivres += ";" + horario.Hora
                                End If
                            End If
                        Next

                        If dicDatas IsNot Nothing AndAlso dicDatas.Count > 0 Then
                            ' One DataLivre per distinct date is published, each carrying that
                            ' day's joined times.
                            For Each dataParaEnviar As DataLivre In dicDatas.Values
                                agendaResumo.ProximosHorarios.Add(dataParaEnviar)
                            Next
                        End If

                    End If

                    ' An agenda is added only after all steps above succeed, so a failure never
                    ' leaves a half-built entry in Saida.
                    Saida.Add(agendaResumo)
                Catch ex As Exception
                    ' The message names the failing agenda. Exit For then ends processing, so
                    ' later agendas are missing from the result while earlier ones are returned.
                    Dim msg As String = "Erro no preenchimento de AgendasOnline método 'getListaAgendasResumido()' Agenda: " + drAgenda("NomeAgenda").ToString.Trim.ToUpper + "<CRLF>" + ex.ToString
                    LastEventHadError = True
                    LastEventDescription = msg
                    Exit For
                End Try
            Next



        Catch ex As Exception
            ' Covers failures before or around the loop, such as the initial queries; Saida keeps
            ' whatever was added before the failure.
            Dim msg As String = "Erro try/catch preenchimento agenda nível alto"
            LastEventHadError = True
            LastEventDescription = msg + "<CRLF>" + ex.ToString
            Debug.Print(ex.Message)
        Finally
            ' Runs on every path, including the early return when online booking is not enabled.
            If objAgOnline IsNot Nothing Then
                objAgOnline.Finalizar()
            End If
        End Try


        Return Saida

    End Function

    ''' <summary>
    ''' Agendas must hold at least one element, since Agendas(0) is read; "*" there means every
    ''' registered agenda. dtInicial and dtFinal are compared with DATA as text inside the SQL, and
    ''' tipoSMS picks the ENVIARSMS filter. The result holds a single merged table, or no table when
    ''' nothing matched.
    ''' </summary>
    Public Shared Function ObtemAgendamentosParaSMS(ByVal Agendas() As String, ByVal dtInicial As String, ByVal dtFinal As String, ByVal tipoSMS As String, Optional ByVal outrosParams As String = "") As DataSet
        Dim cmd As New BtrvCommand("", conexao)
        Dim cmdFK As New BtrvCommand("", conexao)
        Dim dal As New dalAgendaMedica(cmd)
        Dim SaidaAgendamentos As New DataSet
        Dim SQLStriing As String
        Dim ColNomeMedAgenda As New Collection
        Dim dtAgenda As New DataTable
        ' Refreshes the in-memory medico table before codes and names are read from it.
        MemoryTableDoctors.AtualizarTabelaMedicos("")
        Dim dtMedicos As DataTable = dalMemoryTables.getDataTableBySQL("select CODIGO, NOME from medico")
        ' Maps CODIGO to NOME. The Contains check avoids the duplicate-key error of
        ' Collection.Add, so the first row wins for a repeated code.
        For Each linhaMedico In dtMedicos.Rows
            If Not ColNomeMedAgenda.Contains(linhaMedico(0).ToString) Then
                ColNomeMedAgenda.Add(linhaMedico(1).ToString, linhaMedico(0).ToString)
            End If
        Next

        ' The registered list is used both to expand "*" and to validate each requested name.
        Dim AgendasCadastradas() As String = getTodasAgendas(1, "*")
        If Trim(Agendas(0)) = "*" Then Agendas = AgendasCadastradas

        Dim strSQLBase As String = "select CODAGENDAMENTO,DATA,HORA,NOMEPACIENTE,TELEFONE,TELEFONE2,TIPO,ENVIARSMS,CODPACIENTE "
        For Each NomeAgenda As String In Agendas
            Try
                ' Unregistered names are skipped. The registered spelling builds the table name,
                ' e.g. "dr1" matching "DR1" queries AGENDA_DR1.
                Dim NomeTabela As String = getNomeAgendaCadastrada(NomeAgenda, AgendasCadastradas)
                If NomeTabela.Length = 0 Then Continue For
                Dim sql As New StringBuilder(strSQLBase)
                sql.Append(" from AGENDA_" & UCase(NomeTabela))
                ' Single quotes in the date strings are doubled, so a quote ends up as a literal
                ' character inside the SQL string.
                sql.Append(" WHERE DATA>='" & Replace(dtInicial, "'", "''") & "' AND DATA<='" & Replace(dtFinal, "'", "''") & "'")
                ' "L" excludes E, L and X; "C" keeps only S; "" and "*" exclude only E. Any other
                ' value adds no ENVIARSMS condition.
                Select Case tipoSMS
                    Case "L"
                        sql.Append(" and ENVIARSMS <> 'E' and ENVIARSMS <> 'L' and ENVIARSMS <> 'X'")
                    Case "C"
                        sql.Append(" and ENVIARSMS = 'S'")
                    Case ""
                        'SE ELE NAO ESPECIFICAR, SERAO ENVIADOS TODOS OS AGENDAMENTOS, 
                        'EXCETO OS CUJA COLUNA ENVIARSMS ESTIVEREM MARCADOS COM 'E'
                        sql.Append(" and ENVIARSMS <> 'E'")
                    Case "*"
                        'TODOS OS AGENDAMENTOS, EXCETO OS CUJA COLUNA ENVIARSMS ESTIVEREM MARCADOS COM 'E'
                        sql.Append(" and ENVIARSMS <> 'E'")
                End Select

                SQLStriing = sql.ToString
                Dim dtTemp As DataTable = dal.dbSelectToDataTable(SQLStriing)
                ' Rows are filtered before columns are added, so an agenda left with no rows gets
                ' no extra columns and is then dropped by the check below.
                LimpaAgendamentosXXXX(dtTemp)
                dtTemp = CriaColunasMedicoAgenda(dtTemp, NomeAgenda, ColNomeMedAgenda)
                dtTemp = CriaColunaCodAgendamentoDV(dtTemp)
                ' Only tables with rows are added, so every table in the DataSet carries the added
                ' columns and matches the schema cloned below.
                If dtTemp IsNot Nothing And dtTemp.Rows.Count > 0 Then
                    SaidaAgendamentos.Tables.Add(dtTemp)
                End If

            Catch ex As Exception
                ' The error is recorded and the loop goes on with the next agenda, so one bad
                ' agenda does not hide the others.
                LastEventHadError = True
                LastEventDescription = "Erro em 'ObtemAgendamentosParaSMS()' Agenda: " + NomeAgenda + "<CRLF>" + ex.ToString
            End Try

        Next

        'Cliente quer retornar somente a tabela, 
        'ou seja, retirando aqui cada tabela criada acima no DataSet
        If SaidaAgendamentos.Tables.Count > 0 Then
            ' Clone copies only the schema of the first table; rows from every table are then
            ' imported into it, and it replaces them all in the DataSet.
            dtAgenda = SaidaAgendamentos.Tables(0).Clone
            For Each tb As DataTable In SaidaAgendamentos.Tables
                For Each dr As DataRow In tb.Rows
                    dtAgenda.ImportRow(dr)
                Next
            Next

            SaidaAgendamentos.Tables.Clear()
            SaidaAgendamentos.Tables.Add(dtAgenda)
        ElseIf Not LastEventHadError Then
            ' The message is left as "Nenhum agendamento encontrado" when nothing matched,
            ' otherwise it reports the row count; an agenda's error keeps its own message.
            LastEventDescription = "Nenhum agendamento encontrado"
        End If
        ' The row count replaces the message only when no error was recorded, so an agenda's error
        ' message survives a partly successful run.
        If SaidaAgendamentos.Tables.Count > 0 AndAlso Not LastEventHadError Then
            If SaidaAgendamentos.Tables(0).Rows.Count > 0 Then LastEventDescription = "Linhas retornadas: " & SaidaAgendamentos.Tables(0).Rows.Count.ToString
        End If

        Return SaidaAgendamentos
    End Function

    ''' <summary>
    ''' Same flow as ObtemAgendamentosParaSMS, with ENVIARPESQUISA also selected. Rows must have
    ''' TIPO equal to tipoAtendimento and ENVIARPESQUISA 'S', and the ENVIARSMS status is not used.
    ''' Agendas(0) must exist.
    ''' </summary>
    Public Shared Function ObtemAgendamentosParaPesquisa(ByVal Agendas() As String, ByVal dtInicial As String, ByVal dtFinal As String, ByVal tipoAtendimento As String, Optional ByVal outrosParams As String = "") As DataSet
        Dim cmd As New BtrvCommand("", conexao)
        Dim cmdFK As New BtrvCommand("", conexao)
        Dim dal As New dalAgendaMedica(cmd)
        Dim SaidaAgendamentos As New DataSet
        Dim SQLStriing As String
        Dim ColNomeMedAgenda As New Collection
        Dim dtAgenda As New DataTable
        MemoryTableDoctors.AtualizarTabelaMedicos("")
        Dim dtMedicos As DataTable = dalMemoryTables.getDataTableBySQL("select CODIGO, NOME from medico")
        For Each linhaMedico In dtMedicos.Rows
            If Not ColNomeMedAgenda.Contains(linhaMedico(0).ToString) Then
                ColNomeMedAgenda.Add(linhaMedico(1).ToString, linhaMedico(0).ToString)
            End If
        Next

        Dim AgendasCadastradas() As String = getTodasAgendas(1, "*")
        If Trim(Agendas(0)) = "*" Then Agendas = AgendasCadastradas

        Dim strSQLBase As String = "select CODAGENDAMENTO,DATA,HORA,NOMEPACIENTE,TELEFONE,TELEFONE2,TIPO,ENVIARSMS,CODPACIENTE, ENVIARPESQUISA "
        For Each NomeAgenda As String In Agendas
            ' Any failure for an agenda is discarded without touching LastEventHadError, and the
            ' loop moves on to the next agenda.
            Try
                Dim NomeTabela As String = getNomeAgendaCadastrada(NomeAgenda, AgendasCadastradas)
                If NomeTabela.Length = 0 Then Continue For
                Dim sql As New StringBuilder(strSQLBase)
                sql.Append(" from AGENDA_" & UCase(NomeTabela))
                ' TIPO must match tipoAtendimento exactly, with single quotes doubled as for the
                ' dates.
                sql.Append(" WHERE DATA>='" & Replace(dtInicial, "'", "''") & "' AND DATA<='" & Replace(dtFinal, "'", "''") & "' AND TIPO='" + Replace(tipoAtendimento, "'", "''") + "'")
                sql.Append(" and ENVIARPESQUISA = 'S'")
                SQLStriing = sql.ToString
                Dim dtTemp As DataTable = dal.dbSelectToDataTable(SQLStriing)
                LimpaAgendamentosXXXX(dtTemp)
                dtTemp = CriaColunasMedicoAgenda(dtTemp, NomeAgenda, ColNomeMedAgenda)
                dtTemp = CriaColunaCodAgendamentoDV(dtTemp)
                If dtTemp IsNot Nothing And dtTemp.Rows.Count > 0 Then
                    SaidaAgendamentos.Tables.Add(dtTemp)
                End If
            Catch ex As Exception
            End Try
        Next

        'Cliente quer retornar somente a tabela, 
        'ou seja, retirando aqui cada tabela criada acima no DataSet
        If SaidaAgendamentos.Tables.Count > 0 Then
            ' Merges all per-agenda tables into one, as in the SMS version.
            dtAgenda = SaidaAgendamentos.Tables(0).Clone
            For Each tb As DataTable In SaidaAgendamentos.Tables
                For Each dr As DataRow In tb.Rows
                    dtAgenda.ImportRow(dr)
                Next
            Next

            SaidaAgendamentos.Tables.Clear()
            SaidaAgendamentos.Tables.Add(dtAgenda)
        Else
            ' Here the message is set whenever nothing matched, whatever the current
            ' LastEventHadError value.
            LastEventDescription = "Nenhum agendamento encontrado"
        End If
        If SaidaAgendamentos.Tables.Count > 0 Then
            ' The row count overwrites the message even when an earlier call left
            ' LastEventHadError True.
            If SaidaAgendamentos.Tables(0).Rows.Count > 0 Then LastEventDescription = "Linhas retornadas: " & SaidaAgendamentos.Tables(0).Rows.Count.ToString
        End If

        Return SaidaAgendamentos
    End Function

    ''' <summary>
    ''' Compares trimmed names ignoring case and returns the registered name trimmed; "" means not
    ''' found, or a Nothing argument, and callers skip that agenda.
    ''' </summary>
    Private Shared Function getNomeAgendaCadastrada(ByVal NomeAgenda As String, ByVal AgendasCadastradas() As String) As String
        If NomeAgenda Is Nothing OrElse AgendasCadastradas Is Nothing Then Return ""
        For Each cadastrada As String In AgendasCadastradas
            If cadastrada IsNot Nothing AndAlso String.Compare(cadastrada.Trim, NomeAgenda.Trim, True) = 0 Then Return cadastrada.Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns the name stored under id, or "" when the code is absent; Collection keys compare
    ''' without regard to case.
    ''' </summary>
    Private Shared Function getNomeMedicoById(ByVal id As String, ByVal col As Collection) As String
        Dim saida As String = ""
        If col.Contains(id) Then
            saida = col.Item(id).ToString
        End If

        Return saida
    End Function

    ''' <summary>
    ''' Drops rows whose NOMEPACIENTE contains "xxxx" in any case, e.g. "Paciente XXXX". Walking
    ''' backwards keeps RemoveAt from shifting rows that have not been checked yet.
    ''' </summary>
    Private Shared Sub LimpaAgendamentosXXXX(ByVal dt As DataTable)
        If dt IsNot Nothing And dt.Rows.Count > 0 Then
            For x As Integer = dt.Rows.Count - 1 To 0 Step -1
                If dt.Rows(x).Item("NOMEPACIENTE").ToString.ToLower.Contains("xxxx") Then
                    dt.Rows.RemoveAt(x)
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds NOMEAGENDA and NOMEMEDICO to the same table and returns it. A table without rows is
    ''' returned as it came, without the new columns.
    ''' </summary>
    Private Shared Function CriaColunasMedicoAgenda(ByVal dt As DataTable, ByVal NomeAgenda As String, ByVal colecaoMedicos As Collection) As DataTable
        If dt IsNot Nothing And dt.Rows.Count > 0 Then
            Dim newCol As DataColumn

            newCol = New DataColumn
            newCol.ColumnName = "NOMEAGENDA"
            newCol.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(newCol)

            newCol = New DataColumn
            newCol.ColumnName = "NOMEMEDICO"
            newCol.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(newCol)

            For Each dr In dt.Rows
                dr("NOMEAGENDA") = NomeAgenda
                ' The agenda name is used as the medico code, so only agendas named after a doctor
                ' code get a name. A caller passing "dr1" still finds code "DR1", because
                ' Collection keys ignore case.
                dr("NOMEMEDICO") = getNomeMedicoById(NomeAgenda, colecaoMedicos)
            Next
            Return dt
        Else
            Return dt
        End If
    End Function

    ''' <summary>
    ''' Adds the string column CODAGENDAMENTODV to tables that have rows, so every merged table
    ''' shares that column.
    ''' </summary>
    Private Shared Function CriaColunaCodAgendamentoDV(ByVal dt As DataTable) As DataTable
        If dt IsNot Nothing And dt.Rows.Count > 0 Then
            Dim newCol As DataColumn

            newCol = New DataColumn
            newCol.ColumnName = "CODAGENDAMENTODV"
            newCol.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(newCol)
            Dim x As Integer = 0
            Dim q As Integer = 0
            Dim codAgend As String = ""
            Dim cod As String = ""
            Dim nome As String = ""
            For Each dr In dt.Rows
                codAgend = dr("CODAGENDAMENTO").ToString.Trim
                Try
                    dr("CODAGENDAMENTODV") = ""
                Catch ex As Exception
                    dr("CODAGENDAMENTODV") = codAgend
                End Try
            Next
            Return dt
        Else
            Return dt
        End If
    End Function

End Class
End Namespace
