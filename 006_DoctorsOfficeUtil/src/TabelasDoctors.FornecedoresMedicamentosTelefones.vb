' Builds the fixed byte layouts of six Btrieve data files as BtrvTableDef objects, using the
' PribeVio namespace imported here: Fornecedores, Internacao, Medicamentos, InfoMedicamentos,
' Telefones and ObsTelefone. Each shared function creates a new definition and sets its default
' table and file names. It then adds fields in record order by name, type, byte offset and length,
' declares numbered indexes over those fields, and returns the result. The functions share no
' state, so they can be called in any order, and each call returns its own instance. In every
' layout the offsets are packed back to back, so each field starts exactly where the previous one
' ends.
Imports PribeVio


Partial Public Class TabelasDoctors

#Region "Métodos Publicos"

    ''' <summary>
    ''' The fixed part runs from byte 0 to 505, where Filler at 497 plus 8 ends. The Obs note field
    ''' follows at 505 with a length of 1000 and is the last field in the layout.
    ''' </summary>
    Public Shared Function Fornecedores() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "FORNECEDORES"
        tb.DefaultFileName = "FORNECED.DAT"

        ' This is the only field in the file given the HasChangeRange flag. Every other AddField
        ' call here uses the four-argument form without flags.
        tb.AddField("CodFornecedor", TBtrieveFieldType.Uword, 0, 2, enumFlagsCampoTableDef.HasChangeRange)
        tb.AddField("NomeFornecedor", TBtrieveFieldType.String, 2, 50)
        tb.AddField("Endereco", TBtrieveFieldType.String, 52, 80)
        tb.AddField("Cidade", TBtrieveFieldType.String, 132, 30)
        tb.AddField("Estado", TBtrieveFieldType.String, 162, 2)
        tb.AddField("CEP", TBtrieveFieldType.String, 164, 9)
        tb.AddField("EMail1", TBtrieveFieldType.String, 173, 40)
        tb.AddField("EMail2", TBtrieveFieldType.String, 213, 40)
        tb.AddField("Contato", TBtrieveFieldType.String, 253, 50)
        tb.AddField("Fone1", TBtrieveFieldType.String, 303, 20)
        tb.AddField("Fone2", TBtrieveFieldType.String, 323, 20)
        tb.AddField("Fone3", TBtrieveFieldType.String, 343, 20)
        tb.AddField("Tipo", TBtrieveFieldType.String, 363, 30)
        ' DtUltimaCompra is declared as an 8-byte String rather than the Date type used in
        ' Internacao. It is therefore read and written as text.
        tb.AddField("DtUltimaCompra", TBtrieveFieldType.String, 393, 8)
        tb.AddField("ValorUltimaCompra", TBtrieveFieldType.TradeMoney, 401, 4)
        ' Word fields here are declared 4 bytes wide and Uword fields 2 bytes. For example,
        ' CodContaPrincipal covers bytes 405 to 408, and the next field starts at 409.
        tb.AddField("CodContaPrincipal", TBtrieveFieldType.Word, 405, 4)
        tb.AddField("CodContaSecundaria", TBtrieveFieldType.Word, 409, 4)
        tb.AddField("DescricaoLancamento", TBtrieveFieldType.String, 413, 50)
        tb.AddField("CGC", TBtrieveFieldType.String, 463, 18)
        tb.AddField("InscricaoEstadual", TBtrieveFieldType.String, 481, 16)
        ' Filler covers bytes 497 to 504, so no bytes are left unassigned before Obs starts at
        ' 505.
        tb.AddField("Filler", TBtrieveFieldType.String, 497, 8)
        tb.AddField("Obs", TBtrieveFieldType.Note, 505, 1000)

        ' The AddIndex arguments are the index name, then its number, then the fields that make up
        ' the key. Numbers count up from 0 in the order the indexes are declared.
        tb.AddIndex("CodFornecedor", 0, "CodFornecedor")
        tb.AddIndex("NomeFornecedor", 1, "NomeFornecedor")

        Return tb

    End Function 'Fornecedores


    ''' <summary>
    ''' This layout has only fixed fields and no Note, and it ends at byte 826 (CodObsAcerto at 822
    ''' plus 4). Date-typed fields take 8 bytes, and the time fields are 5-character strings.
    ''' </summary>
    Public Shared Function Internacao() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "INTERNACOES"
        tb.DefaultFileName = "INTERNA.DAT"

        tb.AddField("CodInternacao", TBtrieveFieldType.Word, 0, 4)
        tb.AddField("DataInternacao", TBtrieveFieldType.Date, 4, 8)
        tb.AddField("DataAlta", TBtrieveFieldType.Date, 12, 8)
        tb.AddField("CodPaciente", TBtrieveFieldType.Word, 20, 4)
        tb.AddField("Convenio", TBtrieveFieldType.Uword, 24, 2)
        tb.AddField("Medico", TBtrieveFieldType.Uword, 26, 2)
        tb.AddField("HoraInternacao", TBtrieveFieldType.String, 28, 5)
        tb.AddField("Quarto", TBtrieveFieldType.String, 33, 20)
        tb.AddField("ObsInternacao", TBtrieveFieldType.String, 53, 100)
        tb.AddField("HoraAlta", TBtrieveFieldType.String, 153, 5)
        tb.AddField("MotivoAlta", TBtrieveFieldType.Uword, 158, 2)
        tb.AddField("ObsAlta", TBtrieveFieldType.String, 160, 100)
        tb.AddField("Valor", TBtrieveFieldType.TradeMoney, 260, 4)
        tb.AddField("ValorPago", TBtrieveFieldType.TradeMoney, 264, 4)
        tb.AddField("DiasInternacao", TBtrieveFieldType.Uword, 268, 2)
        ' Lixo takes bytes 270 to 275, and Filler later takes 640 to 641. Both keep each following
        ' field contiguous with the one before it.
        tb.AddField("Lixo", TBtrieveFieldType.String, 270, 6)
        tb.AddField("TipoInternacao", TBtrieveFieldType.String, 276, 20)
        tb.AddField("CID1", TBtrieveFieldType.String, 296, 8)
        tb.AddField("CID2", TBtrieveFieldType.String, 304, 8)
        tb.AddField("CID3", TBtrieveFieldType.String, 312, 8)
        tb.AddField("Atendente", TBtrieveFieldType.String, 320, 8)
        tb.AddField("TipoAtendimento", TBtrieveFieldType.String, 328, 1)
        tb.AddField("DataCirurgia", TBtrieveFieldType.Date, 329, 8)
        tb.AddField("HoraCirurgia", TBtrieveFieldType.String, 337, 5)
        tb.AddField("AIH", TBtrieveFieldType.String, 342, 20)
        tb.AddField("ContaNegociada", TBtrieveFieldType.String, 362, 1)
        tb.AddField("ContaPaga", TBtrieveFieldType.String, 363, 1)
        tb.AddField("ValorCaucao", TBtrieveFieldType.TradeMoney, 364, 4)
        tb.AddField("HoraFimCirurgia", TBtrieveFieldType.String, 368, 5)
        tb.AddField("MedicoResponsavel", TBtrieveFieldType.String, 373, 40)
        tb.AddField("UltimaAlteracao", TBtrieveFieldType.String, 413, 13)
        tb.AddField("Procedimento1", TBtrieveFieldType.Uword, 426, 2)
        tb.AddField("Procedimento2", TBtrieveFieldType.Uword, 428, 2)
        tb.AddField("Procedimento3", TBtrieveFieldType.Uword, 430, 2)
        tb.AddField("Responsavel", TBtrieveFieldType.String, 432, 39)
        tb.AddField("FaturamentoParcial", TBtrieveFieldType.String, 471, 1)
        tb.AddField("NumDeclaracaoNascimento1", TBtrieveFieldType.String, 472, 10)
        tb.AddField("CPFResponsavel", TBtrieveFieldType.String, 482, 20)
        tb.AddField("RGResponsavel", TBtrieveFieldType.String, 502, 20)
        tb.AddField("FoneResponsavel", TBtrieveFieldType.String, 522, 20)
        tb.AddField("ParentescoResponsavel", TBtrieveFieldType.String, 542, 20)
        tb.AddField("EnderecoResponsavel", TBtrieveFieldType.String, 562, 50)
        tb.AddField("NumDeclaracaoNascimento2", TBtrieveFieldType.String, 612, 10)
        tb.AddField("AcomodacaoAutorizada", TBtrieveFieldType.Uword, 622, 2)
        tb.AddField("DataEmissaoGuia", TBtrieveFieldType.Date, 624, 8)
        tb.AddField("CRMMedico", TBtrieveFieldType.String, 632, 6)
        tb.AddField("UFCRMMedico", TBtrieveFieldType.String, 638, 2)
        tb.AddField("Filler", TBtrieveFieldType.String, 640, 2)
        tb.AddField("TipoParto", TBtrieveFieldType.Uword, 642, 2)
        tb.AddField("Gestacoes", TBtrieveFieldType.Uword, 644, 2)
        tb.AddField("Nascimentos", TBtrieveFieldType.Uword, 646, 2)
        tb.AddField("NumGuiaSolicitacao", TBtrieveFieldType.String, 648, 20)
        tb.AddField("DataAutorizacao", TBtrieveFieldType.Date, 668, 8)
        tb.AddField("DtValidadeSenha", TBtrieveFieldType.Date, 676, 8)
        tb.AddField("RegimeInternacao", TBtrieveFieldType.String, 684, 1)
        tb.AddField("InfoObstetrica", TBtrieveFieldType.String, 685, 13)
        tb.AddField("ObitoMulher", TBtrieveFieldType.String, 698, 1)
        tb.AddField("QntObitoPrecoce", TBtrieveFieldType.Uword, 699, 2)
        tb.AddField("QntObitoTardio", TBtrieveFieldType.Uword, 701, 2)
        tb.AddField("QntNascidosPrematuros", TBtrieveFieldType.Uword, 703, 2)
        tb.AddField("IndicadorAcidente", TBtrieveFieldType.String, 705, 1)
        tb.AddField("CIDObito", TBtrieveFieldType.String, 706, 5)
        tb.AddField("NDeclaracaoObito", TBtrieveFieldType.String, 711, 7)
        tb.AddField("CRMPediatra", TBtrieveFieldType.String, 718, 8)
        tb.AddField("StatusInternacao", TBtrieveFieldType.String, 726, 1)
        tb.AddField("DtLancamento", TBtrieveFieldType.Date, 727, 8)
        tb.AddField("HoraLancamento", TBtrieveFieldType.String, 735, 5)
        tb.AddField("UsrLancamento", TBtrieveFieldType.String, 740, 8)
        tb.AddField("Total", TBtrieveFieldType.TradeMoney, 748, 4)
        tb.AddField("TotalConvenio", TBtrieveFieldType.TradeMoney, 752, 4)
        ' The four payment pairs repeat on a 12-byte stride: a Date of 8 bytes, then a TradeMoney
        ' of 4. The pairs start at 756, 768, 780 and 792.
        tb.AddField("DtPagamento1", TBtrieveFieldType.Date, 756, 8)
        tb.AddField("ValorPagamento1", TBtrieveFieldType.TradeMoney, 764, 4)
        tb.AddField("DtPagamento2", TBtrieveFieldType.Date, 768, 8)
        tb.AddField("ValorPagamento2", TBtrieveFieldType.TradeMoney, 776, 4)
        tb.AddField("DtPagamento3", TBtrieveFieldType.Date, 780, 8)
        tb.AddField("ValorPagamento3", TBtrieveFieldType.TradeMoney, 788, 4)
        tb.AddField("DtPagamento4", TBtrieveFieldType.Date, 792, 8)
        tb.AddField("ValorPagamento4", TBtrieveFieldType.TradeMoney, 800, 4)
        tb.AddField("GuiaOk", TBtrieveFieldType.String, 804, 1)
        tb.AddField("Autorizacao", TBtrieveFieldType.String, 805, 17)
        ' A field appended after this one must start at 826. Changing any length earlier in the
        ' list shifts every later offset, and those offsets must still match the bytes stored in
        ' INTERNA.DAT.
        tb.AddField("CodObsAcerto", TBtrieveFieldType.Word, 822, 4)

        tb.AddIndex("CodInternacao", 0, "CodInternacao")
        ' This composite key orders by CodPaciente first and DataInternacao second. As a result,
        ' one patient's records sit together, sorted by date.
        tb.AddIndex("PacienteDataInternacao", 1, "CodPaciente", "DataInternacao")
        tb.AddIndex("DataInternacao", 2, "DataInternacao")
        tb.AddIndex("DataAlta", 3, "DataAlta")

        Return tb

    End Function 'Internacao


    ''' <summary>
    ''' The fixed part is 338 bytes, ending with the 1-byte UsarReceituarioEspecial at 337. It is
    ''' followed by the Descricao note declared with length 30000, the largest length in this file.
    ''' </summary>
    Public Shared Function Medicamentos() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "MEDICAMENTOS"
        tb.DefaultFileName = "REMEDIO.DAT"

        ' CodMedicamento is a 2-byte Uword both here and in InfoMedicamentos, so the two tables
        ' declare the code with the same width.
        tb.AddField("CodMedicamento", TBtrieveFieldType.Uword, 0, 2)
        tb.AddField("NomeMedicamento", TBtrieveFieldType.String, 2, 50)
        tb.AddField("TipoMedicamento", TBtrieveFieldType.String, 52, 30)
        tb.AddField("NomeComercial1", TBtrieveFieldType.String, 82, 50)
        tb.AddField("NomeComercial2", TBtrieveFieldType.String, 132, 50)
        tb.AddField("NomeComercial3", TBtrieveFieldType.String, 182, 50)
        tb.AddField("TipoUso", TBtrieveFieldType.Uword, 232, 2)
        tb.AddField("DoseKg", TBtrieveFieldType.String, 234, 80)
        tb.AddField("Outros", TBtrieveFieldType.String, 314, 23)
        tb.AddField("UsarReceituarioEspecial", TBtrieveFieldType.String, 337, 1)
        tb.AddField("Descricao", TBtrieveFieldType.Note, 338, 30000)

        tb.AddIndex("CodMedicamento", 0, "CodMedicamento")
        tb.AddIndex("NomeMedicamento", 1, "NomeMedicamento")
        tb.AddIndex("TipoMedicamento", 2, "TipoMedicamento")

        Return tb

    End Function 'Medicamentos


    ''' <summary>
    ''' The fixed part is only 4 bytes: the 2-byte CodMedicamento followed by the 2-byte Tipo. The
    ''' Descricao note starts right after them, at offset 4.
    ''' </summary>
    Public Shared Function InfoMedicamentos() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "INFOMEDICAMENTO"
        tb.DefaultFileName = "INFOMED.DAT"

        tb.AddField("CodMedicamento", TBtrieveFieldType.Uword, 0, 2)
        tb.AddField("Tipo", TBtrieveFieldType.Uword, 2, 2)
        tb.AddField("Descricao", TBtrieveFieldType.Note, 4, 10000)

        ' Index 0 orders entries by CodMedicamento and then by Tipo, so each medicine's entries
        ' stay grouped. Index 1 uses Tipo alone, which lists entries of one Tipo across all
        ' medicines.
        tb.AddIndex("CodMedicamentoTipo", 0, "CodMedicamento", "Tipo")
        tb.AddIndex("Tipo", 1, "Tipo")

        Return tb

    End Function 'InfoMedicamentos


    ''' <summary>
    ''' The record is a fixed 500 bytes with no Note field. The final Filler at 485, 15 bytes long,
    ''' closes it.
    ''' </summary>
    Public Shared Function Telefones() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "TELEFONE"
        tb.DefaultFileName = "FONES.DAT"

        tb.AddField("CodTelefone", TBtrieveFieldType.Uword, 0, 2)
        tb.AddField("Nome", TBtrieveFieldType.String, 2, 50)
        ' DtAniversario is an 8-byte String, and index 2 is built on it. Records therefore order
        ' by the string's byte order, not by a Date value.
        tb.AddField("DtAniversario", TBtrieveFieldType.String, 52, 8)
        tb.AddField("Endereco", TBtrieveFieldType.String, 60, 50)
        tb.AddField("Bairro", TBtrieveFieldType.String, 110, 20)
        tb.AddField("Cidade", TBtrieveFieldType.String, 130, 30)
        tb.AddField("Estado", TBtrieveFieldType.String, 160, 2)
        tb.AddField("CEP", TBtrieveFieldType.String, 162, 8)
        tb.AddField("Fone", TBtrieveFieldType.String, 170, 15)
        tb.AddField("Empresa", TBtrieveFieldType.String, 185, 50)
        tb.AddField("EnderecoEmp", TBtrieveFieldType.String, 235, 50)
        tb.AddField("BairroEmp", TBtrieveFieldType.String, 285, 20)
        tb.AddField("CidadeEmp", TBtrieveFieldType.String, 305, 30)
        tb.AddField("EstadoEmp", TBtrieveFieldType.String, 335, 2)
        tb.AddField("CEPEmp", TBtrieveFieldType.String, 337, 8)
        tb.AddField("FoneEmp", TBtrieveFieldType.String, 345, 15)
        tb.AddField("Tratamento", TBtrieveFieldType.String, 360, 10)
        tb.AddField("Chave", TBtrieveFieldType.String, 370, 30)
        tb.AddField("EMailPessoal", TBtrieveFieldType.String, 400, 35)
        tb.AddField("EMailEmpresa", TBtrieveFieldType.String, 435, 35)
        tb.AddField("Fone2", TBtrieveFieldType.String, 470, 15)
        tb.AddField("Filler", TBtrieveFieldType.String, 485, 15)

        tb.AddIndex("CodTelefone", 0, "CodTelefone")
        tb.AddIndex("Nome", 1, "Nome")
        tb.AddIndex("DtAniversario", 2, "DtAniversario")

        Return tb

    End Function 'Telefones


    ''' <summary>
    ''' Here CodTelefone is a 4-byte Word, whereas Telefones declares it as a 2-byte Uword.
    ''' </summary>
    Public Shared Function ObsTelefone() As BtrvTableDef

        Dim tb As New BtrvTableDef
        tb.DefaultTableName = "OBSFONE"
        tb.DefaultFileName = "OBSFONE.DAT"

        tb.AddField("CodTelefone", TBtrieveFieldType.Word, 0, 4)
        tb.AddField("UltimaAlteracao", TBtrieveFieldType.String, 4, 13)
        ' Filler spans bytes 17 to 53, so the Observacao note starts at 54.
        tb.AddField("Filler", TBtrieveFieldType.String, 17, 37)
        tb.AddField("Observacao", TBtrieveFieldType.Note, 54, 10000)

        tb.AddIndex("CodTelefone", 0, "CodTelefone")

        Return tb

    End Function 'ObsTelefone


#End Region 'Métodos Publicos

End Class 'TabelasDoctors
