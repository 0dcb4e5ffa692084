' Builds the record layouts for the doctors' office data files. Each shared function creates a new
' BtrvTableDef, sets its default table and file names, adds every field by type, byte offset and
' byte length, then declares numbered indexes over those fields by name, and returns it. The
' functions share no state, so they can be called in any order, and each call returns a fresh
' definition. In every table each field's offset equals the previous field's offset plus its
' length, so records are packed with no gaps, and changing one length shifts every field after it.
' Index numbers start at 0 in each table and rise by one, and every field an index names is added
' before the indexes.
Imports PribeVio

''' <summary>
''' Functions of TabelasDoctors that return the layouts of the Doctors tables.
''' </summary>
''' <remarks>This file holds only a part of the definition of TabelasDoctors.</remarks>
Partial Public Class TabelasDoctors
    Inherits Object

    ''' <summary>
    ''' Layout of ATENDPAC.DAT as a 71-byte record, from CodAtendPaciente at 0 to Filler2 ending at
    ''' 67 + 4 = 71. Seven of the eight indexes lead with the one-byte TipoVinculo, so under those
    ''' keys records are grouped by TipoVinculo before doctor, date, agreement or type.
    ''' </summary>
    Public Shared Function AtendimentoPaciente() As BtrvTableDef
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "AtendimentoPaciente"
        tableDef.DefaultFileName = "ATENDPAC.DAT"
        tableDef.AddField("CodAtendPaciente", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("TipoVinculo", TBtrieveFieldType.BString, 4, 1)
        tableDef.AddField("CodItemVinculo", TBtrieveFieldType.BInteger, 5, 4)
        tableDef.AddField("CodTipoAtendimento", TBtrieveFieldType.BInteger, 9, 4)
        tableDef.AddField("CodPaciente", TBtrieveFieldType.BInteger, 13, 4)
        tableDef.AddField("DataAtendimento", TBtrieveFieldType.BString, 17, 8)
        tableDef.AddField("CodConvenio", TBtrieveFieldType.BInteger, 25, 4)
        tableDef.AddField("Medico", TBtrieveFieldType.BString, 29, 8)
        ' Filler covers bytes 37 to 66 and Filler2 bytes 67 to 70; no index uses them, but they
        ' fix the record length, so dropping one would change the size of every record.
        tableDef.AddField("Filler", TBtrieveFieldType.BString, 37, 30)
        tableDef.AddField("Filler2", TBtrieveFieldType.BInteger, 67, 4)

        tableDef.AddIndex("CodAtendPaciente", 0, New String() {"CodAtendPaciente"})
        tableDef.AddIndex("Index1", 1, New String() {"TipoVinculo", "CodItemVinculo"})
        ' Index2 and Index3 hold the same four fields and differ only in whether
        ' CodTipoAtendimento or DataAtendimento comes third, giving two orders within one
        ' TipoVinculo and Medico pair.
        tableDef.AddIndex("Index2", 2, New String() {"TipoVinculo", "Medico", "CodTipoAtendimento", "DataAtendimento"})
        tableDef.AddIndex("Index3", 3, New String() {"TipoVinculo", "Medico", "DataAtendimento", "CodTipoAtendimento"})
        tableDef.AddIndex("Index4", 4, New String() {"TipoVinculo", "Medico", "CodItemVinculo"})
        tableDef.AddIndex("Index5", 5, New String() {"TipoVinculo", "DataAtendimento"})
        tableDef.AddIndex("Index6", 6, New String() {"TipoVinculo", "CodConvenio", "DataAtendimento"})
        tableDef.AddIndex("Index7", 7, New String() {"TipoVinculo", "CodTipoAtendimento", "DataAtendimento"})

        Return tableDef
    End Function

    ''' <summary>
    ''' Describes LEMBRETE.DAT as a fixed 184-byte record (4 + 178 + 2) with one index on
    ''' CodPaciente. Lembrete below gives the same default file name a different layout, so the
    ''' function a caller picks decides how that file's bytes are read.
    ''' </summary>
    Public Shared Function LembreteOLD() As BtrvTableDef
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "LembreteOLD" 'essa é a antiga tabela.
        tableDef.DefaultFileName = "LEMBRETE.DAT"
        tableDef.AddField("CodPaciente", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("Lembrete", TBtrieveFieldType.BString, 4, 178)
        tableDef.AddField("AvisoAutomatico", TBtrieveFieldType.BString, 182, 2)

        tableDef.AddIndex("CodPaciente", 0, New String() {"CodPaciente"})
        Return tableDef
    End Function


    ''' <summary>
    ''' The fixed part ends at 28 + 100 = 128, where the Lembrete blob starts. Indexes 1 and 2 both
    ''' lead with CodPaciente; index 2 then orders one patient's rows by CodMedico.
    ''' </summary>
    Public Shared Function Lembrete() As BtrvTableDef
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "LEMBRETE"
        tableDef.DefaultFileName = "LEMBRETE.DAT"

        tableDef.AddField("CodLembrete", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("CodPaciente", TBtrieveFieldType.BInteger, 4, 4)
        tableDef.AddField("CodMedico", TBtrieveFieldType.BInteger, 8, 4)
        tableDef.AddField("NvlPermissaoMedico", TBtrieveFieldType.BInteger, 12, 4)
        tableDef.AddField("NvlPermissaoComum", TBtrieveFieldType.BInteger, 16, 4)
        tableDef.AddField("Filler1", TBtrieveFieldType.BInteger, 20, 4)
        tableDef.AddField("Filler2", TBtrieveFieldType.BInteger, 24, 4)
        tableDef.AddField("Filler3", TBtrieveFieldType.BString, 28, 100)
        tableDef.AddField("Lembrete", TBtrieveFieldType.BBlob, 128, 10000)

        tableDef.AddIndex("CodLembrete", 0, New String() {"CodLembrete"})
        tableDef.AddIndex("CodPaciente", 1, New String() {"CodPaciente"})
        tableDef.AddIndex("CodMedicoPaciente", 2, New String() {"CodPaciente", "CodMedico"})
        Return tableDef
    End Function

    ''' <summary>
    ''' Tabela de Feriados
    ''' </summary>
    Public Shared Function Feriados() As BtrvTableDef
        ' Record is 222 bytes, ending with Filler3 at 122 + 100. The table name is the singular
        ' Feriado while the function is Feriados; callers get the name set here.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "Feriado"
        tableDef.DefaultFileName = "FERIADO.DAT"
        tableDef.AddField("CodFeriado", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("Descricao", TBtrieveFieldType.BString, 4, 100)
        tableDef.AddField("DataFeriado", TBtrieveFieldType.BString, 104, 8)
        tableDef.AddField("Nacional", TBtrieveFieldType.BString, 112, 1)
        tableDef.AddField("RepetirProximosAnos", TBtrieveFieldType.BString, 113, 1)
        tableDef.AddField("Filler1", TBtrieveFieldType.BInteger, 114, 4)
        tableDef.AddField("Filler2", TBtrieveFieldType.BInteger, 118, 4)
        tableDef.AddField("Filler3", TBtrieveFieldType.BString, 122, 100)
        tableDef.AddIndex("CodFeriado", 0, New String() {"CodFeriado"})
        tableDef.AddIndex("DataFeriado", 1, New String() {"DataFeriado"})
        ' Pairs the two one-byte flags with RepetirProximosAnos first, so rows sort by that flag
        ' and then by Nacional within it.
        tableDef.AddIndex("RepetirProximosAnos+Nacional", 2, New String() {"RepetirProximosAnos", "Nacional"})
        Return tableDef
    End Function

    Public Shared Function TipoAtendimento() As BtrvTableDef
        ' Record is 302 bytes, ending with Filler3 at 298 + 4. Besides the key, only the 30-byte
        ' TipoAtendimento text at offset 4 is indexed.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "TipoAtendimento"
        tableDef.DefaultFileName = "TIPOATEN.DAT"

        ' The only field in this file given a fifth argument; its two flags are combined by adding
        ' their enum values.
        tableDef.AddField("CodTipoAtendimento", TBtrieveFieldType.BInteger, 0, 4, enumFlagsCampoTableDef.flagAutoIncrement + enumFlagsCampoTableDef.flagRequired)
        tableDef.AddField("TipoAtendimento", TBtrieveFieldType.BString, 4, 30)
        tableDef.AddField("Descricao", TBtrieveFieldType.BString, 34, 50)
        tableDef.AddField("CorFrenteAgenda", TBtrieveFieldType.BInteger, 84, 4)
        tableDef.AddField("CorFundoAgenda", TBtrieveFieldType.BInteger, 88, 4)
        ' Six one-byte string fields at offsets 92 through 97, one option each, before the 50-byte
        ' ArquivoComanda at 98.
        tableDef.AddField("LancarDespesaAuto", TBtrieveFieldType.BString, 92, 1)
        tableDef.AddField("ObrigarLancarDesp", TBtrieveFieldType.BString, 93, 1)
        tableDef.AddField("ObrigarLancarPgFinan", TBtrieveFieldType.BString, 94, 1)
        tableDef.AddField("ObrigarInfProcedimen", TBtrieveFieldType.BString, 95, 1)
        tableDef.AddField("ObrigarImpComanda", TBtrieveFieldType.BString, 96, 1)
        tableDef.AddField("ImpComandaAuto", TBtrieveFieldType.BString, 97, 1)
        tableDef.AddField("ArquivoComanda", TBtrieveFieldType.BString, 98, 50)
        tableDef.AddField("TipoTISS", TBtrieveFieldType.BInteger, 148, 4)
        tableDef.AddField("CodProcedVinculado", TBtrieveFieldType.BInteger, 152, 4)
        tableDef.AddField("Grupo", TBtrieveFieldType.BString, 156, 30)
        tableDef.AddField("CodObsGeralMsgAgenda", TBtrieveFieldType.BInteger, 186, 4)
        tableDef.AddField("CodObsGeralMsgVisita", TBtrieveFieldType.BInteger, 190, 4)
        tableDef.AddField("Bloqueado", TBtrieveFieldType.BString, 194, 1)
        tableDef.AddField("ArqMsgEmailAgenda", TBtrieveFieldType.BString, 195, 50)
        tableDef.AddField("Filler1", TBtrieveFieldType.BString, 245, 49)
        ' Tipo and Fillerint1 are 2-byte BInteger16 fields at 294 and 296, unlike the 4-byte
        ' integers elsewhere in this record.
        tableDef.AddField("Tipo", TBtrieveFieldType.BInteger16, 294, 2)
        tableDef.AddField("Fillerint1", TBtrieveFieldType.BInteger16, 296, 2)
        tableDef.AddField("Filler3", TBtrieveFieldType.BInteger, 298, 4)

        tableDef.AddIndex("CodTipoAtendimento", 0, New String() {"CodTipoAtendimento"})
        tableDef.AddIndex("TipoAtendimento", 1, New String() {"TipoAtendimento"})

        Return tableDef
    End Function

    ''' <summary>
    ''' Limite de atendimento da agenda
    ''' </summary>
    Public Shared Function AssociaTipoAtendConv() As BtrvTableDef
        ' The table name LimiteAgenda matches neither the function name nor the file TPATCONV.DAT;
        ' the names are used as set here. The record is 146 bytes, ending with Filler3 at 142 + 4.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "LimiteAgenda"
        tableDef.DefaultFileName = "TPATCONV.DAT"

        tableDef.AddField("CodTipoAtendConv", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("CodTipoAtendimento", TBtrieveFieldType.BInteger, 4, 4)
        tableDef.AddField("CodConvenio", TBtrieveFieldType.BInteger, 8, 4)
        tableDef.AddField("Agenda", TBtrieveFieldType.BString, 12, 8)
        tableDef.AddField("MaxAtendimentosDia", TBtrieveFieldType.BInteger, 20, 4)
        tableDef.AddField("MaxAtendimentosWeek", TBtrieveFieldType.BInteger, 24, 4)
        tableDef.AddField("MaxAtendimentosMes", TBtrieveFieldType.BInteger, 28, 4)
        tableDef.AddField("MaxAtendimentosGeral", TBtrieveFieldType.BInteger, 32, 4)
        tableDef.AddField("AcaoSeMaxAtingido", TBtrieveFieldType.BString, 36, 1) 'string(1)
        tableDef.AddField("TipoLimite", TBtrieveFieldType.BString, 37, 1)
        tableDef.AddField("Filler1", TBtrieveFieldType.BString, 38, 100)
        ' IntervaloMinDias sits after the 100-byte Filler1, at 38 + 100 = 138.
        tableDef.AddField("IntervaloMinDias", TBtrieveFieldType.BInteger, 138, 4)
        tableDef.AddField("Filler3", TBtrieveFieldType.BInteger, 142, 4)

        tableDef.AddIndex("CodTipoAtendConv", 0, New String() {"CodTipoAtendConv"})
        ' Covers the six fields packed from offset 4 to 31, leaving out CodTipoAtendConv at 0 and
        ' everything from MaxAtendimentosGeral on. Chave1SemConvenio is the same key without
        ' CodConvenio.
        tableDef.AddIndex("Todos_menos_primeiro_e_ultimo", 1, New String() {"CodTipoAtendimento", "CodConvenio", "Agenda", "MaxAtendimentosDia", "MaxAtendimentosWeek", "MaxAtendimentosMes"})
        tableDef.AddIndex("Chave1SemConvenio", 2, New String() {"CodTipoAtendimento", "Agenda", "MaxAtendimentosDia", "MaxAtendimentosWeek", "MaxAtendimentosMes"})
        ' Index3 adds the one-byte TipoLimite after CodConvenio, and Index4 leads with the 8-byte
        ' Agenda to group rows by agenda before type.
        tableDef.AddIndex("Index3", 3, New String() {"CodTipoAtendimento", "Agenda", "CodConvenio", "TipoLimite"})
        tableDef.AddIndex("Index4", 4, New String() {"Agenda", "CodTipoAtendimento"})

        Return tableDef
    End Function

    ''' <summary>
    ''' Quantidade de atendimento na agenda
    ''' </summary>
    Public Shared Function QtdAtendAgenda() As BtrvTableDef
        ' Record is 153 bytes, ending with Filler3 at 149 + 4. The 1-byte TipoPeriodo and 20-byte
        ' Periodo pair also appears in ConfiguraHorarioAg.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "QtdAtendAgenda"
        tableDef.DefaultFileName = "QTAGENDA.DAT"

        tableDef.AddField("CodQntAtendAgenda", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("CodTipoAtendimento", TBtrieveFieldType.BInteger, 4, 4)
        tableDef.AddField("CodConvenio", TBtrieveFieldType.BInteger, 8, 4)
        tableDef.AddField("Agenda", TBtrieveFieldType.BString, 12, 8)
        tableDef.AddField("TipoPeriodo", TBtrieveFieldType.BString, 20, 1)
        tableDef.AddField("Periodo", TBtrieveFieldType.BString, 21, 20)
        tableDef.AddField("NumAtendimentos", TBtrieveFieldType.BInteger, 41, 4)
        tableDef.AddField("Filler1", TBtrieveFieldType.BString, 45, 100)
        tableDef.AddField("Filler2", TBtrieveFieldType.BInteger, 145, 4)
        tableDef.AddField("Filler3", TBtrieveFieldType.BInteger, 149, 4)

        tableDef.AddIndex("CodQntAtendAgenda", 0, New String() {"CodQntAtendAgenda"})
        tableDef.AddIndex("Chave1", 1, New String() {"CodTipoAtendimento", "CodConvenio", "Agenda", "TipoPeriodo", "Periodo"})
        ' Chave2 is Chave1 without CodConvenio, so rows of one type and agenda with different
        ' agreements sit together under it.
        tableDef.AddIndex("Chave2", 2, New String() {"CodTipoAtendimento", "Agenda", "TipoPeriodo", "Periodo"})
        Return tableDef
    End Function

    ''' <summary>
    ''' Espera da agenda
    ''' </summary>
    Public Shared Function EsperaAgenda() As BtrvTableDef
        ' Fixed part ends at 302 + 100 = 402, where the Observacao blob starts.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "EsperaAgenda"
        tableDef.DefaultFileName = "ESPAGEND.DAT"

        tableDef.AddField("CodEsperaAgenda", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("NomeAgenda", TBtrieveFieldType.BString, 4, 8)
        tableDef.AddField("NomePaciente", TBtrieveFieldType.BString, 12, 50)
        tableDef.AddField("CodPaciente", TBtrieveFieldType.BInteger, 62, 4)
        tableDef.AddField("Telefone", TBtrieveFieldType.BString, 66, 15)
        tableDef.AddField("EMail", TBtrieveFieldType.BString, 81, 60)
        ' CodConvenio is a 2-byte BInteger16 here, while other tables store it in 4 bytes, so only
        ' values within the 16-bit range fit; TipoAtendimento is a 50-byte string, not a 4-byte
        ' code.
        tableDef.AddField("CodConvenio", TBtrieveFieldType.BInteger16, 141, 2)
        tableDef.AddField("TipoAtendimento", TBtrieveFieldType.BString, 143, 50)
        tableDef.AddField("DiasDaSemana", TBtrieveFieldType.BString, 193, 30)
        tableDef.AddField("HorariosPreferidos", TBtrieveFieldType.BString, 223, 30)
        tableDef.AddField("UsuarioInsercao", TBtrieveFieldType.BString, 253, 8)
        tableDef.AddField("UsuarioAlteracao", TBtrieveFieldType.BString, 261, 8)
        tableDef.AddField("DataInsercao", TBtrieveFieldType.BString, 269, 8) 'date
        tableDef.AddField("DataAlteracao", TBtrieveFieldType.BString, 277, 8) 'date
        tableDef.AddField("Filler1", TBtrieveFieldType.BInteger, 285, 4)
        tableDef.AddField("Filler2", TBtrieveFieldType.BInteger, 289, 4)
        tableDef.AddField("DataMaximaEspera", TBtrieveFieldType.BString, 293, 8) 'date
        tableDef.AddField("Status", TBtrieveFieldType.BString, 301, 1)
        tableDef.AddField("Filler3", TBtrieveFieldType.BString, 302, 100)
        tableDef.AddField("Observacao", TBtrieveFieldType.BBlob, 402, 10000) 'blob

        tableDef.AddIndex("CodEsperaAgenda", 0, New String() {"CodEsperaAgenda"})
        ' Indexes 1 and 2 use the two 30-byte strings DiasDaSemana and HorariosPreferidos in
        ' opposite orders; index 2 then adds NomeAgenda.
        tableDef.AddIndex("HorariosPreferidos+DiasDaSemana", 1, New String() {"HorariosPreferidos", "DiasDaSemana"})
        tableDef.AddIndex("DiasDaSemana+HorariosPreferidos+NomeAgenda", 2, New String() {"DiasDaSemana", "HorariosPreferidos", "NomeAgenda"})
        tableDef.AddIndex("NomeAgenda+DataInsercao", 3, New String() {"NomeAgenda", "DataInsercao"})
        ' Leads with the one-byte Status, so the NomeAgenda and DataInsercao order applies within
        ' each status value.
        tableDef.AddIndex("Status+NomeAgenda+DataInsercao", 4, New String() {"Status", "NomeAgenda", "DataInsercao"})

        Return tableDef
    End Function

    ''' <summary>
    ''' Configuracao dos Horarios da Agenda
    ''' </summary>
    Public Shared Function ConfiguraHorarioAg() As BtrvTableDef
        ' Record is 396 bytes, ending with Filler at 296 + 100. Its one secondary index is Agenda,
        ' TipoPeriodo, Periodo, the same three fields Chave2 in QtdAtendAgenda uses after
        ' CodTipoAtendimento.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "ConfiguraHorarioAg"
        tableDef.DefaultFileName = "CFGHORAR.DAT"

        tableDef.AddField("CodConfigHorario", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("Agenda", TBtrieveFieldType.BString, 4, 8)
        tableDef.AddField("TipoPeriodo", TBtrieveFieldType.BString, 12, 1)
        tableDef.AddField("Periodo", TBtrieveFieldType.BString, 13, 20)
        tableDef.AddField("FaixaHorarioAtend", TBtrieveFieldType.BString, 33, 150)
        tableDef.AddField("NumRepeticaoHorarios", TBtrieveFieldType.BInteger, 183, 4)
        tableDef.AddField("BloquearAtendimento", TBtrieveFieldType.BString, 187, 1)
        tableDef.AddField("Mensagem", TBtrieveFieldType.BString, 188, 100)
        tableDef.AddField("FillerInt1", TBtrieveFieldType.BInteger, 288, 4)
        tableDef.AddField("FillerInt2", TBtrieveFieldType.BInteger, 292, 4)
        tableDef.AddField("Filler", TBtrieveFieldType.BString, 296, 100)

        tableDef.AddIndex("CodConfigHorario", 0, New String() {"CodConfigHorario"})
        tableDef.AddIndex("Agenda+TipoPeriodo+Periodo", 1, New String() {"Agenda", "TipoPeriodo", "Periodo"})

        Return tableDef
    End Function

    ''' <summary>
    ''' Extensão das informações de cadastro da Pessoa.
    ''' </summary>
    Public Shared Function DetalhePessoas() As BtrvTableDef
        ' Record is 872 bytes, ending with FillerInt3 at 868 + 4. The heading comments group the
        ' fields, but offsets run on across groups: CodigoIBGE ends at 357 + 7 = 364, where Fone1
        ' begins.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "DetalhePessoas"
        tableDef.DefaultFileName = "PESSOAS.DAT"

        tableDef.AddField("CodDetalhePessoa", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("Sexo", TBtrieveFieldType.BString, 4, 1)
        tableDef.AddField("DataInicioAtividades", TBtrieveFieldType.BString, 5, 8)
        tableDef.AddField("DataFimAtividades", TBtrieveFieldType.BString, 13, 8)
        tableDef.AddField("DescricaoFuncao", TBtrieveFieldType.BString, 21, 60)
        'Endereço
        tableDef.AddField("TipoLogradouro", TBtrieveFieldType.BString, 81, 20)
        tableDef.AddField("Logradouro", TBtrieveFieldType.BString, 101, 80)
        tableDef.AddField("Numero", TBtrieveFieldType.BString, 181, 6)
        tableDef.AddField("Complemento", TBtrieveFieldType.BString, 187, 50)
        tableDef.AddField("Bairro", TBtrieveFieldType.BString, 237, 50)
        tableDef.AddField("Cidade", TBtrieveFieldType.BString, 287, 60)
        tableDef.AddField("UF", TBtrieveFieldType.BString, 347, 2)
        tableDef.AddField("CEP", TBtrieveFieldType.BString, 349, 8)
        tableDef.AddField("CodigoIBGE", TBtrieveFieldType.BString, 357, 7)

        'Telefones
        tableDef.AddField("Fone1", TBtrieveFieldType.BString, 364, 14)
        tableDef.AddField("Fone2", TBtrieveFieldType.BString, 378, 14)
        tableDef.AddField("Fone3", TBtrieveFieldType.BString, 392, 14)
        tableDef.AddField("TipoFone1", TBtrieveFieldType.BString, 406, 1)
        tableDef.AddField("TipoFone2", TBtrieveFieldType.BString, 407, 1)
        tableDef.AddField("TipoFone3", TBtrieveFieldType.BString, 408, 1)
        ' A 2-byte integer at 409, after the three one-byte TipoFone fields at 406 to 408, which
        ' puts Email at 411.
        tableDef.AddField("TelefoneReceberSMS", TBtrieveFieldType.BInteger16, 409, 2)

        'Email
        tableDef.AddField("Email", TBtrieveFieldType.BString, 411, 60)
        tableDef.AddField("EmailAlternativo", TBtrieveFieldType.BString, 471, 60)

        'Documentações
        tableDef.AddField("CpfCnpj", TBtrieveFieldType.BString, 531, 20)
        tableDef.AddField("RG", TBtrieveFieldType.BString, 551, 20)
        tableDef.AddField("Foto", TBtrieveFieldType.BInteger, 571, 4)
        'Informações Pessoais
        tableDef.AddField("AnoNascimento", TBtrieveFieldType.BString, 575, 4)
        tableDef.AddField("MesNascimento", TBtrieveFieldType.BString, 579, 2)
        tableDef.AddField("DtNascimento", TBtrieveFieldType.BString, 581, 8)
        tableDef.AddField("CodChefeDireto", TBtrieveFieldType.BInteger, 589, 4)
        tableDef.AddField("ChefeSetor", TBtrieveFieldType.BString, 593, 1)
        tableDef.AddField("CodCentroCusto", TBtrieveFieldType.BInteger, 594, 4)
        tableDef.AddField("CodObsCurriculum", TBtrieveFieldType.BInteger, 598, 4)
        tableDef.AddField("CodObsCurriculumResumido", TBtrieveFieldType.BInteger, 602, 4)
        tableDef.AddField("CodObsGeralOutro", TBtrieveFieldType.BInteger, 606, 4)
        tableDef.AddField("CodRoles", TBtrieveFieldType.BString, 610, 100)
        tableDef.AddField("FillerStr", TBtrieveFieldType.BString, 710, 150)
        tableDef.AddField("FillerInt1", TBtrieveFieldType.BInteger, 860, 4)
        tableDef.AddField("FillerInt2", TBtrieveFieldType.BInteger, 864, 4)
        tableDef.AddField("FillerInt3", TBtrieveFieldType.BInteger, 868, 4)

        tableDef.AddIndex("CodDetalhePessoa", 0, New String() {"CodDetalhePessoa"})
        tableDef.AddIndex("AnoMesNascimento", 1, New String() {"AnoNascimento", "MesNascimento"})
        ' Index on the 20-byte CpfCnpj text.
        tableDef.AddIndex("CpfCnpj", 2, New String() {"CpfCnpj"})

        Return tableDef
    End Function

    Public Shared Function FuncaoPessoa() As BtrvTableDef
        ' Record is 58 bytes and has no field of its own as a key; index 0 groups rows by
        ' CodPessoa and index 1 by CodFuncao, over the same two codes.
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "FuncaoPessoa"
        tableDef.DefaultFileName = "FUNCAO.DAT"

        tableDef.AddField("CodPessoa", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("CodFuncao", TBtrieveFieldType.BInteger, 4, 4)
        tableDef.AddField("Filler", TBtrieveFieldType.BString, 8, 50)

        tableDef.AddIndex("CodPessoa+CodFuncao", 0, New String() {"CodPessoa", "CodFuncao"})
        tableDef.AddIndex("CodFuncao+CodPessoa", 1, New String() {"CodFuncao", "CodPessoa"})

        Return tableDef
    End Function

    Public Shared Function PreConsulta() As BtrvTableDef
        Dim tableDef As New BtrvTableDef
        tableDef.DefaultTableName = "PreConsulta"
        tableDef.DefaultFileName = "PRECONS.DAT"

        tableDef.AddField("CodPaciente", TBtrieveFieldType.BInteger, 0, 4)
        tableDef.AddField("DataConsulta", TBtrieveFieldType.BString, 4, 8) 'date
        tableDef.AddField("Atributo", TBtrieveFieldType.BString, 12, 30)
        ' Observacao here is a 3-byte string at 42, unlike the blob of the same name in
        ' EsperaAgenda.
        tableDef.AddField("Observacao", TBtrieveFieldType.BString, 42, 3) 'OBS
        tableDef.AddField("PosLinha", TBtrieveFieldType.BString, 45, 1)
        tableDef.AddField("PosicaoPreConsultaDia", TBtrieveFieldType.BString, 46, 1)
        ' CodMedico is a 2-byte BInteger16 at 47, while Lembrete stores its CodMedico in 4 bytes.
        tableDef.AddField("CodMedico", TBtrieveFieldType.BInteger16, 47, 2)
        ' The line and the pre-consultation of the day, as ClasseORMPreConsulta and 003's SQL name them.
        tableDef.AddField("CodLinhaPreCons", TBtrieveFieldType.TByte, 49, 1)
        tableDef.AddField("CodPreConsDia", TBtrieveFieldType.TByte, 50, 1)
        ' The blob starts at 47 + 2 + 2 = 51, right after the fixed fields.
        tableDef.AddField("PreCons", TBtrieveFieldType.BBlob, 51, 32000)

        ' Every index includes DataConsulta; index 2 leads with it, so one date's rows for all
        ' patients sit together, ordered by patient and then Atributo.
        tableDef.AddIndex("CodPaciente+DataConsulta", 0, New String() {"CodPaciente", "DataConsulta"})
        tableDef.AddIndex("Atributo+DataConsulta", 1, New String() {"Atributo", "DataConsulta"})
        tableDef.AddIndex("DataConsulta+CodPaciente+Atributo", 2, New String() {"DataConsulta", "CodPaciente", "Atributo"})
        tableDef.AddIndex("Atributo+CodMedico+DataConsulta", 3, New String() {"Atributo", "CodMedico", "DataConsulta"})

        Return tableDef
    End Function
End Class
