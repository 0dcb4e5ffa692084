' Stand-in tool for the clinic's own installation (the DOCSERV system folder is not here): makes a
' sample system folder from the project's own structures - DOCTORS.INI, USUARIOS.INF (encoded with
' the file's own XOR through UString.Crypt), the doctor's agenda INI, DADOS\AGENDAS.INI and every
' table file of TabelasDoctors.DataBaseDoctorsOffice (plus the ones ClasseAgendaMedica opens), each
' made empty from its TableDef by BtrvTableFile and given a few rows through PribeVio's BtrvTable.
' SERVIDOR.INF and DOCTORS.CFG come from ServidorExemplo; the command line also sets win.ini's
' [Doctors] DiretorioSistema (in $WINDIR) to the folder, as the installation does.
Imports System.IO
Imports PribeVio
Imports DoctorsOffice.Util

Public Module ClinicaExemplo

    Public Const AgendaMedico As String = "DRSILVA"
    Public Const CodMedico As Short = 1

    ''' <summary>Usage: SampleClinic.exe folder [yyyy-MM-dd] - the date the sample agenda starts from (today).</summary>
    Public Function Main(ByVal Args() As String) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("SampleClinic <pasta do sistema> [data base yyyy-MM-dd]")
            Return 1
        End If
        Dim DataBase As Date = If(Args.Length > 1, Date.ParseExact(Args(1), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture), Today)
        Cria(Args(0), DataBase)
        ZenleTro.UIni.WinINIWrite("Doctors", "DiretorioSistema", Path.GetFullPath(Args(0)))
        Console.WriteLine("Sistema de exemplo criado em " & Args(0))
        Return 0
    End Function

    ''' <summary>The first Monday-to-Friday day after Data.</summary>
    Public Function ProximoDiaUtil(ByVal Data As Date) As Date
        Data = Data.AddDays(1)
        While Data.DayOfWeek = DayOfWeek.Saturday OrElse Data.DayOfWeek = DayOfWeek.Sunday
            Data = Data.AddDays(1)
        End While
        Return Data
    End Function

    ''' <summary>
    ''' Makes PastaSistema with the sample files. The agenda DRSILVA has bookings at 08:30 and 09:00 on
    ''' the first working day after DataBase, and the next working day after it is a holiday.
    ''' </summary>
    Public Sub Cria(ByVal PastaSistema As String, ByVal DataBase As Date)
        Dim Dados As String = Path.Combine(PastaSistema, "DADOS")
        Directory.CreateDirectory(Path.Combine(Dados, "TEMP"))
        Directory.CreateDirectory(Path.Combine(PastaSistema, "TEMP")) ' frmTxConverter's work files
        Dim DiaConsulta As Date = ProximoDiaUtil(DataBase)
        Dim DiaFeriado As Date = ProximoDiaUtil(DiaConsulta)
        ServidorExemplo.Cria(PastaSistema, DataBase)

        ' DOCTORS.INI [Medicos]: user = full name, doctor code, info, sex, specialty, CBO (as Geral.ObtemUsuario reads it)
        File.WriteAllLines(Path.Combine(PastaSistema, "DOCTORS.INI"), {
            "[Medicos]",
            AgendaMedico & "=Joao da Silva," & CodMedico & ",CRM 12345-SP,M,Cardiologista,225120",
            "DRASOUZA=Maria Souza,2,CRM 54321-SP,F,Pediatra,225124"})
        ' USUARIOS.INF: one line per user, name,password,doctor,super user, each encoded with the key PASSWORD
        Dim Usuarios() As String = {"[USUARIOS]", AgendaMedico & ",1234,1,0", "DRASOUZA,1234,1,0", "RECEPCAO,1234,0,1"}
        File.WriteAllLines(Path.Combine(PastaSistema, "USUARIOS.INF"), Usuarios.Select(Function(l) ZenleTro.UString.Crypt(l, "PASSWORD")), Text.Encoding.GetEncoding(28591))
        ' The doctor's agenda: working hours, online booking of free slots, holidays honoured
        File.WriteAllLines(Path.Combine(PastaSistema, AgendaMedico & ".ini"), {
            "[Agenda]", "InicioManha=08:00", "FimManha=12:00", "Intervalo=30",
            "InicioTarde=14:00", "FimTarde=18:00", "IntervaloTarde=30",
            "DiasDeTrabalho=Seg,Ter,Qua,Qui,Sex", "AnalisarFeriados=1", "PermiteAgendamentoOnLine=1",
            "AgendaOnLineMaximoHorarios=20", "NDiasObterHorariosLivresAgendaOnline=5",
            "[Medicos]", "AreaAtuacao=Cardiologia", "NomeEspecialidade=Cardiologista", "Especialidade=225120"})
        File.WriteAllLines(Path.Combine(Dados, "AGENDAS.INI"), {
            "[" & AgendaMedico & "]", "DonoAgenda=" & AgendaMedico, "InfoAgenda=Dr. Joao da Silva - Cardiologia"})

        ' The agenda file goes first, so the catalogue lists it as AGENDA_DRSILVA
        Dim ArquivoAgenda As String = Path.Combine(Dados, AgendaMedico & ".MED")
        CriaTabela(ArquivoAgenda, TabelasDoctors.AgendaMedica)
        Dim Catalogo As ListaBtrieveTableInfo = TabelasDoctors.DataBaseDoctorsOffice(PastaSistema)
        Dim Feitos As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Feitos.Add(ArquivoAgenda.Replace("/", "\"))
        ' A file described twice (ESPERA and ESPERAOLD, ...) is made from the current layout, not the OLD one
        For Each Nome As String In Catalogo.Keys.Cast(Of String)().OrderBy(Function(n) If(n.EndsWith("OLD"), 1, 0)).ThenBy(Function(n) n)
            Dim Info As BtrieveTableInfo = CType(Catalogo(Nome), BtrieveTableInfo)
            If Feitos.Add(Info.Path.Replace("/", "\")) Then CriaTabela(Info.Path, Info.TableDef)
        Next
        ' Files ClasseAgendaMedica opens that the catalogue does not list
        CriaTabela(Path.Combine(Dados, "FERIADO.DAT"), TabelasDoctors.Feriados)
        CriaTabela(Path.Combine(Dados, "PROFCONV.DAT"), TabelasDoctors.ProfissionalConvenio)

        Dim Hoje As String = DataBase.ToString("dd/MM/yyyy")
        CriaCadastrosDorreVex(Dados, Hoje)
        Insere(Path.Combine(Dados, "CONVENIO.DAT"), TabelasDoctors.Convenios,
            {"CodConvenio", 1, "NomeConvenio", "PARTICULAR", "StatusConvenio", "A", "MostrarAgendamentoONLine", "S"},
            {"CodConvenio", 2, "NomeConvenio", "UNIMED", "StatusConvenio", "A", "MostrarAgendamentoONLine", "S"})
        ' TISS data of the insurers: their ANS registry (99999 marks a private one), as online booking looks them up
        Insere(Path.Combine(Dados, "TISSCONV.DAT"), TabelasDoctors.TissConvenio,
            {"CodConvenio", 1, "RegistroANS", "99999"}, {"CodConvenio", 2, "RegistroANS", "123456"})
        Insere(Path.Combine(Dados, "PACIENTE.DAT"), TabelasDoctors.Pacientes,
            {"CodPaciente", 1, "Nome", "ANA PEREIRA", "DtEntrada", Hoje, "DtNascimento", "15/03/1980", "AnoNascimento", "1980", "MesDiaNascimento", "0315",
             "CodMedico", CodMedico, "Sexo", "F", "Fone", "11999990001", "Cidade", "SAO PAULO", "Estado", "SP", "CodConvenio", 2, "NomeUsrMedico", AgendaMedico},
            {"CodPaciente", 2, "Nome", "BRUNO COSTA", "DtEntrada", Hoje, "DtNascimento", "02/11/1975", "AnoNascimento", "1975", "MesDiaNascimento", "1102",
             "CodMedico", CodMedico, "Sexo", "M", "Fone", "11999990002", "Cidade", "SAO PAULO", "Estado", "SP", "CodConvenio", 1, "NomeUsrMedico", AgendaMedico},
            {"CodPaciente", 3, "Nome", "CARLA DIAS", "DtEntrada", Hoje, "DtNascimento", "20/07/2015", "AnoNascimento", "2015", "MesDiaNascimento", "0720",
             "CodMedico", 2, "Sexo", "F", "Fone", "11999990003", "Cidade", "CAMPINAS", "Estado", "SP", "CodConvenio", 1, "NomeUsrMedico", "DRASOUZA"})
        ' Guides (GUIA.DAT): insurance card and CPF of each patient
        Insere(Path.Combine(Dados, "GUIA.DAT"), TabelasDoctors.InfoPaciente,
            {"CodPaciente", 1, "DtConsulta", Hoje, "NomeSegurado", "ANA PEREIRA", "Matricula", "0001234500", "Validade", "12/2030", "CPF", "12345678909", "EMail", "ana@exemplo.com", "Plano", "ENFERMARIA"},
            {"CodPaciente", 2, "DtConsulta", Hoje, "NomeSegurado", "BRUNO COSTA", "CPF", "98765432100", "EMail", "bruno@exemplo.com"},
            {"CodPaciente", 3, "DtConsulta", Hoje, "NomeSegurado", "CARLA DIAS", "CPF", "11144477735"})
        Insere(Path.Combine(Dados, "PROFISS.DAT"), TabelasDoctors.Profissionais,
            {"CodProfissional", 1, "Abreviatura", AgendaMedico, "NomeProfissional", "JOAO DA SILVA", "CRM", "12345", "UFCRM", "SP", "SiglaConselho", "CRM",
             "FuncaoPrincipal", "MEDICO", "TipoPessoa", "M", "Usuario", AgendaMedico, "Ativo", "S", "CBOS", 225120, "CodMedico", CodMedico},
            {"CodProfissional", 2, "Abreviatura", "DRASOUZA", "NomeProfissional", "MARIA SOUZA", "CRM", "54321", "UFCRM", "SP", "SiglaConselho", "CRM",
             "FuncaoPrincipal", "MEDICO", "TipoPessoa", "M", "Usuario", "DRASOUZA", "Ativo", "S", "CBOS", 225124, "CodMedico", 2})
        Insere(Path.Combine(Dados, "PROFCONV.DAT"), TabelasDoctors.ProfissionalConvenio,
            {"CodigoUnico", 1, "CodConvenio", 1, "CodProfissional", 1, "AbreviaturaProf", AgendaMedico, "Atende", "S"},
            {"CodigoUnico", 2, "CodConvenio", 2, "CodProfissional", 1, "AbreviaturaProf", AgendaMedico, "Atende", "S"})
        Insere(Path.Combine(Dados, "TIPOATEN.DAT"), TabelasDoctors.TipoAtendimento,
            {"CodTipoAtendimento", 1, "TipoAtendimento", "CONSULTA", "Descricao", "Consulta"},
            {"CodTipoAtendimento", 2, "TipoAtendimento", "RETORNO", "Descricao", "Retorno"})
        Dim DataConsulta As String = DiaConsulta.ToString("dd/MM/yyyy")
        Insere(ArquivoAgenda, TabelasDoctors.AgendaMedica,
            {"Data", DataConsulta, "Hora", "08:30", "NomePaciente", "ANA PEREIRA", "CodPaciente", 1, "Convenio", 2, "Tipo", "CONSULTA",
             "Telefone", "11999990001", "UsrMarcacao", "RECEPCAO", "DtMarcacao", Hoje, "HoraMarcacao", "10:00", "CodAgendamento", 1, "NomeAgenda", AgendaMedico},
            {"Data", DataConsulta, "Hora", "09:00", "NomePaciente", "BRUNO COSTA", "CodPaciente", 2, "Convenio", 1, "Tipo", "RETORNO",
             "Telefone", "11999990002", "UsrMarcacao", "RECEPCAO", "DtMarcacao", Hoje, "HoraMarcacao", "10:05", "CodAgendamento", 2, "NomeAgenda", AgendaMedico})
        Insere(Path.Combine(Dados, "FERIADO.DAT"), TabelasDoctors.Feriados,
            {"CodFeriado", 1, "Descricao", "FERIADO MUNICIPAL", "DataFeriado", DiaFeriado.ToString("yyyyMMdd"), "Nacional", "N", "RepetirProximosAnos", "N"})
        ' The waiting list of today and the panel's messages
        Insere(Path.Combine(Dados, "ESPERA.DAT"), TabelasDoctors.Espera,
            {"IDSeq", 1, "CodEspera", 1, "Data", DataBase.ToString("yyyyMMdd"), "Hora", "08:10", "TipoPessoa", "P", "Status", "E", "Ordem", 1, "Medico", AgendaMedico,
             "NomePaciente", "ANA PEREIRA", "CodPaciente", 1, "CodConvenio", 2, "TipoAtendimento", "CONSULTA", "Urgente", "N", "HoraMarcada", "08:30"},
            {"IDSeq", 2, "CodEspera", 2, "Data", DataBase.ToString("yyyyMMdd"), "Hora", "08:20", "TipoPessoa", "P", "Status", "E", "Ordem", 2, "Medico", AgendaMedico,
             "NomePaciente", "BRUNO COSTA", "CodPaciente", 2, "CodConvenio", 1, "TipoAtendimento", "RETORNO", "Urgente", "N", "HoraMarcada", "09:00"})
        Insere(Path.Combine(Dados, "MENSAGEM.DAT"), TabelasDoctors.Mensagens,
            {"IDSeq", 1, "Destino", AgendaMedico, "TipoDestino", "U", "Origem", "RECEPCAO", "HoraEnvio", "08:15", "DataEnvio", DataBase.ToString("yyyyMMdd"),
             "Urgente", "N", "DataMensagem", DataBase.ToString("yyyyMMdd"), "HoraMensagem", "08:15", "TipoMensagem", "M", "Lida", "N", "CodPaciente", 1,
             "Mensagem", "Paciente Ana Pereira aguardando na recepcao"})

        ' --- DorreVex's CONVENIO task: insurers of status N, one shown on the online agenda and one not ---
        Insere(Path.Combine(Dados, "CONVENIO.DAT"), TabelasDoctors.Convenios,
            {"CodConvenio", 31, "NomeConvenio", "SAUDE ONLINE", "StatusConvenio", "N", "MostrarAgendamentoONLine", "S"},
            {"CodConvenio", 32, "NomeConvenio", "SAUDE BALCAO", "StatusConvenio", "N", "MostrarAgendamentoONLine", "N"})

        ' --- Texts (RTF) that DorreVex converts through frmTxConverter: a note ---
        Insere(Path.Combine(Dados, "OBSGERAL.DAT"), TabelasDoctors.ObsGeral,
            {"CodObs", 501, "TipoObs", "L", "Obs", "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Retorno em \b trinta dias\b0\par}"},
            {"CodObs", 502, "TipoObs", "C", "Obs", "Entrega em ate 5 dias"})
        ' An exam report of ANA PEREIRA: header 700, exam 701 (procedure 4030), report 702
        Insere(Path.Combine(Dados, "TABELA.DAT"), TabelasDoctors.TabelaAMB, {"CodProcedimento", 4030, "Procedimento", "HEMOGRAMA COMPLETO", "TemLaudo", 1})
        Insere(Path.Combine(Dados, "CABLAUDO.DAT"), TabelasDoctors.CabecalhoLaudo,
            {"CodCabLaudo", 700, "CodPaciente", 1, "Medico", "JOAO DA SILVA", "Solicitante", "MARIA SOUZA", "Usuario", AgendaMedico, "DtLancamento", Hoje, "Status", 2})
        Insere(Path.Combine(Dados, "PROCPACI.DAT"), TabelasDoctors.ExamesPaciente,
            {"CodExamePaciente", 701, "CodCabLaudo", 700, "CodPaciente", 1, "DataConsulta", DataBase.ToString("yyyyMMdd"), "CodProcedimento", 4030, "Estado", 2, "Tipo", "L"})
        Insere(Path.Combine(Dados, "LAUDO.DAT"), TabelasDoctors.Laudos,
            {"CodLaudo", 702, "CodExamePaciente", 701, "DataConsulta", Hoje, "CodPaciente", 1, "CodProcedimento", 4030, "Resultado", "N", "Status", 2,
             "Laudo", "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Hemograma \b sem alteracoes\b0\par}"})
        ' A history entry of ANA PEREIRA (line 1 text, line 2 an RTF attachment in DADOS\ANEXOS)
        Dim Anexos As String = Path.Combine(Dados, "ANEXOS")
        Directory.CreateDirectory(Anexos)
        File.WriteAllText(Path.Combine(Anexos, "hist801.rtf"), "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Eletrocardiograma \b normal\b0\par}")
        Insere(Path.Combine(Dados, "HISTORIC.DAT"), TabelasDoctors.Historico,
            {"CodPaciente", 1, "DataConsulta", Hoje, "Atributo", "QUEIXA", "Observacao", "", "CodMedico", CodMedico, "PosicaoAtributoHistorico", 1, "PosicaoHistoricoDia", 1, "Historico", "Dor toracica leve"},
            {"CodPaciente", 1, "DataConsulta", Hoje, "Atributo", "EXAMES", "Observacao", "A", "CodMedico", CodMedico, "PosicaoAtributoHistorico", 2, "PosicaoHistoricoDia", 1, "Historico", "ECG%%\hist801.rtf%%"},
            {"CodPaciente", 3, "DataConsulta", Hoje, "Atributo", "QUEIXA", "Observacao", "", "CodMedico", 2, "PosicaoAtributoHistorico", 1, "PosicaoHistoricoDia", 1, "Historico", "Febre"})
        ' An attachment (a signed prescription PDF) of ANA PEREIRA
        File.WriteAllText(Path.Combine(Anexos, "receita801.pdf"), "%PDF-1.4 receita de exemplo")
        Insere(Path.Combine(Dados, "ANEXOS.DAT"), TabelasDoctors.Anexos,
            {"IdSeq", 801, "Status", "A", "TituloAnexo", "Receita", "ExtensaoAnexo", "pdf", "TipoAnexo", 1, "NomeArquivo", "receita801.pdf", "CaminhoArquivo", Anexos,
             "CodPaciente", 1, "Medico", AgendaMedico, "DataInsercao", DataBase.ToString("yyyyMMdd"), "HoraInsercao", "10:00", "UsrInsercao", AgendaMedico, "CodAcesso", "AB12CD"})
        ' A drug with its notes, the prescription's header and the RCE texts
        Insere(Path.Combine(Dados, "REMEDIO.DAT"), TabelasDoctors.Medicamentos,
            {"CodMedicamento", 61, "NomeMedicamento", "DIPIRONA 500MG", "TipoMedicamento", "ANALGESICO", "NomeComercial1", "NOVALGINA", "TipoUso", 1,
             "Descricao", "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Tomar um comprimido de 6 em 6 horas\par}"})
        Insere(Path.Combine(Dados, "INFOMED.DAT"), TabelasDoctors.InfoMedicamentos, {"CodMedicamento", 61, "Tipo", 1, "Descricao", "Analgesico e antitermico"})
        Dim PastaMedico As String = Path.Combine(Dados, AgendaMedico)
        Directory.CreateDirectory(PastaMedico)
        File.WriteAllLines(Path.Combine(PastaMedico, "padrao.his"), {"T" & vbTab & "QUEIXA" & vbTab & "Queixa principal"})
        File.WriteAllText(Path.Combine(PastaMedico, "cabecalho.txt"), "Dr. Joao da Silva - CRM 12345")
        File.AppendAllLines(Path.Combine(PastaSistema, AgendaMedico & ".ini"), {
            "[RECEITA]", "ImprimeData=S", "ExigirSenhaAbrirImpresso=1", "ImprimeCabecalho=S", "Cabecalho=@dirsistemaDADOS\" & AgendaMedico & "\cabecalho.txt",
            "[Atestado]", "ImprimeData=S", "Cabecalho=@dirsistemaDADOS\" & AgendaMedico & "\cabecalho.txt"})
        File.WriteAllText(Path.Combine(Dados, "RCE1.RTF"), "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Receita de controle especial\par}")
        File.WriteAllText(Path.Combine(Dados, "RCE2.RTF"), "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Segunda via\par}")
        ' Printed forms: the doctor's certificate models, the exams groups (shared: share.inf's 7th column) and a routine
        File.WriteAllText(Path.Combine(PastaMedico, "atestado.inf"), "001=Atestado de comparecimento")
        File.WriteAllText(Path.Combine(PastaMedico, "atestado.001"), "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Atesto que o paciente compareceu a consulta\par}")
        File.WriteAllLines(Path.Combine(PastaSistema, "share.inf"), {AgendaMedico & ",1,1,1,1,1,1"})
        File.WriteAllLines(Path.Combine(Dados, "exames.001"), {"HEMOGRAMA COMPLETO", "GLICEMIA DE JEJUM"})
        CriaTabela(Path.Combine(Dados, "ATRIBUTO.DAT"), TabelasDoctors.Atributo)
        CriaTabela(Path.Combine(Dados, "VALORES.DAT"), TabelasDoctors.Valor)
        Insere(Path.Combine(Dados, "ATRIBUTO.DAT"), TabelasDoctors.Atributo, {"CodAtributo", 1, "TipoAtributo", 1, "NomeAtributo", "LABORATORIO"})
        Insere(Path.Combine(Dados, "VALORES.DAT"), TabelasDoctors.Valor, {"CodValorUnico", 1, "CodAtributo", 1, "CodValor", "1", "Valor", "HEMOGRAMA COMPLETO"})
        ' Stock: a supplier's quotation (item GUID) for a stock item
        Insere(Path.Combine(Dados, "ESTOQUE.DAT"), TabelasDoctors.Estoque, {"CodMaterial", 77, "ProdutoEstoque", "LUVA DE PROCEDIMENTO", "Quantidade", 20, "Unidade", "CX"})
        Insere(Path.Combine(Dados, "FORNECED.DAT"), TabelasDoctors.Fornecedores, {"CodFornecedor", 5, "NomeFornecedor", "DISTRIBUIDORA SAUDE", "Email1", "vendas@exemplo.com"})
        Insere(Path.Combine(Dados, "COTACAO.DAT"), TabelasDoctors.Cotacao,
            {"IdSeq", 901, "Guid", "COT-901", "DataAbriu", DataBase.ToString("yyyyMMdd"), "UserAbriu", AgendaMedico, "DataLimite", "20991231", "Status", "1"})
        Insere(Path.Combine(Dados, "COTACAOITENS.DAT"), TabelasDoctors.CotacaoItens,
            {"IdSeq", 902, "Guid", "{ITEM-902}", "CodCotacao", 901, "CodFornecedor", 5, "CodMaterial", 77, "QtdSolicitada", 10, "Unidade", "CX", "CodObsGeral", 502})

        ' For the main form's own commands: the version installed (read as the current table layouts,
        ' GUIA and MENSAGEM), the chart-photo folders DADOS\FOTOS\<last digit of the code> with a photo
        ' of patient 3 (<code 000000><counter 00>.JPG) and a picture in DADOS\IMAGENS
        File.AppendAllLines(Path.Combine(PastaSistema, "DOCTORS.INI"), {"[Instalacao]", "UltimaVersaoInstalada=6.0"})
        For Digito As Integer = 0 To 9
            Directory.CreateDirectory(Path.Combine(Dados, "FOTOS", Digito.ToString))
        Next
        Directory.CreateDirectory(Path.Combine(Dados, "IMAGENS"))
        Using Foto As New Drawing.Bitmap(4, 4)
            Foto.Save(Path.Combine(Dados, "FOTOS", "3", "00000301.JPG"), Drawing.Imaging.ImageFormat.Jpeg)
            Foto.Save(Path.Combine(Dados, "IMAGENS", "LOGO.JPG"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' ... and each patient's phonetic name (NomeFonetico), which the name search reads
        Dim Pacientes As New BtrvTable(Path.Combine(Dados, "PACIENTE.DAT"), TabelasDoctors.Pacientes)
        Pacientes.OpenTable()
        Dim Status As Integer = Pacientes.MoveFirst()
        Do While Status = 0
            Pacientes.FieldValue("NomeFonetico") = ZenleTro.UString.StringFonetica(CStr(Pacientes.FieldValue("Nome")).Trim)
            Pacientes.Update()
            Status = Pacientes.MoveNext()
        Loop
        Pacientes.CloseTable()
    End Sub

    ''' <summary>Makes Arquivo an empty table of TableDef's layout (the engine stand-in resolves Windows-style paths).</summary>
    Private Sub CriaTabela(ByVal Arquivo As String, ByVal TableDef As BtrvTableDef)
        Dim Status As Integer = BtrvTableFile.BtrvFiles.CreateTable(Arquivo, TableDef)
        If Status <> 0 Then Throw New IOException("Btrieve status " & Status & " creating " & Arquivo)
    End Sub

    ''' <summary>Each row is field name, value, field name, value...</summary>
    Private Sub Insere(ByVal Arquivo As String, ByVal TableDef As BtrvTableDef, ByVal ParamArray Linhas()() As Object)
        Dim Tabela As New BtrvTable(Arquivo, TableDef)
        If Tabela.OpenTable() <> 0 Then Throw New IOException("Btrieve status " & Tabela.LastError & " opening " & Arquivo)
        Try
            For Each Linha As Object() In Linhas
                Tabela.Clear()
                For i As Integer = 0 To Linha.Length - 1 Step 2
                    If Tabela.FieldIndex(CStr(Linha(i))) = -1 Then Throw New ArgumentException(Arquivo & " has no field " & CStr(Linha(i)))
                    Tabela.FieldValue(CStr(Linha(i))) = Linha(i + 1)
                Next
                If Tabela.Insert() <> 0 Then Throw New IOException("Btrieve status " & Tabela.LastError & " inserting into " & Arquivo)
            Next
        Finally
            Tabela.CloseTable()
        End Try
    End Sub

    ''' <summary>
    ''' For DorreVex's DADOS_CALROLIA, IMAGENS and PESQUISA tasks: Ana's contract rows (CLINICA.DAT), a 1x1 photo
    ''' in DADOS\IMAGENS (IMAGENS.DAT code 1), and user 1 whose person record shows that photo, a survey.
    ''' </summary>
    Private Sub CriaCadastrosDorreVex(ByVal Dados As String, ByVal Hoje As String)
        Insere(Path.Combine(Dados, "CLINICA.DAT"), TabelasDoctors.InformacoesClinicas,
            {"CodPaciente", 1, "Formato", "assinatu", "Atributo", "Locação", "CodMedico", CodMedico, "DataConsulta", Hoje, "Historico", "Sim"},
            {"CodPaciente", 1, "Formato", "eproteq", "Atributo", "Ativo", "CodMedico", CodMedico, "DataConsulta", Hoje, "Historico", "Sim"})
        Directory.CreateDirectory(Path.Combine(Dados, "IMAGENS"))
        File.WriteAllBytes(Path.Combine(Dados, "IMAGENS", "FOTO1.PNG"), Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAAAAAA6fptVAAAACklEQVR4nGP4DwABAQEAsTj2FAAAAABJRU5ErkJggg=="))
        Insere(Path.Combine(Dados, "IMAGENS.DAT"), TabelasDoctors.Imagens,
            {"CodImagem", 1, "TipoImagem", "F", "NomeArquivo", "FOTO1.PNG", "Titulo", "FOTO JOAO", "Extensao", "PNG"})
        Insere(Path.Combine(Dados, "PESSOAS.DAT"), TabelasDoctors.DetalhePessoas, {"CodDetalhePessoa", 1, "Sexo", "M", "Foto", 1})
        Insere(Path.Combine(Dados, "USUARIOS.DAT"), TabelasDoctors.UsuarioDoctors,
            {"CodUsuario", 1, "Codigo", "1", "Nome", "JOAO DA SILVA", "CodMedico", CodMedico, "Ativo", 1, "CodDetalhePessoa", 1})
        ' A satisfaction survey (template 1, two questions) sent for Ana's booking 1 of DRSILVA
        Insere(Path.Combine(Dados, "MODPESQ.DAT"), TabelasDoctors.ModeloPesquisa, {"CodModeloPesquisa", 1, "NomeModelo", "SATISFACAO", "Status", "A", "TipoModelo", 1})
        Insere(Path.Combine(Dados, "MODPESQI.DAT"), TabelasDoctors.ModeloPesquisaItem,
            {"CodItemPesquisa", 1, "CodModeloPesquisa", 1, "DescPergunta", "Como foi o atendimento?", "Tipo", 1, "RespostaObrigatoria", "S", "ListaOpcoes", "Bom|Regular|Ruim", "Status", "A"},
            {"CodItemPesquisa", 2, "CodModeloPesquisa", 1, "DescPergunta", "Comentarios", "Tipo", 2, "RespostaObrigatoria", "N", "Status", "A"})
        Insere(Path.Combine(Dados, "PESQUISA.DAT"), TabelasDoctors.Pesquisa,
            {"CodPesquisa", 1, "CodPaciente", 1, "CodModeloPesquisa", 1, "CodMedico", CodMedico, "Status", "E", "NomeAgenda", AgendaMedico, "Codigoagendamento", 1, "TiposEnvios", "S", "FonesEnvio", "11999990001"})
    End Sub

End Module
