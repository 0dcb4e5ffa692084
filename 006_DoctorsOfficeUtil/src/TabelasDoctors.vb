' Defines the layouts of the system's fixed-record data files and gathers them into a catalogue of
' table infos keyed by table name. Each Shared definition method builds a new
' PribeVio.BtrvTableDef, sets its table and default file names, places fields by byte offset and
' length, and declares numbered indexes. A caller gets a definition by calling its method
' directly, by method name through TableDefByName, or by an enumTabelasDoctors value through
' TableDefByTable. TableDefByTable turns that value into a name with the TabelasDoctorsOffice
' array and then calls TableDefByName. DataBaseDoctorsOffice pairs definitions with paths under
' the DADOS folder, taken either from its fixed list plus files and folders found on disk or from
' the definitions the caller passes.
Imports ZenleTro.UString
Partial Public Class TabelasDoctors


    ''' <summary>
    ''' Builds a new array on every call, holding positions 0 through 104. Each entry is the name of
    ''' a definition method as TableDefByName will call it, and an entry's position is the number
    ''' TableDefByTable accepts for it. Inserting or removing an entry therefore shifts every later
    ''' position. Adding a name also needs the declared upper bound of 104 raised, or the new
    ''' assignment fails.
    ''' </summary>
    Public Function TabelasDoctorsOffice() As String()
        '________________________________________________________________________________
        'Descrição   : Retorna um array com todas as tabelas usadas no Sistema
        'Data        : Antes de Mim...
        'Parametros  : Nada
        'Retorno     : Retorna uma matriz dos Nomes do programas que compõe o Sistema
        '---------------------------------------------------------------------------------
        Dim vTabelas(104) As String
        ' Entries are method names, not DefaultTableName values. For example, position 89 holds
        ' "Valor", and that definition names its table and file VALORES.
        vTabelas(0) = "Agenda"
        vTabelas(1) = "AgendaMedica"
        vTabelas(2) = "AssociaTipoAtendConvenio"
        vTabelas(3) = "AtendimentosPaciente"
        vTabelas(4) = "Atributo"
        vTabelas(5) = "Avisos"
        vTabelas(6) = "BancoImagens"
        vTabelas(7) = "Biblioteca"
        vTabelas(8) = "Brasindice"
        vTabelas(9) = "CabecalhoDespesas"
        vTabelas(10) = "CabecalhoLaudo"
        vTabelas(11) = "CabecalhoOrcamento"
        vTabelas(12) = "CentroCustoReceita"
        vTabelas(13) = "ChaveBiblioteca"
        vTabelas(14) = "InformacoesClinicas"
        vTabelas(15) = "ConfiguraHorarioAg"
        vTabelas(16) = "Convenios"
        vTabelas(17) = "CustosAdicionais"
        vTabelas(18) = "Cotacao"
        vTabelas(19) = "CotacaoItens"
        vTabelas(20) = "DadosPaciente"
        vTabelas(21) = "Despesas"
        vTabelas(22) = "DetalhePessoas"
        vTabelas(23) = "Especialidades"
        vTabelas(24) = "Espera"
        vTabelas(25) = "EsperaAgenda"
        vTabelas(26) = "EsperaOld"
        vTabelas(27) = "Estoque"
        vTabelas(28) = "EstoqueAdc"
        vTabelas(29) = "EstoqueGrupo"
        vTabelas(30) = "EstoqueLoteValidade"
        vTabelas(31) = "EstoqueMvto"
        vTabelas(32) = "EstoqueSaida"
        vTabelas(33) = "ExamesPaciente"
        vTabelas(34) = "Feriados"
        vTabelas(35) = "Fornecedores"
        vTabelas(36) = "FuncaoPessoa"
        vTabelas(37) = "Grupos"
        vTabelas(38) = "GrupoMaterial"
        vTabelas(39) = "GrupoMaterialRel"
        vTabelas(40) = "Historico"
        vTabelas(41) = "Imagens"
        vTabelas(42) = "InfoPaciente"
        vTabelas(43) = "Internacao"
        vTabelas(44) = "ItemKitCirurgico"
        vTabelas(45) = "KitCirurgico"
        vTabelas(46) = "Laboratorio"
        vTabelas(47) = "Lancamentos"
        vTabelas(48) = "Laudos"
        vTabelas(49) = "Lembrete"
        vTabelas(50) = "Lembreteold"
        vTabelas(51) = "ListaEnvioMensagens"
        vTabelas(52) = "ListaPaciente"
        vTabelas(53) = "LoteFaturamento"
        vTabelas(54) = "LoteGlosa"
        vTabelas(55) = "LoteGlosaGuia"
        vTabelas(56) = "LoteGlosaItem"
        vTabelas(57) = "Medicamentos"
        vTabelas(58) = "Mensagens"
        vTabelas(59) = "MensagensOld"
        vTabelas(60) = "NotaFiscal"
        vTabelas(61) = "ObsCotacao"
        vTabelas(62) = "ObsFone"
        vTabelas(63) = "ObsGeral"
        vTabelas(64) = "ObsPaciente"
        vTabelas(65) = "Orcamento"
        vTabelas(66) = "Pacientes"
        vTabelas(67) = "Pagamentos"
        vTabelas(68) = "PreConsulta"
        vTabelas(69) = "Precos"
        vTabelas(70) = "ProcedimentosTISS"
        vTabelas(71) = "Profissionais"
        vTabelas(72) = "ProfissionalConvenio"
        vTabelas(73) = "QntEstoque"
        vTabelas(74) = "Recibo"
        vTabelas(75) = "Repasses"
        vTabelas(76) = "RepasseItem"
        vTabelas(77) = "Requisicoes"
        vTabelas(78) = "RequisicoesItens"
        vTabelas(79) = "TabelaAMB"
        vTabelas(80) = "Tabelas"
        vTabelas(81) = "TabelasPreco"
        vTabelas(82) = "Taxas"
        vTabelas(83) = "TextoAnexoHistorico"
        vTabelas(84) = "TipoAtendimento"
        vTabelas(85) = "TISS"
        vTabelas(86) = "TISSCampos"
        vTabelas(87) = "TISSConvenio"
        vTabelas(88) = "UsuarioDoctors"
        vTabelas(89) = "Valor"
        vTabelas(90) = "ValorCampo"
        vTabelas(91) = "Visitas"
        vTabelas(92) = "InfoMedicamentos"
        vTabelas(93) = "Anexos"
        vTabelas(94) = "FluxoZap"
        vTabelas(95) = "RoutesWHK"
        vTabelas(96) = "VirtualTable"
        vTabelas(97) = "VirtualTableField"
        vTabelas(98) = "Tags"
        vTabelas(99) = "Pesquisa"
        vTabelas(100) = "PesquisaResposta"
        vTabelas(101) = "ChatConversa"
        vTabelas(102) = "ChatMensagem"
        vTabelas(103) = "ChatUsuariosConversa"
        vTabelas(104) = "ChatInfoMensagemUsuario"
        Return vTabelas
    End Function


    ''' <summary>
    ''' Calls, late bound on this instance, the parameterless method whose name is TableName, and
    ''' returns whatever that method returns. Under On Error Resume Next, an unknown name, a failing
    ''' method or a result that is not a BtrvTableDef makes the assignment fail without raising. The
    ''' function then returns Nothing, so callers must test for Nothing.
    ''' </summary>
    Public Function TableDefByName(ByVal TableName As String) As PribeVio.BtrvTableDef
        '________________________________________________________________________________
        'Descrição   : Função geral para retornar as definições das tabelas do bando
        'Data        : Antes de Mim... 
        'Parametros  : Contem o nome da tabela desejada
        'Retorno     : Retorna a definição da tabela desejada
        '---------------------------------------------------------------------------------
        On Error Resume Next

        '" OS PARAMENTROS SOMENTE PODERAO SER O VALOR DA TABELA"

        TableDefByName = CallByName(Me, TableName, CallType.Method)

    End Function

    ''' <summary>
    ''' Uses the enum's numeric value as a position in the TabelasDoctorsOffice array, so the enum
    ''' has to follow that array's order. For example, value 66 picks "Pacientes", which yields the
    ''' PACIENTE definition. Value -1 or 105 fails the range test and returns Nothing without any
    ''' call.
    ''' </summary>
    Public Function TableDefByTable(ByVal Table As enumTabelasDoctors) As PribeVio.BtrvTableDef
        '________________________________________________________________________________
        'Descrição   : Função geral para retornar as definições das tabelas do bando
        'Data        : Antes de Mim... 
        'Parametros  : Contem o nome da tabela desejada
        'Retorno     : Retorna a definição da tabela desejada
        '---------------------------------------------------------------------------------
        Dim vTabelas() As String
        Dim NomeTabela As String

        ' Builds a new array on each call; UBound of this array is 104.
        vTabelas = TabelasDoctorsOffice()
        ' VB's And evaluates both comparisons here, which does no harm because neither one has
        ' side effects.
        If Table >= 0 And Table <= UBound(vTabelas) Then

            NomeTabela = vTabelas(Table)
            ' The result can still be Nothing when the listed name has no matching method, because
            ' TableDefByName swallows that error.
            Return TableDefByName(NomeTabela)
        End If

        ' This is reached only for a value outside 0 to UBound.
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds a new catalogue on every call. Each entry is keyed by a table name and points at a
    ''' file under PastaSistema\DADOS, read with a given definition. With no definitions after
    ''' PastaSistema, it uses the fixed list below and then scans DADOS. With definitions, it adds
    ''' exactly those and does no scanning.
    ''' </summary>
    Public Shared Function DataBaseDoctorsOffice(ByVal PastaSistema As String, ByVal ParamArray VetTabelas() As PribeVio.BtrvTableDef) As PribeVio.ListaBtrieveTableInfo

        ' Holds each name returned by Dir in the two folder scans below.
        Dim Arquivo As String
        Dim Path As String
        Dim Cont As Integer
        Dim culture As New System.Globalization.CultureInfo("pt-BR")

        ' Sets both cultures on the calling thread to pt-BR, and this stays in effect after the
        ' method returns.
        System.Threading.Thread.CurrentThread.CurrentCulture = culture
        System.Threading.Thread.CurrentThread.CurrentUICulture = culture

        Dim dataBase As New PribeVio.ListaBtrieveTableInfo

        ' Trims trailing backslashes and then appends exactly one. For example, "C:\Sys\" and
        ' "C:\Sys" both become "C:\Sys\".
        Path = PastaSistema.TrimEnd("\"c) & "\"

        ' An empty ParamArray, meaning only PastaSistema was passed, selects the full default
        ' catalogue.
        If VetTabelas.Length = 0 Then
            ' In this branch the file names are written out here rather than read from
            ' DefaultFileName; for the definitions shown in this file both agree, e.g.
            ' PACIENTE.DAT and OBS.DAT. The key is the name later lookups use.
            dataBase.Add("PACIENTE", New PribeVio.BtrieveTableInfo(Path & "DADOS\PACIENTE.DAT", Pacientes))
            dataBase.Add("OBSPACIENTE", New PribeVio.BtrieveTableInfo(Path & "DADOS\OBS.DAT", ObsPaciente))
            dataBase.Add("DADOPACIENTE", New PribeVio.BtrieveTableInfo(Path & "DADOS\DADOPACI.DAT", DadosPaciente))
            dataBase.Add("OBSGERAL", New PribeVio.BtrieveTableInfo(Path & "DADOS\OBSGERAL.DAT", ObsGeral))
            dataBase.Add("ANEXOS", New PribeVio.BtrieveTableInfo(Path & "DADOS\ANEXOS.DAT", Anexos))
            dataBase.Add("CONVENIO", New PribeVio.BtrieveTableInfo(Path & "DADOS\CONVENIO.DAT", Convenios))
            dataBase.Add("HISTORICO", New PribeVio.BtrieveTableInfo(Path & "DADOS\HISTORIC.DAT", Historico))
            dataBase.Add("PRECONSULTA", New PribeVio.BtrieveTableInfo(Path & "DADOS\PRECONS.DAT", PreConsulta))
            dataBase.Add("CLINICA", New PribeVio.BtrieveTableInfo(Path & "DADOS\CLINICA.DAT", InformacoesClinicas))
            dataBase.Add("TXTPACI", New PribeVio.BtrieveTableInfo(Path & "DADOS\TXTPACI.DAT", TextoAnexoHistorico))
            dataBase.Add("GUIA", New PribeVio.BtrieveTableInfo(Path & "DADOS\GUIA.DAT", InfoPaciente))
            dataBase.Add("ESPERA", New PribeVio.BtrieveTableInfo(Path & "DADOS\ESPERA.DAT", Espera))
            ' ESPERA and ESPERAOLD point at the same ESPERA.DAT with different definitions, so the
            ' key chosen decides which layout reads the file. MENSAGEM/MENSAGEMOLD and
            ' LEMBRETE/LEMBRETEOLD follow the same pattern.
            dataBase.Add("ESPERAOLD", New PribeVio.BtrieveTableInfo(Path & "DADOS\ESPERA.DAT", EsperaOld))
            dataBase.Add("CONSULTA", New PribeVio.BtrieveTableInfo(Path & "DADOS\CONSULTA.DAT", Visitas))
            dataBase.Add("AVISO", New PribeVio.BtrieveTableInfo(Path & "DADOS\AVISOS.DAT", Avisos))
            dataBase.Add("MENSAGEM", New PribeVio.BtrieveTableInfo(Path & "DADOS\MENSAGEM.DAT", Mensagens))
            dataBase.Add("MENSAGEMOLD", New PribeVio.BtrieveTableInfo(Path & "DADOS\MENSAGEM.DAT", MensagensOld))
            dataBase.Add("LANCAMENTO", New PribeVio.BtrieveTableInfo(Path & "DADOS\LANCAMEN.DAT", Lancamentos))
            ' PlanoContas, ContasBancarias, Boletos, Licenca, CabDesp, NFSaida, Telefones,
            ' ObsTelefone, ModeloPesquisa, ModeloPesquisaItem and PesquisaTipoAtend have no entry
            ' in TabelasDoctorsOffice. They can be reached by name through TableDefByName but not
            ' by number through TableDefByTable.
            dataBase.Add("PLANOCONTAS", New PribeVio.BtrieveTableInfo(Path & "DADOS\CONTAS.DAT", PlanoContas))
            dataBase.Add("CONTABANCO", New PribeVio.BtrieveTableInfo(Path & "DADOS\CONTABAN.DAT", ContasBancarias))
            dataBase.Add("FORNECEDORES", New PribeVio.BtrieveTableInfo(Path & "DADOS\FORNECED.DAT", Fornecedores))
            dataBase.Add("BOLETOS", New PribeVio.BtrieveTableInfo(Path & "DADOS\BOLETO.DAT", Boletos))
            dataBase.Add("LEMBRETE", New PribeVio.BtrieveTableInfo(Path & "DADOS\LEMBRETE.DAT", Lembrete))
            dataBase.Add("LEMBRETEOLD", New PribeVio.BtrieveTableInfo(Path & "DADOS\LEMBRETE.DAT", LembreteOLD))
            dataBase.Add("LICENCA", New PribeVio.BtrieveTableInfo(Path & "DADOS\LICENCA.DAT", Licenca))
            dataBase.Add("DESPESA", New PribeVio.BtrieveTableInfo(Path & "DADOS\DESPESAS.DAT", Despesas))
            dataBase.Add("CABDESP", New PribeVio.BtrieveTableInfo(Path & "DADOS\CABDESP.DAT", CabDesp))
            dataBase.Add("TABELAAMB", New PribeVio.BtrieveTableInfo(Path & "DADOS\TABELA.DAT", TabelaAMB))
            dataBase.Add("NFSAIDA", New PribeVio.BtrieveTableInfo(Path & "DADOS\NFSAIDA.DAT", NFSaida))
            dataBase.Add("PRECO", New PribeVio.BtrieveTableInfo(Path & "DADOS\PRECOS.DAT", Precos))
            dataBase.Add("TAXA", New PribeVio.BtrieveTableInfo(Path & "DADOS\TAXAS.DAT", Taxas))
            dataBase.Add("MEDICAMENTO", New PribeVio.BtrieveTableInfo(Path & "DADOS\REMEDIO.DAT", Medicamentos))
            ' The same file under the table's own name (DefaultTableName), as 003's SQL names it.
            dataBase.Add("MEDICAMENTOS", New PribeVio.BtrieveTableInfo(Path & "DADOS\REMEDIO.DAT", Medicamentos))
            dataBase.Add("INFOMEDICAMENTO", New PribeVio.BtrieveTableInfo(Path & "DADOS\INFOMED.DAT", InfoMedicamentos))
            dataBase.Add("CUSTOADICIONAL", New PribeVio.BtrieveTableInfo(Path & "DADOS\CUSTOS.DAT", CustosAdicionais))
            dataBase.Add("INTERNACAO", New PribeVio.BtrieveTableInfo(Path & "DADOS\INTERNA.DAT", Internacao))
            dataBase.Add("TELEFONE", New PribeVio.BtrieveTableInfo(Path & "DADOS\FONES.DAT", Telefones))
            dataBase.Add("OBSFONE", New PribeVio.BtrieveTableInfo(Path & "DADOS\OBSFONE.DAT", ObsTelefone))
            dataBase.Add("BIBLIOTECA", New PribeVio.BtrieveTableInfo(Path & "DADOS\BIBLIO.DAT", Biblioteca))
            dataBase.Add("CHAVEBIBLIOTECA", New PribeVio.BtrieveTableInfo(Path & "DADOS\CHAVES.DAT", ChaveBiblioteca))
            dataBase.Add("LAUDO", New PribeVio.BtrieveTableInfo(Path & "DADOS\LAUDO.DAT", Laudos))
            dataBase.Add("CABECALHOLAUDO", New PribeVio.BtrieveTableInfo(Path & "DADOS\CABLAUDO.DAT", CabecalhoLaudo))
            dataBase.Add("EXAMEPACIENTE", New PribeVio.BtrieveTableInfo(Path & "DADOS\PROCPACI.DAT", ExamesPaciente))
            dataBase.Add("ATENDIMENTOPACIENTE", New PribeVio.BtrieveTableInfo(Path & "DADOS\ATENDPAC.DAT", AtendimentoPaciente))
            dataBase.Add("CONFIGURAHORARIOAG", New PribeVio.BtrieveTableInfo(Path & "DADOS\CFGHORAR.DAT", ConfiguraHorarioAg))
            dataBase.Add("PROFISSIONAIS", New PribeVio.BtrieveTableInfo(Path & "DADOS\PROFISS.DAT", Profissionais))
            dataBase.Add("TISSCONVENIO", New PribeVio.BtrieveTableInfo(Path & "DADOS\TISSCONV.DAT", TissConvenio))
            dataBase.Add("DETALHEPESSOAS", New PribeVio.BtrieveTableInfo(Path & "DADOS\PESSOAS.DAT", DetalhePessoas))
            dataBase.Add("BANCOIMAGENS", New PribeVio.BtrieveTableInfo(Path & "DADOS\IMAGEM.DAT", BancoImagens))
            dataBase.Add("IMAGENS", New PribeVio.BtrieveTableInfo(Path & "DADOS\IMAGENS.DAT", Imagens))
            dataBase.Add("USUARIODOCTORS", New PribeVio.BtrieveTableInfo(Path & "DADOS\USUARIOS.DAT", UsuarioDoctors))
            dataBase.Add("COTACAO", New PribeVio.BtrieveTableInfo(Path & "DADOS\COTACAO.DAT", Cotacao))
            dataBase.Add("COTACAOITENS", New PribeVio.BtrieveTableInfo(Path & "DADOS\COTACAOITENS.DAT", CotacaoItens))
            dataBase.Add("ESTOQUE", New PribeVio.BtrieveTableInfo(Path & "DADOS\ESTOQUE.DAT", Estoque))
            dataBase.Add("TIPOATENDIMENTO", New PribeVio.BtrieveTableInfo(Path & "DADOS\TIPOATEN.DAT", TipoAtendimento))
            dataBase.Add("LISTAENVIOMENSAGENS", New PribeVio.BtrieveTableInfo(Path & "DADOS\LSTMSG.DAT", ListaEnvioMensagens))
            dataBase.Add("PESQUISA", New PribeVio.BtrieveTableInfo(Path & "DADOS\PESQUISA.DAT", Pesquisa))
            dataBase.Add("PESQUISARESPOSTA", New PribeVio.BtrieveTableInfo(Path & "DADOS\PESQRESP.DAT", PesquisaResposta))
            dataBase.Add("MODELOPESQUISA", New PribeVio.BtrieveTableInfo(Path & "DADOS\MODPESQ.DAT", ModeloPesquisa))
            dataBase.Add("MODELOPESQUISAITEM", New PribeVio.BtrieveTableInfo(Path & "DADOS\MODPESQI.DAT", ModeloPesquisaItem))
            dataBase.Add("PESQUISATIPOATEND", New PribeVio.BtrieveTableInfo(Path & "DADOS\PESQTPAT.DAT", PesquisaTipoAtend))

            '-Patch Para carregar a tabela AGENDA como AGENDA_<USUARIO>

            Try
                ' Every file matching DADOS\*.MED becomes an entry keyed AGENDA_ plus the
                ' upper-cased result of StrCLeft on the file name and "." and is read with the
                ' AgendaMedica definition. Dir with a pattern starts a listing, and Dir() with no
                ' argument returns the next match until it returns an empty string. An error
                ' anywhere in the scan ends it silently, and entries added before the error
                ' remain.
                Arquivo = Dir(Path & "DADOS\*.MED", vbNormal)
                While Arquivo <> ""
                    ' Skips names that begin with a dot. The While test has already ruled out an
                    ' empty name, so Substring(0, 1) always has a character to read.
                    If Arquivo.Substring(0, 1) <> "." Then
                        ' When two files produce the same key, only the first one returned by Dir
                        ' is added.
                        If Not dataBase.ContainsKey("AGENDA_" & StrCLeft(Arquivo, ".").ToUpper) Then _
                         dataBase.Add("AGENDA_" & StrCLeft(Arquivo, ".").ToUpper, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & Arquivo, AgendaMedica))
                    End If
                    Arquivo = Dir()
                End While
            Catch
            End Try

            Try
                ' The pattern "*." with vbDirectory lists entries of DADOS that have no extension,
                ' subfolders among them. Each entry is checked for its own FONES.DAT, BIBLIO.DAT
                ' and REMEDIO.DAT. Each file found adds a key made of the table name, an
                ' underscore and the upper-cased entry name. For example, a folder Ana containing
                ' FONES.DAT adds TELEFONE_ANA. As in the first scan, any error stops the loop
                ' quietly and earlier entries stay.
                Arquivo = Dir(Path & "DADOS\*.", vbDirectory)
                While Arquivo <> ""

                    ' This also skips the "." and ".." entries that a directory listing returns.
                    If Arquivo.Substring(0, 1) <> "." Then

                        'Tabela TELEFONE
                        If FileIO.FileSystem.FileExists(Path & "DADOS\" & Arquivo & "\FONES.DAT") Then
                            ' The key test keeps the first entry for a name, so an existing key is
                            ' never overwritten or added twice.
                            If Not dataBase.ContainsKey("TELEFONE_" & Arquivo.ToUpper) Then
                                dataBase.Add("TELEFONE_" & Arquivo.ToUpper, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & Arquivo & "\FONES.DAT", Telefones))
                            End If
                        End If

                        'Tabela BIBLIOTECA
                        If FileIO.FileSystem.FileExists(Path & "DADOS\" & Arquivo & "\BIBLIO.DAT") Then
                            If Not dataBase.ContainsKey("BIBLIOTECA_" & Arquivo.ToUpper) Then
                                ' Every per-folder entry reuses the definition of the shared DADOS
                                ' file; only the path differs.
                                dataBase.Add("BIBLIOTECA_" & Arquivo.ToUpper, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & Arquivo & "\BIBLIO.DAT", Biblioteca))
                            End If
                        End If

                        'Tabela MEDICAMENTO e INFOMEDICAMENTO
                        If FileIO.FileSystem.FileExists(Path & "DADOS\" & Arquivo & "\REMEDIO.DAT") Then
                            If Not dataBase.ContainsKey("MEDICAMENTO_" & Arquivo.ToUpper) Then
                                ' The unsuffixed MEDICAMENTO and MEDICAMENTOS keys remain on
                                ' DADOS\REMEDIO.DAT, and folder copies add separate keys.
                                dataBase.Add("MEDICAMENTO_" & Arquivo.ToUpper, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & Arquivo & "\REMEDIO.DAT", Medicamentos))
                            End If
                            '- Como INFOMED existe para REMEDIO, não precisa TESTAR existencia
                            If Not dataBase.ContainsKey("INFOMEDICAMENTO_" & Arquivo.ToUpper) Then
                                dataBase.Add("INFOMEDICAMENTO_" & Arquivo.ToUpper, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & Arquivo & "\INFOMED.DAT", InfoMedicamentos))
                            End If
                        End If

                    End If

                    Arquivo = Dir()
                End While
            Catch
            End Try

        Else
            ' Keys come from each definition's DefaultTableName and paths from its
            ' DefaultFileName. For example, passing Pacientes() with PastaSistema "C:\Sys" adds
            ' the key PACIENTE for C:\Sys\DADOS\PACIENTE.DAT.
            For Cont = 0 To VetTabelas.Length - 1
                dataBase.Add(VetTabelas(Cont).DefaultTableName, New PribeVio.BtrieveTableInfo(Path & "DADOS\" & VetTabelas(Cont).DefaultFileName, VetTabelas(Cont)))
            Next
        End If

        ' Returns a new catalogue built on this call; nothing is cached between calls.
        Return dataBase
    End Function


    ' BASE DE DADOS

    Public Shared Function Pacientes() As PribeVio.BtrvTableDef

        ' Each call returns a new definition object. AddField takes a name, a field type, a byte
        ' offset and a length. Here each offset is mostly the previous offset plus its length; for
        ' example, Nome at 4 for 50 bytes puts DtEntrada at 54. The fixed record ends after Filler
        ' at 625 + 8 = 633 bytes.
        Pacientes = New PribeVio.BtrvTableDef
        With Pacientes
            .DefaultTableName = "PACIENTE"
            .DefaultFileName = "PACIENTE.DAT"
            .AddField("CodPaciente", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4)
            .AddField("Nome", PribeVio.TBtrieveFieldType.btrfString, 4, 50)
            .AddField("DtEntrada", PribeVio.TBtrieveFieldType.btrfDate, 54, 8)
            .AddField("DtUltimaConsulta", PribeVio.TBtrieveFieldType.btrfDate, 62, 8)
            .AddField("DtRetorno", PribeVio.TBtrieveFieldType.btrfDate, 70, 8)
            .AddField("DtNascimento", PribeVio.TBtrieveFieldType.btrfDate, 78, 8)
            ' AnoNascimento (offset 78, 4 bytes) and MesDiaNascimento (offset 82, 4 bytes) lie
            ' over the same 8 bytes as DtNascimento instead of taking new space. That is why
            ' CodMedico starts at 86 and not 94. Writing either field changes DtNascimento too.
            .AddField("AnoNascimento", PribeVio.TBtrieveFieldType.btrfString, 78, 4)
            .AddField("MesDiaNascimento", PribeVio.TBtrieveFieldType.btrfString, 82, 4)
            .AddField("CodMedico", PribeVio.TBtrieveFieldType.btrfShort, 86, 2)
            .AddField("NomeFonetico", PribeVio.TBtrieveFieldType.btrfString, 88, 30)
            .AddField("Sexo", PribeVio.TBtrieveFieldType.btrfString, 118, 1)
            .AddField("Cor", PribeVio.TBtrieveFieldType.btrfShort, 119, 2)
            .AddField("EstadoCivil", PribeVio.TBtrieveFieldType.btrfShort, 121, 2)
            .AddField("Endereco", PribeVio.TBtrieveFieldType.btrfString, 123, 80)
            .AddField("Estado", PribeVio.TBtrieveFieldType.btrfString, 203, 2)
            .AddField("Cidade", PribeVio.TBtrieveFieldType.btrfString, 205, 20)
            .AddField("CEP", PribeVio.TBtrieveFieldType.btrfString, 225, 8)
            .AddField("Fone", PribeVio.TBtrieveFieldType.btrfString, 233, 14)
            .AddField("TipoFone", PribeVio.TBtrieveFieldType.btrfString, 247, 1)
            .AddField("Profissao", PribeVio.TBtrieveFieldType.btrfString, 248, 40)
            .AddField("Procedencia", PribeVio.TBtrieveFieldType.btrfString, 288, 30)
            .AddField("Naturalidade", PribeVio.TBtrieveFieldType.btrfString, 318, 28)
            .AddField("Pai", PribeVio.TBtrieveFieldType.btrfString, 346, 30)
            .AddField("Mae", PribeVio.TBtrieveFieldType.btrfString, 376, 30)
            .AddField("Conjuge", PribeVio.TBtrieveFieldType.btrfString, 406, 40)
            .AddField("ProfConjuge", PribeVio.TBtrieveFieldType.btrfString, 446, 40)
            .AddField("TemLembrete", PribeVio.TBtrieveFieldType.btrfString, 486, 1)
            .AddField("TemObs", PribeVio.TBtrieveFieldType.btrfString, 487, 1)
            .AddField("Medico", PribeVio.TBtrieveFieldType.btrfString, 488, 42)
            .AddField("NomeUsrMedico", PribeVio.TBtrieveFieldType.btrfString, 530, 8)
            .AddField("FoneIndicacao", PribeVio.TBtrieveFieldType.btrfString, 538, 15)
            .AddField("CodConvenio", PribeVio.TBtrieveFieldType.btrfShort, 553, 2)
            .AddField("ValorPagar", PribeVio.TBtrieveFieldType.btrfMoney, 555, 4)
            .AddField("ValorPago", PribeVio.TBtrieveFieldType.btrfMoney, 559, 4)
            .AddField("HoraMarcada", PribeVio.TBtrieveFieldType.btrfString, 563, 5)
            .AddField("NVisitas", PribeVio.TBtrieveFieldType.btrfShort, 568, 2)
            .AddField("UltimoAtendimento", PribeVio.TBtrieveFieldType.btrfString, 570, 5)
            .AddField("FoneAdicional", PribeVio.TBtrieveFieldType.btrfString, 575, 15)
            .AddField("TipoFoneAdicional", PribeVio.TBtrieveFieldType.btrfString, 590, 1)
            .AddField("RecadoCom", PribeVio.TBtrieveFieldType.btrfString, 591, 10)
            .AddField("PacienteInternado", PribeVio.TBtrieveFieldType.btrfString, 601, 1)
            .AddField("TemFoto", PribeVio.TBtrieveFieldType.btrfString, 602, 1)
            .AddField("TemInfoClinicas", PribeVio.TBtrieveFieldType.btrfString, 603, 1)
            .AddField("CodigoPrimeiroMedico", PribeVio.TBtrieveFieldType.btrfShort, 604, 2)
            .AddField("EspecialidadeFicha", PribeVio.TBtrieveFieldType.btrfShort, 606, 2)
            .AddField("EnviarMalaDireta", PribeVio.TBtrieveFieldType.btrfString, 608, 1)
            .AddField("FotoFicha", PribeVio.TBtrieveFieldType.btrfShort, 609, 2)
            .AddField("UltimaAlteracao", PribeVio.TBtrieveFieldType.btrfString, 611, 13)
            .AddField("StatusFinanceiro", PribeVio.TBtrieveFieldType.btrfString, 624, 1)  ' 0- inadimplente 1- financeiro em dia
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 625, 8)
            ' AddIndex takes the index name, its number and the fields it covers, in order. Here
            ' the numbers run from 0 to 7 with no gaps.
            .AddIndex("CodPaciente", 0, "CodPaciente")
            .AddIndex("Nome", 1, "Nome")
            .AddIndex("DataEntrada", 2, "DtEntrada")
            .AddIndex("DataUltimaConsulta", 3, "DtUltimaConsulta")
            .AddIndex("DataRetorno", 4, "DtRetorno")
            ' Index 5 orders patients by the MesDiaNascimento bytes alone, leaving out the year
            ' bytes held in AnoNascimento.
            .AddIndex("MesDiaNascimento", 5, "MesDiaNascimento")
            ' This is a composite index: entries sort by CodMedico first, then by DtUltimaConsulta
            ' within each doctor.
            .AddIndex("MedicoAtendimento", 6, "CodMedico", "DtUltimaConsulta")
            .AddIndex("NomeFonetico", 7, "NomeFonetico")
        End With


    End Function

    Public Shared Function ObsPaciente() As PribeVio.BtrvTableDef

        ' The fixed part is 4 + 13 + 37 = 54 bytes, and the Observacao memo starts right after it
        ' with a declared length of 10000. The only index is 0, on CodPaciente.
        ObsPaciente = New PribeVio.BtrvTableDef
        With ObsPaciente
            .DefaultTableName = "OBSPACIENTE"
            .DefaultFileName = "OBS.DAT"
            .AddField("CodPaciente", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4)
            .AddField("UltimaAlteracao", PribeVio.TBtrieveFieldType.btrfString, 4, 13)
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 17, 37)
            .AddField("Observacao", PribeVio.TBtrieveFieldType.btrfMemo, 54, 10000)
            .AddIndex("CodPaciente", 0, "CodPaciente")
        End With
    End Function

    Public Shared Function ObsGeral() As PribeVio.BtrvTableDef

        ' CodObs carries the autoincrement flag and is index 0. The fixed part is 4 + 1 + 13 + 37
        ' = 55 bytes, so the Obs memo starts at 55. That is one byte later than the memo in
        ' OBS.DAT, because of TipoObs.
        ObsGeral = New PribeVio.BtrvTableDef
        With ObsGeral
            .DefaultTableName = "OBSGERAL"
            .DefaultFileName = "OBSGERAL.DAT"
            .AddField("CodObs", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4, PribeVio.enumFlagsCampoTableDef.btfCampoAutoincremento)
            .AddField("TipoObs", PribeVio.TBtrieveFieldType.btrfString, 4, 1)
            .AddField("UltimaAlteracao", PribeVio.TBtrieveFieldType.btrfString, 5, 13)
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 18, 37)
            .AddField("Obs", PribeVio.TBtrieveFieldType.btrfMemo, 55, 10000)
            .AddIndex("CodObsGeral", 0, "CodObs")
        End With
    End Function

    ''' <summary>
    ''' ANEXOS.DAT, the patients' attachments (ClasseORMAnexos, cmdAnexos, cmdLaudos): one field per ORM
    ''' member in its order, the fixed part 848 bytes, then the Resumo memo.
    ''' </summary>
    Public Shared Function Anexos() As PribeVio.BtrvTableDef

        Anexos = New PribeVio.BtrvTableDef
        With Anexos
            .DefaultTableName = "ANEXOS"
            .DefaultFileName = "ANEXOS.DAT"
            ' IdSeq carries the autoincrement flag and is index 0. Index 1 groups a patient's
            ' attachments by CodPaciente and then orders them by the DataInsercao bytes.
            .AddField("IdSeq", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4, PribeVio.enumFlagsCampoTableDef.btfCampoAutoincremento)
            .AddField("Status", PribeVio.TBtrieveFieldType.btrfString, 4, 1)
            .AddField("TituloAnexo", PribeVio.TBtrieveFieldType.btrfString, 5, 100)
            .AddField("ExtensaoAnexo", PribeVio.TBtrieveFieldType.btrfString, 105, 10)
            .AddField("TipoAnexo", PribeVio.TBtrieveFieldType.btrfShort, 115, 2)
            .AddField("NomeArquivo", PribeVio.TBtrieveFieldType.btrfString, 117, 100)
            .AddField("CaminhoArquivo", PribeVio.TBtrieveFieldType.btrfString, 217, 200)
            .AddField("Permissao", PribeVio.TBtrieveFieldType.btrfString, 417, 1)
            .AddField("CodDonoAnexo", PribeVio.TBtrieveFieldType.btrfInteger, 418, 4)
            .AddField("CodPaciente", PribeVio.TBtrieveFieldType.btrfInteger, 422, 4)
            .AddField("ChaveHistorico", PribeVio.TBtrieveFieldType.btrfString, 426, 50)
            .AddField("Assinado", PribeVio.TBtrieveFieldType.btrfString, 476, 1)
            .AddField("NomeCertificado", PribeVio.TBtrieveFieldType.btrfString, 477, 100)
            .AddField("DataAssinatura", PribeVio.TBtrieveFieldType.btrfString, 577, 8)
            .AddField("HoraAssinatura", PribeVio.TBtrieveFieldType.btrfString, 585, 5)
            .AddField("DocumentoAssinante", PribeVio.TBtrieveFieldType.btrfString, 590, 20)
            .AddField("CodUsuarioAssinou", PribeVio.TBtrieveFieldType.btrfInteger, 610, 4)
            .AddField("Medico", PribeVio.TBtrieveFieldType.btrfString, 614, 15)
            .AddField("DataInsercao", PribeVio.TBtrieveFieldType.btrfString, 629, 8)
            .AddField("HoraInsercao", PribeVio.TBtrieveFieldType.btrfString, 637, 5)
            .AddField("DataAteracao", PribeVio.TBtrieveFieldType.btrfString, 642, 8)
            .AddField("HoraAteracao", PribeVio.TBtrieveFieldType.btrfString, 650, 5)
            .AddField("UsrInsercao", PribeVio.TBtrieveFieldType.btrfString, 655, 15)
            .AddField("UsrAlteracao", PribeVio.TBtrieveFieldType.btrfString, 670, 15)
            .AddField("FillerChave1", PribeVio.TBtrieveFieldType.btrfInteger, 685, 4)
            .AddField("FillerInt1", PribeVio.TBtrieveFieldType.btrfInteger, 689, 4)
            .AddField("FillerInt2", PribeVio.TBtrieveFieldType.btrfInteger, 693, 4)
            .AddField("FillerInt3", PribeVio.TBtrieveFieldType.btrfInteger, 697, 4)
            .AddField("EnviadoEmail", PribeVio.TBtrieveFieldType.btrfString, 701, 1)
            .AddField("Compartilhado", PribeVio.TBtrieveFieldType.btrfString, 702, 1)
            .AddField("Impresso", PribeVio.TBtrieveFieldType.btrfString, 703, 1)
            .AddField("AcessadoOnline", PribeVio.TBtrieveFieldType.btrfString, 704, 1)
            .AddField("FlagAnexo", PribeVio.TBtrieveFieldType.btrfString, 705, 1)
            .AddField("CodAcesso", PribeVio.TBtrieveFieldType.btrfString, 706, 20)
            .AddField("InseridoHistorico", PribeVio.TBtrieveFieldType.btrfString, 726, 1)
            .AddField("MedicamentosDispensados", PribeVio.TBtrieveFieldType.btrfString, 727, 1)
            .AddField("SenhaITI", PribeVio.TBtrieveFieldType.btrfString, 728, 20)
            ' Filler covers bytes 748 to 847. A new fixed field must take its bytes from this
            ' Filler to keep Resumo at offset 848.
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 748, 100)
            .AddField("Resumo", PribeVio.TBtrieveFieldType.btrfMemo, 848, 5000)
            .AddIndex("IdSeq", 0, "IdSeq")
            .AddIndex("CodPaciente", 1, "CodPaciente", "DataInsercao")
        End With
    End Function

    ''' <summary>
    ''' ATRIBUTO.DAT, the history and printed-form attributes (ClasseORMAtributo), in DADOS or a user's own folder: one field per ORM member in its order.
    ''' </summary>
    Public Shared Function Atributo() As PribeVio.BtrvTableDef

        Atributo = New PribeVio.BtrvTableDef
        With Atributo
            .DefaultTableName = "ATRIBUTO"
            .DefaultFileName = "ATRIBUTO.DAT"
            ' CodAtributo carries the autoincrement flag and is index 0, and index 1 orders
            ' attributes by NomeAtributo. The fixed record ends at 221 + 4 = 225 bytes.
            .AddField("CodAtributo", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4, PribeVio.enumFlagsCampoTableDef.btfCampoAutoincremento)
            .AddField("TipoAtributo", PribeVio.TBtrieveFieldType.btrfShort, 4, 2)
            .AddField("TipoMascara", PribeVio.TBtrieveFieldType.btrfShort, 6, 2)
            .AddField("Mascara", PribeVio.TBtrieveFieldType.btrfString, 8, 30)
            ' Maximo and Minimo, like the two colour fields and the FillerLong fields, are 4-byte
            ' btrfMoney fields.
            .AddField("Maximo", PribeVio.TBtrieveFieldType.btrfMoney, 38, 4)
            .AddField("Minimo", PribeVio.TBtrieveFieldType.btrfMoney, 42, 4)
            .AddField("CorForaDeFaixa", PribeVio.TBtrieveFieldType.btrfMoney, 46, 4)
            .AddField("CorDeFrente", PribeVio.TBtrieveFieldType.btrfMoney, 50, 4)
            .AddField("ValoresGravados", PribeVio.TBtrieveFieldType.btrfString, 54, 1)
            .AddField("ObrigaListaValores", PribeVio.TBtrieveFieldType.btrfShort, 55, 2)
            .AddField("NomeAtributo", PribeVio.TBtrieveFieldType.btrfString, 57, 30)
            .AddField("Formula", PribeVio.TBtrieveFieldType.btrfString, 87, 100)
            ' The Filler, FillerInt and FillerLong fields from offset 187 onward have no other use
            ' within this file.
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 187, 20)
            .AddField("FillerInt1", PribeVio.TBtrieveFieldType.btrfShort, 207, 2)
            .AddField("FillerInt2", PribeVio.TBtrieveFieldType.btrfShort, 209, 2)
            .AddField("FillerInt3", PribeVio.TBtrieveFieldType.btrfShort, 211, 2)
            .AddField("FillerLong1", PribeVio.TBtrieveFieldType.btrfMoney, 213, 4)
            .AddField("FillerLong2", PribeVio.TBtrieveFieldType.btrfMoney, 217, 4)
            .AddField("FillerLong3", PribeVio.TBtrieveFieldType.btrfMoney, 221, 4)
            .AddIndex("CodAtributo", 0, "CodAtributo")
            .AddIndex("NomeAtributo", 1, "NomeAtributo")
        End With
    End Function

    ''' <summary>
    ''' VALORES.DAT, the lists of values of each attribute (ClasseORMValor), beside ATRIBUTO.DAT: one field per ORM member in its order.
    ''' </summary>
    Public Shared Function Valor() As PribeVio.BtrvTableDef

        ' The method is named Valor, but its table and file are both named VALORES.
        ' DataBaseDoctorsOffice's fixed list has no entry for this table, so it enters a catalogue
        ' only when the definition is passed in explicitly.
        Valor = New PribeVio.BtrvTableDef
        With Valor
            .DefaultTableName = "VALORES"
            .DefaultFileName = "VALORES.DAT"
            .AddField("CodValorUnico", PribeVio.TBtrieveFieldType.btrfInteger, 0, 4, PribeVio.enumFlagsCampoTableDef.btfCampoAutoincremento)
            .AddField("CodAtributo", PribeVio.TBtrieveFieldType.btrfShort, 4, 2, PribeVio.enumFlagsCampoTableDef.btfCampoAutoincremento)
            .AddField("CodValor", PribeVio.TBtrieveFieldType.btrfString, 6, 10)
            .AddField("Abreviatura", PribeVio.TBtrieveFieldType.btrfString, 16, 10)
            .AddField("Fonetico", PribeVio.TBtrieveFieldType.btrfString, 26, 30)
            .AddField("TeclaAtalho", PribeVio.TBtrieveFieldType.btrfString, 56, 1)
            .AddField("UsaAutoComplete", PribeVio.TBtrieveFieldType.btrfShort, 57, 2)
            .AddField("Filler", PribeVio.TBtrieveFieldType.btrfString, 59, 20)
            .AddField("FillerInt", PribeVio.TBtrieveFieldType.btrfShort, 79, 2)
            ' Valor is the last and widest field, so the record is 81 + 255 = 336 bytes.
            .AddField("Valor", PribeVio.TBtrieveFieldType.btrfString, 81, 255)
            .AddIndex("CodValorUnico", 0, "CodValorUnico")
            ' Index 1 on CodAtributo keeps all the values of one attribute together.
            .AddIndex("CodAtributo", 1, "CodAtributo")
        End With
    End Function


End Class
