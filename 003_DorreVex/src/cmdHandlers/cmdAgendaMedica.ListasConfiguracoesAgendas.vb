' Builds the data sets, configuration models and lists that describe medical schedules: the detail
' of one appointment, which schedules accept online booking, and each schedule's settings for
' confirmation and survey messages. Appointment detail is read from a per-schedule table named
' Agenda_<name>, whose name is checked before it is joined into SQL, and is then enriched with the
' doctor name and appointment types. Messaging settings come from the schedule's own section of
' the schedules INI, with fallback defaults. The list builders pair each flagged listaagenda row
' with its model and the matching doctor name from medico.
Namespace cmdHandlers
Partial Public Class cmdAgendaMedica

    ''' <summary>
    ''' Returns a DataSet holding one table: either the appointment rows, with NOMEMEDICO and
    ''' possibly Tipo filled on the first row, or a one-column ERRO table with a message. Callers
    ''' detect failure by the ERRO column, since exceptions are not rethrown.
    ''' </summary>
    Private Shared Function ObtemDadosAgendamentoDataSet(regAgenda As CALROLIA.Model.mdlAgendaMedica) As DataSet

        Dim ds As New DataSet


        Try

            Dim SQLAgenda As String
            ' The filter uses the numeric code, so it needs no quoting. An invalid schedule name
            ' makes MontarSQLDetalheAgenda throw, and the Catch below turns that into an ERRO
            ' table.
            SQLAgenda = MontarSQLDetalheAgenda("*", regAgenda.NomeAgenda, "CodAgendamento=" & regAgenda.CodAgendamento.ToString, "Data,Hora")


            Dim dt, dtMed, dtAgendas As New DataTable

            Dim ChecaDono As Boolean
            ' True by default, so when listaagenda has no row for this schedule the doctor is
            ' looked up by the schedule name itself.
            ChecaDono = True

            dtMed = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from medico")


            dt = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQLAgenda)

            ' Line breaks in Observacao become literal markers, e.g. "a" & vbCrLf & "b" becomes
            ' "a<CR><LF>b", so the returned text holds no raw line breaks. A failure on one row is
            ' swallowed so the remaining rows are still processed.
            If dt IsNot Nothing AndAlso Not dt.Rows.Count < 1 Then
                Dim Observacao As String = ""
                For Each incDr As DataRow In dt.Rows
                    Try
                        Observacao = incDr.Item("Observacao").ToString.Trim
                        Observacao = Observacao.Replace(vbCr, "<CR>").Replace(vbLf, "<LF>")
                        incDr.Item("Observacao") = Observacao.Trim
                    Catch exi As Exception
                    End Try
                Next

            End If


            '=================================================================================
            ' Tratamento de agenda x dono
            '=================================================================================
            Dim ldonos() As String
            ' The schedule name is upper-cased and its single quotes are doubled before it is
            ' embedded in the string literal.
            dtAgendas = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from listaagenda where NOMEAGENDA='" & regAgenda.NomeAgenda.ToUpper.Replace("'", "''") & "'")
            If dtAgendas IsNot Nothing AndAlso dtAgendas.Rows.Count > 0 Then

                ' PossuiMedico "S" means the doctor is found by the schedule name. Any other value
                ' means Dono holds a comma-separated list of owner codes, and only the first one
                ' is used below.
                ChecaDono = IIf(dtAgendas.Rows(0).Item("PossuiMedico").ToString.Trim = "S", True, False)
                If Not ChecaDono Then ldonos = dtAgendas.Rows(0).Item("Dono").ToString.Trim.Split(",")

            End If


            ' Both Nothing and zero rows give the "not found" ERRO table. This check runs after
            ' the owner lookup, so that query runs even when there is no appointment.
            If dt Is Nothing Or (dt IsNot Nothing AndAlso dt.Rows.Count = 0) Then
                'Não existe dados.
                Dim dtx As New DataTable
                dtx.Columns.Add("ERRO", Type.GetType("System.String"))
                Dim drMensagem As DataRow = dtx.NewRow

                drMensagem("ERRO") = "Dados de agendamento não encontrado."

                dtx.Rows.Add(drMensagem)

                ds.Tables.Add(dtx)
                Return ds
            End If

            'Existem Dados.
            dt.Columns.Add("NOMEMEDICO", Type.GetType("System.String"))

            ' Only row 0 receives the doctor name. This branch compares CODIGO case-insensitively
            ' without trimming, unlike the owner branch.
            If ChecaDono Then
                For Each inc As DataRow In dtMed.Rows
                    If inc.Item("CODIGO").ToString.ToLower = regAgenda.NomeAgenda.ToLower Then
                        dt.Rows(0).Item("NOMEMEDICO") = inc.Item("NOME").ToString
                        Exit For
                    End If

                Next
            Else

                ' e.g. Dono "ana, bruno" gives "ANA", which is compared against the trimmed,
                ' upper-cased CODIGO.
                Dim nomedono As String = ldonos(0).ToString.Trim.ToUpper

                For Each inc As DataRow In dtMed.Rows

                    If inc.Item("CODIGO").ToString.Trim.ToUpper = nomedono Then
                        dt.Rows(0).Item("NOMEMEDICO") = inc.Item("NOME").ToString
                        Exit For
                    End If

                Next

            End If

            '-----------------Adicionado para enviar o Resumo ao GPS Médico -----------------------------
            Dim strTipos As String = ""
            ' A non-empty result overwrites Tipo on the first row only. An empty string leaves the
            ' stored value as it was.
            strTipos = Obter_TiposAtendimentosAgendamento(regAgenda.CodAgendamento.ToString, regAgenda.NomeAgenda.ToUpper)
            If (strTipos <> "") Then
                dt.Rows(0).Item("Tipo") = strTipos

            End If
            '---------------------------------------------------------------------------------------

            ds.Tables.Add(dt)
            Return ds


        Catch iva As Exception
            ' Any exception, including the ArgumentException from the name check, becomes a
            ' one-row ERRO table whose value is the full exception text with type, message and
            ' stack trace.
            Dim dtx As New DataTable
            dtx.Columns.Add("ERRO", Type.GetType("System.String"))
            Dim drMensagem As DataRow = dtx.NewRow

            drMensagem("ERRO") = iva.ToString


            dtx.Rows.Add(drMensagem)

            ds.Tables.Add(dtx)
            Return ds
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' With "*" it selects every schedule column plus NomeConvenio through a join on Convenio. With
    ''' an explicit list, the join is added only when the list mentions NOMECONVENIO in any case,
    ''' e.g. "Data,NomeConvenio". Where is appended as given when it is non-empty.
    ''' </summary>
    Private Shared Function MontarSQLDetalheAgenda(Campos As String, NomeAgenda As String, Where As String, OrderBy As String) As String

        Dim SQL As String

        ' The name becomes part of a table identifier, so it must pass the character check.
        ' Otherwise an ArgumentException is thrown before any SQL is built.
        If Not NomeAgendaValido(NomeAgenda) Then
            Throw New ArgumentException("Nome de agenda inválido.", "NomeAgenda")
        End If

        If Campos = "*" Then

            SQL = "SELECT Agenda_" & NomeAgenda & ".*, NomeConvenio FROM Agenda_" & NomeAgenda & " "
            SQL &= "JOIN Convenio ON Agenda_" & NomeAgenda & ".Convenio = Convenio.CodConvenio"
        Else

            If Campos.ToUpper.IndexOf("NOMECONVENIO") <> -1 Then

                SQL = "SELECT " & Campos & " FROM Agenda_" & NomeAgenda & " "
                SQL &= "JOIN Convenio ON Agenda_" & NomeAgenda & ".Convenio = Convenio.CodConvenio"
            Else
                SQL = "SELECT " & Campos & " FROM Agenda_" & NomeAgenda
            End If

        End If

        If Where <> "" Then
            SQL &= " WHERE " & Where
        End If

        If OrderBy <> "" Then
        End If


        Return SQL
    End Function

    ''' <summary>
    ''' Accepts only non-empty names made of letters, digits and underscores, e.g. "CLINICA_2"
    ''' passes while "CLINICA 2" or "A;B" fails. Char.IsLetterOrDigit also accepts Unicode letters
    ''' such as accented ones.
    ''' </summary>
    Friend Shared Function NomeAgendaValido(NomeAgenda As String) As Boolean
        If String.IsNullOrEmpty(NomeAgenda) Then Return False
        For Each c As Char In NomeAgenda
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True when at least one online-booking schedule reports a configuration change, and
    ''' appends the upper-cased names of those schedules to the ByRef NomesAgendas, separated by
    ''' commas. NomesAgendas is appended to, not cleared, so any text the caller passes in stays in
    ''' front of the new names.
    ''' </summary>
    Public Shared Function HouveAlteracaoConfiguracaoAgenda(Optional ByVal SairNaPrimeiraOcorrencia As Boolean = False, Optional ByRef NomesAgendas As String = "") As Boolean
        '---------------------------------------------------------------------------------
        '10/09/2012: Criação
        '---------------------------------------------------------------------------------
        Dim Retorno As Boolean = False
        ' When no schedule has AgendaOnline set, no schedule object is created and the result is
        ' False.
        If ChecaExisteAgendamentoOnline() Then

            Dim ObjAgenda As DoctorsOffice.Util.ClasseAgendaMedica
            ObjAgenda = New DoctorsOffice.Util.ClasseAgendaMedica

            ObjAgenda.DiretorioSistema = DiretorioSistema
            ObjAgenda.DiretorioDados = DiretorioSistema & "\DADOS"

            ' The schedule object is opened read-only. Finalizar in the Finally block releases it
            ' whether the loop finishes or throws.
            ObjAgenda.Init("", "", DoctorsOffice.Util.ClasseAgendaMedica.enumTipoAcessoAgenda.SomenteLeitura)

            Try
                Dim dt As DataTable = getListaAgendasComAgendamentoOnline("NomeAgenda")
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    Dim NomeAgenda As String = ""
                    For Each inc As DataRow In dt.Rows
                        Try
                            NomeAgenda = inc.Item("NomeAgenda").ToString.Trim.ToUpper
                            ' The same object switches to each schedule in turn. A failure on one
                            ' schedule is swallowed and the loop moves on to the next.
                            ObjAgenda.AlterarAgendaAtual(NomeAgenda, DoctorsOffice.Util.ClasseAgendaMedica.enumTipoAcessoAgenda.SomenteLeitura)
                            If ObjAgenda.OcorreuAlteracaoConfiguracaAgenda Then
                                Retorno = True
                                NomesAgendas &= NomeAgenda & ","

                            End If

                        Catch exi As Exception
                        End Try
                    Next
                    ' Strips the trailing comma, e.g. "A,B," becomes "A,B".
                    If NomesAgendas.Length > 0 Then
                        NomesAgendas = NomesAgendas.Substring(0, NomesAgendas.Length - 1)
                    End If



                End If


            Catch ex As Exception
                ' An error outside the per-schedule loop, such as reading the list, returns False
                ' even if some schedules were already flagged. The Finally block still runs.
                Debug.Print(ex.Message)
                Return False

            Finally
                If ObjAgenda IsNot Nothing Then ObjAgenda.Finalizar()

            End Try
        End If


        Return Retorno

    End Function

    ''' <summary>
    ''' Returns True only when the in-memory query finds at least one listaagenda row with
    ''' AgendaOnline nonzero. A Nothing result counts as False.
    ''' </summary>
    Public Shared Function ChecaExisteAgendamentoOnline() As Boolean
        Dim SQLAgendaOnline As String = "select NomeAgenda from listaagenda where AgendaOnline<>0"
        Dim dt As DataTable
        dt = CALROLIA.DAL.dalMemoryTables.getDataTableBySQL(SQLAgendaOnline)

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                dt = Nothing
                Return True
            Else
                dt = Nothing
                Return False
            End If
        Else

            dt = Nothing
            Return False
        End If

    End Function

    ''' <summary>
    ''' campos is put literally into the select list, e.g. "NomeAgenda" gives "select NomeAgenda
    ''' from listaagenda where AgendaOnline&lt;&gt;0". The query runs against the same in-memory
    ''' tables as ChecaExisteAgendamentoOnline.
    ''' </summary>
    Public Shared Function getListaAgendasComAgendamentoOnline(Optional ByVal campos As String = "*") As DataTable
        Dim SQLAgendaOnline As String = "select @CAMPOS from listaagenda where AgendaOnline<>0"
        SQLAgendaOnline = SQLAgendaOnline.Replace("@CAMPOS", campos)

        Return CALROLIA.DAL.dalMemoryTables.getDataTableBySQL(SQLAgendaOnline)


    End Function

    ''' <summary>
    ''' Builds a Collection of SMS confirmation models, one per listaagenda row with
    ''' EnviarSMSConfirmacaoAgendamento='S', keyed by the model's NomeAgenda. The in-memory schedule
    ''' list is refreshed first.
    ''' </summary>
    Public Shared Function getListaAgendasEnviarSMSConfirmacaoAgendamento(Optional ByVal campos As String = "*") As Collection
        MemoryTableDoctors.AtualizarTabelaListaAgendas()

        Dim retArquivoListaAgenda As String = Global.ZenleTro.UIni.INIRead(AgendasINI)

        Dim tmp As String = retArquivoListaAgenda.Replace(vbNullChar, "|")

        Dim itens() As String = tmp.Split("|")
        Dim NomeAgenda As String


        Dim agendaSms As mdlAgendaSMSConfig
        Dim lstSms As New Collection

        ' listaagenda decides which schedules are included, while each schedule's settings come
        ' from the INI through getModelSMSAgenda.
        Dim dtAgendas As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from listaagenda where EnviarSMSConfirmacaoAgendamento='S'")
        Dim dtMedicos As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from medico")

        Dim Agora As Date = Now()
        Dim Amanha As Date = Now.AddDays(1)



        '---coloca o nome do médico correspondente
        For Each inc As DataRow In dtAgendas.Rows

            NomeAgenda = inc.Item("NomeAgenda").ToString.Trim
            agendaSms = getModelSMSAgenda(NomeAgenda)

            'pega o nome do médico correspondente
            For Each incmed As DataRow In dtMedicos.Rows
                ' A doctor matches when medico.Codigo equals the schedule name, ignoring case and
                ' surrounding spaces. Without a match, NomeMedico keeps whatever the model
                ' constructor set.
                If incmed.Item("Codigo").ToString.Trim.ToUpper = NomeAgenda.ToUpper Then

                    agendaSms.NomeMedico = incmed.Item("Nome").ToString.Trim
                    Exit For
                End If
            Next

            ' Collection keys must be unique, so two rows with the same schedule name make Add
            ' throw.
            lstSms.Add(agendaSms, agendaSms.NomeAgenda)
        Next


        Return lstSms


    End Function

    ''' <summary>
    ''' Works like the SMS builder but filters on EnviarWPPConfirmacaoAgendamento='S'. The items are
    ''' still SMS configuration models built by getModelSMSAgenda.
    ''' </summary>
    Public Shared Function getListaAgendasEnviarWPPConfirmacaoAgendamento(Optional ByVal campos As String = "*") As Collection
        MemoryTableDoctors.AtualizarTabelaListaAgendas()

        Dim retArquivoListaAgenda As String = Global.ZenleTro.UIni.INIRead(AgendasINI)

        Dim tmp As String = retArquivoListaAgenda.Replace(vbNullChar, "|")

        Dim itens() As String = tmp.Split("|")
        Dim NomeAgenda As String


        Dim agendaSms As mdlAgendaSMSConfig
        Dim lstSms As New Collection

        Dim dtAgendas As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from listaagenda where EnviarWPPConfirmacaoAgendamento='S'")
        Dim dtMedicos As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from medico")

        Dim Agora As Date = Now()
        Dim Amanha As Date = Now.AddDays(1)



        '---coloca o nome do médico correspondente
        For Each inc As DataRow In dtAgendas.Rows

            NomeAgenda = inc.Item("NomeAgenda").ToString.Trim
            agendaSms = getModelSMSAgenda(NomeAgenda)

            'pega o nome do médico correspondente
            For Each incmed As DataRow In dtMedicos.Rows
                If incmed.Item("Codigo").ToString.Trim.ToUpper = NomeAgenda.ToUpper Then

                    agendaSms.NomeMedico = incmed.Item("Nome").ToString.Trim
                    Exit For
                End If
            Next

            ' The same unique-key rule as the SMS list applies here.
            lstSms.Add(agendaSms, agendaSms.NomeAgenda)
        Next


        Return lstSms


    End Function

    ''' <summary>
    ''' Builds survey models for schedules with EnviarPesquisaAgendamento='S'. PesquisaTipoAtend is
    ''' loaded once into a list, and each schedule then filters that list by its own allowed codes.
    ''' </summary>
    Public Shared Function getListaAgendasEnviarPesquisaAgendamento(Optional ByVal campos As String = "*") As Collection
        MemoryTableDoctors.AtualizarTabelaListaAgendas()

        Dim retArquivoListaAgenda As String = Global.ZenleTro.UIni.INIRead(AgendasINI)

        Dim tmp As String = retArquivoListaAgenda.Replace(vbNullChar, "|")

        Dim itens() As String = tmp.Split("|")
        Dim NomeAgenda As String


        Dim agendaPesquisa As mdlAgendaPESQUISAConfig
        Dim lstPesquisa As New Collection

        Dim dtAgendas As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from listaagenda where EnviarPesquisaAgendamento='S'")
        Dim dtMedicos As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from medico")

        Dim Agora As Date = Now()
        Dim Amanha As Date = Now.AddDays(1)


        '----pega todos os tipos de Pesquisas de Atendimento salvos
        Dim dtPesquisaTpAtend As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from PesquisaTipoAtend")
        Dim LstConfigTpAtend As New List(Of DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend)
        Dim ItemConfigTpAtend As DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend

        '---coloca os dados na Collection LstConfigTpAtend
        For Each dr As DataRow In dtPesquisaTpAtend.Rows
            ItemConfigTpAtend = New DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend
            ' The numeric columns are assigned directly, so they must hold values convertible to
            ' the ORM property types. The text columns are trimmed.
            ItemConfigTpAtend.CodTipoAtendimento = dr.Item("CODTIPOATENDIMENTO")
            ItemConfigTpAtend.TipoAtendimento = dr.Item("TIPOATENDIMENTO").ToString.Trim
            ItemConfigTpAtend.DiasApos = dr.Item("DIASAPOS")
            ItemConfigTpAtend.ModeloEnviar = dr.Item("MODELOENVIAR")
            ItemConfigTpAtend.EnviarPesquisaSMS = dr.Item("ENVIARPESQUISASMS").ToString.Trim
            ItemConfigTpAtend.EnviarPesquisaZAP = dr.Item("ENVIARPESQUISAZAP").ToString.Trim
            ItemConfigTpAtend.EnviarPesquisaEMAIL = dr.Item("ENVIARPESQUISAEMAIL").ToString.Trim
            ItemConfigTpAtend.CodPesquisaTpAtend = dr.Item("CODPESQUISATPATEND")

            LstConfigTpAtend.Add(ItemConfigTpAtend)
        Next

        '---coloca o nome do médico correspondente
        For Each inc As DataRow In dtAgendas.Rows

            NomeAgenda = inc.Item("NomeAgenda").ToString.Trim
            ' Each schedule receives the full list and keeps only the entries its INI section
            ' allows.
            agendaPesquisa = getModelPesquisaAgenda(NomeAgenda, LstConfigTpAtend)

            'pega o nome do médico correspondente
            For Each incmed As DataRow In dtMedicos.Rows
                If incmed.Item("Codigo").ToString.Trim.ToUpper = NomeAgenda.ToUpper Then

                    agendaPesquisa.NomeMedico = incmed.Item("Nome").ToString.Trim
                    Exit For
                End If
            Next

            ' The collection is keyed by the model's NomeAgenda, so duplicate schedule names make
            ' Add throw.
            lstPesquisa.Add(agendaPesquisa, agendaPesquisa.NomeAgenda)
        Next


        Return lstPesquisa


    End Function

    ''' <summary>
    ''' Reads one schedule's section of the schedules INI into an SMS model. Most flags count as on
    ''' for any value other than "0", and missing keys default to "0". The WhatsApp key counts only
    ''' when it is exactly "-1".
    ''' </summary>
    Public Shared Function getModelSMSAgenda(NomeAgenda As String) As mdlAgendaSMSConfig

        Dim retiaaconf As mdlAgendaSMSConfig = New mdlAgendaSMSConfig(NomeAgenda)

        Dim strSMSEnviarConfirmacaoAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSEnviarConfirmacaoAgendamento", "0").Trim

        Dim strWPPEnviarConfirmacaoAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "WPPEnviarConfirmacaoAgendamento", "0").Trim

        Dim strSMSDiasAntesEnviarConfirmacaoAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSDiasAntesEnviarConfirmacaoAgendamento", "1").Trim
        Dim strSMSEnviarEvitandoSabadoDomingo As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSEnviarEvitandoSabadoDomingo", "0").Trim
        Dim strSMSExcluirAgendamentoCancelado As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSExcluirAgendamentoCancelado", "0").Trim

        Dim strSMSTextoConfirmacaoAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSTextoConfirmacaoAgendamento", "").Trim

        Dim strSMSEnviarLinkListaEspera As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSEnviarLinkListaEspera", "0").Trim
        Dim strSMSTextoListaEspera As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSTextoListaEspera", "").Trim
        Dim intSMSDiasAntesEnviarConfirmacaoAgendamento As Integer = 1
        Dim retObterSMSFoneEnviarAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "SMSFoneEnviarAgendamento", "0").Trim

        retiaaconf.UsaSMSConfirmaAgenda = IIf(strSMSEnviarConfirmacaoAgendamento = "0", False, True)
        ' A missing or non-numeric day count falls back to 1, e.g. "abc" gives 1 and "3" gives 3.
        retiaaconf.SMSConfirmaAgendaDiasAntes = IIf(Integer.TryParse(strSMSDiasAntesEnviarConfirmacaoAgendamento, intSMSDiasAntesEnviarConfirmacaoAgendamento), intSMSDiasAntesEnviarConfirmacaoAgendamento, 1)
        retiaaconf.SMSConfirmaAgendaEnviarDiaUtil = IIf(strSMSEnviarEvitandoSabadoDomingo = "0", False, True)
        retiaaconf.SMSConfirmaAgendaExcluirAoCancelar = IIf(strSMSExcluirAgendamentoCancelado = "0", False, True)
        ' The confirmation text is loaded only when SMS or WhatsApp confirmation is on. An empty
        ' per-schedule text falls back to the default in the SMS section of the main INI.
        If retiaaconf.UsaSMSConfirmaAgenda Or strWPPEnviarConfirmacaoAgendamento = "-1" Then
            retiaaconf.SMSConfirmaAgendaTextoOriginal = IIf(strSMSTextoConfirmacaoAgendamento = "", Global.ZenleTro.UIni.INIRead(DoctorsINI, "SMS", "TextoSMSConfirmacaoAgendamentoPadrao", "").Trim, strSMSTextoConfirmacaoAgendamento)
        End If

        retiaaconf.UsaSMSListaEspera = IIf(strSMSEnviarLinkListaEspera = "0", False, True)
        If retiaaconf.UsaSMSListaEspera Then
            ' The waiting-list text follows the same rule: it is loaded only when that feature is
            ' on and falls back to the main INI default when empty.
            retiaaconf.SMSListaEsperaTextoOriginal = IIf(strSMSTextoListaEspera = "", Global.ZenleTro.UIni.INIRead(DoctorsINI, "SMS", "TextoSMSListaEsperaPadrao", "").Trim, strSMSTextoListaEspera)
        End If

        ' A missing key gives "0", which becomes 0. A non-numeric value such as "x" makes
        ' Convert.ToInt32 throw a FormatException.
        retiaaconf.SMSConfirmaAgendaFoneAEnviar = Convert.ToInt32(retObterSMSFoneEnviarAgendamento)

        Return retiaaconf

    End Function

    ''' <summary>
    ''' Reads one schedule's survey settings. Allowed attendance types are a semicolon-separated
    ''' code list, e.g. "3;7;" gives codes 3 and 7 with empty pieces skipped. Each code is resolved
    ''' against LstConfigAtendimentos, and codes without a matching entry are dropped.
    ''' </summary>
    Public Shared Function getModelPesquisaAgenda(NomeAgenda As String, LstConfigAtendimentos As List(Of DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend)) As mdlAgendaPESQUISAConfig

        Dim retiaaconf As mdlAgendaPESQUISAConfig = New mdlAgendaPESQUISAConfig(NomeAgenda)

        Dim strEnviarPesquisaAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarPesquisaAgendamento", "0").Trim
        Dim strPESQUISAEnviarEvitarFinalDeSemana As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarEvitarFinalDeSemana", "0").Trim
        Dim strPESQUISAEnviarTextoMensagem As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarTextoMensagem", "").Trim
        Dim strPesquisaTipoAtendimentosPermitidos As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarAtendimentosPermitidos", "").Trim

        Dim strPESQUISAEnviarPorWPP As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarPorWPP", "0").Trim
        Dim strPESQUISAEnviarPorSMS As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarPorSMS", "0").Trim
        Dim strPESQUISAEnviarPorEMAIL As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PESQUISAEnviarPorEMAIL", "0").Trim
        Dim retObterSMSFoneEnviarAgendamento As String = Global.ZenleTro.UIni.INIRead(AgendasINI, NomeAgenda, "PesquisaFoneEnviarAgendamento", "0").Trim

        Dim ListaConfigAtendimentos As New List(Of DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend)

        '---Pega os Tipos de Atendimentos Permitidos
        If (strPesquisaTipoAtendimentosPermitidos <> "") Then

            Dim ItemLstConfig As New DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend
            Dim vCodTipoAtendPermitido As Integer = 0

            'Joga os Tipos de Atendimentos Permitidos em uma Lista
            Dim NumerosPermitidos As String() = strPesquisaTipoAtendimentosPermitidos.Split(";")
            For i As Integer = 0 To NumerosPermitidos.Length - 1
                If (NumerosPermitidos(i) <> "") Then
                    ' Integer.Parse throws on a non-numeric piece such as "3a", and nothing here
                    ' catches it.
                    vCodTipoAtendPermitido = Integer.Parse(NumerosPermitidos(i))
                    ItemLstConfig = New DoctorsOffice.Util.Orms.ClasseORMPesquisaTipoAtend
                    ' Find returns the first entry with that code, or Nothing when no entry has
                    ' it.
                    ItemLstConfig = LstConfigAtendimentos.Find(Function(f) f.CodTipoAtendimento = vCodTipoAtendPermitido)
                    If (ItemLstConfig IsNot Nothing) Then
                        ListaConfigAtendimentos.Add(ItemLstConfig)
                    End If
                End If
            Next

        End If

        retiaaconf.UsaPesquisaAgenda = IIf(strEnviarPesquisaAgendamento = "0", False, True)
        retiaaconf.PesquisaAgendaEnviarDiaUtil = IIf(strPESQUISAEnviarEvitarFinalDeSemana = "0", False, True)
        If retiaaconf.UsaPesquisaAgenda Then
            ' The message text is kept only when survey sending is on, and unlike the SMS model
            ' there is no default text to fall back on.
            retiaaconf.PesquisaAgendaTextoOriginal = strPESQUISAEnviarTextoMensagem
        End If

        retiaaconf.PesquisaTipoAtendimentosPermitidos = ListaConfigAtendimentos
        ' Channel flags are stored as the integers 0 and -1, e.g. "1" gives -1 and "0" gives 0.
        retiaaconf.PesquisaPermiteEnvioWPP = IIf(strPESQUISAEnviarPorWPP = "0", 0, -1)
        retiaaconf.PesquisaPermiteEnvioSMS = IIf(strPESQUISAEnviarPorSMS = "0", 0, -1)
        retiaaconf.PesquisaPermiteEnvioEMAIL = IIf(strPESQUISAEnviarPorEMAIL = "0", 0, -1)
        ' The same conversion rule as the SMS phone option applies: a missing key gives 0 and a
        ' non-numeric value throws.
        retiaaconf.PesquisaAgendaFoneAEnviar = Convert.ToInt32(retObterSMSFoneEnviarAgendamento)

        Return retiaaconf

    End Function

    ''' <summary>
    ''' campos replaces the placeholder literally, e.g. "Nome,Codigo" gives "select Nome,Codigo from
    ''' profissionais".
    ''' </summary>
    Public Shared Function getListaProfissionais(Optional ByVal campos As String = "*") As DataTable
        Dim SqlProfissionais As String = "select @CAMPOS from profissionais"
        SqlProfissionais = SqlProfissionais.Replace("@CAMPOS", campos)

        Return CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SqlProfissionais)
    End Function

    Public Shared Function getUsuarioCurriculoFoto(nomeUsuario As String) As DataTable
        ' Joins UsuarioDoctors to DetalhePessoas on CodDetalhePessoa and filters on Codigo.
        Dim sqlUsuario As String = "select Codigo,Nome,CodDetalhePessoa,Foto,CodObsCurriculum,CodObsCurriculumResumido from UsuarioDoctors join DetalhePessoas on UsuarioDoctors.CodDetalhePessoa=DetalhePessoas.CodDetalhePessoa Where Codigo='@NOMEUSUARIO'"

        ' The user name is upper-cased and its single quotes are doubled before it replaces the
        ' placeholder inside the quoted literal, e.g. "ab'c" gives 'AB''C'.
        Return CALROLIA.DAL.dalGenerics.getDataTableFromSQL(sqlUsuario.Replace("@NOMEUSUARIO", nomeUsuario.ToUpper.Replace("'", "''")))
    End Function
    Public Shared Function getObsGeralByCod(idobs As Integer) As CALROLIA.Model.mdlObsGeral
        Dim SQL As String = "select * from ObsGeral where CodObs=@IDObs"
        Dim dalObsGeral As New CALROLIA.DAL.dalObsGeral(cmd)

        ' The integer id replaces the placeholder directly, e.g. 12 gives "CodObs=12". The DAL is
        ' built on the shared cmd object.
        Return dalObsGeral.dbSelectToModel(SQL.Replace("@IDObs", idobs))

    End Function

    Public Shared Function getAgendaOnlineAgendaUnica(DataAPartir As Date, NomeAgenda As String) As List(Of DoctorsOffice.Util.AgendamentoOnline.AgOnlineResumido)

        Return Nothing
    End Function

End Class
End Namespace
