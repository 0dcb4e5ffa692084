' Builds the record layouts of several Btrieve-style tables: surgical kits and their items,
' professionals and their links to convenios, patient visits, TISS settings per convenio, users,
' and quotations with their items. Each shared function creates a new BtrvTableDef and sets a
' default table name and file name. It then adds fields with a type, byte offset and byte length,
' and numbered indexes built from those fields. The offsets are packed with no alignment gaps, so
' each field starts where the previous one ends. The functions share no state, so they can be
' called in any order.
Imports PribeVio

Partial Public Class TabelasDoctors
  ''' <summary>
  ''' The kit record is 80 bytes. Indexes 1 and 2 cover the same three fields in a different order,
  ''' so rows for one CodProcedimento can be read grouped either by CodMedico or by CodConvenio
  ''' first.
  ''' </summary>
  Public Shared Function KitCirurgico() As BtrvTableDef
    Dim ret As New BtrvTableDef
    With ret
      .DefaultTableName = "KitCirurgico"
      .DefaultFileName = "KITCIR.DAT"

      .AddField("CodKit", TBtrieveFieldType.Int, 0, 4)
      .AddField("CodProcedimento", TBtrieveFieldType.Int, 4, 4)
      .AddField("CodConvenio", TBtrieveFieldType.Int, 8, 4)
      .AddField("CodMedico", TBtrieveFieldType.Int, 12, 4)
      ' LocalUso is a 1-byte string, so the next Int starts at the odd offset 17; the packed
      ' layout has no padding to realign it.
      .AddField("LocalUso", TBtrieveFieldType.Str, 16, 1)
      .AddField("CodItemEstoque", TBtrieveFieldType.Int, 17, 4)
      .AddField("UsadoOnde", TBtrieveFieldType.Str, 21, 1)

      ' These fillers hold bytes 22 to 79 (4 + 4 + 50) and bring the record to its 80-byte end.
      .AddField("FillerInt1", TBtrieveFieldType.Int, 22, 4)
      .AddField("FillerInt2", TBtrieveFieldType.Int, 26, 4)
      .AddField("FillerStr", TBtrieveFieldType.Str, 30, 50)

      ' In AddIndex, the first argument is a label, the second is the key number, and the rest are
      ' the segment fields in key order. Key numbers here run 0 to 3 without gaps.
      .AddIndex("CodKit", 0, "CodKit")
      .AddIndex("CodProcedimento+CodMedico+CodConvenio", 1, "CodProcedimento", "CodMedico", "CodConvenio")
      .AddIndex("CodProcedimento+CodConvenio+CodMedico", 2, "CodProcedimento", "CodConvenio", "CodMedico")
      .AddIndex("CodItemEstoque", 3, "CodItemEstoque")
    End With
    Return ret
  End Function


  ''' <summary>
  ''' The item record is 145 bytes. Each row points to a kit through CodKit and carries two
  ''' code-and-quantity pairs, one for consumption and one for billing.
  ''' </summary>
  Public Shared Function ItemKitCirurgico() As BtrvTableDef
    Dim ret As New BtrvTableDef
    With ret
      .DefaultTableName = "ItemKitCirurgico"
      .DefaultFileName = "ITEMKIT.DAT"

      .AddField("CodItemKit", TBtrieveFieldType.Int, 0, 4)
      .AddField("CodKit", TBtrieveFieldType.Int, 4, 4)
      .AddField("CodProcedimento", TBtrieveFieldType.Int, 8, 4)
      .AddField("TipoItem", TBtrieveFieldType.Str, 12, 1)
      .AddField("CodItemKitConsumo", TBtrieveFieldType.Int, 13, 4)
      ' A Flo field takes 4 bytes, so both quantities are single-precision floating point values.
      .AddField("QntConsumo", TBtrieveFieldType.Flo, 17, 4)
      .AddField("CodItemKitFaturar", TBtrieveFieldType.Int, 21, 4)
      .AddField("QntFaturar", TBtrieveFieldType.Flo, 25, 4)
      .AddField("LocalUso", TBtrieveFieldType.Str, 29, 1)

      ' Three 1-byte string options sit at offsets 30, 31 and 32, just before the fillers.
      .AddField("AcaoSeDuplicado", TBtrieveFieldType.Str, 30, 1)
      .AddField("PedirConfirmacao", TBtrieveFieldType.Str, 31, 1)
      .AddField("UsadoOnde", TBtrieveFieldType.Str, 32, 1)

      'Para evitar mudanças no tamanho do arquivo (na regeneração)
      .AddField("FillerInt1", TBtrieveFieldType.Int, 33, 4)
      .AddField("FillerInt2", TBtrieveFieldType.Int, 37, 4)
      .AddField("FillerInt3", TBtrieveFieldType.Int, 41, 4)
      ' The fillers together reserve 112 bytes (4 + 4 + 4 + 100), from offset 33 to 144.
      .AddField("Filler", TBtrieveFieldType.Str, 45, 100)

      .AddIndex("CodItemKit", 0, "CodItemKit")
      .AddIndex("CodKit", 1, "CodKit")
      ' Indexes 2 and 3 start with TipoItem, so a lookup by consumption or billing code is done
      ' within one item type. Index 4 lists a kit's items grouped by type.
      .AddIndex("TipoItem+CodItemKitConsumo", 2, "TipoItem", "CodItemKitConsumo")
      .AddIndex("TipoItem+CodItemKitFaturar", 3, "TipoItem", "CodItemKitFaturar")
      .AddIndex("CodKit+TipoItem", 4, "CodKit", "TipoItem")
    End With
    Return ret
  End Function

  ''' <summary>
  ''' The professional record is 249 bytes, ending with a 1-byte filler at offset 248.
  ''' </summary>
  Public Shared Function Profissionais() As BtrvTableDef
    Dim tab As New BtrvTableDef

    With tab
      .DefaultTableName = "Profissionais"
      .DefaultFileName = "PROFISS.DAT"
      .AddField("CodProfissional", TBtrieveFieldType.Int, 0, 4)
      .AddField("Abreviatura", TBtrieveFieldType.Str, 4, 8)
      .AddField("NomeProfissional", TBtrieveFieldType.Str, 12, 50)
      .AddField("CRM", TBtrieveFieldType.Str, 62, 10)
      .AddField("CPF", TBtrieveFieldType.Str, 72, 20)
      .AddField("FuncaoPrincipal", TBtrieveFieldType.Str, 92, 30)
      .AddField("TipoPessoa", TBtrieveFieldType.Str, 122, 1)
      .AddField("Usuario", TBtrieveFieldType.Str, 123, 8)
      .AddField("Ativo", TBtrieveFieldType.Str, 131, 1)
      .AddField("CBOS", TBtrieveFieldType.Int, 132, 4)
      .AddField("Endereco", TBtrieveFieldType.Str, 136, 53)
      .AddField("CBOSv2X", TBtrieveFieldType.Str, 189, 7)
      .AddField("Municipio", TBtrieveFieldType.Str, 196, 25)
      .AddField("UF", TBtrieveFieldType.Str, 221, 2)
      .AddField("IBGE", TBtrieveFieldType.Int, 223, 4)
      .AddField("CEP", TBtrieveFieldType.Int, 227, 4)
      .AddField("CNES", TBtrieveFieldType.Int, 231, 4)
      .AddField("TipoLogradouro", TBtrieveFieldType.Short, 235, 2)
      .AddField("UFCRM", TBtrieveFieldType.Str, 237, 2)
      .AddField("SiglaConselho", TBtrieveFieldType.Str, 239, 4)
      ' CodMedico here is a 2-byte integer, while KitCirurgico stores CodMedico in 4 bytes. A
      ' value copied from the kit table must fit the 2-byte range of -32768 to 32767.
      .AddField("CodMedico", TBtrieveFieldType.Short, 243, 2)
      .AddField("Status", TBtrieveFieldType.Str, 245, 1)
      .AddField("CodGrupo", TBtrieveFieldType.Short, 246, 2)
      .AddField("Filler", TBtrieveFieldType.Str, 248, 1)

      .AddIndex("CodProfissional", 0, "CodProfissional")
      .AddIndex("Abreviatura", 1, "Abreviatura")
      .AddIndex("Profissional", 2, "NomeProfissional")
      .AddIndex("Usuario", 3, "Usuario")
      ' TipoNome sorts by TipoPessoa first, so names are in alphabetical order within each person
      ' type.
      .AddIndex("TipoNome", 4, "TipoPessoa", "NomeProfissional")
      .AddIndex("CodMedico", 5, "CodMedico")
    End With

    Return tab
  End Function

  ''' <summary>
  ''' The record is 238 bytes. It stores both CodProfissional and AbreviaturaProf, so index 1 finds
  ''' a row by code and index 2 by abbreviation. CodConvenio is 2 bytes here but 4 bytes in
  ''' KitCirurgico and AtendimentosPaciente.
  ''' </summary>
  Public Shared Function ProfissionalConvenio() As BtrvTableDef
    Dim tab As New BtrvTableDef
    With tab
      .DefaultTableName = "ProfissionalConvenio"
      .DefaultFileName = "PROFCONV.DAT"
      .AddField("CodigoUnico", TBtrieveFieldType.Int, 0, 4)
      .AddField("CodConvenio", TBtrieveFieldType.Short, 4, 2)
      .AddField("CodProfissional", TBtrieveFieldType.Int, 6, 4)
      .AddField("AbreviaturaProf", TBtrieveFieldType.Str, 10, 8)
      .AddField("Codigo", TBtrieveFieldType.Str, 18, 20)
      .AddField("TipoCodigo", TBtrieveFieldType.Str, 38, 1)
      ' Seven 1-byte FatDireto options fill offsets 39 to 45, one per care setting named in the
      ' field.
      .AddField("FatDiretoConsulta", TBtrieveFieldType.Str, 39, 1)
      .AddField("FatDiretoInternacao", TBtrieveFieldType.Str, 40, 1)
      .AddField("FatDiretoAmbulatorio", TBtrieveFieldType.Str, 41, 1)
      .AddField("FatDiretoPS", TBtrieveFieldType.Str, 42, 1)
      .AddField("FatDiretoTerapias", TBtrieveFieldType.Str, 43, 1)
      .AddField("FatDiretoOutros", TBtrieveFieldType.Str, 44, 1)
      .AddField("FatDiretoSADTInterna", TBtrieveFieldType.Str, 45, 1)
      .AddField("Atende", TBtrieveFieldType.Str, 46, 1)
      .AddField("Filler", TBtrieveFieldType.Str, 47, 191)

      .AddIndex("CodigoUnico", 0, "CodigoUnico")
      ' Every secondary index starts with CodConvenio, so each lookup by professional,
      ' abbreviation or Codigo works within one convenio.
      .AddIndex("CodConvenio+CodProfissional", 1, "CodConvenio", "CodProfissional")
      .AddIndex("CodConvenio+AbreviaturaProf", 2, "CodConvenio", "AbreviaturaProf")
      .AddIndex("CodConvenio+Codigo", 3, "CodConvenio", "Codigo")
    End With
    Return tab
  End Function

  ''' <summary>
  ''' The visit record is 71 bytes. Every secondary index starts with TipoVinculo, so a search must
  ''' first fix the numbering type. Indexes 2 and 3 differ only in whether CodTipoAtendimento or
  ''' DataAtendimento comes second after Medico.
  ''' </summary>
  Public Shared Function AtendimentosPaciente() As BtrvTableDef
    Dim tab As New BtrvTableDef
    With tab
      .DefaultTableName = "AtendimentoPaciente"
      .DefaultFileName = "ATENDPAC.DAT"

      .AddField("CodAtendPaciente", TBtrieveFieldType.Int, 0, 4)
      .AddField("TipoVinculo", TBtrieveFieldType.Str, 4, 1)
      'indica o tipo da numeração do paciente.. pode ser: N - normal; A - Atendimento
      .AddField("CodItemVinculo", TBtrieveFieldType.Int, 5, 4)
      .AddField("CodTipoAtendimento", TBtrieveFieldType.Int, 9, 4)
      .AddField("CodPaciente", TBtrieveFieldType.Int, 13, 4)
      ' DataAtendimento is 8-byte text, so the order of the date-based indexes follows the
      ' character order of the stored text.
      .AddField("DataAtendimento", TBtrieveFieldType.Str, 17, 8)
      .AddField("CodConvenio", TBtrieveFieldType.Int, 25, 4)
      ' Medico is an 8-byte string, the same width as Abreviatura in Profissionais.
      .AddField("Medico", TBtrieveFieldType.Str, 29, 8)
      .AddField("Filler", TBtrieveFieldType.Str, 37, 30)
      .AddField("Filler2", TBtrieveFieldType.Int, 67, 4)

      .AddIndex("CodAtendPaciente", 0, "CodAtendPaciente")
      .AddIndex("Index1", 1, "TipoVinculo", "CodItemVinculo")
      .AddIndex("Index2", 2, "TipoVinculo", "Medico", "CodTipoAtendimento", "DataAtendimento")
      .AddIndex("Index3", 3, "TipoVinculo", "Medico", "DataAtendimento", "CodTipoAtendimento")
      .AddIndex("Index4", 4, "TipoVinculo", "Medico", "CodItemVinculo")
      .AddIndex("Index5", 5, "TipoVinculo", "DataAtendimento")
      .AddIndex("Index6", 6, "TipoVinculo", "CodConvenio", "DataAtendimento")
      .AddIndex("Index7", 7, "TipoVinculo", "CodTipoAtendimento", "DataAtendimento")
    End With
    Return tab
  End Function

  ''' <summary>
  ''' The TISS settings record is 449 bytes. Its only index is CodConvenio, so rows are reached by
  ''' convenio code alone.
  ''' </summary>
  Public Shared Function TissConvenio() As BtrvTableDef
    Dim tab As New BtrvTableDef
    With tab
      .DefaultTableName = "TISSConvenio"
      .DefaultFileName = "TISSCONV.DAT"
      .AddField("CodConvenio", TBtrieveFieldType.Short, 0, 2)
      .AddField("RegistroANS", TBtrieveFieldType.Str, 2, 8)
      .AddField("TipoLigacaoGuiasTISS", TBtrieveFieldType.Str, 10, 1)
      .AddField("CodigoConsulta", TBtrieveFieldType.Str, 11, 10)
      .AddField("ImpressaoTISSConsulta", TBtrieveFieldType.Str, 21, 1)
      .AddField("ImpressaoTISSSADT", TBtrieveFieldType.Str, 22, 1)
      .AddField("ImpressaoTISSInternacao", TBtrieveFieldType.Str, 23, 1)
      .AddField("ImpressaoTISSResumo", TBtrieveFieldType.Str, 24, 1)
      .AddField("ImpressaoTISSHonorarios", TBtrieveFieldType.Str, 25, 1)
      ' The two margins are 4-byte floats at offsets 26 and 30.
      .AddField("MargemSuperior", TBtrieveFieldType.Flo, 26, 4)
      .AddField("MargemEsquerda", TBtrieveFieldType.Flo, 30, 4)
      .AddField("UsaGuiasPersonalizadas", TBtrieveFieldType.Str, 34, 1)
      .AddField("TipoEmissaoGuiaHonorarios", TBtrieveFieldType.Str, 35, 1)
      .AddField("TipoEmissaoGuiaSADT", TBtrieveFieldType.Str, 36, 1)
      .AddField("GerarGuiasTerceiros", TBtrieveFieldType.Str, 37, 1)
      .AddField("GerarGuiaPrinciaplTISS", TBtrieveFieldType.Str, 38, 1)
      ' Ten 20-byte text fields run from offset 39 to 238. They hold a current and a final number
      ' for each of five guide kinds.
      .AddField("NumeracaoAtualConsulta", TBtrieveFieldType.Str, 39, 20)
      .AddField("NumeracaoAtualSADT", TBtrieveFieldType.Str, 59, 20)
      .AddField("NumeracaoAtualSolicitacaoInternacao", TBtrieveFieldType.Str, 79, 20)
      .AddField("NumeracaoAtualInternacao", TBtrieveFieldType.Str, 99, 20)
      .AddField("NumeracaoAtualHonorarios", TBtrieveFieldType.Str, 119, 20)
      .AddField("NumeracaoFinalConsulta", TBtrieveFieldType.Str, 139, 20)
      .AddField("NumeracaoFinalSADT", TBtrieveFieldType.Str, 159, 20)
      .AddField("NumeracaoFinalSolicitacaoInternacao", TBtrieveFieldType.Str, 179, 20)
      .AddField("NumeracaoFinalInternacao", TBtrieveFieldType.Str, 199, 20)
      .AddField("NumeracaoFinalHonorarios", TBtrieveFieldType.Str, 219, 20)
      .AddField("Opcoes", TBtrieveFieldType.Str, 239, 20)
      .AddField("FormatoNumeracaoTISS", TBtrieveFieldType.Str, 259, 20)
      .AddField("CodigoEMSConvenio", TBtrieveFieldType.Str, 279, 5)
      ' The filler takes the remaining 165 bytes, from offset 284 to 448.
      .AddField("Filler", TBtrieveFieldType.Str, 284, 165)

      .AddIndex("CodConvenio", 0, "CodConvenio")
    End With
    Return tab
  End Function

  ''' <summary>
  ''' The user record is 279 bytes. The fields from Administrador through PermissaoRemoto are five
  ''' consecutive 2-byte integers at offsets 68 to 77, where other tables use 1-byte strings for
  ''' similar options.
  ''' </summary>
  Public Shared Function UsuarioDoctors() As BtrvTableDef
    Dim tab As New BtrvTableDef
    With tab
      .DefaultTableName = "USUARIODOCTORS"
      .DefaultFileName = "USUARIOS.DAT"

      .AddField("CodUsuario", TBtrieveFieldType.Int, 0, 4)
      .AddField("Codigo", TBtrieveFieldType.Str, 4, 8)
      .AddField("Nome", TBtrieveFieldType.Str, 12, 50)
      .AddField("CodMedico", TBtrieveFieldType.Short, 62, 2)
      .AddField("CodGrupo", TBtrieveFieldType.Int, 64, 4)
      .AddField("Administrador", TBtrieveFieldType.Short, 68, 2)
      .AddField("Medico", TBtrieveFieldType.Short, 70, 2)
      .AddField("Ativo", TBtrieveFieldType.Short, 72, 2)
      .AddField("PermissaoLogin", TBtrieveFieldType.Short, 74, 2)
      .AddField("PermissaoRemoto", TBtrieveFieldType.Short, 76, 2)
      ' Senha is 80 bytes wide and is also the segment of index 4.
      .AddField("Senha", TBtrieveFieldType.Str, 78, 80)
      .AddField("TipoSenha", TBtrieveFieldType.Str, 158, 1)
      .AddField("DtAlteracaoSenha", TBtrieveFieldType.Str, 159, 8)
      .AddField("CodDetalhePessoa", TBtrieveFieldType.Int, 167, 4)
      .AddField("Filler", TBtrieveFieldType.Str, 171, 100)
      .AddField("FillerInt1", TBtrieveFieldType.Int, 271, 4)
      .AddField("FillerInt2", TBtrieveFieldType.Int, 275, 4)

      .AddIndex("CodUsuario", 0, "CodUsuario")
      .AddIndex("Codigo", 1, "Codigo")
      .AddIndex("Nome", 2, "Nome")
      .AddIndex("CodGrupo", 3, "CodGrupo")
      .AddIndex("Senha", 4, "Senha")
    End With
    Return tab
  End Function

  ''' <summary>
  ''' The quotation header is 229 bytes. Setting DefaultFileName before DefaultTableName makes no
  ''' difference, since both are plain property assignments.
  ''' </summary>
  Public Shared Function Cotacao() As BtrvTableDef
    Dim ret As New BtrvTableDef
    With ret
      .DefaultFileName = "COTACAO.DAT"
      .DefaultTableName = "Cotacao"

      .AddField("IDSeq", TBtrieveFieldType.Int, 0, 4)
      ' 38 bytes is exactly the length of a GUID written as text in braced form.
      .AddField("GUID", TBtrieveFieldType.Str, 4, 38)
      .AddField("DataAbriu", TBtrieveFieldType.Str, 42, 8)
      ' Times take 5 bytes and user names 15. The date, time and user fields at offsets 79 to 106
      ' repeat this pattern for the last change.
      .AddField("HoraAbriu", TBtrieveFieldType.Str, 50, 5)
      .AddField("UserAbriu", TBtrieveFieldType.Str, 55, 15)
      .AddField("DataLimite", TBtrieveFieldType.Str, 70, 8)
      .AddField("Status", TBtrieveFieldType.Str, 78, 1)
      .AddField("DataUltAlteracao", TBtrieveFieldType.Str, 79, 8)
      .AddField("HoraUltAlteracao", TBtrieveFieldType.Str, 87, 5)
      .AddField("UserUltAlteracao", TBtrieveFieldType.Str, 92, 15)
      .AddField("CodObsGeral", TBtrieveFieldType.Int, 107, 4)
      .AddField("Versao", TBtrieveFieldType.Short, 111, 2)
      .AddField("CodOnline", TBtrieveFieldType.Str, 113, 8)
      .AddField("Filler", TBtrieveFieldType.Str, 121, 100)
      .AddField("FillerInt", TBtrieveFieldType.Int, 221, 4)
      .AddField("FillerFloat", TBtrieveFieldType.Flo, 225, 4)

      .AddIndex("IDSeq", 0, "IDSeq")
      .AddIndex("Status", 1, "Status")
      ' Indexes 2 to 4 append Status to a date, so rows for the same date are grouped by status.
      .AddIndex("DtAbriuStatus", 2, "DataAbriu", "Status")
      .AddIndex("DtAlterStatus", 3, "DataUltAlteracao", "Status")
      .AddIndex("DtLimiteStatus", 4, "DataLimite", "Status")
      .AddIndex("CodOnline", 5, "CodOnline")
      .AddIndex("GUID", 6, "GUID")
    End With
    Return ret
  End Function

  ''' <summary>
  ''' The item record is 207 bytes. IDSeq is the only field in this file given the DefAutoInc flag;
  ''' every other AddField call, including Cotacao's IDSeq, uses the four-argument form.
  ''' </summary>
  Public Shared Function CotacaoItens() As BtrvTableDef
    Dim ret As New BtrvTableDef
    With ret
      .DefaultFileName = "COTACAOITENS.DAT"
      .DefaultTableName = "CotacaoItens"

      .AddField("IDSeq", TBtrieveFieldType.Int, 0, 4, enumFlagsCampoTableDef.DefAutoInc)
      .AddField("GUID", TBtrieveFieldType.Str, 4, 38)
      .AddField("CodCotacao", TBtrieveFieldType.Int, 42, 4)
      .AddField("CodFornecedor", TBtrieveFieldType.Int, 46, 4)
      .AddField("CodMaterial", TBtrieveFieldType.Int, 50, 4)
      .AddField("QtdSolicitada", TBtrieveFieldType.Flo, 54, 4)
      .AddField("Unidade", TBtrieveFieldType.Str, 58, 5)
      .AddField("QtdOfertada", TBtrieveFieldType.Flo, 63, 4)
      .AddField("VlPorUnidade", TBtrieveFieldType.Flo, 67, 4)
      .AddField("Imposto", TBtrieveFieldType.Flo, 71, 4)
      .AddField("Acrescimo", TBtrieveFieldType.Flo, 75, 4)
      .AddField("Frete", TBtrieveFieldType.Flo, 79, 4)
      .AddField("Desconto", TBtrieveFieldType.Flo, 83, 4)
      .AddField("Prazo", TBtrieveFieldType.Short, 87, 2)
      ' ValorFinal is a stored 4-byte float; nothing here derives it from the price, tax or
      ' discount fields.
      .AddField("ValorFinal", TBtrieveFieldType.Flo, 89, 4)
      .AddField("CodObsGeral", TBtrieveFieldType.Int, 93, 4)
      .AddField("Versao", TBtrieveFieldType.Short, 97, 2)
      .AddField("Filler", TBtrieveFieldType.Str, 99, 100)
      .AddField("FillerInt", TBtrieveFieldType.Int, 199, 4)
      .AddField("FillerSingle", TBtrieveFieldType.Flo, 203, 4)

      .AddIndex("IDSeq", 0, "IDSeq")
      ' Index 1 is a prefix of index 5. Indexes 3 and 4 hold the same two fields in swapped order,
      ' so items can be read by supplier first or by material first.
      .AddIndex("IDCotaIDFor", 1, "CodCotacao", "CodFornecedor")
      .AddIndex("IDCotaIDMat", 2, "CodCotacao", "CodMaterial")
      .AddIndex("IDForIDMat", 3, "CodFornecedor", "CodMaterial")
      .AddIndex("IDMatIDFor", 4, "CodMaterial", "CodFornecedor")
      .AddIndex("IDCotaIDForIDMat", 5, "CodCotacao", "CodFornecedor", "CodMaterial")
      .AddIndex("GUID", 6, "GUID")

    End With
    Return ret
  End Function

End Class
