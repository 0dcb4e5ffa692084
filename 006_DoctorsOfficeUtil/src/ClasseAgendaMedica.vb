' Manages one scheduling agenda at a time over table files and INI settings. It builds a day's
' slot list from per-date special records, weekday or general INI ranges, working days and
' holidays, then subtracts booked rows to answer free-slot searches, reserve or block a slot, list
' the agendas a user may open and list the insurers the linked professional accepts.
' AlterarAgendaAtual, which Init calls when a name is given, picks the INI file and section and
' resets the lazily filled caches. Each table opens on first use through its private property; the
' agenda table's property also creates and initializes daAgenda, so booking queries must touch
' tbAgenda before using daAgenda. Errors from opening tables or inserting are left in LastError
' and DescricaoErro instead of being thrown, and Finalizar, also run by Dispose, closes whatever
' tables were opened.
Option Strict Off
Option Explicit On
Imports PribeVio
Imports ZenleTro

Public Class ClasseAgendaMedica
    Implements IDisposable

    ''' <summary>
    ''' Success status for table seeks and moves, and the value LastError is compared against.
    ''' CarregaFeriados, ObterListaConvenios and ObterHorariosDeterminadosDiaAgendaOnLine declare a
    ''' local Ok that hides this constant inside those methods.
    ''' </summary>
    Private Const Ok As Integer = 0
    Private Const cAgendaHorarioReservado = "XXXX HORÁRIO EM USO POR "
    Private Const cAgendaHorarioBloqueado = "XXXX    HORÁRIO NÃO DISPONÍVEL   XXXX"
    Private Const cErroGenerico As Integer = -1

    ''' <summary>
    ''' Closed by Finalizar. CarregaFeriados works on a local table declared with the same name, so
    ''' the holiday load opens and closes its own object rather than this one.
    ''' </summary>
    Private tbFeriados As New BtrvTable

    ''' <summary>
    ''' Supplies the field definition passed when the holiday table is opened in CarregaFeriados.
    ''' </summary>
    Private Tabelas As New TabelasDoctors
    ''' <summary>
    ''' Set by PreencheFeriados after the first load and cleared only in Init. AlterarAgendaAtual
    ''' leaves it alone, so the holiday collections carry over when the instance switches agendas.
    ''' </summary>
    Private CarregouFeriados As Boolean
    ''' <summary>
    ''' Slot list built from the general INI ranges (InicioManha, FimManha and their afternoon and
    ''' night counterparts) by ObterHorariosGeraisAgenda; it is assigned on the first build and
    ''' cleared by CarregaConfiguracoesAgenda.
    ''' </summary>
    Private ListaHorariosGeral As Collection
    ''' <summary>
    ''' Weekday slot lists indexed by Weekday with Sunday as 1, so positions 1 to 7 are filled.
    ''' ObterHorariosGeraisAgenda trusts an entry when the matching HorariosDiaSemanaObtidos flag is
    ''' True, and hands that same Collection object to later callers for that weekday.
    ''' </summary>
    Private ListaHorariosSemanais(7) As Collection
    Private HorariosDiaSemanaObtidos(7) As Boolean
    ''' <summary>
    ''' Today's date as a short date string, taken once in Init. Free-slot searches use it as their
    ''' default start and to skip past hours, so an instance kept open past midnight keeps the old
    ''' date until Init runs again.
    ''' </summary>
    Private DataAtual As String = ""
    ''' <summary>
    ''' Path of the INI whose Medicos section lists doctor agendas; resolved once by
    ''' ObterNomeArquivoMedicosINI and then reused.
    ''' </summary>
    Private NomeArquivoMedicosINI As String
    ''' <summary>
    ''' Current user name as passed through UString.ULCase in Init; written into reserved and
    ''' blocked rows and compared with agenda names in ObterColecaoAgendas.
    ''' </summary>
    Private Usuario As String

    ''' <summary>
    ''' Backing fields for the lazily opened tables. Nothing means the table was never opened, which
    ''' is what Finalizar tests before closing each one.
    ''' </summary>
    Private m_tbAgenda As BtrvTable = Nothing
    Private m_tbCfgHorario As BtrvTable = Nothing
    Private m_tbTipoAtendimento As BtrvTable = Nothing
    Private m_tbAtendimentosAgendamento As BtrvTable = Nothing
    Private m_tbProfissionais As BtrvTable = Nothing
    Private m_tbProfissionalConvenio As BtrvTable = Nothing
    Private m_tbConvenio As BtrvTable = Nothing

    ''' <summary>
    ''' Declared without a type, so they hold Object and Nothing can stand for not read yet, apart
    ''' from a real 0 or empty string. The matching public properties fill them on first access;
    ''' CarregaConfiguracoesAgenda resets the text and count ones and AlterarAgendaAtual the two
    ''' codes.
    ''' </summary>
    Private m_CodigoMedicoAgenda = Nothing
    Private m_CodigoProfissional = Nothing
    Private m_Especialidade = Nothing
    Private m_Descricao = Nothing
    Private m_DonoAgenda = Nothing
    Private m_DiasTrabalho = Nothing
    ''' <summary>
    ''' Uses the ValorNaoObtido member (-1) as its unread marker instead of Nothing. A new instance
    ''' holds 0 here until CarregaConfiguracoesAgenda sets -1, and 0 is
    ''' eAgendaMarcacaoOnLineNaoPermite, so before an agenda is chosen the property returns that
    ''' without reading the INI.
    ''' </summary>
    Private m_DisponivelMarcacaoOnLine As enumAgendaMarcacaoOnLine
    ''' <summary>
    ''' Same marker scheme; its default 0 equals eAgendaDorviNexNaoPermiteAgenda until
    ''' CarregaConfiguracoesAgenda sets -1.
    ''' </summary>
    Private m_DisponivelDorviNex As enumAgendaDorviNex
    Private m_NDiasObterHorariosLivresOnline = Nothing

    ''' <summary>
    ''' Name of the open agenda; it picks the .MED file and the configuration section. Assigning it
    ''' directly neither closes the old table nor resets the caches; AlterarAgendaAtual does both.
    ''' </summary>
    Public AgendaAtual As String
    ''' <summary>
    ''' True when the name appears in the Medicos section of NomeArquivoMedicosINI. It decides which
    ''' INI file and section hold this agenda's settings and which source ObterDescricaoAgenda,
    ''' ObterEspecialidadeAgenda and ObterCodigoMedicoAgenda read.
    ''' </summary>
    Public AgendaDeMedico As Boolean
    ''' <summary>
    ''' Set by AlterarAgendaAtual; when it is eAcessoAgendaAgendamentoOnLine, ObterListaConvenios
    ''' keeps just the insurers flagged for on-line display.
    ''' </summary>
    Public TipoAcessoAgenda As enumTipoAcessoAgenda
    ''' <summary>
    ''' File and section for this agenda's settings: the agenda's own INI with section Agenda for
    ''' doctor agendas, otherwise AGENDAS.INI in the data directory with the agenda name as section.
    ''' Nearly every INI read in the class goes through this pair.
    ''' </summary>
    Public NomeArquivoINIAgenda As String
    Public SecaoINIAgenda As String
    ''' <summary>
    ''' Loaded from AnalisarFeriados by CarregaConfiguracoesAgenda. ObterDiaAgenda consults it,
    ''' while ObterHorariosLivres follows its own AnalisaFeriados parameter instead.
    ''' </summary>
    Public AgendaAnalisaFeriados As Boolean
    ''' <summary>
    ''' Filled by Init from the INI when blank; table, INI and marker file paths are all built from
    ''' these two directories.
    ''' </summary>
    Public DiretorioSistema As String
    Public DiretorioDados As String
    ''' <summary>
    ''' Holidays keyed by the full stored date string; FeriadosQueRepetem is keyed by the last four
    ''' characters of that string so one entry matches in any year. CarregaFeriados replaces both
    ''' collections on load.
    ''' </summary>
    Public FeriadosQueNaoRepetem As New Collection
    Public FeriadosQueRepetem As New Collection

    ''' <summary>
    ''' Created by the tbAgenda property the first time the agenda table opens and re-initialized
    ''' with the new table after each agenda change; reading and inserting bookings go through it.
    ''' </summary>
    Public WithEvents daAgenda As ClasseDataAccess

    'Controle de erros
    Public LastError As Integer
    ''' <summary>
    ''' Set after a failed table open or insert, or to -1 when a slot is no longer free. Successful
    ''' calls leave the previous values in place, so read them right after a method reports failure.
    ''' </summary>
    Public DescricaoErro As String

    ''' <summary>
    ''' Read lazily from PermiteAgendamentoOnLine. eAgendaMarcacaoOnLinePermiteHorariosVagos leads
    ''' ObterHorariosLivresAgendaOnLine to offer free slots,
    ''' eAgendaMarcacaoOnLinePermiteHorariosDeterminados to offer configured hours, and any other
    ''' value to offer nothing.
    ''' </summary>
    Public ReadOnly Property DisponivelMarcacaoOnLine As enumAgendaMarcacaoOnLine
        Get
            If m_DisponivelMarcacaoOnLine = enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLineValorNaoObtido Then m_DisponivelMarcacaoOnLine = ObterAgendaDisponivelMarcacaoOnLine()
            Return m_DisponivelMarcacaoOnLine
        End Get
    End Property

    Public ReadOnly Property DisponivelDorviNex As enumAgendaDorviNex
        Get
            If m_DisponivelDorviNex = enumAgendaDorviNex.eAgendaDorviNexValorNaoObtido Then m_DisponivelDorviNex = ObterAgendaDisponivelDorviNex(AgendaAtual)
            Return m_DisponivelDorviNex
        End Get
    End Property

    ''' <summary>
    ''' Doctor code taken from the second comma field of this agenda's line in the Medicos section;
    ''' 0 for a non-doctor agenda or when no line exists. ObterColecaoConveniosAgenda returns
    ''' Nothing when this is 0.
    ''' </summary>
    Public ReadOnly Property CodigoMedicoAgenda As Long
        Get
            If m_CodigoMedicoAgenda Is Nothing Then m_CodigoMedicoAgenda = ObterCodigoMedicoAgenda(AgendaAtual)
            Return CLng(m_CodigoMedicoAgenda)
        End Get
    End Property

    ''' <summary>
    ''' Resolves the professional code through the professionals table on index 5 using
    ''' CodigoMedicoAgenda; 0 when no row matches. ChecarSeMedicoAtendeConvenio uses it as part of
    ''' its seek key.
    ''' </summary>
    Public ReadOnly Property CodigoProfissional As Long
        Get
            If m_CodigoProfissional Is Nothing Then m_CodigoProfissional = ObterCodigoProfissional(CodigoMedicoAgenda)
            Return CLng(m_CodigoProfissional)
        End Get
    End Property

    ''' <summary>
    ''' Comes from field 2 of InfoAgenda for general agendas or from the first comma field of the
    ''' Medicos line for doctor agendas.
    ''' </summary>
    Public ReadOnly Property Descricao As String
        Get
            If m_Descricao Is Nothing Then m_Descricao = ObterDescricaoAgenda(AgendaAtual)
            Return CStr(m_Descricao)
        End Get
    End Property

    ''' <summary>
    ''' Same sources as Descricao: field 2 of InfoAgenda for general agendas, field 5 of the Medicos
    ''' line for doctor agendas.
    ''' </summary>
    Public ReadOnly Property Especialidade As String
        Get
            If m_Especialidade Is Nothing Then m_Especialidade = ObterEspecialidadeAgenda(AgendaAtual)
            Return CStr(m_Especialidade)
        End Get
    End Property

    ''' <summary>
    ''' Owner list read from DonoAgenda and upper-cased; VerificaUsuarioDonoAgenda compares the user
    ''' and group against it.
    ''' </summary>
    Public ReadOnly Property DonoAgenda As String
        Get
            If m_DonoAgenda Is Nothing Then m_DonoAgenda = ObterDonoAgenda(AgendaAtual)
            Return CStr(m_DonoAgenda)
        End Get
    End Property

    ''' <summary>
    ''' Comma list of three-letter day prefixes from DiasDeTrabalho, defaulting to the
    ''' Monday-to-Friday prefixes. ChecarDiaDetrabalho searches it for the day's prefix, and an
    ''' empty value makes every day a working day.
    ''' </summary>
    Public ReadOnly Property DiasTrabalho As String
        Get
            If m_DiasTrabalho Is Nothing Then m_DiasTrabalho = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "DiasDeTrabalho", "Seg,Ter,Qua,Qui,Sex")
            Return CStr(m_DiasTrabalho)
        End Get
    End Property

    ''' <summary>
    ''' Read from NDiasObterHorariosLivresAgendaOnline with default 1 and cached like the other lazy
    ''' settings.
    ''' </summary>
    Public ReadOnly Property NDiasObterHorariosLivresOnline As Integer
        Get
            If m_NDiasObterHorariosLivresOnline Is Nothing Then m_NDiasObterHorariosLivresOnline = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "NDiasObterHorariosLivresAgendaOnline", 1)
            Return CInt(m_NDiasObterHorariosLivresOnline)
        End Get
    End Property

    ''' <summary>
    ''' Opens the agenda's .MED file on first access and hands the same table to daAgenda.
    ''' AbreTabelaAgendaMedica builds the path from AgendaAtual, so the agenda must be chosen first;
    ''' an open failure only sets LastError and DescricaoErro, and the table object is still
    ''' returned.
    ''' </summary>
    Private ReadOnly Property tbAgenda As BtrvTable
        Get
            If m_tbAgenda Is Nothing Then
                m_tbAgenda = New BtrvTable
                AbreTabelaAgendaMedica()
                If daAgenda Is Nothing Then daAgenda = New ClasseDataAccess
                ' daAgenda gets the open table here, which is why code that queries or inserts
                ' through daAgenda reads tbAgenda first.
                daAgenda.Init(TabelasDoctors.enumTabelasDoctors.eAgendaMedica, ClasseDataAccess.enumDataBaseType.eDataBaseTypePublicFolder, m_tbAgenda)
            End If
            Return m_tbAgenda
        End Get
    End Property

    ''' <summary>
    ''' The remaining table properties follow one pattern: create the object, open its file from
    ''' DiretorioDados, keep it for the life of the instance. A failed open leaves the error in
    ''' LastError and the unopened table in the field, so later accesses do not retry the open.
    ''' </summary>
    Private ReadOnly Property tbCfgHorario As BtrvTable
        Get
            If m_tbCfgHorario Is Nothing Then
                m_tbCfgHorario = New BtrvTable
                AbreTabelaConfiguracaoHorarios()
            End If
            Return m_tbCfgHorario
        End Get
    End Property

    Private ReadOnly Property tbTipoAtendimento As BtrvTable
        Get
            If m_tbTipoAtendimento Is Nothing Then
                m_tbTipoAtendimento = New BtrvTable
                AbreTabelaTipoAtendimento()
            End If
            Return m_tbTipoAtendimento
        End Get
    End Property

    Private ReadOnly Property tbConvenio As BtrvTable
        Get
            If m_tbConvenio Is Nothing Then
                m_tbConvenio = New BtrvTable
                AbreTabelaConvenios()
            End If
            Return m_tbConvenio
        End Get
    End Property

    Private ReadOnly Property tbProfissionais As BtrvTable
        Get
            If m_tbProfissionais Is Nothing Then
                m_tbProfissionais = New BtrvTable
                AbreTabelaProfissionais()
            End If
            Return m_tbProfissionais
        End Get
    End Property

    Private ReadOnly Property tbProfissionalConvenio As BtrvTable
        Get
            If m_tbProfissionalConvenio Is Nothing Then
                m_tbProfissionalConvenio = New BtrvTable
                AbreTabelaProfissionalConvenio()
            End If
            Return m_tbProfissionalConvenio
        End Get
    End Property

    Private ReadOnly Property tbAtendimentosAgendamento As BtrvTable
        Get
            If m_tbAtendimentosAgendamento Is Nothing Then
                m_tbAtendimentosAgendamento = New BtrvTable
                AbreTabelaAtendimentosAgendamento()
            End If
            Return m_tbAtendimentosAgendamento
        End Get
    End Property

    ''' <summary>
    ''' Prepares the instance: resolves directories, stores the user and today's date, resets the
    ''' holiday flag and, when a name is given, opens that agenda through AlterarAgendaAtual.
    ''' Callers may set DiretorioSistema and DiretorioDados before calling to skip the INI read.
    ''' </summary>
    Public Sub Init(Optional ByVal NomeAgenda As String = "", Optional UsuarioAtual As String = "", Optional ByVal TipoAcesso As enumTipoAcessoAgenda = enumTipoAcessoAgenda.eAcessoAgendaDoctorsOffice)

        ' If either directory is blank, DiretorioSistema is read from the system INI and a blank
        ' DiretorioDados becomes its DADOS subfolder. A blank system directory raises an
        ' exception, the one explicit Throw in the class.
        If DiretorioSistema = "" Or DiretorioDados = "" Then
            DiretorioSistema = UIni.WinINIRead("Doctors", "DiretorioSistema", "")
            If DiretorioSistema = "" Then Throw New System.Exception("DiretorioSistema/DiretorioDados não indicados")
            If DiretorioDados = "" Then DiretorioDados = DiretorioSistema & "\DADOS"
        End If

        Me.Usuario = UString.ULCase(UsuarioAtual)
        CarregouFeriados = False
        ' Fixes what counts as today for this instance; see the DataAtual field.
        DataAtual = Now.ToShortDateString

        If NomeAgenda <> "" Then AlterarAgendaAtual(NomeAgenda, TipoAcesso)

    End Sub

    'Esta rotina é necessária porque para alterar de uma agenda para outra é necessário fechar o arquivo .MED e para isto precisamos 'acabar' com o objeto
    'agenda atual. Caso contrário, se abrirmos uma nova agenda enquanto uma já está aberta, ficarão duas tabelas .MED abertas, uma para cada agenda
    Public Sub AlterarAgendaAtual(ByVal NomeAgenda As String, Optional ByVal TipoAcesso As enumTipoAcessoAgenda = enumTipoAcessoAgenda.eAcessoAgendaDoctorsOffice)

        ' The Medicos INI path must be known before ChecarSeAgendaDeMedico below reads it.
        ObterNomeArquivoMedicosINI()

        ' Closing and dropping the previous table makes the next tbAgenda access open the new
        ' agenda's file; without it two .MED files would stay open and queries would keep reading
        ' the old one.
        If Not m_tbAgenda Is Nothing Then tbAgenda.CloseTable()
        m_tbAgenda = Nothing

        AgendaAtual = NomeAgenda
        TipoAcessoAgenda = TipoAcesso
        ' The If below uses this to choose the INI file and section, and everything
        ' CarregaConfiguracoesAgenda reads depends on that choice, hence this order.
        AgendaDeMedico = ChecarSeAgendaDeMedico(AgendaAtual)

        If AgendaDeMedico Then
            NomeArquivoINIAgenda = DiretorioSistema & "\" & NomeAgenda & ".ini"
            SecaoINIAgenda = "Agenda"
        Else
            NomeArquivoINIAgenda = DiretorioDados & "\AGENDAS.INI"
            SecaoINIAgenda = NomeAgenda
        End If

        ' The codes are cleared here rather than in CarregaConfiguracoesAgenda, so reloading
        ' settings alone keeps them.
        m_CodigoMedicoAgenda = Nothing
        m_CodigoProfissional = Nothing

        CarregaConfiguracoesAgenda()

    End Sub

    ''' <summary>
    ''' Re-reads agenda-level settings and drops the caches built from the INI: the holiday switch,
    ''' the general and weekday slot lists and the lazy text and flag properties. Call it after
    ''' editing the agenda's INI so later slot queries see the change.
    ''' </summary>
    Public Sub CarregaConfiguracoesAgenda()

        ' Reads AnalisarFeriados with default -1; any value whose Val is not 0 turns holiday
        ' checking on.
        AgendaAnalisaFeriados = AgendaDeveChecarFeriados()

        'Configuração de horários
        ListaHorariosGeral = Nothing
        ' Both arrays are cleared together so no weekday flag survives without its list.
        For i = 0 To 7
            ListaHorariosSemanais(i) = Nothing
            HorariosDiaSemanaObtidos(i) = False
        Next

        m_Especialidade = Nothing
        m_Descricao = Nothing
        m_DonoAgenda = Nothing
        m_DiasTrabalho = Nothing
        ' The -1 markers make the next property read go back to the INI.
        m_DisponivelMarcacaoOnLine = enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLineValorNaoObtido
        m_DisponivelDorviNex = enumAgendaDorviNex.eAgendaDorviNexValorNaoObtido
        m_NDiasObterHorariosLivresOnline = Nothing

    End Sub

    ''' <summary>
    ''' Closes each table that was opened; tables never touched are Nothing and skipped. The fields
    ''' are not set back to Nothing here, and Dispose calls this once through its guard.
    ''' </summary>
    Public Sub Finalizar()

        If Not tbFeriados Is Nothing Then tbFeriados.CloseTable()

        If Not m_tbAgenda Is Nothing Then m_tbAgenda.CloseTable()

        If Not m_tbTipoAtendimento Is Nothing Then m_tbTipoAtendimento.CloseTable()

        If Not m_tbAtendimentosAgendamento Is Nothing Then m_tbAtendimentosAgendamento.CloseTable()

        If Not m_tbCfgHorario Is Nothing Then m_tbCfgHorario.CloseTable()
        If Not m_tbConvenio Is Nothing Then m_tbConvenio.CloseTable()

        If Not m_tbProfissionais Is Nothing Then m_tbProfissionais.CloseTable()

        If Not m_tbProfissionalConvenio Is Nothing Then m_tbProfissionalConvenio.CloseTable()

    End Sub

    ''' <summary>
    ''' Returns the booking rows of one date through daAgenda. Data may come in the caller's form,
    ''' since AjustaData converts it for the filter; with ObterAgendamentoCompleto False only Data
    ''' and Hora are loaded, which is enough for ObterDiaAgenda's free-slot test.
    ''' </summary>
    Public Function ObterColecaoAgendamentos(ByVal Data As String, Optional ByVal ObterAgendamentoCompleto As Boolean = True) As Collection

        Dim Colecao As New Collection
        'força a abertura da tabela de agenda
        Dim AgendaEOF = tbAgenda.EOF

        ' The condition HORA>'' leaves out rows whose hour is empty.
        daAgenda.GetByFilter(Colecao, True, 0, IIf(ObterAgendamentoCompleto, "*", "Data,Hora"), "Data='" & AjustaData(Data) & "' AND HORA>''", "", -1)

        Return Colecao

    End Function

    ''' <summary>
    ''' Slot list for one date as ClasseHorarioAgenda objects with only Hora set, covering all
    ''' periods with repeated hours expanded. DiaBloqueado and DiaTemConfiguracaoEspecial come back
    ''' ByRef from ObterHorariosAgenda; passing ConfiguracaoHorariosPeriodo uses prefetched special
    ''' days instead of seeking the configuration table.
    ''' </summary>
    Public Function ObterColecaoHorariosAgenda(ByVal Data As String, Optional ByRef DiaBloqueado As Boolean = Nothing, Optional ByRef DiaTemConfiguracaoEspecial As Boolean = Nothing, Optional ByVal ConfiguracaoHorariosPeriodo As Collection = Nothing) As Collection

        Return ConverteHorariosStringObjeto(ObterHorariosAgenda(Data, DiaBloqueado, , enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos, enumTipoRetornoHorariosAgenda.eRetornoHorariosIndividuais, DiaTemConfiguracaoEspecial, , ConfiguracaoHorariosPeriodo))

    End Function

    ''' <summary>
    ''' Builds a ClasseDiaAgenda per date from DataInicial to DataFinal inclusive, keyed by the date
    ''' text. Special-day configuration for the whole range is read once up front and shared by all
    ''' days, avoiding one seek per day; an empty DataFinal means just DataInicial.
    ''' </summary>
    Public Function ObterColecaoDiaAgenda(ByVal DataInicial As String, Optional ByVal DataFinal As String = "", Optional ByVal DeveObterHorarios As Boolean = True, Optional ByVal DeveObterAgendamentos As Boolean = True, Optional ByVal DeveObterHorariosLivres As Boolean = True) As Collection

        Dim Colecao As New Collection
        Dim ColecaoDiaAgenda As New Collection

        If DataFinal = "" Then DataFinal = DataInicial

        ' One pass over the configuration table for the range; days missing from it fall back to
        ' the INI ranges inside ObterHorariosAgenda.
        ColecaoDiaAgenda = ObterColecaoConfiguracaoHorariosPeriodo(DataInicial, DataFinal)

        Dim Data = DataInicial

        DataFinal = AjustaData(DataFinal)
        ' DataFinal is converted once and each day is converted for the comparison, so the loop
        ' relies on AjustaData's output sorting in date order.
        While AjustaData(Data) <= DataFinal

            Dim DiaAgenda = ObterDiaAgenda(Data, DeveObterHorarios, DeveObterAgendamentos, DeveObterHorariosLivres, ColecaoDiaAgenda)
            ' The first key is the date as the caller passed it; IncDay returns short date
            ' strings, so from the second day on the keys follow the current culture's short date
            ' format.
            Colecao.Add(DiaAgenda, Data)

            Data = IncDay(Data, 1)

        End While

        Return Colecao

    End Function

    ''' <summary>
    ''' Assembles one day: its slots, its bookings and the slots left free. Steps run in a fixed
    ''' order with early exits: a day with no slots or blocked ends first, then a holiday, and
    ''' bookings are read after both, so blocked days and holidays come back with empty Agendamentos
    ''' and HorariosLivres.
    ''' </summary>
    Public Function ObterDiaAgenda(ByVal Data As String, Optional ByVal DeveObterHorarios As Boolean = True, Optional ByVal DeveObterAgendamentos As Boolean = True, Optional ByVal DeveObterHorariosLivres As Boolean = True,
                                    Optional ByVal ConfiguracaoHorariosPeriodo As Collection = Nothing) As ClasseDiaAgenda

        Dim DiaAgenda As New ClasseDiaAgenda

        Dim DiaBloqueado As Boolean
        Dim TemFeriado As Boolean
        Dim DescricaoFeriado = ""
        Dim DiaTemConfiguracaoEspecial As Boolean

        'Inicializações do DiaAgenda
        DiaAgenda.Agenda = AgendaAtual
        DiaAgenda.Data = Data
        DiaAgenda.Feriado = False
        DiaAgenda.DiaBloqueado = False
        DiaAgenda.HorariosLivres = New Collection

        DiaTemConfiguracaoEspecial = False

        'Obtenção dos horários do dia da agenda
        If DeveObterHorarios Or DeveObterHorariosLivres Then

            ' When ObterColecaoDiaAgenda passes ConfiguracaoHorariosPeriodo, it replaces the
            ' per-day seek; DiaTemConfiguracaoEspecial returns True when a special-day record
            ' supplied slots or blocked the day.
            DiaAgenda.Horarios = ObterColecaoHorariosAgenda(AjustaData(Data), DiaBloqueado, DiaTemConfiguracaoEspecial, ConfiguracaoHorariosPeriodo)

            ' A zero count also covers days outside DiasTrabalho, since ObterHorariosGeraisAgenda
            ' returns an empty list for them; such days are reported as blocked, not as holidays.
            If DiaBloqueado Or DiaAgenda.Horarios.Count = 0 Then
                'Bloqueado por configurações do dia
                DiaAgenda.DiaBloqueado = True
                DiaAgenda.Agendamentos = New Collection
                Return DiaAgenda
            End If

        Else
            DiaAgenda.Horarios = New Collection 'inicializando como uma coleção vazia caso não deva obter
        End If

        'Verificar se o dia da agenda é feriado
        If AgendaAnalisaFeriados And Not DiaTemConfiguracaoEspecial Then 'caso a agenda tenha uma configuração especial para o dia, não deve analisar feriados
            ' A special-day record takes precedence over holidays, so a holiday with its own
            ' configuration still offers slots. When DeveObterHorarios and DeveObterHorariosLivres
            ' are both False the special-day flag stays False and the holiday test still runs.
            TemFeriado = ChecarFeriado(AjustaData(Data), DescricaoFeriado)
            If TemFeriado Then
                DiaAgenda.Feriado = True
                DiaAgenda.DescricaoFeriado = DescricaoFeriado
                DiaAgenda.Agendamentos = New Collection
                Return DiaAgenda
            End If
        End If

        'relacao de horários para marcação
        If DeveObterAgendamentos Or DeveObterHorariosLivres Then
            ' When just free slots are wanted, the rows are read with Data and Hora alone.
            DiaAgenda.Agendamentos = ObterColecaoAgendamentos(Data, DeveObterAgendamentos)
        Else
            DiaAgenda.Agendamentos = New Collection
        End If

        'Obtenção dos horários livres do dia da agenda
        If DeveObterHorariosLivres Then

            Dim Horario As String
            Dim Vago As Boolean
            Dim Horarios = DiaAgenda.Horarios

            ' Each configured hour, repeats included, is tested against the bookings; unlike
            ' ObterHorariosLivres, no past-hour or preference filter is applied here.
            For i = 1 To Horarios.Count

                Horario = Horarios(i).Hora
                Vago = True

                'Se não existe agendamento, portanto, o Horário está vago (DiaAgenda.Agendamentos.Count = 0), então é desnecessário chamar a funçao verificar 
                'pois ela vai gerar um erro na linha (MoveNext) (Object Variable or with block variable not set)
                If DiaAgenda.Agendamentos.Count > 0 Then
                    ' VerificarHorarioExisteColecaoAgendamentos stops at the first booking later
                    ' than the hour, so it relies on the rows arriving in ascending hour order.
                    Vago = Not VerificarHorarioExisteColecaoAgendamentos(DiaAgenda.Agendamentos, Horario)
                End If

                If Vago Then
                    'Ok o Horário não existe na colecao de table.... vai pra colecao de horariosVagosDoDia
                    Dim HorarioAgenda = New ClasseHorarioAgenda
                    HorarioAgenda.Hora = Horario
                    DiaAgenda.HorariosLivres.Add(HorarioAgenda)
                End If

            Next

        End If

        Return (DiaAgenda)

    End Function

    'Retorna a coleção de horários livres da agenda a partir da data solicitada
    Public Function ObterHorariosLivres(Optional ByVal OpcaoData As enumPreferenciaData = enumPreferenciaData.eDataHoje, Optional ByVal DataDesejada As String = "", Optional ByVal OpcaoHorarios As enumPreferenciaHorario = enumPreferenciaHorario.eHorarioQualquerHorario, Optional ByVal HorarioDesejado As String = "",
                                   Optional ByVal QtdDiasRetornar As Integer = 0, Optional ByVal QtdHorariosQueDevoRetornar As Integer = 50, Optional NumeroMaximoDeDias As Integer = 30, Optional QtMaximoHorariosPorDia As Object = 0, Optional AnalisaFeriados As Boolean = True, Optional ColecaoResultadoAnterior As Collection = Nothing) As Collection

        ' Walks forward day by day from the start chosen by OpcaoData; for each day it takes the
        ' slots, drops holidays, blocked days, today's past hours, hours outside the preference
        ' and booked hours, and appends the rest as ClasseHorarioAgenda with Data and Hora. It
        ' ends when QtdHorariosQueDevoRetornar slots were added in this call, QtdDiasRetornar days
        ' produced slots, or ObterProximaData returns empty. Passing ColecaoResultadoAnterior
        ' appends into it, which lets ObterHorariosDeterminadosLivresAgendaOnLine gather one day
        ' per call.
        Dim i As Integer
        Dim Data As String
        Dim DataInicial As String
        Dim Horario As String
        Dim DiaBloqueado As Boolean
        Dim DataHoje As String
        Dim HoraAtual As String
        Dim HorarioCrit As Boolean
        Dim HorariosLivresDia As Collection
        Dim ColecaoDiaLivre As Collection
        Dim Resultado As Collection
        Dim LimiteHorarios As Integer
        Dim HorariosManha As Integer
        Dim HorarioTarde As Integer
        Dim HorariosNoite As Integer
        Dim ArraySplit() As String
        Dim Agenda As String

        If ColecaoResultadoAnterior Is Nothing Then
            Resultado = New Collection
        Else
            Resultado = ColecaoResultadoAnterior
        End If

        'Analisar o QtMaximoHorariosPorDia
        If TypeName(QtMaximoHorariosPorDia) = "String" Then
            ' A String gives per-period caps as morning,afternoon,night; the padding commas keep
            ' indexes 0 to 2 present, so "2,2" becomes "2,2,,," and yields 2, 2 and 0.
            ArraySplit = Split(QtMaximoHorariosPorDia + ",,,", ",")
            HorariosManha = Val(ArraySplit(0))
            HorarioTarde = Val(ArraySplit(1))
            HorariosNoite = Val(ArraySplit(2))
        Else
            ' 0 means no per-day limit: LimiteHorarios stays 0 and the period checks below are
            ' skipped.
            If QtMaximoHorariosPorDia = 0 Then
                HorariosManha = 0
                HorarioTarde = 0
                HorariosNoite = 0
            Else
                ' A number N is split between morning and afternoon with nothing at night: N = 5
                ' gives 5 \ 2 = 2 morning and 5 - 2 = 3 afternoon.
                HorariosManha = QtMaximoHorariosPorDia \ 2
                HorarioTarde = QtMaximoHorariosPorDia - HorariosManha
                HorariosNoite = 0
            End If
        End If

        ' Total per-day cap; with "2,2,0" it is 4. The counters j, k, m and l are declared inside
        ' the day loop, so they start at 0 for each day.
        LimiteHorarios = HorariosManha + HorarioTarde + HorariosNoite

        Agenda = Trim(UCase(AgendaAtual))

        ' Compared as text with slot strings such as 08:30 to skip hours already gone today.
        HoraAtual = Left(Now.ToShortTimeString, 5)

        If DataDesejada = "" Then DataDesejada = DataAtual

        ' Index 1 is the one ObterHorarioAgendamentos seeks with a date and an hour; reading
        ' tbAgenda here also opens the agenda table and initializes daAgenda.
        tbAgenda.IndexNumber = 1

        Dim QtDiasProcurados As Integer = 0
        DataHoje = AjustaData(DataAtual)
        ' Data stays in AjustaData form throughout the loop; DataInicial anchors the
        ' NumeroMaximoDeDias window in ObterProximaData.
        Data = ObterDataInicial(DataDesejada, OpcaoData)
        DataInicial = Data
        ' Loads holidays up front so ChecarFeriado inside the loop only does lookups.
        If AnalisaFeriados Then PreencheFeriados()

        'vou executar até que não exista uma próxima data
        While Data <> ""

            ' HorarioCrit records whether this day contributed at least one slot; days without one
            ' are not counted toward QtdDiasRetornar.
            HorarioCrit = False

            If AnalisaFeriados Then
                If ChecarFeriado(Data) Then GoTo ProximoDia
            End If

            ' Slots arrive as strings with special-day records applied and repeated hours
            ' expanded; a non-working day returns an empty list and is passed over by the Count
            ' test below.
            HorariosLivresDia = ObterHorariosAgenda(Data, DiaBloqueado)

            If HorariosLivresDia Is Nothing Or DiaBloqueado Then GoTo ProximoDia

            If HorariosLivresDia.Count > 0 Then

                ' Booked hours for the day, keyed by their hour text, so Contains below is a key
                ' lookup.
                ColecaoDiaLivre = ObterHorarioAgendamentos(Data)

                Dim j As Integer = 0
                Dim k As Integer = 0
                Dim m As Integer = 0
                Dim l As Integer = 0
                Dim horarioValido As Boolean

                For Each Horario In HorariosLivresDia
                    ' Past hours are dropped for today alone; on later days every slot is
                    ' considered.
                    If Data <> DataHoje Or Horario >= HoraAtual Then

                        ' Applies OpcaoHorarios and HorarioDesejado; eHorarioNoHorario is how
                        ' ReservarHorario and BloquearHorario test a single hour.
                        If ChecarSeHorarioEstaNaPreferencia(Horario, HorarioDesejado, OpcaoHorarios) Then

                            horarioValido = True

                            ' With no bookings horarioValido stays True without a lookup.
                            If Not ColecaoDiaLivre Is Nothing Then
                                If ColecaoDiaLivre.Count > 0 Then
                                    horarioValido = Not ColecaoDiaLivre.Contains(Horario)
                                End If
                            End If

                            If horarioValido Then

                                'Caso possua Limite de Horários e já alcançei o limite, devo parar de procurar neste dia
                                If LimiteHorarios = 0 Or j <= LimiteHorarios Then
                                    'o atribuito horarioValido é usado temporariamente para verificar se o horário a ser incluido pode ser incluido de acordo com as novas regras
                                    If LimiteHorarios <> 0 Then

                                        ' Periods here are 05:00 to 11:59 and 12:00 to 18:59; any
                                        ' other hour, including before 05:00, counts as night.
                                        ' With caps "2,2,0" the third morning slot is refused, the
                                        ' first two afternoon slots are accepted and every night
                                        ' slot is refused, because a zero cap refuses its period
                                        ' whenever LimiteHorarios is nonzero.
                                        If Horario >= "05:00" And Horario <= "11:59" Then
                                            If k < HorariosManha And HorariosManha <> 0 Then
                                                k += 1
                                            Else
                                                horarioValido = False
                                            End If
                                        ElseIf Horario >= "12:00" And Horario <= "18:59" Then
                                            If m < HorarioTarde And HorarioTarde <> 0 Then
                                                m += 1
                                            Else
                                                horarioValido = False
                                            End If
                                        Else
                                            If l < HorariosNoite And HorariosNoite <> 0 Then
                                                l += 1
                                            Else
                                                horarioValido = False
                                            End If
                                        End If

                                    End If

                                    If horarioValido Then
                                        HorarioCrit = True
                                        j += 1
                                        ' Data is stored in DataLiteral form, the reverse of the
                                        ' AjustaData form used in the loop.
                                        Resultado.Add(New ClasseHorarioAgenda With {.Data = DataLiteral(Data), .Hora = Horario})

                                        ' i counts slots added in this call, even when appending
                                        ' to ColecaoResultadoAnterior; reaching
                                        ' QtdHorariosQueDevoRetornar leaves both loops at once,
                                        ' and a value of 0 therefore stops after the first slot (i
                                        ' = 1 is already >= 0).
                                        i += 1
                                        If i >= QtdHorariosQueDevoRetornar Then Exit While
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next

            End If

ProximoDia:
            ' QtdDiasRetornar 0 means no day limit; otherwise the search stops once that many days
            ' produced slots. Holiday, blocked and empty days jump here without counting.
            If HorarioCrit Then
                QtDiasProcurados = QtDiasProcurados + 1

                If QtdDiasRetornar <> 0 And QtDiasProcurados >= QtdDiasRetornar Then Exit While
            End If

            ' Returns empty when the OpcaoData rule ends the search or the next day lies beyond
            ' NumeroMaximoDeDias from DataInicial, which ends the While.
            Data = ObterProximaData(Data, DataDesejada, OpcaoData, NumeroMaximoDeDias, DataInicial)

        End While

        Return Resultado

    End Function

    ''' <summary>
    ''' Entry point for on-line booking: picks ordinary free-slot search or configured-hours search
    ''' from DisponivelMarcacaoOnLine, and takes the slot count and per-period caps from the agenda
    ''' INI when the caller passes 0.
    ''' </summary>
    Public Function ObterHorariosLivresAgendaOnLine(Optional ByVal OpcaoData As enumPreferenciaData = enumPreferenciaData.eDataHoje, Optional ByVal DataDesejada As String = "", Optional ByVal OpcaoHorarios As enumPreferenciaHorario = enumPreferenciaHorario.eHorarioQualquerHorario, Optional ByVal HorarioDesejado As String = "",
                                   Optional ByVal QtdDiasRetornar As Integer = 0, Optional ByVal QtdHorariosQueDevoRetornar As Integer = 0, Optional NumeroMaximoDeDias As Integer = 30, Optional QtMaximoHorariosPorDia As Object = 0) As Collection

        ' 0 means use AgendaOnLineMaximoHorarios, default 20.
        If QtdHorariosQueDevoRetornar = 0 Then QtdHorariosQueDevoRetornar = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineMaximoHorarios", 20)

        If DisponivelMarcacaoOnLine = enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLinePermiteHorariosVagos Then

            ' With no caller caps the INI counts are joined as "morning,afternoon,night", default
            ' "2,2,0", so ObterHorariosLivres takes its String branch and caps each period
            ' separately.
            If QtMaximoHorariosPorDia = 0 Then
                Dim horariosManha, horariosTarde, horariosNoite As Integer
                horariosManha = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineNHorariosManha", 2)
                horariosTarde = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineNHorariosTarde", 2)
                horariosNoite = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineNHorariosNoite", 0)
                Dim quantidadeHorariosPeriodos As String = horariosManha & "," & horariosTarde & "," & horariosNoite
                Return ObterHorariosLivres(OpcaoData, DataDesejada, OpcaoHorarios, HorarioDesejado, QtdDiasRetornar, QtdHorariosQueDevoRetornar, NumeroMaximoDeDias, quantidadeHorariosPeriodos)
            Else
                Return ObterHorariosLivres(OpcaoData, DataDesejada, OpcaoHorarios, HorarioDesejado, QtdDiasRetornar, QtdHorariosQueDevoRetornar, NumeroMaximoDeDias, QtMaximoHorariosPorDia)
            End If

        ElseIf DisponivelMarcacaoOnLine = enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLinePermiteHorariosDeterminados Then

            ' Offers just the hours listed for the date, the weekday or in general; see
            ' ObterHorariosDeterminadosLivresAgendaOnLine.
            Return ObterHorariosDeterminadosLivresAgendaOnLine(OpcaoData, DataDesejada, OpcaoHorarios, HorarioDesejado, QtdDiasRetornar, QtdHorariosQueDevoRetornar, NumeroMaximoDeDias, QtMaximoHorariosPorDia)
        Else

            ' Agendas without on-line booking get an empty collection rather than Nothing.
            Return New Collection

        End If

    End Function

    Public Function ObtemHorariosDeterminadosAgendaOnLine(Data As String) As String

        Dim Dias() As String = {"Domingo", "Segunda", "Terca", "Quarta", "Quinta", "Sexta", "Sabado"}
        Dim strDiaSemana As String
        Dim strHorariosGerais As String = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineHorariosGeral", "")
        Dim strHorariosDia As String

        strDiaSemana = Weekday(DataLiteral(Data), FirstDayOfWeek.Sunday)
        strHorariosDia = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineHorarios" & Dias(strDiaSemana - 1), "")

        If strHorariosDia <> "" Then
        End If

    End Function

    ''' <summary>
    ''' Distinct booked hours of one date from the agenda table, stored as values keyed by their
    ''' hour text. Data must match the stored field form, and the seek uses whatever index the
    ''' caller set; ObterHorariosLivres sets index 1 first.
    ''' </summary>
    Public Function ObterHorarioAgendamentos(Data As String) As Collection

        Dim Resultadoagendamentos As New Collection

        Dim Retorno As Integer = tbAgenda.SeekRecord(">=", Data, "00:00")

        ' The seek by >= lands on the first row at or after the date; the loop stops at the first
        ' row of another date or when a move fails.
        Do While Retorno = Ok And tbAgenda.FieldValue("Data") = Data

            ' Several rows may share an hour when the slot repeats; the Contains test keeps one
            ' key per hour, since adding an existing key to a Collection raises an error.
            If Not Resultadoagendamentos.Contains(CStr(tbAgenda.FieldValue("Hora"))) Then
                Resultadoagendamentos.Add(tbAgenda.FieldValue("Hora"), CStr(tbAgenda.FieldValue("Hora")))
            End If

            Retorno = tbAgenda.MoveNext

        Loop

        Return Resultadoagendamentos

    End Function

    ''' <summary>
    ''' DataInvertida must be in AjustaData form; DataLiteral turns it back for Weekday.
    ''' </summary>
    Public Function ChecarDiaDetrabalho(DataInvertida As String) As Boolean

        'Se não existe a preferência de análise de dias de trabalho na ConfiguracaoAgenda, então considera como verdadeiro todos os dias da semana como de trabalho
        If DiasTrabalho = "" Then Return True

        Dim DiaSemana As String

        ' Example: a Tuesday gives "Terça", cut to "Ter", which is found in the default
        ' "Seg,Ter,Qua,Qui,Sex"; a Saturday gives "Sáb" and is not a working day. The test is a
        ' substring search over the whole list.
        DiaSemana = DateToWeekDay(DataLiteral(DataInvertida))
        DiaSemana = Left(DiaSemana, 3)

        Return (InStr(DiasTrabalho, DiaSemana) > 0)

    End Function

    'Esta função serve para verificar se a data passada possui alguma configuração diferente da agenda
    Public Function VerificarConfiguracaoHorarioEspecial(DataInvertida As String) As Boolean

        ' The key is the agenda name trimmed, upper-cased and padded with spaces to eight
        ' characters, record type D and the date. A name longer than eight characters gives Space
        ' a negative count, which raises an exception.
        With tbCfgHorario

            .IndexNumber = 1

            Dim Retorno = .SeekRecord("=", Trim(UCase(AgendaAtual)) & Space(8 - Len(Trim(AgendaAtual))), "D", DataInvertida)

            Return (Retorno = Ok)

        End With

    End Function

    'Rotina criada para obter a colecao de horários de uma determinada agenda em um determinado dia
    Public Function ObterHorariosConfiguracaoDiaAgenda(DataInvertida As String, ByVal OcultarHorarios As enumOpcoesOcultarHorarios, ByRef DiaBloqueado As Boolean, ByRef NRepeticoes As Integer,
                                                       Optional ByVal TipoDeRetorno As enumTipoRetornoHorariosAgenda = enumTipoRetornoHorariosAgenda.eRetornoHorariosIndividuais, Optional ByRef DiaTemConfiguracaoEspecial As Boolean = False, Optional ByRef ConfiguracaoHorarios As String = "") As Collection

        ' Reads the type-D special-day record for one date. No record returns an empty, unblocked
        ' list, which tells ObterHorariosAgenda to fall back to the INI ranges;
        ' BloquearAtendimento S or a range that yields no hours returns empty with DiaBloqueado
        ' set; otherwise the decoded hours come back, trimmed to one period when asked and
        ' expanded by NRepeticoes or packed into the older single-string form.
        Dim Retorno As Integer
        Dim Resultado As New Collection

        DiaBloqueado = False
        DiaTemConfiguracaoEspecial = False

        With tbCfgHorario

            .IndexNumber = 1

            Retorno = .SeekRecord("=", UCase(AgendaAtual), "D", DataInvertida) '1- Verificamos se existe alguma configuraçao especial para o dia.

            If Retorno = Ok Then
                DiaTemConfiguracaoEspecial = True

                If .FieldValue("BloquearAtendimento") = "S" Then
                    DiaBloqueado = True
                    Return Resultado
                Else

                    ' ConfiguracaoHorarios goes back to the caller ByRef and is reused by
                    ' RetiraHorariosPeriodoDiaEscolhido to find the period bounds.
                    ConfiguracaoHorarios = CStr(.FieldValue("FaixaHorarioAtend"))

                    Resultado = DecifraCampoFaixaHorarioAtend(ConfiguracaoHorarios)

                    If Resultado.Count = 0 Then
                        DiaBloqueado = True
                        Return Resultado
                    Else
                        RetiraHorariosPeriodoDiaEscolhido(Resultado, OcultarHorarios, ConfiguracaoHorarios)
                    End If

                    ' NRepeticoes is read after period filtering and applied below.
                    NRepeticoes = .FieldValue("NumRepeticaoHorarios")

                End If

            Else

                Return Resultado

            End If

        End With


        If Not DiaBloqueado Then

            ' The older format packs the raw range text and the repeat count into one string, e.g.
            ' "08:00|12:00|30,2" for one range repeated twice.
            If TipoDeRetorno = enumTipoRetornoHorariosAgenda.eRetornoHorariosFormatoAntigo And DiaTemConfiguracaoEspecial Then
                'Se estiver requisitando no formato antigo, isto é, em coleção dos horarios separados por vírgula (que representa os adicionais) - Type de String, 
                'então modificamos a coleção para uma coleção de Um elemento com o formato esperado
                Resultado = New Collection
                Resultado.Add(Trim(tbCfgHorario.FieldValue("FaixaHorarioAtend")) & "," & NRepeticoes)
            End If

            ' DuplicaHorarios appends the repeats after the originals, so with 3 repetitions
            ' 08:00,08:30 becomes 08:00,08:30,08:00,08:00,08:30,08:30.
            If NRepeticoes > 1 And TipoDeRetorno = enumTipoRetornoHorariosAgenda.eRetornoHorariosIndividuais Then
                'Como estamos retornando os horários individualmente, é preciso Colocar as repetições de cada horário adicional na coleção que será retornada
                DuplicaHorarios(Resultado, NRepeticoes)
            End If

        End If

        Return Resultado

    End Function

    'Ajusta o horário de acordo com o formato HH:MM
    Public Function AjustaHorarioCorreto(Horario As String) As String

        Dim Hora As String
        Dim Minuto As String

        ' Text with a colon is split at it by UString.StrCLeft and StrCRight and each side is
        ' formatted with the pattern 00; text without a colon is formatted as the hour and given
        ' :00. ChecarHora and RetiraHorariosPeriodoDiaEscolhido use it before text comparisons.
        If InStr(Horario, ":") > 0 Then
            Hora = Format(UString.StrCLeft(Horario, ":"), "00")
            Minuto = Format(UString.StrCRight(Horario, ":"), "00")
            Return Hora & ":" & Minuto
        Else
            Return Format(Horario, "00") & ":00"
        End If

    End Function

    'ASSUMO QUE O HORÁRIO JÁ SEJA UMA STRING FORMATADO CORRETAMENTE, E NÃO PRECISA SER VERIFICADO OS DADOS
    Public Function ReservarHorario(Data As String, Horario As String) As Boolean

        ' Before inserting, ObterHorariosLivres is asked for this exact date and hour with holiday
        ' checks on and no per-day caps. An empty answer means the hour is booked, blocked, past,
        ' on a holiday or not configured, and the reservation is refused with LastError -1; the
        ' same call opens the agenda table, so daAgenda is ready for the insert.
        Dim novoRegistroAgenda = New ClasseORMAgendaMedica
        Dim colecao = ObterHorariosLivres(enumPreferenciaData.eDataNoDia, Data, enumPreferenciaHorario.eHorarioNoHorario, Horario, 1, 1, 30, 0)

        ' caso o horario esteja vago
        If colecao.Count > 0 Then
            novoRegistroAgenda.DATA = AjustaData(Data)
            novoRegistroAgenda.HORA = Horario
            novoRegistroAgenda.USRMARCACAO = Usuario
            ' The patient name field carries a marker with the user's name, and since free-slot
            ' searches read just the hour, the row takes the slot like any booking.
            novoRegistroAgenda.NOMEPACIENTE = "XXXX HORÁRIO EM USO POR '" & UCase(Usuario) & "'"

            ' On success MarcarAlteracaoHorario records the date and hour in the agenda's marker
            ' file; on failure daAgenda's error is copied into LastError and DescricaoErro.
            If (daAgenda.Insert(novoRegistroAgenda)) Then
                MarcarAlteracaoHorario(Data, Horario)
                Return True
            Else
                LastError = daAgenda.LastError
                DescricaoErro = daAgenda.LastErrorDescription
                Return False
            End If
        Else
            LastError = -1
            DescricaoErro = "Este horário não está mais livre para marcação. Reserva não foi efetuada"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same flow as ReservarHorario, but the patient name is the cAgendaHorarioBloqueado text; the
    ''' row keeps the hour out of free-slot results like any booking.
    ''' </summary>
    Public Function BloquearHorario(Data As String, Horario As String) As Boolean

        Dim novoRegistroAgenda = New ClasseORMAgendaMedica
        Dim colecao = ObterHorariosLivres(enumPreferenciaData.eDataNoDia, Data, enumPreferenciaHorario.eHorarioNoHorario, Horario, 1, 1, 30, 0)

        ' caso o horario esteja vago
        If colecao.Count > 0 Then
            novoRegistroAgenda.DATA = AjustaData(Data)
            novoRegistroAgenda.HORA = Horario
            novoRegistroAgenda.USRMARCACAO = Usuario
            novoRegistroAgenda.NOMEPACIENTE = cAgendaHorarioBloqueado

            If (daAgenda.Insert(novoRegistroAgenda)) Then
                MarcarAlteracaoHorario(Data, Horario)
                Return True
            Else
                LastError = daAgenda.LastError
                DescricaoErro = daAgenda.LastErrorDescription
                Return False
            End If
        Else
            LastError = -1
            DescricaoErro = "Este horário não está mais livre e não é possível efetuar o bloqueio."
            Return False
        End If

    End Function

    ''' <summary>
    ''' Overwrites TEMP\&lt;agenda&gt;.$$$ in the data directory with "date-hour-"; OpenMode.Output
    ''' truncates, so the file holds the most recent change. There is no Catch, so open or write
    ''' errors reach the caller after FileClose runs.
    ''' </summary>
    Public Sub MarcarAlteracaoHorario(Data As String, Horario As String)

        Dim FF As Integer

        Try
            FF = FreeFile()
            ' The file name uses AgendaAtual as is, the same name
            ' OcorreuAlteracaoConfiguracaAgenda uses for its .config marker.
            FileOpen(FF, DiretorioDados & "\TEMP\" & AgendaAtual & ".$$$", OpenMode.Output)
            Print(FF, Data & "-" & Horario & "-")
        Finally
            FileClose(FF)
        End Try

    End Sub

    'Obtém a coleção dos nomes das agendas que o usuário pode acessar, de acordo com os Flags
    Public Function ObterColecaoAgendas(Optional ByVal Flags As enumFlagsObterAgendas = enumFlagsObterAgendas.eFlagsObterAgendasTodas) As Collection

        ' Lists agenda names from the .MED files in the data directory, keeping those the current
        ' user may open and that match Flags. The user's group and doctor and super-user flags
        ' come from ObtemInfoUsuario; each agenda's AgendaParticular, DonoAgenda and
        ' GrupoDonoAgenda come from its own INI file and section, chosen as in AlterarAgendaAtual.
        Dim Resultado As New Collection

        Dim NomeArquivoINI As String
        Dim SecaoINI As String
        Dim NomeAgenda As String
        Dim GrupoUsuario As String = ""
        Dim TipoAcessoAgenda As Integer
        Dim Deleta As Integer
        Dim SuperUsuario As Boolean
        Dim UsuarioMedico As Boolean
        Dim DeSistema As Boolean

        'Carregar as variáveis preliminares
        Call ObtemInfoUsuario(Usuario, GrupoUsuario, UsuarioMedico, SuperUsuario)
        ' Resolved before the Dir loop: ObterNomeArquivoMedicosINI may call Dir itself, which
        ' would restart the file enumeration if it ran inside the loop.
        ObterNomeArquivoMedicosINI()

        ' Dir with a pattern starts the enumeration and Dir() with no argument returns the next
        ' match; the methods of this class called inside the loop do not call Dir, which keeps the
        ' sequence intact.
        Dim Arquivos = Dir(DiretorioDados & "\*.MED")

        While Arquivos <> ""

            Deleta = 0

            'A partir do arquivo obtido, retira a extensão dele
            NomeAgenda = UString.ULCase(Left(Arquivos, InStr(Arquivos, ".") - 1))

            'Obter o arquivo e a seção referentes á escala atual
            If Not ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeAgenda, "") = "" Then
                ' A doctor agenda, listed in Medicos, keeps its settings in its own INI under
                ' section Agenda; DeSistema records that for the type filter below.
                NomeArquivoINI = DiretorioSistema & "\" & NomeAgenda & ".ini"
                SecaoINI = "Agenda"
                TipoAcessoAgenda = ObtemValorNumericoINI(NomeArquivoINI, "Agenda", "AgendaParticular", 0)
                DeSistema = True
            Else
                NomeArquivoINI = DiretorioDados & "\agendas.ini"
                SecaoINI = NomeAgenda
                DeSistema = False
                TipoAcessoAgenda = ObtemValorNumericoINI(NomeArquivoINI, NomeAgenda, "AgendaParticular", 0)
            End If

            ' Deleta works as a keep flag: a nonzero value adds the agenda at the end and 0 leaves
            ' it out. It is set to -1 before the access chain, and in that chain the branch for
            ' AgendaParticular 6 is the one that sets 0.
            Deleta = -1

            ' Usuario and NomeAgenda both went through UString.ULCase, so this compares them after
            ' the same conversion.
            If TipoAcessoAgenda = 0 Or Usuario = NomeAgenda Or SuperUsuario Then
                Deleta = -1
            ElseIf TipoAcessoAgenda = 6 Then
                Deleta = 0
            ElseIf VerificaUsuarioPertenceGrupo(Usuario, GrupoUsuario, ObtemValorStringINI(NomeArquivoINI, SecaoINI, "DonoAgenda", "")) Then
                Deleta = -1
            Else

                'Se o  usuário não é dono ou não está em um dos grupos que podem usar a agenda, veja como foi definida
                Select Case TipoAcessoAgenda
                    Case 2, -1
                        If Not UsuarioMedico Then Deleta = -1
                    Case 1
                        If UCase(GrupoUsuario) = UCase(ObtemValorStringINI(NomeArquivoINI, SecaoINI, "GrupoDonoAgenda", "")) Then Deleta = -1
                    Case 3
                        If UsuarioMedico Then Deleta = -1
                End Select

            End If

            If Deleta <> 0 Then

                ' Reset so a kept agenda must match at least one type bit:
                ' eFlagsObterAgendasMedicos keeps doctor agendas and eFlagsObterAgendasGeral keeps
                ' the others, and Todas, which has both bits, keeps both kinds at this stage.
                Deleta = 0

                'Filtra pelo tipo de agenda (de médicos ou gerais)
                If (Flags And enumFlagsObterAgendas.eFlagsObterAgendasMedicos) > 0 And DeSistema Then Deleta = -1
                If (Flags And enumFlagsObterAgendas.eFlagsObterAgendasGeral) > 0 And (Not DeSistema) Then Deleta = -1

                If Deleta <> 0 Then

                    ' With the on-line bit, the agenda stays when its own PermiteAgendamentoOnLine
                    ' is not 0 (NaoPermite); eFlagsObterAgendasTodas includes this bit.
                    If (Flags And enumFlagsObterAgendas.eFlagsObterAgendasOnLine) > 0 Then
                        Deleta = 0
                        If Not VerificarAgendaDisponivelMarcacaoOnLine(NomeAgenda) = enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLineNaoPermite Then
                            Deleta = -1
                        End If
                    End If

                    ' ObterAgendaDisponivelDorviNex as shown always returns PermiteAgenda.
                    ' With this flag set, any agenda dropped by the on-line test is kept
                    ' again.
                    If (Deleta = 0) And (Flags And enumFlagsObterAgendas.eFlagsObterAgendasDorviNex) > 0 Then
                        If Not ObterAgendaDisponivelDorviNex(NomeAgenda) = enumAgendaDorviNex.eAgendaDorviNexNaoPermiteAgenda Then
                            Deleta = -1
                        End If
                    End If

                End If

            End If

            ' Names are returned as UString.ULCase produced them from the file names, in the order
            ' Dir returned the files.
            If Deleta <> 0 Then Resultado.Add(NomeAgenda)

            Arquivos = Dir()

        End While


        Return Resultado

    End Function

    ''' <summary>
    ''' Looks DtAgenda up among one-time holidays by the whole string and then among yearly ones by
    ''' its last four characters. DtAgenda must be in the same form as the stored DataFeriado, which
    ''' is why callers pass AjustaData output; NomeFeriado receives the description when found and
    ''' is left unchanged otherwise.
    ''' </summary>
    Public Function ChecarFeriado(ByVal DtAgenda As String, Optional ByRef NomeFeriado As String = "") As Boolean

        PreencheFeriados()

        If FeriadosQueNaoRepetem.Contains(DtAgenda) Then
            Dim Feriado As ClasseAgendaFeriado
            Feriado = FeriadosQueNaoRepetem(DtAgenda)
            NomeFeriado = Feriado.Descricao
            Return True
        ElseIf FeriadosQueRepetem.Contains(UString.Right(DtAgenda, 4)) Then
            Dim Feriado As ClasseAgendaFeriado = FeriadosQueRepetem(UString.Right(DtAgenda, 4))
            NomeFeriado = Feriado.Descricao
            Return True
        Else
            Return False
        End If

    End Function

    'Retorna a coleção de Convenios que serão atendidos pela agenda
    'O parâmetro TipoConvenio indica se deve retornar a coleção de convêncios que o médico atende ou a coleção de convênios que ele não atende
    Public Function ObterColecaoConveniosAgenda(Optional ByVal TipoConvenios As enumAgendaTipoConvenios = enumAgendaTipoConvenios.eAgendaTipoConveniosAtende, Optional ByVal TipoRetorno As enumTipoRetornoColecoes = enumTipoRetornoColecoes.eTipoRetornoColecoesCodigo) As Collection

        ' Lists active insurers from ObterListaConvenios filtered by whether this agenda's
        ' professional accepts them, in the form TipoRetorno asks for. If the professional accepts
        ' none, the full list comes back whatever TipoConvenios asked: three insurers all marked N
        ' give all three even for eAgendaTipoConveniosAtende.
        Dim Resultado As New Collection
        Dim ResultadoPaciente As New Collection
        Dim ListaConvenios = ObterListaConvenios(enumTipoRetornoColecoes.eTipoRetornoColecoesCodigoNome)
        Dim CodigoMedico As Long
        Dim CodigoConvenio As String
        Dim NomeConvenio As String
        Dim AtendeConvenio As Boolean
        Dim DevoInserirNaColecao As Boolean
        Dim AlgumConvenioNaoAtendido, AlgumConvenioAtendido As Boolean
        Dim Dados() As String
        Dim Convenio As Object

        CodigoMedico = CodigoMedicoAgenda
        ' Non-doctor agendas and doctors missing from the Medicos section give 0, and the method
        ' then returns Nothing rather than an empty collection.
        If CodigoMedico = 0 Then Return Nothing

        AlgumConvenioAtendido = False
        AlgumConvenioNaoAtendido = False

        'Nesta rotina, Convenios está forçado para retornar uma string com o código e o Nome separado por pipe (|). Pode ser alterado caso necessida
        For Each Convenio In ListaConvenios

            ' The list was requested as code|name so both parts are at hand whatever TipoRetorno
            ' selects.
            Dados = Split(Convenio, "|")
            CodigoConvenio = Dados(0)
            NomeConvenio = Dados(1)

            ' The code text is passed to a Long parameter; Option Strict Off converts it.
            AtendeConvenio = ChecarSeMedicoAtendeConvenio(CodigoConvenio)

            If Not AlgumConvenioNaoAtendido Then AlgumConvenioNaoAtendido = Not AtendeConvenio
            If Not AlgumConvenioAtendido Then AlgumConvenioAtendido = AtendeConvenio

            DevoInserirNaColecao = False

            If TipoConvenios = enumAgendaTipoConvenios.eAgendaTipoConvenioNaoAtende And Not AtendeConvenio Then
                DevoInserirNaColecao = True
            ElseIf TipoConvenios = enumAgendaTipoConvenios.eAgendaTipoConveniosAtende And AtendeConvenio Then
                'Está de acordo com a coleção a ser retornada
                DevoInserirNaColecao = True
            End If

            If DevoInserirNaColecao Then

                'Adicionando o convenio na colecao resultante
                If TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesCodigo Then
                    Resultado.Add(CInt(CodigoConvenio))
                ElseIf TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesNome Then
                    Resultado.Add(NomeConvenio)
                Else
                    Resultado.Add(CodigoConvenio & "|" & NomeConvenio)
                End If

            End If

            'Guarda todos os convênios, para o caso de a agenda não atender nenhum deles
            If TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesCodigo Then
                ResultadoPaciente.Add(CInt(CodigoConvenio))
            ElseIf TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesNome Then
                ResultadoPaciente.Add(NomeConvenio)
            Else
                ResultadoPaciente.Add(CodigoConvenio & "|" & NomeConvenio)
            End If

        Next

        If Not AlgumConvenioAtendido Then
            Return ResultadoPaciente
        Else
            Return Resultado
        End If

    End Function

    ''' <summary>
    ''' An insurer counts as accepted unless a professional-insurer row exists with Atende N; a
    ''' missing row means accepted. Reading CodigoProfissional may open the professionals table on
    ''' first use.
    ''' </summary>
    Private Function ChecarSeMedicoAtendeConvenio(codigoConvenio As Long) As Boolean

        Dim atende As Boolean = True

        With tbProfissionalConvenio

            .IndexNumber = 1

            If .SeekRecord("=", codigoConvenio, CodigoProfissional) <> 0 Then
                'Não existe na tabela de profissional convênio, neste caso, por padrão, consideramos que o médico atende.
            Else
                If .FieldValue("Atende") = "N" Then
                    atende = False
                End If
            End If

        End With

        Return atende

    End Function

    'No default retorna a coleção de horários da agenda
    Private Function ObterHorariosAgenda(ByVal DataInvertida As String, Optional ByRef DiaBloqueado As Boolean = False, Optional ByRef NRepeticoes As Integer = 0, Optional ByVal OcultarHorarios As enumOpcoesOcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos, Optional ByVal TipoDeRetorno As enumTipoRetornoHorariosAgenda = enumTipoRetornoHorariosAgenda.eRetornoHorariosIndividuais, Optional ByRef DiaTemConfiguracaoEspecial As Boolean = False, Optional ByRef ConfiguracaoHorarios As String = "", Optional ByVal ConfiguracaoHorariosPeriodo As Collection = Nothing) As Collection
        ' Resolves one day's slots in layers: the special-day configuration, prefetched or sought,
        ' and, when that yields an empty list without blocking, the weekday or general INI ranges.
        ' DiaTemConfiguracaoEspecial ends True when the first layer produced slots or blocked the
        ' day.
        Dim Resultado As Collection

        DiaTemConfiguracaoEspecial = False

        If Not ConfiguracaoHorariosPeriodo Is Nothing Then
            If ConfiguracaoHorariosPeriodo.Contains(DataInvertida) Then
                Resultado = ConfiguracaoHorariosPeriodo(DataInvertida)
                ' In the prefetched map an empty list marks a blocked day, whether
                ' BloquearAtendimento was S or the range decoded to nothing.
                DiaBloqueado = Resultado.Count = 0
            Else
                Resultado = New Collection
                ' A date absent from the map has no special record, so it falls to the INI ranges
                ' below.
                DiaBloqueado = False
            End If
        Else
            'Antes de qualquer coisa vamos verificar se a data é um critério especial
            Resultado = ObterHorariosConfiguracaoDiaAgenda(DataInvertida, OcultarHorarios, DiaBloqueado, NRepeticoes, TipoDeRetorno, DiaTemConfiguracaoEspecial, ConfiguracaoHorarios)
        End If

        'Caso a resultado retornado seja diferente de nulo, então já houve ou uma configuração de horários (Vazia ou Com dados) ou Bloqueio do dia
        'Caso esteja vazio e o dia não esteja bloqueado, então vamos obter a configuração geral de horário para a agenda

        If Not Resultado Is Nothing Then

            If Not DiaBloqueado And Resultado.Count = 0 Then
                ' The INI layer tests DiasTrabalho first and returns NRepeticoes from
                ' RepetirHTodos or the weekday key; DiaBloqueado is passed along but that method
                ' does not assign it.
                Resultado = ObterHorariosGeraisAgenda(DataInvertida, OcultarHorarios, True, NRepeticoes, DiaBloqueado)
            ElseIf Resultado.Count > 0 Or DiaBloqueado Then
                DiaTemConfiguracaoEspecial = True
            End If

        End If

        Return Resultado

    End Function

    'Function utilizada para obter os horários gerais de um determinado dia de uma agenda caso a mesma possua um preenchimento de horários por dias da semana
    Public Function ObterHorariosGeraisAgenda(DataInvertida As String, ByVal OcultarHorarios As enumOpcoesOcultarHorarios, Optional ByVal TestarSeDiaDeTrabalho As Boolean = True, Optional ByRef NRepeticoes As Integer = 0, Optional ByRef DiaBloqeuado As Boolean = False) As Collection

        Dim Resultadoout As New Collection
        Dim InicialManha As String
        Dim FinalManha As String
        Dim InicialTarde As String
        Dim FinalTarde As String
        Dim InicialNoite As String
        Dim FinalNoite As String
        Dim Intervalo As String
        Dim IntervaloTarde As String
        Dim IntervaloNoite As String
        Dim ConfigHorario As String
        Dim Semana() As String = {"Domingo", "Segunda", "Terça", "Quarta", "Quinta", "Sexta", "Sábado"}
        Dim SemanaSole As String
        Dim DiaSemana As Integer
        Dim ArraySplit() As String
        Dim Vazio As Boolean
        Dim ConfiguracaoUnica As Boolean

        ' An empty date asks for the general ranges directly, with no working-day test and no
        ' weekday lookup.
        If DataInvertida = "" Then
            ConfigHorario = "Todos"
        Else
            'Se o teste de Dia De trabalho for verdadeiro, então devemos verificar em função dos dias da semana
            If TestarSeDiaDeTrabalho Then

                ' Days outside DiasTrabalho get an empty list, which ObterHorariosAgenda passes on
                ' and ObterDiaAgenda reports as blocked.
                If Not ChecarDiaDetrabalho(DataInvertida) Then
                    'Pode não ser um dia de trabalho da agenda.
                    Return Resultadoout
                End If

            End If

            'O Weekday é utilizado com o domingo como o primeiro dia da semana
            DiaSemana = Weekday(DataLiteral(DataInvertida), FirstDayOfWeek.Sunday)

            'Caso já tenha sido obtido para o dia da semana
            If HorariosDiaSemanaObtidos(DiaSemana) Then
                ' The flag is set together with the weekday list, so this branch hands back the
                ' cached list. A configuration with every bound empty is not cached, and its INI
                ' keys are read again on each call.
                If Not ListaHorariosSemanais(DiaSemana) Is Nothing Then
                    Resultadoout = ListaHorariosSemanais(DiaSemana)
                    Vazio = ListaHorariosSemanais(DiaSemana).Count = 0
                    Return Resultadoout
                ElseIf Not ListaHorariosGeral Is Nothing Then
                    Resultadoout = ListaHorariosGeral
                    Vazio = ListaHorariosGeral.Count = 0
                    Return Resultadoout
                End If
            End If

            'Pegar a configuração de horário da agenda para aquele dia da semana
            SemanaSole = Semana(DiaSemana - 1)
            ' These keys use the accented names from Semana, while the on-line hour keys use
            ' unaccented names, so the two sets are separate INI entries.
            ConfigHorario = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, SemanaSole, "")
            ' Pipes become slashes and spaces are removed, so "08:00 | 12:00" and "08:00/12:00"
            ' parse alike.
            ConfigHorario = Replace(Replace(ConfigHorario, "|", "/", 1, -1), " ", "")
        End If

        'Caso não exista uma configuração específica do dia da semana, então consideramos as configurações gerais de horários
        If ConfigHorario = "Todos" Or ConfigHorario = "" Then
            ' General ranges: Intervalo, IntervaloTarde and IntervaloNoite default to 30 minutes
            ' when missing, while a missing start or end leaves that period out.
            InicialManha = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "InicioManha", "")
            FinalManha = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "FimManha", "")
            Intervalo = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "Intervalo", "30")

            InicialTarde = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "InicioTarde", "")
            FinalTarde = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "FimTarde", "")
            IntervaloTarde = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "IntervaloTarde", "30")

            InicialNoite = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "InicioNoite", "")
            FinalNoite = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "FimNoite", "")
            IntervaloNoite = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "IntervaloNoite", "30")

            ' NRepeticoes is handed back to the caller; this method does not duplicate hours
            ' itself.
            NRepeticoes = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "RepetirHTodos", 0)
            ConfiguracaoUnica = True
        Else
            'Parsear a configuração separando, tomando os cuidados relacionados a espaços a mais e virgulas a mais.
            ConfigHorario = ConfigHorario & "/////////"
            ' Nine slash fields: morning start and end, afternoon start and end, morning interval,
            ' afternoon interval, night start, end and interval; the nine padding slashes
            ' guarantee indexes 0 to 8 exist. "08:00|12:00|14:00|18:00|30|20" gives 08:00 to 12:00
            ' every 30 minutes and 14:00 to 18:00 every 20, with no night; a missing interval
            ' field becomes a 1-minute step in PreencheHorarios.
            ArraySplit = Split(ConfigHorario, "/")

            InicialManha = Trim(ArraySplit(0))
            FinalManha = Trim(ArraySplit(1))
            Intervalo = Trim(ArraySplit(4))

            InicialTarde = Trim(ArraySplit(2))
            FinalTarde = Trim(ArraySplit(3))
            IntervaloTarde = Trim(ArraySplit(5))

            InicialNoite = Trim(ArraySplit(6))
            FinalNoite = Trim(ArraySplit(7))
            IntervaloNoite = Trim(ArraySplit(8))

            ' The weekday repetition key is RepetirH followed by the Weekday number, 1 for Sunday
            ' through 7 for Saturday.
            NRepeticoes = ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "RepetirH" & DiaSemana, 0)
            ConfiguracaoUnica = False

        End If

        Vazio = False

        ' Vazio means all six start and end values are empty; nothing is then built or cached.
        If InicialManha = "" Then
            If FinalManha = "" And InicialTarde = "" And FinalTarde = "" And InicialNoite = "" And FinalNoite = "" Then
                Vazio = True
            End If
        End If

        If Not Vazio Then

            ' A period is generated when both its start and end are present and OcultarHorarios
            ' asks for it or for all. Morning and afternoon clamp hours to 1..24 and night to
            ' 1..24.9, so a night end of 24:30 (24.5) survives as 24:30, while a morning start of
            ' 00:30 becomes 01:00.
            If (OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoManha Or OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos) And (InicialManha <> "" And FinalManha <> "") Then
                'Está usando configuração básica
                PreencheHorarios(Resultadoout, InicialManha, FinalManha, Intervalo, 1, 24)
            End If

            If (OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoTarde Or OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos) And (InicialTarde <> "" And FinalTarde <> "") Then
                PreencheHorarios(Resultadoout, InicialTarde, FinalTarde, IntervaloTarde, 1, 24)
            End If

            If (OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoNoite Or OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos) And (InicialNoite <> "" And FinalNoite <> "") Then
                PreencheHorarios(Resultadoout, InicialNoite, FinalNoite, IntervaloNoite, 1, 24.9F)
            End If

            ' ConfiguracaoUnica marks the general ranges; the first general build is kept and
            ' later ones leave ListaHorariosGeral as it was.
            If ConfiguracaoUnica Then
                If ListaHorariosGeral Is Nothing Then ListaHorariosGeral = Resultadoout
            Else
                ListaHorariosSemanais(DiaSemana) = Resultadoout
                HorariosDiaSemanaObtidos(DiaSemana) = True
            End If

        End If

        Return Resultadoout

    End Function

    'as configurações de horários estão no formato inicio|fim|intervalo, separadas por vírgula:
    ' Manhã,Tarde,Noite
    Private Sub ObterConfiguracaoHorariosAgenda(ByVal ConfiguracaoHorarios As String, ByRef HInicialManha As String, ByRef HFinalManha As String, ByRef IntervaloManha As String, ByRef HInicialTarde As String, ByRef HFinalTarde As String, ByRef IntervaloTarde As String, ByRef HInicialNoite As String, ByRef HFinalNoite As String, ByRef IntervaloNoite As String)

        ' Reads period bounds from the special-day range text: comma groups for morning, afternoon
        ' and night, each start|end|interval. An empty text leaves the ByRef values untouched;
        ' otherwise three groups are expected, since Horarios(1) and Horarios(2) are indexed
        ' directly and a shorter text raises an index error.
        Dim Horarios() As String
        If ConfiguracaoHorarios = "" Then Exit Sub

        Horarios = Split(ConfiguracaoHorarios, ",")

        ' ObtemHorario turns each bound into decimal hours and clamps it (morning start 0..13,
        ' morning end 0..14, the rest 0..24, intervals 1..720). The Single result lands in String
        ' parameters, so an empty bound becomes "0", the value RetiraHorariosPeriodoDiaEscolhido
        ' tests for.
        HInicialManha = ObtemHorario(ObtemCamposSeparador(Horarios(0), 1, "|"), 0, 13)
        HFinalManha = ObtemHorario(ObtemCamposSeparador(Horarios(0), 2, "|"), 0, 14)
        IntervaloManha = ObtemHorario(ObtemCamposSeparador(Horarios(0), 3, "|"), 1, 720)

        HInicialTarde = ObtemHorario(ObtemCamposSeparador(Horarios(1), 1, "|"), 0, 24)
        HFinalTarde = ObtemHorario(ObtemCamposSeparador(Horarios(1), 2, "|"), 0, 24)
        IntervaloTarde = ObtemHorario(ObtemCamposSeparador(Horarios(1), 3, "|"), 1, 720)

        HInicialNoite = ObtemHorario(ObtemCamposSeparador(Horarios(2), 1, "|"), 0, 24)
        HFinalNoite = ObtemHorario(ObtemCamposSeparador(Horarios(2), 2, "|"), 0, 24)
        IntervaloNoite = ObtemHorario(ObtemCamposSeparador(Horarios(2), 3, "|"), 1, 720)

    End Sub

    ''' <summary>
    ''' "08:30" gives 8 + 30/60 = 8.5; text without a colon is read with Val as whole hours;
    ''' ObtemIntervalo then clamps the value.
    ''' </summary>
    Private Function ObtemHorario(ByVal Horario As String, ByVal ValorMinimo As Single, ByVal ValorMaximo As Single) As Single
        Dim sinal As Integer
        Dim result As Single

        sinal = InStr(Horario, ":")

        If sinal > 0 Then
            result = Val(Left(Horario, sinal - 1)) + (Val(Mid(Horario, sinal + 1)) / 60)
        Else
            result = Val(Horario)
        End If

        Return ObtemIntervalo(result, ValorMinimo, ValorMaximo)

    End Function

    ''' <summary>
    ''' Clamps to [ValorMin, ValorMax]; unlike Intervalo, a bound of 0 is still applied.
    ''' </summary>
    Private Function ObtemIntervalo(ByVal Valor As Single, ByVal ValorMin As Single, ByVal ValorMax As Single) As Single

        If Valor < ValorMin Then Valor = ValorMin
        If Valor > ValorMax Then Valor = ValorMax
        Return Valor

    End Function

    ''' <summary>
    ''' Appends HH:MM strings from Inicio to Fim inclusive in steps of Intervalo minutes. Start and
    ''' end are clamped to HoraMin..HoraMax hours (0 disables a bound) and the step to 1..120
    ''' minutes. Example: 08:00, 11:30, 30 gives 480 to 690 minutes, so eight entries from 08:00 to
    ''' 11:30; a start after the end adds nothing.
    ''' </summary>
    Private Sub PreencheHorarios(ByVal Lista As Collection, ByVal Inicio As String, ByVal Fim As String, ByVal Intervalo As String, ByVal HoraMin As Single, ByVal HoraMax As Single)

        Dim Inic As Single
        Dim Finais As Single
        Dim Interv As Single
        Dim Hora As Single
        Dim Result As String

        Inic = ObtemValorHorario(Inicio, HoraMin, HoraMax) * 60
        Finais = ObtemValorHorario(Fim, HoraMin, HoraMax) * 60
        Interv = ObtemValorHorario(Intervalo, 1, 120)

        For Hora = Inic To Finais Step Interv
            ' Hora \ 60 is the hour and Hora Mod 60 the minute, so 510 becomes 08:30.
            Result = Format(Hora \ 60, "00") & ":" & Format(Hora Mod 60, "00")
            Lista.Add(Result)
        Next

    End Sub

    ''' <summary>
    ''' Converts HH:MM or a bare number to decimal hours, with empty text as 0, and clamps it
    ''' through Intervalo; also used for interval minutes, where "30" simply stays 30.
    ''' </summary>
    Private Function ObtemValorHorario(ByVal Horario As String, ByVal ValorMinimo As Single, ByVal ValorMaximo As Single) As Single
        Dim Pos As Integer
        Dim HH As String
        Dim MM As String
        Dim Result As Single

        Horario = Trim(Horario)
        If Horario = "" Then
            Result = 0
        Else
            Pos = InStr(Horario, ":")
            If Pos Then
                HH = Left(Horario, Pos - 1)
                MM = Mid(Horario, Pos + 1)
                Result = Val(HH) + (Val(MM) / 60)
            Else
                Result = Val(Horario)
            End If
        End If

        Return Intervalo(Result, ValorMinimo, ValorMaximo)

    End Function

    ''' <summary>
    ''' Clamps like ObtemIntervalo but skips a bound that is 0, which is how
    ''' DecifraCampoFaixaHorarioAtend passes 0,0 to leave special-day times unclamped.
    ''' </summary>
    Private Function Intervalo(ByVal Valor As Single, ByVal VMin As Single, ByVal VMax As Single) As Single

        If ((Valor < VMin) And (VMin <> 0)) Then Valor = VMin
        If ((Valor > VMax) And (VMax <> 0)) Then Valor = VMax
        Return Valor

    End Function

    ''' <summary>
    ''' Loads holidays once per Init. The flag is set even when CarregaFeriados could not open the
    ''' table, so a failed load is not retried and no date is then treated as a holiday.
    ''' </summary>
    Private Sub PreencheFeriados()

        If Not CarregouFeriados Then
            CarregaFeriados()
            CarregouFeriados = True
        End If

    End Sub

    ''' <summary>
    ''' The "-1" default keeps holiday checking on when the key is missing; Val of text not starting
    ''' with a number is 0 and turns it off.
    ''' </summary>
    Private Function AgendaDeveChecarFeriados() As Boolean
        Return Val(ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AnalisarFeriados", "-1")) <> 0
    End Function

    ''' <summary>
    ''' Reads FERIADO.DAT from the data directory into the two holiday collections: rows with
    ''' RepetirProximosAnos S go to FeriadosQueRepetem keyed by the last four characters of
    ''' DataFeriado, others to FeriadosQueNaoRepetem keyed by the whole string. The collections are
    ''' replaced before opening, so an open failure leaves them empty; a second row with an existing
    ''' key makes Collection.Add raise an error that propagates to the caller.
    ''' </summary>
    Private Sub CarregaFeriados()

        Dim Ok As Integer
        Dim ClasseFeriado As ClasseAgendaFeriado
        Dim tbFeriados As New BtrvTable

        If tbFeriados Is Nothing Then Exit Sub

        FeriadosQueNaoRepetem = New Collection
        FeriadosQueRepetem = New Collection

        With tbFeriados

            tbFeriados.Init(DiretorioDados & "\FERIADO.DAT", Tabelas.Feriados)

            If tbFeriados.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
                Exit Sub
            End If

            .IndexNumber = 0

            Ok = .MoveFirst

            Do While Ok = 0

                ClasseFeriado = New ClasseAgendaFeriado
                ClasseFeriado.Data = .FieldValue("DataFeriado") 'A data do feriado vem como uma string formatada
                ClasseFeriado.Descricao = Trim(.FieldValue("Descricao"))
                ClasseFeriado.Nacional = .FieldValue("Nacional")

                If .FieldValue("RepetirProximosAnos") = "S" Then
                    FeriadosQueRepetem.Add(ClasseFeriado, UString.Right(ClasseFeriado.Data, 4))
                Else
                    FeriadosQueNaoRepetem.Add(ClasseFeriado, ClasseFeriado.Data)
                End If

                Ok = .MoveNext

            Loop

            .CloseTable()

        End With

    End Sub

    Private Function ObterRepeticaoDeHorarioAgenda(INI As String, Secao As String, DataAgenda As String) As Integer
        Dim aux As String

        'Caso as repetições de horários estejam por dia da semana então 
        aux = ObtemValorStringINI(INI, Secao, DateToWeekDay(DataAgenda), "")
        If aux = "" Or aux = "Todos" Then
            'Obtendo a repetição geral de horários
            ObterRepeticaoDeHorarioAgenda = ObtemValorNumericoINI(INI, Secao, "RepetirHTodos", 0)
        Else
            'Obtendo a repetição por dia específico
            ObterRepeticaoDeHorarioAgenda = ObtemValorNumericoINI(INI, Secao, "RepetirH" & DateToWeekDay(DataAgenda), 0)
            'Caso o valor em Arquivo é 999 significa que deveríamos utilizar o valor padrão
            If ObterRepeticaoDeHorarioAgenda = 999 Then
                ObterRepeticaoDeHorarioAgenda = ObtemValorNumericoINI(INI, Secao, "RepetirHTodos", 0)
            End If
        End If

    End Function

    ''' <summary>
    ''' Same file choice as AlterarAgendaAtual, with the name trimmed and upper-cased in the path;
    ''' the section is not returned.
    ''' </summary>
    Private Function ObterArquivoINIConfigAgenda(ByVal NomeAgenda As String) As String

        NomeAgenda = Trim(UCase(NomeAgenda))

        If ChecarSeAgendaDeMedico(NomeAgenda) Then
            ObterArquivoINIConfigAgenda = DiretorioSistema & "\" & NomeAgenda & ".INI"
        Else
            ObterArquivoINIConfigAgenda = DiretorioDados & "\AGENDAS.INI"
        End If

    End Function

    ''' <summary>
    ''' Field 2 of InfoAgenda for general agendas, field 5 of the Medicos line for doctor agendas;
    ''' AgendaDeMedico describes the current agenda, not NomeAgenda.
    ''' </summary>
    Private Function ObterEspecialidadeAgenda(NomeAgenda As String) As String

        Dim result As String

        If Not AgendaDeMedico Then
            result = ObtemValorStringINI(DiretorioDados & "\AGENDAS.INI", NomeAgenda, "InfoAgenda", "")
            ObterEspecialidadeAgenda = ObtemCampos(result, 2)
        Else
            result = ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeAgenda, "")
            ObterEspecialidadeAgenda = ObtemCamposSeparador(result, 5)
        End If

    End Function

    ''' <summary>
    ''' A missing entry gives an empty string, since splitting "" yields one empty field and
    ''' ObtemCampos returns "" for positions past it.
    ''' </summary>
    Private Function ObterDescricaoAgenda(ByVal NomeAgenda As String) As String

        Dim Result As String

        If Not AgendaDeMedico Then
            Result = ObtemValorStringINI(DiretorioDados & "\AGENDAS.INI", NomeAgenda, "InfoAgenda", "")
            Return ObtemCampos(Result, 2)
        Else
            Result = ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeAgenda, "")
            Return ObtemCamposSeparador(Result, 1)
        End If

    End Function

    ''' <summary>
    ''' Seeks index 5 by doctor code; a missing row gives 0.
    ''' </summary>
    Private Function ObterCodigoProfissional(CodMedico As Long) As Long

        Dim Result As Long

        With tbProfissionais

            .IndexNumber = 5 'Codigo Médico

            Dim RetornoBusca As Integer = tbProfissionais.SeekRecord("=", CodMedico)

            If RetornoBusca <> Ok Then
                Result = 0
            Else
                Result = .FieldValue("CodProfissional")
            End If

        End With

        Return Result
    End Function

    'Retorna 0 quando a agenda não é de médico ou o médico não foi encontrado
    Private Function ObterCodigoMedicoAgenda(NomeMedico As String) As Long

        ' The Medicos line is comma-separated with the code as its second field: "Description,123"
        ' gives 123. A line without a comma raises an index error on Campos(1).
        Dim Result As String
        Dim Campos() As String

        If AgendaDeMedico Then
            Result = ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeMedico, "")
            If Not Result = "" Then
                Campos = Split(Result, ",")
                Return Val(Campos(1))
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Reads from the current agenda's INI and section; the NomeAgenda argument does not change
    ''' which agenda is read.
    ''' </summary>
    Private Function ObterDonoAgenda(ByVal NomeAgenda As String) As String
        Return UCase(ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "DonoAgenda", ""))
    End Function

    'Checa se o paramêro é uma agenda Médico
    Private Function ChecarSeAgendaDeMedico(NomeAgenda As String) As Boolean

        ' Any non-empty value under the agenda's name in Medicos makes it a doctor agenda.
        Dim Result As String

        'O arq de médico é arquivo que faz o controle das agendas que são de médico ou genéricas
        'Caso uma agenda médico seja removida do arquivo de médico, ele irá automaticamente se tornar uma agenda genérica.

        Result = ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeAgenda, "")

        If Result <> "" Then
            Return True
        Else
            Return False
        End If

    End Function

    'Obtém a mensagem da configuração especial do dia; retorna "$" quando não existe configuração
    Private Function ObterMsgAgendaPorCfgHorarDat(DataInvertida As String) As String

        ' A record with an empty message returns "", distinct from the "$" returned when no record
        ' exists.
        Dim Result As String
        Dim Retorno As Integer
        Dim Way As Boolean

        Way = False

        With tbCfgHorario

            .IndexNumber = 1

            Retorno = .SeekRecord("=", Trim(UCase(AgendaAtual)) & Space(8 - Len(Trim(AgendaAtual))), "D", DataInvertida) '1- Verificamos se existe alguma configuraçao especial para o dia.

            If Retorno = Ok Then

                Result = RTrim(.FieldValue("Mensagem"))
                Way = True

            End If

        End With

        If Not Way Then Result = "$"
        ObterMsgAgendaPorCfgHorarDat = Result

    End Function

    ''' <summary>
    ''' Joins the service types linked to one booking code. Rows in ATENDPAC.DAT are sought on index
    ''' 4 by link type A, agenda name and code; each row adds its code, its type name, code|name or
    ''' code|name|description, comma-separated, e.g. "3|X,7|Y" for two rows in the code-and-name
    ''' form.
    ''' </summary>
    Public Function ObterAtendimentosAgendamento(CODAGENDAMENTO As Long, Optional ByVal TipoAtendimento As String = "", Optional ByVal TipoRetorno As enumTipoRetornoAtendimentosPacienteAgenda = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaCodigos) As String

        Dim Result As String = ""
        Dim Agenda As String

        Agenda = Trim(UCase(AgendaAtual))

        'Formato criado para simplificar o uso com a rotina anterior
        tbTipoAtendimento.IndexNumber = 0

        With tbAtendimentosAgendamento

            .IndexNumber = 4
            .SeekRecord("=", "A", Agenda, CODAGENDAMENTO)

            ' Rows are read while link type, agenda and code still match; in the name forms a type
            ' missing from TIPOATEN.DAT is left out of the list.
            While .LastError = Ok And .FieldValue("TipoVinculo") = "A" And .FieldValue("Medico") = Agenda And .FieldValue("CodItemVinculo") = CODAGENDAMENTO

                If TipoRetorno = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaCodigos Then
                    Result = Result & .FieldValue("CodTipoAtendimento") & ","
                ElseIf TipoRetorno = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaNomes Then
                    If tbTipoAtendimento.SeekRecord("=", .FieldValue("CodTipoAtendimento")) = Ok Then Result = Result + tbTipoAtendimento.FieldValue("TipoAtendimento") + ","
                ElseIf TipoRetorno = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaCodigosNomes Then
                    If tbTipoAtendimento.SeekRecord("=", .FieldValue("CodTipoAtendimento")) = Ok Then Result = (Result & .FieldValue("CodTipoAtendimento") & "|") + tbTipoAtendimento.FieldValue("TipoAtendimento") + ","
                ElseIf TipoRetorno = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaCodigosNomesDescricao Then
                    If tbTipoAtendimento.SeekRecord("=", .FieldValue("CodTipoAtendimento")) = Ok Then Result = (Result & .FieldValue("CodTipoAtendimento") & "|") + tbTipoAtendimento.FieldValue("TipoAtendimento") + "|" + tbTipoAtendimento.FieldValue("Descricao") + ","
                End If

                .MoveNext()

            End While

        End With

        ' The trailing comma is cut off; with nothing found, the Nomes form falls back to the
        ' TipoAtendimento argument and the other forms return empty.
        If Result <> "" Then
            Result = Left(Result, Len(Result) - 1)
        Else
            'Se o tipo de retorno for Nomes e nenhum item foi encontrado, retorna o TipoAtendimento recebido
            If TipoRetorno = enumTipoRetornoAtendimentosPacienteAgenda.eRetornoAtendimentoAgendaNomes Then Result = TipoAtendimento
        End If

        ObterAtendimentosAgendamento = Result

    End Function

    'verifica se ocorreu alteração na configuração da agenda, apagando o aviso de alteração
    Public Function OcorreuAlteracaoConfiguracaAgenda() As Boolean

        ' TEMP\<agenda>.config in the data directory works as a one-shot signal: deleting it means
        ' the first caller after a change sees True and later callers see False. Any file system
        ' error is reported as False.
        Try
            If FileIO.FileSystem.FileExists(DiretorioDados & "\TEMP\" & AgendaAtual & ".config") Then
                FileIO.FileSystem.DeleteFile(DiretorioDados & "\TEMP\" & AgendaAtual & ".config")
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    'Função utilizada para informar se o Usuário passado por parâmetro está cadastrado como uma propriedade da agenda como dono da agem
    'É utilizada para verificar o acesso do mesmo
    Public Function VerificaUsuarioDonoAgenda(ByVal Usuario As String, Optional ByVal GrupoUsuario As String = "", Optional ByVal SuperUsuario As Boolean = False) As Boolean

        ' Access test against DonoAgenda: the owner itself, a user named like the agenda, or a
        ' super user pass at once; a comma list is searched for the user name or a <GROUP> entry
        ' matching GrupoUsuario; a single entry passes as a group match alone.
        Dim i As Integer
        Dim Campo As String
        Dim Resultado As Boolean

        Resultado = False
        Usuario = UCase(Usuario)

        If DonoAgenda = Usuario Or Usuario = UCase(AgendaAtual) Or SuperUsuario Then

            'Caso o usuário seja o dono ou seja um superusuário então já pode acessar o recurso
            Resultado = True

        ElseIf InStr(DonoAgenda, ",") > 0 Then

            i = 1
            ' ObtemCampos returns "" past the last field, which ends the loop; an empty field in
            ' the middle, as in "A,,B", ends it too, so B is not reached.
            Campo = ObtemCampos(DonoAgenda, i)

            While Campo <> ""
                ' Group entries are written <GROUP>; in this list an empty GrupoUsuario matches an
                ' entry "<>", while the single-owner branch below requires a non-empty group.
                If Left(Campo, 1) = "<" And "<" & UCase(GrupoUsuario) & ">" = UCase(Campo) Then
                    Resultado = True
                    Exit While
                ElseIf Campo = UCase(Usuario) Then
                    Resultado = True
                    Exit While
                End If

                i = i + 1
                Campo = ObtemCampos(DonoAgenda, i)

            End While

        Else
            'Caso exista apenas um dono, então este dono deve ser o conteúdo inteiro de Donos
            If Left(DonoAgenda, 1) = "<" And "<" & UCase(GrupoUsuario) & ">" = UCase(DonoAgenda) And GrupoUsuario <> "" Then Resultado = True
        End If

        Return Resultado

    End Function

    ''' <summary>
    ''' Colons are removed and the values compared as numbers, so 08:30 is 830. Morning runs from
    ''' 500 and stays below 1159, afternoon covers 1200 to 1800 inclusive, and night is after 1800
    ''' or up to 459.
    ''' </summary>
    Private Function ChecarSeHorarioEstaNaPreferencia(Horario As String, HorarioDesejado As String, OpcaoHorarios As enumPreferenciaHorario) As Boolean

        If OpcaoHorarios = enumPreferenciaHorario.eHorarioQualquerHorario Then
            Return True
        End If

        Horario = Replace(Horario, ":", "")
        HorarioDesejado = Replace(HorarioDesejado, ":", "")

        ChecarSeHorarioEstaNaPreferencia = False

        Select Case OpcaoHorarios

            Case enumPreferenciaHorario.eHorarioEntreOsHorarios
                ' HorarioDesejado holds two comma-separated bounds; "08:00,12:00" accepts 800 to
                ' 1200 inclusive.
                If Val(Horario) >= Val(ObtemCampos(HorarioDesejado, 1)) And Val(Horario) <= Val(ObtemCampos(HorarioDesejado, 2)) Then
                    ChecarSeHorarioEstaNaPreferencia = True
                End If
            Case enumPreferenciaHorario.eHorarioManha
                If Val(Horario) >= 500 And Val(Horario) < 1159 Then ChecarSeHorarioEstaNaPreferencia = True
            Case enumPreferenciaHorario.eHorarioNoHorario
                ' A substring test: HorarioDesejado may list several hours, so "08:30,14:00"
                ' becomes "0830,1400" and accepts 0830 and 1400.
                If InStr(HorarioDesejado, Horario) > 0 Then ChecarSeHorarioEstaNaPreferencia = True
            Case enumPreferenciaHorario.eHorarioNoite
                If Val(Horario) > 1800 Or Val(Horario) <= 459 Then ChecarSeHorarioEstaNaPreferencia = True
            Case enumPreferenciaHorario.eHorarioTarde
                If Val(Horario) >= 1200 And Val(Horario) <= 1800 Then ChecarSeHorarioEstaNaPreferencia = True

        End Select

    End Function

    ''' <summary>
    ''' Advances Data, in AjustaData form, by the OpcaoData rule and returns "" to end the search:
    ''' Hoje and NoDia stop after one day, EstaSemana stops when the next day is a Sunday,
    ''' EntreOsDias after the second date of DataDesejada, DiaDaSemana skips to the next day named
    ''' in DataDesejada, and QualquerDia and IniciandoNoDia take the next day. NumeroMaximoDeDias
    ''' then caps how far from DataInicial the result may go.
    ''' </summary>
    Private Function ObterProximaData(Data As String, DataDesejada As String, OpcaoData As enumPreferenciaData, NumeroMaximoDeDias As Integer, DataInicial As String)

        Select Case OpcaoData

            Case enumPreferenciaData.eDataDiaDaSemana
                'procura o próximo dia que esteja entre os dias da semana desejados
                Data = AjustaData(IncDay(DataLiteral(Data), 1))

                Dim dia As String = DateToWeekDay(DataLiteral(Data))
                DataDesejada = Trim(UCase(DataDesejada))
                ' DataDesejada is matched by substring against upper-cased DateToWeekDay names
                ' such as "SEGUNDA", so it must name at least one day or this loop does not end.
                While InStr(DataDesejada, Trim(UCase(dia))) = 0
                    Data = AjustaData(IncDay(DataLiteral(Data), 1))
                    dia = DateToWeekDay(DataLiteral(Data))
                End While

            Case enumPreferenciaData.eDataEntreOsDias
                Data = AjustaData(IncDay(DataLiteral(Data), 1))
                ' Both dates are compared as numbers via Val of their AjustaData form.
                If Val(Data) > Val(AjustaData(ObtemCampos(DataDesejada, 2, ","))) Then Data = ""

            Case enumPreferenciaData.eDataEstaSemana
                Data = AjustaData(IncDay(DataLiteral(Data), 1))
                If Weekday(DataLiteral(Data), FirstDayOfWeek.Sunday) = 1 Then Data = ""

            Case enumPreferenciaData.eDataHoje
                Data = ""

            Case enumPreferenciaData.eDataNoDia
                Data = ""

            Case enumPreferenciaData.eDataQualquerDia, enumPreferenciaData.eDataIniciandoNoDia
                Data = AjustaData(IncDay(DataLiteral(Data), 1))

        End Select

        If Data = "" Then
            Return ""
        Else
            ' The last accepted day is DataInicial plus NumeroMaximoDeDias, so 30 allows 31 days
            ' counting the first; 0 removes the limit.
            Dim ForaDoLimite As Integer = If(NumeroMaximoDeDias = 0 OrElse Data <= AjustaData(IncDay(DataLiteral(DataInicial), NumeroMaximoDeDias)), 0, 1)
            If ForaDoLimite <> 0 Then
                Return ""
            Else
                Return Data
            End If
        End If

    End Function

    ''' <summary>
    ''' Chooses the first day in AjustaData form: the first day from today whose name is listed for
    ''' DiaDaSemana, the first date of the pair for EntreOsDias, DataDesejada itself for NoDia and
    ''' IniciandoNoDia, and today otherwise.
    ''' </summary>
    Private Function ObterDataInicial(ByVal DataDesejada As String, ByVal OpcaoData As enumPreferenciaData)

        Dim dia As String
        Dim DataI As String

        Select Case OpcaoData

            Case enumPreferenciaData.eDataDiaDaSemana

                DataI = AjustaData(DataAtual)

                dia = DateToWeekDay(DataLiteral(DataI))

                DataDesejada = Trim(UCase(DataDesejada))

                While InStr(DataDesejada, Trim(UCase(dia))) = 0
                    DataI = AjustaData(IncDay(DataLiteral(DataI), 1))
                    dia = DateToWeekDay(DataLiteral(DataI))
                End While

            Case enumPreferenciaData.eDataEntreOsDias
                DataI = AjustaData(ObtemCampos(DataDesejada, 1, ","))

            Case enumPreferenciaData.eDataNoDia, enumPreferenciaData.eDataIniciandoNoDia
                DataI = AjustaData(DataDesejada)

            Case Else
                'Período de hoje para frente
                DataI = AjustaData(DataAtual)
        End Select

        Return DataI

    End Function

    ''' <summary>
    ''' Opens DiretorioDados\&lt;AgendaAtual&gt;.MED with the agenda definition, changing the DATA
    ''' field's type to beTString before Init; a failure is recorded in LastError and DescricaoErro,
    ''' not thrown.
    ''' </summary>
    Private Sub AbreTabelaAgendaMedica()

        Dim defTable As BtrvTableDef

        defTable = TabelasDoctors.AgendaMedica()
        defTable.Fields("DATA").BtrieveType = TBtrieveFieldType.beTString
        m_tbAgenda.Init(DiretorioDados & "\" & AgendaAtual & ".MED", defTable)

        If m_tbAgenda.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbAgenda.LastError
            DescricaoErro = "Abrindo arquivo de agenda '" & m_tbAgenda.FileName & "'"
        End If

    End Sub

    ''' <summary>
    ''' CFGHORAR.DAT holds the special-day records; the lookups in this class read it on index 1
    ''' with agenda, record type (D or O) and date.
    ''' </summary>
    Private Sub AbreTabelaConfiguracaoHorarios()

        m_tbCfgHorario.Init(DiretorioDados & "\CFGHORAR.DAT", TabelasDoctors.ConfiguraHorarioAg)

        If m_tbCfgHorario.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbCfgHorario.LastError
            DescricaoErro = "Erro abrindo arquivo de configuracao de horarios '" & m_tbCfgHorario.FileName & "'"
        End If

    End Sub

    Private Sub AbreTabelaTipoAtendimento()

        m_tbTipoAtendimento.Init(DiretorioDados & "\TIPOATEN.DAT", TabelasDoctors.TipoAtendimento)

        If m_tbTipoAtendimento.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbTipoAtendimento.LastError
            DescricaoErro = "Erro abrindo arquivo de tipos de atendimento '" & m_tbTipoAtendimento.FileName & "'"
        End If

    End Sub

    Private Sub AbreTabelaConvenios()

        m_tbConvenio.Init(DiretorioDados & "\CONVENIO.DAT", TabelasDoctors.Convenios)

        If m_tbConvenio.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbConvenio.LastError
            DescricaoErro = "Erro abrindo arquivo de convenios '" & m_tbConvenio.FileName & "'"
        End If

    End Sub

    Private Sub AbreTabelaProfissionais()

        m_tbProfissionais.Init(DiretorioDados & "\PROFISS.DAT", TabelasDoctors.Profissionais)

        If m_tbProfissionais.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbProfissionais.LastError
            DescricaoErro = "Erro abrindo arquivo de profissionais '" & m_tbProfissionais.FileName & "'"
        End If

    End Sub

    Private Sub AbreTabelaProfissionalConvenio()

        m_tbProfissionalConvenio.Init(DiretorioDados & "\PROFCONV.DAT", TabelasDoctors.ProfissionalConvenio)

        If m_tbProfissionalConvenio.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbProfissionalConvenio.LastError
            DescricaoErro = "Erro abrindo arquivo de profissional-convenios '" & m_tbProfissionalConvenio.FileName & "'"
        End If

    End Sub

    ''' <summary>
    ''' ATENDPAC.DAT uses the AtendimentosPaciente definition; ObterAtendimentosAgendamento reads it
    ''' on index 4.
    ''' </summary>
    Private Sub AbreTabelaAtendimentosAgendamento()

        m_tbAtendimentosAgendamento.Init(DiretorioDados & "\ATENDPAC.DAT", TabelasDoctors.AtendimentosPaciente)

        If m_tbAtendimentosAgendamento.OpenTable("", BtrvTable.eOpenMode.eNormal) <> 0 Then
            LastError = m_tbAtendimentosAgendamento.LastError
            DescricaoErro = "Erro abrindo arquivo de atendimentos da agenda '" & m_tbAtendimentosAgendamento.FileName & "'"
        End If

    End Sub

    ''' <summary>
    ''' Turns the special-day FaixaHorarioAtend text into slot strings: each comma group
    ''' start|end|interval is expanded by PreencheHorarios with hour clamping off (0,0), a group
    ''' "||" is skipped, and a group without a pipe is kept as a ready-made hour.
    ''' "08:00|09:00|30,||,14:00" gives 08:00, 08:30, 09:00 and 14:00.
    ''' </summary>
    Private Function DecifraCampoFaixaHorarioAtend(ByVal VCampo As String) As Collection

        Dim VArray() As String
        Dim VItem As String
        Dim i As Integer
        Dim Resultado As New Collection

        VCampo = Trim(VCampo)

        VArray = Split(VCampo, ",")
        For i = 0 To UBound(VArray)
            VItem = VArray(i)
            If InStr(VItem, "|") <> 0 And VItem <> "||" Then
                'Essa é a sequencia correta a partir da versão 5.11
                PreencheHorarios(Resultado, ObtemCamposSeparador(VItem, 1, "|"), ObtemCamposSeparador(VItem, 2, "|"), ObtemCamposSeparador(VItem, 3, "|"), 0, 0)
            ElseIf VItem <> "||" Then
                'Para compatibilizar com as versões anteriores a 5.11
                Resultado.Add(VItem)
            End If
        Next

        Return Resultado

    End Function

    ''' <summary>
    ''' Appends NRepeticoes - 1 extra copies of each entry after all the originals, collected in
    ''' MinHoras first; values 0 or 1 add nothing.
    ''' </summary>
    Private Sub DuplicaHorarios(Colecao As Collection, NRepeticoes As Integer, Optional ByVal Data As String = "")
        Dim MinHoras As New Collection

        For Each ValorHorario In Colecao
            For i = 2 To NRepeticoes
                MinHoras.Add(ValorHorario)
            Next
        Next

        For Each ValorHorario In MinHoras
            Colecao.Add(ValorHorario)
        Next
    End Sub

    ''' <summary>
    ''' Removes from a special-day slot list the hours outside the chosen period's start and end,
    ''' read from the same range text; RetornarTodos returns at once. Bounds are compared as text,
    ''' so they go through AjustaHorarioCorreto first unless they are "0", the value an empty bound
    ''' becomes.
    ''' </summary>
    Private Sub RetiraHorariosPeriodoDiaEscolhido(Resultado As Collection, OcultarHorarios As enumOpcoesOcultarHorarios, ConfiguracaoHorarios As String)

        If OcultarHorarios = enumOpcoesOcultarHorarios.eOcultarHorarioRetornarTodos Then
            Exit Sub
        End If

        Dim HFinalManha As String
        Dim HFinalTarde As String
        Dim HFinalNoite As String

        Dim HInicialManha As String
        Dim HInicialTarde As String
        Dim HInicialNoite As String

        Dim IntervaloManha As String
        Dim IntervaloTarde As String
        Dim IntervaloNoite As String
        Dim HorarioColecao As Object

        Dim index As Integer = 1
        Dim Remove As Boolean

        Call ObterConfiguracaoHorariosAgenda(ConfiguracaoHorarios, HInicialManha, HFinalManha, IntervaloManha, HInicialTarde, HFinalTarde, IntervaloTarde, HInicialNoite, HFinalNoite, IntervaloNoite)

        HInicialManha = IIf(HInicialManha = "0", HInicialManha, AjustaHorarioCorreto(HInicialManha))
        HFinalManha = IIf(HFinalManha = "0", HFinalManha, AjustaHorarioCorreto(HFinalManha))
        HFinalTarde = IIf(HFinalTarde = "0", HFinalTarde, AjustaHorarioCorreto(HFinalTarde))
        HInicialTarde = IIf(HInicialTarde = "0", HInicialTarde, AjustaHorarioCorreto(HInicialTarde))
        HFinalNoite = IIf(HFinalNoite = "0", HFinalNoite, AjustaHorarioCorreto(HFinalNoite))
        HInicialNoite = IIf(HInicialNoite = "0", HInicialNoite, AjustaHorarioCorreto(HInicialNoite))

        For Each HorarioColecao In Resultado
            Remove = False

            ' Entries MM:MM and TT:TT are kept whatever the period.
            If HorarioColecao <> "MM:MM" And HorarioColecao <> "TT:TT" Then
                Select Case OcultarHorarios
                    Case enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoManha
                        If HorarioColecao < HInicialManha Or HorarioColecao > HFinalManha Then
                            Remove = True
                        End If
                    Case enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoTarde
                        If HorarioColecao < HInicialTarde Or HorarioColecao > HFinalTarde Then
                            Remove = True
                        End If
                    Case enumOpcoesOcultarHorarios.eOcultarHorarioRetornarSoNoite
                        If HorarioColecao < HInicialNoite Or HorarioColecao > HFinalNoite Then
                            Remove = True
                        End If
                End Select
            End If

            ' index tracks the 1-based position of the current entry: after a removal the next
            ' entry moves into the same position, so index advances when the entry stays.
            If Remove Then
                Resultado.Remove(index)
            Else
                index += 1
            End If

        Next

    End Sub

    Private Sub daAgenda_CreateNewObject(ByVal Obj As Object)
        Obj = New ClasseORMAgendaMedica
    End Sub

    ''' <summary>
    ''' Wraps each hour string in a ClasseHorarioAgenda with only Hora set, keeping order and
    ''' duplicates.
    ''' </summary>
    Private Function ConverteHorariosStringObjeto(ColecaoHorarios As Collection) As Collection
        Dim Resultado As New Collection
        Dim Item As ClasseHorarioAgenda
        For x = 1 To ColecaoHorarios.Count
            Item = New ClasseHorarioAgenda
            Item.Hora = ColecaoHorarios(x)
            Resultado.Add(Item)
        Next
        Return Resultado
    End Function

    ''' <summary>
    ''' Linear search over booking rows comparing HORA as text; it answers False as soon as a row's
    ''' hour is past Horario, which assumes ascending order.
    ''' </summary>
    Private Function VerificarHorarioExisteColecaoAgendamentos(Colecao As Collection, Horario As String) As Boolean
        Dim aux As ClasseORMAgendaMedica

        For x = 1 To Colecao.Count
            aux = Colecao(x)
            If aux.HORA > Horario Then Return False
            If aux.HORA = Horario Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' PermiteAgendamentoOnLine from the current agenda's INI, default 0 (NaoPermite).
    ''' </summary>
    Private Function ObterAgendaDisponivelMarcacaoOnLine() As enumAgendaMarcacaoOnLine

        Return ObtemValorNumericoINI(NomeArquivoINIAgenda, SecaoINIAgenda, "PermiteAgendamentoOnLine", enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLineNaoPermite)

    End Function

    ''' <summary>
    ''' Same setting for any agenda by name: ObterArquivoINISecaoAgenda overwrites the defaults with
    ''' that agenda's file and section, so ObterColecaoAgendas can test agendas other than the
    ''' current one.
    ''' </summary>
    Private Function VerificarAgendaDisponivelMarcacaoOnLine(NomeAgenda As String) As enumAgendaMarcacaoOnLine

        Dim ArquivoIni As String = NomeArquivoINIAgenda
        Dim Secao As String = SecaoINIAgenda

        ObterArquivoINISecaoAgenda(NomeAgenda, ArquivoIni, Secao)

        Return ObtemValorNumericoINI(ArquivoIni, Secao, "PermiteAgendamentoOnLine", enumAgendaMarcacaoOnLine.eAgendaMarcacaoOnLineNaoPermite)

    End Function

    ''' <summary>
    ''' Same file and section choice as AlterarAgendaAtual, keyed on whether the name appears in the
    ''' Medicos section.
    ''' </summary>
    Private Sub ObterArquivoINISecaoAgenda(ByVal NomeAgenda As String, ByRef ArquivoINI As String, ByRef Secao As String)

        If Not ObtemValorStringINI(NomeArquivoMedicosINI, "Medicos", NomeAgenda, "") = "" Then
            ArquivoINI = DiretorioSistema & "\" & NomeAgenda & ".INI"
            Secao = "Agenda"
        Else
            ArquivoINI = DiretorioDados & "\AGENDAS.INI"
            Secao = NomeAgenda
        End If

    End Sub

    Private Function ObterAgendaDisponivelDorviNex(NomeAgenda As String) As enumAgendaDorviNex

        Return enumAgendaDorviNex.eAgendaDorviNexPermiteAgenda

    End Function

    ''' <summary>
    ''' Walks CONVENIO.DAT on index 0 and keeps insurers whose Status is neither S nor D; under
    ''' on-line access it also requires MostrarAgendamentoONLine S. TipoRetorno picks code, name or
    ''' code|name per entry.
    ''' </summary>
    Private Function ObterListaConvenios(Optional ByVal TipoRetorno As enumTipoRetornoColecoes = enumTipoRetornoColecoes.eTipoRetornoColecoesCodigo) As Collection

        Dim Resultado As New Collection
        Dim Ok As Integer
        With tbConvenio

            .IndexNumber = 0 'Codigo

            Ok = .MoveFirst

            Do While Ok = 0

                If .FieldValue("Status") <> "S" AndAlso .FieldValue("Status") <> "D" Then

                    ' The condition keeps the row for any access type other than on-line, and for
                    ' on-line when the row is flagged S; GoTo Proximo skips the Add but still
                    ' moves to the next row.
                    If Not (TipoAcessoAgenda = enumTipoAcessoAgenda.eAcessoAgendaAgendamentoOnLine) Or _
                       (TipoAcessoAgenda = enumTipoAcessoAgenda.eAcessoAgendaAgendamentoOnLine And .FieldValue("MostrarAgendamentoONLine") = "S") Then
                        'DEVE INCLUIR
                    Else
                        GoTo Proximo
                    End If

                    If TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesCodigo Then
                        Resultado.Add(.FieldValue("CodConvenio"))
                    ElseIf TipoRetorno = enumTipoRetornoColecoes.eTipoRetornoColecoesNome Then
                        Resultado.Add(.FieldValue("NomeConvenio"))
                    Else
                        Resultado.Add(.FieldValue("CodConvenio") & "|" & .FieldValue("NomeConvenio"))
                    End If

                End If
Proximo:
                Ok = .MoveNext

            Loop

        End With

        Return Resultado

    End Function

    ''' <summary>
    ''' Normalizes with AjustaHorarioCorreto and, with the colon removed, requires four digits not
    ''' above 2359: 09:15 becomes 0915 and passes, 25:00 becomes 2500 and fails.
    ''' </summary>
    Private Function ChecarHora(Hora As String) As Boolean

        Hora = AjustaHorarioCorreto(Hora)

        If Not (Len(Trim(Replace(Hora, ":", ""))) = 4) Or Val(Replace(Hora, ":", "")) > 2359 Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads the type-D special-day records of the current agenda between the two dates in one pass
    ''' and returns a Collection keyed by Periodo whose values are the day's expanded slot lists.
    ''' Blocked days and ranges that decode to nothing are stored as empty lists, which
    ''' ObterHorariosAgenda reads as blocked; no period filtering happens here.
    ''' </summary>
    Private Function ObterColecaoConfiguracaoHorariosPeriodo(DataInicial As String, DataFinal As String) As Collection

        Dim ConfigHorario As String
        Dim Resultado As New Collection
        Dim ColecaoHorarios As Collection
        Dim Retorno As Integer
        Dim NumeroRepeticoes As Integer

        DataInicial = AjustaData(DataInicial)
        DataFinal = AjustaData(DataFinal)

        With tbCfgHorario

            .IndexNumber = 1

            Retorno = .SeekRecord(">=", Trim(UCase(AgendaAtual)) & Space(8 - Len(Trim(AgendaAtual))), "D", DataInicial) '1- Posicionamos na primeira configuraçao especial do período, a partir do dia inicial.

            ' The loop stops at the first record of another agenda, another record type or a date
            ' after DataFinal.
            While Retorno = Ok And .FieldValue("Agenda") = UCase(AgendaAtual) And .FieldValue("TipoPeriodo") = "D" And .FieldValue("Periodo") <= DataFinal

                ColecaoHorarios = New Collection

                If .FieldValue("BloquearAtendimento") <> "S" Then

                    ConfigHorario = CStr(.FieldValue("FaixaHorarioAtend"))

                    ColecaoHorarios = DecifraCampoFaixaHorarioAtend(ConfigHorario)

                    If ColecaoHorarios.Count > 0 Then

                        NumeroRepeticoes = .FieldValue("NumRepeticaoHorarios")

                        If NumeroRepeticoes > 1 Then
                            DuplicaHorarios(ColecaoHorarios, NumeroRepeticoes)
                        End If

                    End If

                End If

                ' Periodo becomes the key, so it must match the AjustaData dates that
                ' ObterHorariosAgenda looks up later.
                Resultado.Add(ColecaoHorarios, .FieldValue("Periodo"))

                Retorno = .MoveNext

            End While

        End With

        Return Resultado

    End Function

    ''' <summary>
    ''' Grupo is a comma list of user names and &lt;GROUP&gt; entries; the user passes when a plain
    ''' entry equals the user name or a bracketed entry, with its first and last characters removed,
    ''' equals GrupoUsuario. All three inputs are trimmed and upper-cased first, and empty entries
    ''' are skipped.
    ''' </summary>
    Private Function VerificaUsuarioPertenceGrupo(Usuario As String, GrupoUsuario As String, Grupo As String) As Boolean

        Dim i As Long
        Dim Resultado As Boolean
        Dim Campos() As String
        Dim Aux As String

        Usuario = UCase(Trim(Usuario))
        Grupo = UCase(Trim(Grupo))
        GrupoUsuario = UCase(Trim(GrupoUsuario))

        Resultado = False

        Campos = Split(Grupo, ",")

        For i = 0 To UBound(Campos)
            If Trim(Campos(i)) <> "" Then
                If Left(Campos(i), 1) <> "<" Then
                    If Campos(i) = Usuario Then
                        Resultado = True
                        Exit For
                    End If
                Else
                    Aux = Mid(Campos(i), 2)
                    Aux = Left(Aux, Len(Aux) - 1)
                    If Aux = GrupoUsuario Then
                        Resultado = True
                        Exit For
                    End If
                End If
            End If
        Next

        Return Resultado

    End Function

    ''' <summary>
    ''' Finds NomeUsuario in USUARIOS.INF in the system directory and returns True with
    ''' GrupoUsuario, UsuarioMedico and SuperUsuario filled. Each line passes through UString.Crypt
    ''' before parsing; a bracketed line names the group for the user lines after it, so a user's
    ''' group is the nearest bracketed line above. A missing file or an error while reading ends
    ''' with False and both flags False.
    ''' </summary>
    Private Function ObtemInfoUsuario(NomeUsuario As String, ByRef GrupoUsuario As String, Optional ByRef UsuarioMedico As Boolean = False, Optional ByRef SuperUsuario As Boolean = False) As Boolean

        Dim FF As Integer
        Dim UsuarioAtual As String
        Dim CamposUsuario() As String
        Dim GrupoAtual As String = ""
        Dim ULCaseNomeUsuario As String

        UsuarioMedico = False
        SuperUsuario = False

        Try
            FF = FreeFile()

            FileOpen(FF, DiretorioSistema & "\USUARIOS.INF", OpenMode.Input)

            ULCaseNomeUsuario = Trim(UCase(NomeUsuario))

            Try
                Do
                    UsuarioAtual = LineInput(FF)
                    If UsuarioAtual <> "" Then
                        UsuarioAtual = UString.Crypt(UsuarioAtual, "PASSWORD")
                        If Left(UsuarioAtual, 1) <> "[" Then
                            CamposUsuario = UsuarioAtual.Split(",")
                            UsuarioAtual = UCase(Trim(CamposUsuario(0)))
                            If UsuarioAtual = ULCaseNomeUsuario Then
                                ' Field 2 is the doctor flag and field 3 the super-user flag, both
                                ' converted from text to Boolean. Text that does not convert
                                ' throws and ends the read with False.
                                UsuarioMedico = CamposUsuario(2).Trim
                                SuperUsuario = CamposUsuario(3).Trim
                                GrupoUsuario = GrupoAtual
                                Return True
                            End If
                        Else
                            ' Brackets are stripped, so a line "[GROUP1]" sets the current group
                            ' to GROUP1.
                            GrupoAtual = UCase(Mid(UsuarioAtual, 2))
                            GrupoAtual = Left(GrupoAtual, Len(GrupoAtual) - 1)
                        End If
                    End If
                Loop While Not EOF(FF)
            Finally
                FileClose(FF)
            End Try

        Catch ex As System.Exception

        End Try

        Return False
    End Function

    '- obtem a coleção de horários livres entre as datas recebidas como parâmetro
    Private Function ObterHorariosDeterminadosLivresAgendaOnLine(Optional ByVal OpcaoData As enumPreferenciaData = enumPreferenciaData.eDataHoje, Optional ByVal DataDesejada As String = "", Optional ByVal OpcaoHorarios As enumPreferenciaHorario = enumPreferenciaHorario.eHorarioQualquerHorario, Optional ByVal HorarioDesejado As String = "",
                                   Optional ByVal QtdDiasRetornar As Integer = 0, Optional ByVal QtdHorariosQueDevoRetornar As Integer = 50, Optional NumeroMaximoDeDias As Integer = 30, Optional QtMaximoHorariosPorDia As Object = 0) As Collection

        ' Offers on-line the hours that are configured and still free. For each day from the
        ' OpcaoData start it takes the hour list from a type-O special record, else from
        ' AgendaOnLineHorarios plus the unaccented weekday name, else from
        ' AgendaOnLineHorariosGeral, and calls ObterHorariosLivres for that single day with the
        ' list as eHorarioNoHorario, appending into ColecaoLivre; j totals slots added so far and
        ' the remaining count is passed down each time.
        Dim QtDiasProcurados As Integer
        Dim Data As String
        Dim DiaSemana As Integer
        Dim j As Integer
        Dim dias() As String = {"Domingo", "Segunda", "Terca", "Quarta", "Quinta", "Sexta", "Sabado"}
        Dim DataInicial As String
        Dim HorariosGeral As String
        Dim Horarios As String
        Dim HorariosLivresDia As String
        Dim quantidade As Integer

        Dim ColecaoLivre As New Collection

        If DataDesejada = "" Then DataDesejada = Me.DataAtual

        'Voltei a configurar o horario geral porque se o usuário utilizar as prefencias de um mesmo horário repetido em dias distintos, então ele deixará
        'de utilizar a configuração geral e utilizará a configuração distinta, ocasionando erro de execução
        HorariosGeral = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineHorariosGeral", "")

        j = 0

        Data = ObterDataInicial(DataDesejada, OpcaoData)
        DataInicial = Data

        While Data <> ""

            quantidade = ColecaoLivre.Count
            HorariosLivresDia = ObterHorariosDeterminadosDiaAgendaOnLine(Data)

            If Not HorariosLivresDia = "" Then
                ' A type-O record holding "<Nenhum>" closes the day and no search is made.
                If HorariosLivresDia <> "<Nenhum>" Then
                    ObterHorariosLivres(enumPreferenciaData.eDataNoDia, DataLiteral(Data), enumPreferenciaHorario.eHorarioNoHorario, HorariosLivresDia, QtdDiasRetornar, QtdHorariosQueDevoRetornar - j, NumeroMaximoDeDias, QtMaximoHorariosPorDia, True, ColecaoLivre)
                End If
            Else

                DiaSemana = Weekday(DataLiteral(Data), FirstDayOfWeek.Sunday)

                Horarios = ObtemValorStringINI(NomeArquivoINIAgenda, SecaoINIAgenda, "AgendaOnLineHorarios" & dias(DiaSemana - 1), "")

                ' A weekday entry of "<Nenhum>" reaches the search as the hour list and matches no
                ' slot, since no HHMM digits occur in it; an empty weekday entry falls through to
                ' the general list.
                If Not Horarios = "" Then
                    ObterHorariosLivres(enumPreferenciaData.eDataNoDia, DataLiteral(Data), enumPreferenciaHorario.eHorarioNoHorario, Horarios, QtdDiasRetornar, QtdHorariosQueDevoRetornar - j, NumeroMaximoDeDias, QtMaximoHorariosPorDia, True, ColecaoLivre)
                Else
                    If Not Horarios = "<Nenhum>" Then
                        If Not HorariosGeral = "" Then
                            ObterHorariosLivres(enumPreferenciaData.eDataNoDia, DataLiteral(Data), enumPreferenciaHorario.eHorarioNoHorario, HorariosGeral, QtdDiasRetornar, QtdHorariosQueDevoRetornar - j, NumeroMaximoDeDias, QtMaximoHorariosPorDia, True, ColecaoLivre)
                        End If
                    End If
                End If

            End If

            ' The growth of ColecaoLivre during this day is the number of slots the day added;
            ' days that added something count toward QtdDiasRetornar and j.
            If IIf(quantidade > ColecaoLivre.Count, quantidade - ColecaoLivre.Count, ColecaoLivre.Count - quantidade) > 0 Then
                QtDiasProcurados += 1
                ' QtdDiasRetornar 0 means no day limit, as in ObterHorariosLivres.
                If QtdDiasRetornar <> 0 And QtDiasProcurados >= QtdDiasRetornar Then Exit While
                j = j + IIf(quantidade > ColecaoLivre.Count, quantidade - ColecaoLivre.Count, ColecaoLivre.Count - quantidade)
                If j >= QtdHorariosQueDevoRetornar Then Exit While
            End If

            Data = ObterProximaData(Data, DataDesejada, OpcaoData, NumeroMaximoDeDias, DataInicial)

        End While

        Return ColecaoLivre

    End Function

    ''' <summary>
    ''' Prefers MEDICOS.INI in the data directory and otherwise uses the INI in the system
    ''' directory; decided once, since a non-empty name skips the check.
    ''' </summary>
    Private Sub ObterNomeArquivoMedicosINI()

        If NomeArquivoMedicosINI = "" Then
            Dim Arquivo = Dir(DiretorioDados & "\MEDICOS.INI")
            If Not Arquivo = "" Then
                NomeArquivoMedicosINI = DiretorioDados & "\MEDICOS.INI"
            Else
                NomeArquivoMedicosINI = DiretorioSistema & "\DOCTORS.INI"
            End If
        End If

    End Sub

    '----------- Novo Controle de Agendamentos On Line -----------------------------------------------------------------
    '- Retorna o horário
    Private Function ObterHorariosDeterminadosDiaAgendaOnLine(Data As String) As String

        ' Hour list for on-line booking from the type-O special record of the date, or "" when
        ' none exists; the key is the upper-cased agenda name, O and the date.
        Dim Resultado As String
        Dim Ok As Integer

        With tbCfgHorario

            .IndexNumber = 1

            Ok = .SeekRecord("=", UCase(AgendaAtual), "O", Data)

            If Ok = 0 Then
                Resultado = .FieldValue("FaixaHorarioAtend")
            Else
                Resultado = ""
            End If

        End With

        Return Resultado

    End Function

    '- Esta function foi definida para escrever no Arquivo LOG do Sistema o histórico de acessos e alterações
    '  na tabela do Doctors
    Private Sub AnotarDiario(Mensagem As String, Tipo As String)

        ' Appends one tab-separated line (message, user, DataAtual, current time, type) to the log
        ' file in the system directory; the inner Finally closes the file even when Print fails,
        ' and errors still reach the caller.
        Dim FF As Integer

        Try
            FF = FreeFile()
            FileOpen(FF, DiretorioSistema & "\DOCTORS.LOG", OpenMode.Append)

            Try
                Print(FF, (Mensagem & vbTab & Usuario & vbTab & DataAtual & vbTab & Now.ToShortTimeString & vbTab & Tipo))
            Finally
                FileClose(FF)
            End Try

        Finally
        End Try

    End Sub

    'Funções auxiliares de datas, arquivos INI e campos
    Private Function AjustaData(Data As String) As String
        ' AjustaData and DataLiteral convert between the caller's date text and the form stored in
        ' the tables through UString.DataInvertida and DataNormal; seeks, keys and text
        ' comparisons use the AjustaData form, while Weekday and IncDay receive the DataLiteral
        ' form.
        Return UString.DataInvertida(Data)
    End Function

    Private Function DataLiteral(Data As String) As String
        Return UString.DataNormal(Data)
    End Function

    ''' <summary>
    ''' INI helpers over UIni.INIRead; the numeric one applies Val, so a missing entry takes the
    ''' default and non-numeric text reads as 0.
    ''' </summary>
    Private Function ObtemValorStringINI(ArqINI As String, Secao As String, Item As String, ValorPadrao As String) As String
        Return UIni.INIRead(ArqINI, Secao, Item, ValorPadrao)
    End Function

    Private Function ObtemValorNumericoINI(ArqINI As String, Secao As String, Item As String, ValorPadrao As String) As Integer
        Return Val(UIni.INIRead(ArqINI, Secao, Item, ValorPadrao))
    End Function

    'Soma dias a uma data
    'Exemplo : Date = incDay(Date,3) 
    Private Function IncDay(Data As String, Dias As Integer) As String

        ' Parses with DateTime.Parse under the current culture and returns a short date string, so
        ' Data must be readable in that culture, which is why callers wrap AjustaData dates in
        ' DataLiteral first.
        Return DateTime.Parse(Data).AddDays(Dias).ToShortDateString()

    End Function

    ''' <summary>
    ''' Returns the 1-based field of Valor split on Separador; a position past the end gives "",
    ''' e.g. field 3 of "a,b".
    ''' </summary>
    Private Function ObtemCampos(ByVal Valor As String, ByVal Pos As Integer, Optional ByVal Separador As String = ",") As String

        Dim result() As String
        'O separador padrão é a vírgula, mas pode funcionar com qualquer outro separador
        result = Valor.Split(Separador)

        If Pos <= result.Length Then
            Return result(Pos - 1)
        Else
            Return ""
        End If

    End Function

    Private Function ObtemCamposSeparador(Valor As String, Pos As Integer, Optional ByVal Separador As String = ",") As String
        Return ObtemCampos(Valor, Pos, Separador)
    End Function

    'Converte uma data para o nome do dia da semana
    'Exemplo : dayWeek = DateToWeekDay(Date)  
    Private Function DateToWeekDay(VData As String) As String

        ' Names sit in seven-character slots: Weekday 3 (Tuesday) reads Mid from position (3 - 1)
        ' * 7 + 1 = 15 for 7 characters, "Terça  ", and RTrim leaves "Terça".
        Dim vDias As String = "Domingo" & "Segunda" & "Terça  " & "Quarta " & "Quinta " & "Sexta  " & "Sábado "
        Dim Semana As Integer

        Semana = Weekday(VData, FirstDayOfWeek.Sunday)
        Return RTrim(Mid(vDias, ((Semana - 1) * 7) + 1, 7))

    End Function

#Region " IDisposable Support "
    ''' <summary>
    ''' Guards Dispose so Finalizar runs once through it; Finalizar can still be called directly.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Finalizar()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

    ''' <summary>
    ''' ValorNaoObtido (-1) is the unread marker for the lazy property; the two Permite members
    ''' select the search modes in ObterHorariosLivresAgendaOnLine.
    ''' </summary>
    Public Enum enumAgendaMarcacaoOnLine
        eAgendaMarcacaoOnLineValorNaoObtido = -1
        eAgendaMarcacaoOnLineNaoPermite = 0
        eAgendaMarcacaoOnLinePermiteHorariosVagos = 1
        eAgendaMarcacaoOnLinePermiteHorariosDeterminados = 2
    End Enum

    Public Enum enumAgendaDorviNex
        eAgendaDorviNexValorNaoObtido = -1
        eAgendaDorviNexNaoPermiteAgenda = 0
        eAgendaDorviNexPermiteAgenda = 1
        eAgendadorviNexPermiteAgendaSomenteLeitura = 2
    End Enum

    Public Enum enumAgendaTipoConvenios
        eAgendaTipoConveniosAtende = 0
        eAgendaTipoConvenioNaoAtende = 1
        Todos = eAgendaTipoConveniosAtende
    End Enum

    ''' <summary>
    ''' Bit flags tested with And in ObterColecaoAgendas; Todas is 31 = 1 + 2 + 4 + 8 + 16, so it
    ''' sets every bit listed here.
    ''' </summary>
    <Flags>
    Public Enum enumFlagsObterAgendas
        eFlagsObterAgendasTodas = 31
        eFlagsObterAgendasMedicos = 1
        eFlagsObterAgendasGeral = 2
        eFlagsObterAgendasDorviNex = 4
        eFlagsObterAgendasOnLine = 8
        eFlagsObterAgendasPadrao = 16
    End Enum

    ''' <summary>
    ''' Period filter for ObterHorariosGeraisAgenda and RetiraHorariosPeriodoDiaEscolhido;
    ''' RetornarTodos disables it.
    ''' </summary>
    Public Enum enumOpcoesOcultarHorarios
        eOcultarHorarioRetornarTodos = 0
        eOcultarHorarioRetornarSoManha = 1
        eOcultarHorarioRetornarSoTarde = 2
        eOcultarHorarioRetornarSoNoite = 3
    End Enum

    ''' <summary>
    ''' Start and advance rules for these values live in ObterDataInicial and ObterProximaData;
    ''' ProximosDiasUteis is another name for eDataIniciandoNoDia, which advances one calendar day
    ''' at a time, with working days and holidays filtered later by the day checks.
    ''' </summary>
    Public Enum enumPreferenciaData
        eDataHoje = 0
        eDataEstaSemana = 1
        eDataNoDia = 2
        eDataDiaDaSemana = 3
        eDataEntreOsDias = 4
        eDataQualquerDia = 5
        eDataIniciandoNoDia = 6
        ProximosDiasUteis = eDataIniciandoNoDia
    End Enum

    Public Enum enumPreferenciaHorario
        eHorarioManha = 0
        eHorarioTarde = 1
        eHorarioNoite = 2
        eHorarioNoHorario = 3
        eHorarioEntreOsHorarios = 4
        eHorarioQualquerHorario = 5
        Todos = eHorarioQualquerHorario
    End Enum

    ''' <summary>
    ''' Paciente and SomenteLeitura are aliases of eAcessoAgendaAgendamentoOnLine and
    ''' eAcessoAgendaDorviNex, so comparisons by either name match.
    ''' </summary>
    Public Enum enumTipoAcessoAgenda
        eAcessoAgendaDoctorsOffice = 0
        eAcessoAgendaDorviNex = 1
        eAcessoAgendaAgendamentoOnLine = 2
        Paciente = eAcessoAgendaAgendamentoOnLine
        SomenteLeitura = eAcessoAgendaDorviNex
    End Enum

    ''' <summary>
    ''' Output forms of the joined string built by ObterAtendimentosAgendamento: codes, names,
    ''' code|name or code|name|description.
    ''' </summary>
    Public Enum enumTipoRetornoAtendimentosPacienteAgenda
        eRetornoAtendimentoAgendaCodigos = 0
        eRetornoAtendimentoAgendaNomes = 1
        eRetornoAtendimentoAgendaCodigosNomes = 2
        eRetornoAtendimentoAgendaCodigosNomesDescricao = 3
    End Enum

    Public Enum enumTipoRetornoColecoes
        eTipoRetornoColecoesCodigo = 0
        eTipoRetornoColecoesNome = 1
        eTipoRetornoColecoesCodigoNome = 2
        ' The online agenda's list of insurers: its callers read each entry as a code
        Descricoes = eTipoRetornoColecoesCodigo
    End Enum

    ''' <summary>
    ''' eRetornoHorariosFormatoAntigo makes ObterHorariosConfiguracaoDiaAgenda return a special day
    ''' as one packed string; eRetornoHorariosIndividuais returns separate hours with repeats
    ''' expanded.
    ''' </summary>
    Public Enum enumTipoRetornoHorariosAgenda
        eRetornoHorariosIndividuais = 0
        eRetornoHorariosFormatoAntigo = 1
        eRetornoHorariosDuplicarHorarios = 2
    End Enum

End Class
