#Region "Imports"

Imports System

Imports PribeVio

#End Region

Partial Public Class TabelasDoctors

	''' <summary>
	''' Gives every table in the program a numeric identifier and builds the Btrieve record layouts
	''' for the stock, message-queue and survey tables. The enum lists the tables first, then adds
	''' extra names that reuse those values, so different names for one table compare equal. Each
	''' Shared function builds a new BtrvTableDef and returns it. The function sets the default
	''' table and file names, then adds fields in record order with a byte offset and length, then
	''' adds numbered indexes whose segments name those fields. No state is shared between calls, so
	''' callers can ask for a definition at any time and in any order.
	''' </summary>
	Public enum enumTabelasDoctors
		eAgenda
		eAgendaMedica
		eAssociaTipoAtendConvenio
		eAtendimentosPaciente
		eAtributo
		eAvisos
		eBancoImagens
		eBiblioteca
		eBrasindice
		eCabecalhoDespesas
		eCabecalhoLaudo
		eCabecalhoOrcamento
		eCentroCustoReceita
		eChaveBiblioteca
		eClinica
		eConfiguracaoHorarioAg
		eConvenios
		eCustosAdicionais
		eCotacao
		eCotacaoItens
		eDadosPaciente
		eDespesas
		eDetalhePessoas
		eEspecialidades
		eEspera
		eEsperaAgenda
		eEsperaOld
		eEstoque
		eEstoqueAdc
		eEstoqueGrupo
		eEstoqueLoteValidade
		eEstoqueMvto
		eEstoqueSaida
		eExamesPaciente
		eFeriados
		eFornecedores
		eFuncaoPessoa
		eGrupos
		eGrupoMaterial
		eGrupoMaterialRel
		eHistorico
		eImagens
		eInfoPaciente
		eInternacao
		eItemKitCirurgico
		eKitCirurgico
		eLaboratorio
		eLancamentos
		eLaudos
		eLembrete
		eLembreteold
		eListaEnvioMensagens
		eListaPaciente
		eLoteFaturamento
		eLoteGlosa
		eLoteGlosaGuia
		eLoteGlosaItem
		eMedicamentos
		eMensagens
		eMensagensOld
		eNotaFiscal
		eObsCotacao
		eObsFone
		eObsGeral
		eObsPaciente
		eOrcamento
		ePacientes
		ePagamentos
		ePreConsulta
		ePrecos
		eProcedimentosTISS
		eProfissionais
		eProfissionalConvenio
		eQntEstoque
		eRecibo
		eRepasses
		eRepasseItem
		eRequisicoes
		eRequisicoesItens
		eTabelaAMB
		eTabelas
		eTabelasPreco
		eTaxas
		eTextoAnexoHistorico
		eTipoAtendimento
		eTISS
		eTISSCampos
		eTISSConvenio
		eUsuarioDoctors
		eValor
		eValorCampo
		eVisitas
		eInfoMedicamentos
		eAnexos
		eFluxoZap
		eRoutesWHK
		eVirtualTable
		eVirtualTableField
		eTRNTags
		ePesquisa
		ePesquisaResposta
		eChatConversa
		eChatMensagem
		eChatUsuariosConversa
		eChatInfoMensagemUsuario
		' Names 003 and 004 use for these tables
		Fila = eEspera
		Espera = eEspera
		CABLAUDO = eCabecalhoLaudo
		EXAMESPACIENTE = eExamesPaciente
		Laudos = eLaudos
		H_COTACAO = eCotacao
		H_COTITEM = eCotacaoItens
		Historico = eHistorico
		MENSAGENS = eMensagens
		GUIA = eInfoPaciente
		Paciente_Guia = eInfoPaciente
		PROVINFO = eInfoPaciente
		Paciente = ePacientes
		Pacientes = ePacientes
		FAFI = ePacientes
		Convenios = eConvenios
		Convenio = eConvenios
		ObsPaciente = eObsPaciente
		OBSGERAL = eObsGeral
		tbObsGeral = eObsGeral
		FORNECEDORES = eFornecedores
		Clinica = eClinica
		ListaEnvioMensagens = eListaEnvioMensagens
		ListaEnvioMensagens_do = eListaEnvioMensagens
		''' <summary>
		''' This alias differs from the canonical eDadosPaciente only by a trailing s, and both
		''' names resolve to the same value.
		''' </summary>
		eDadosPacientes = eDadosPaciente
		Usuarios = eUsuarioDoctors
		TipoAtendimento = eTipoAtendimento
		Procedimentos = eTabelaAMB
		kAtendimentoPaciente = eAtendimentosPaciente
		TabelaDoctorsImagens = eImagens
		Atributo = eAtributo
		Atributos = eAtributo
		VALORES_LISTAS = eValor
		enumHistoricoAnexoTxtPaciente = eTextoAnexoHistorico
		PreConsulta = ePreConsulta
		eINFOMEDCAMPOS = eInfoMedicamentos
		ANEXOS = eAnexos
		FluxoZap = eFluxoZap
		tbFLUXOZap = eFluxoZap
		etRoutesWhk = eRoutesWHK
		ePesquisas = ePesquisa
		PESQUISAGUIADA = ePesquisa
		PESQUISAGUIADARESPOSTA = ePesquisaResposta
		ChatConversa = eChatConversa
		ChatMensagem = eChatMensagem
		ChatUsuariosConversa = eChatUsuariosConversa
		ChatInfoMensagemUsuario = eChatInfoMensagemUsuario
	End Enum

	''' <summary>
	''' Builds the stock item record, 425 bytes in all. Each field's offset is the previous offset
	''' plus its length, for example Valor at 176 plus 4 gives ValorSNota at 180.
	''' </summary>
	Public Shared Function Estoque() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		' These names are defaults carried on the definition; the caller decides whether to use
		' them when opening the file.
		tabela.DefaultTableName = "ESTOQUE"
		tabela.DefaultFileName = "ESTOQUE.DAT"

		' FT_INTEGER fields here are 2 bytes, while FT_SINGLE and FT_LONG fields are 4 bytes.
		' Offsets depend on these sizes, so changing a type's length shifts every field after it.
		tabela.AddField("CodMaterial", TBtrieveFieldType.FT_INTEGER, 0, 2)
		tabela.AddField("ProdutoEstoque", TBtrieveFieldType.FT_STRING, 2, 150)
		tabela.AddField("NomeGrupo", TBtrieveFieldType.FT_STRING, 152, 7)
		tabela.AddField("Quantidade", TBtrieveFieldType.FT_SINGLE, 159, 4)
		tabela.AddField("QntMinima", TBtrieveFieldType.FT_SINGLE, 163, 4)
		tabela.AddField("Unidade", TBtrieveFieldType.FT_STRING, 167, 5)
		tabela.AddField("Perecivel", TBtrieveFieldType.FT_INTEGER, 172, 2)
		tabela.AddField("UmKitCirurgico", TBtrieveFieldType.FT_INTEGER, 174, 2)
		tabela.AddField("Valor", TBtrieveFieldType.FT_SINGLE, 176, 4)
		tabela.AddField("ValorSNota", TBtrieveFieldType.FT_SINGLE, 180, 4)
		tabela.AddField("Moeda", TBtrieveFieldType.FT_INTEGER, 184, 2)
		' Dates here are 10-character strings, unlike the 8-character YYYYMMDD dates in the
		' message and survey tables.
		tabela.AddField("DtUltimaCompra", TBtrieveFieldType.FT_STRING, 186, 10)
		tabela.AddField("ValorUltimaCompra", TBtrieveFieldType.FT_SINGLE, 196, 4)
		tabela.AddField("QntUltimaCompra", TBtrieveFieldType.FT_SINGLE, 200, 4)
		tabela.AddField("Similar1", TBtrieveFieldType.FT_INTEGER, 204, 2)
		tabela.AddField("Similar2", TBtrieveFieldType.FT_INTEGER, 206, 2)
		tabela.AddField("Similar3", TBtrieveFieldType.FT_INTEGER, 208, 2)
		tabela.AddField("QntIdeal", TBtrieveFieldType.FT_SINGLE, 210, 4)
		tabela.AddField("DtUltimaVenda", TBtrieveFieldType.FT_STRING, 214, 10)
		tabela.AddField("QntUltimaVenda", TBtrieveFieldType.FT_SINGLE, 224, 4)
		tabela.AddField("Tipo", TBtrieveFieldType.FT_STRING, 228, 20)
		tabela.AddField("UnidadeCobranca", TBtrieveFieldType.FT_STRING, 248, 5)
		tabela.AddField("UnidadeFracao1", TBtrieveFieldType.FT_STRING, 253, 5)
		tabela.AddField("UnidadeFracao2", TBtrieveFieldType.FT_STRING, 258, 5)
		tabela.AddField("UnidadeFracao3", TBtrieveFieldType.FT_STRING, 263, 5)
		tabela.AddField("UnidadeFracao4", TBtrieveFieldType.FT_STRING, 268, 5)
		tabela.AddField("UnidadeFracao5", TBtrieveFieldType.FT_STRING, 273, 5)
		tabela.AddField("QuantidadeFracao1", TBtrieveFieldType.FT_SINGLE, 278, 4)
		tabela.AddField("QuantidadeFracao2", TBtrieveFieldType.FT_SINGLE, 282, 4)
		tabela.AddField("QuantidadeFracao3", TBtrieveFieldType.FT_SINGLE, 286, 4)
		tabela.AddField("QuantidadeFracao4", TBtrieveFieldType.FT_SINGLE, 290, 4)
		tabela.AddField("QuantidadeFracao5", TBtrieveFieldType.FT_SINGLE, 294, 4)
		tabela.AddField("Fornecedor1", TBtrieveFieldType.FT_INTEGER, 298, 2)
		tabela.AddField("Fornecedor2", TBtrieveFieldType.FT_INTEGER, 300, 2)
		tabela.AddField("Fornecedor3", TBtrieveFieldType.FT_INTEGER, 302, 2)
		tabela.AddField("Fornecedor4", TBtrieveFieldType.FT_INTEGER, 304, 2)
		tabela.AddField("Fornecedor5", TBtrieveFieldType.FT_INTEGER, 306, 2)
		' One-character flags such as this one are stored as strings rather than integers.
		tabela.AddField("NaoMostrarProduto", TBtrieveFieldType.FT_STRING, 308, 1)
		tabela.AddField("CodigoBarras", TBtrieveFieldType.FT_STRING, 309, 13)
		tabela.AddField("PercentualRepasse", TBtrieveFieldType.FT_SINGLE, 322, 4)
		tabela.AddField("Local", TBtrieveFieldType.FT_STRING, 326, 20)
		tabela.AddField("CodBrasindice", TBtrieveFieldType.FT_STRING, 346, 15)
		tabela.AddField("AtualizarBrasindice", TBtrieveFieldType.FT_INTEGER, 361, 2)
		tabela.AddField("SomenteBaixaManual", TBtrieveFieldType.FT_STRING, 363, 1)
		tabela.AddField("Consignado", TBtrieveFieldType.FT_STRING, 364, 1)
		tabela.AddField("PertenceTUSS",TBtrieveFieldType.FT_STRING, 365, 1)
		' Reserved space that ends the record at 366 + 59 = 425. A new field can take its bytes
		' from here so the offsets of the other fields and the record length stay the same.
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 366, 59)

		' The second argument is the index number, and the remaining arguments are the key
		' segments in order. Number 0 is the material code.
		tabela.AddIndex("CodMaterial", 0, "CodMaterial")
		tabela.AddIndex("ProdutoEstoque", 1, "ProdutoEstoque")
		tabela.AddIndex("NomeGrupo", 2, "NomeGrupo")
		tabela.AddIndex("CodigoBarras", 3, "CodigoBarras")
		' This is a two-segment key, so records sort by group first and by product name within
		' each group.
		tabela.AddIndex("NomeGrupoProdEst", 4, "NomeGrupo", "ProdutoEstoque")
        tabela.AddIndex("CodBrasindice", 5, "CodBrasindice")

		Return tabela

	End Function

	''' <summary>
	''' Builds the outgoing-message queue record. The fixed part runs to byte 927, and the memo text
	''' starts there.
	''' </summary>
	Public Shared Function ListaEnvioMensagens() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "ListaEnvioMensagens"
		tabela.DefaultFileName = "LSTMSG.dat"

		' The sequence number is the only field here flagged as both unsigned binary and
		' auto-increment. The survey tables set only auto-increment on their keys.
		tabela.AddField("IDSeq", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._UNSIGNED_BINARY Or enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("Tipo", TBtrieveFieldType.FT_STRING, 4, 1)                        '0 = Normal, 1 = Sistema
		tabela.AddField("Status", TBtrieveFieldType.FT_STRING, 5, 1)
		tabela.AddField("ObsStatus", TBtrieveFieldType.FT_STRING, 6, 200)
		' The date is zero-padded and the time uses HH:NN, so plain string order is also
		' chronological order. The composite indexes below depend on that.
		tabela.AddField("DataCriou", TBtrieveFieldType.FT_STRING, 206, 8)           ' 'YYYYMMDD'
		tabela.AddField("HoraCriou", TBtrieveFieldType.FT_STRING, 214, 5)           'HH:NN
		tabela.AddField("Usuario", TBtrieveFieldType.FT_STRING, 219, 8)             'Tipo = N -> Usuário Sistema. Tipo = S Usuário MD
		tabela.AddField("CodigoDono", TBtrieveFieldType.FT_LONG, 227, 4)
		tabela.AddField("TipoCodDono", TBtrieveFieldType.FT_STRING, 231, 1)         'Tipo = S CodDono Usuário, Tipo = D Dono Doctors
		tabela.AddField("DataEnviar", TBtrieveFieldType.FT_STRING, 232, 8)          ' 'YYYYMMDD'
		tabela.AddField("HoraEnviar", TBtrieveFieldType.FT_STRING, 240, 5)          'HH:NN
		tabela.AddField("DataEnviou", TBtrieveFieldType.FT_STRING, 245, 8)          ' 'YYYYMMDD'
		tabela.AddField("HoraEnviou", TBtrieveFieldType.FT_STRING, 253, 5)          'HH:NN
		tabela.AddField("QntEnvios", TBtrieveFieldType.FT_INTEGER, 258, 2)
		tabela.AddField("Urgente", TBtrieveFieldType.FT_STRING, 260, 1)
		tabela.AddField("EnviarDiaUtil", TBtrieveFieldType.FT_STRING, 261, 1)
		tabela.AddField("Remetente", TBtrieveFieldType.FT_STRING, 262, 50)
		' With 255 bytes, all recipients must fit into one fixed-length string.
		tabela.AddField("Destinatarios", TBtrieveFieldType.FT_STRING, 312, 255)
        tabela.AddField("MotivoMensagem", TBtrieveFieldType.FT_INTEGER, 567, 2)  '0 = NãoEspecificado; 1 = Urgente, 2 = Confirmação; 3 = Pendencia; 4 = Erro leitura de mensagem
		tabela.AddField("MetodoEnvio", TBtrieveFieldType.FT_STRING, 569, 50)
		tabela.AddField("Assunto", TBtrieveFieldType.FT_STRING, 619, 50)
		tabela.AddField("Filler1Int", TBtrieveFieldType.FT_LONG, 669, 4)
		tabela.AddField("Filler2Int", TBtrieveFieldType.FT_LONG, 673, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 677, 250)
		' The memo is declared last, right after the 250-byte Filler, so its offset equals the
		' size of the fixed part: 677 + 250 = 927.
		tabela.AddField("Mensagem", TBtrieveFieldType.FT_MEMO, 927, 50000)

		tabela.AddIndex("IDSeq", 0, "IDSeq")
		' The leading Tipo segment splits normal messages from system messages. Within each type,
		' records then sort by status and by creation date and time.
		tabela.AddIndex("Tipo+Status+DataCriou+HoraCriou", 1, "Tipo", "Status", "DataCriou", "HoraCriou")
		tabela.AddIndex("Tipo+Motivo+Status+DataCriou+HoraCriou", 2, "Tipo", "MotivoMensagem", "Status", "DataCriou", "HoraCriou")
		tabela.AddIndex("Tipo+DataCriou+HoraCriou", 3, "Tipo", "DataCriou", "HoraCriou")
		tabela.AddIndex("Tipo+DataEnviou+HoraEnviou", 4, "Tipo", "DataEnviou", "HoraEnviou")
		tabela.AddIndex("DataCriou+Remetente", 5, "DataCriou", "Remetente")
		tabela.AddIndex("Remetente+DataCriou", 6, "Remetente", "DataCriou")

		' The label says DtCriou, but the third segment is the DataCriou field. Segments must use
		' field names exactly as they were added.
		tabela.AddIndex("CodigoDono+Remetente+DtCriou", 7, "CodigoDono", "Remetente", "DataCriou")
		tabela.AddIndex("Usuario+DtCriou", 8, "Usuario", "DataCriou")

		Return tabela

	End Function

	' The survey tables (cmdEnvioPesquisa, cmdAgendaMedica): fields as their ORMs name them.
	Public Shared Function Pesquisa() As BtrvTableDef

		' Builds one survey sent to a patient. The fixed part ends at 803, and the message memo
		' follows it.
		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "Pesquisa"
		tabela.DefaultFileName = "PESQUISA.DAT"

		' Unlike IDSeq in the message table, this key carries the auto-increment flag without the
		' unsigned-binary flag.
		tabela.AddField("CodPesquisa", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("CodPaciente", TBtrieveFieldType.FT_LONG, 4, 4)
		tabela.AddField("CodModeloPesquisa", TBtrieveFieldType.FT_LONG, 8, 4)
		tabela.AddField("CodMedico", TBtrieveFieldType.FT_LONG, 12, 4)
		tabela.AddField("CodAtendimento", TBtrieveFieldType.FT_LONG, 16, 4)
		' The 13 characters are an 8-character date followed by a 5-character HH:NN time, for
		' example 2 + 4 + 2 + 5 = 13.
		tabela.AddField("DataHora", TBtrieveFieldType.FT_STRING, 20, 13)            ' 'YYYYMMDDHH:NN'
		tabela.AddField("Status", TBtrieveFieldType.FT_STRING, 33, 1)
		tabela.AddField("ObsStatus", TBtrieveFieldType.FT_STRING, 34, 200)
		tabela.AddField("DataHoraResposta", TBtrieveFieldType.FT_STRING, 234, 13)
		tabela.AddField("DataHoraAgendamento", TBtrieveFieldType.FT_STRING, 247, 13)
		tabela.AddField("NomeAgenda", TBtrieveFieldType.FT_STRING, 260, 8)
		tabela.AddField("Codigoagendamento", TBtrieveFieldType.FT_LONG, 268, 4)
		tabela.AddField("DataEnviar", TBtrieveFieldType.FT_STRING, 272, 8)           ' 'YYYYMMDD'
		tabela.AddField("TiposEnvios", TBtrieveFieldType.FT_STRING, 280, 10)
		' The phone numbers for sending are kept together in one 255-byte string rather than in
		' separate fields.
		tabela.AddField("FonesEnvio", TBtrieveFieldType.FT_STRING, 290, 255)
		tabela.AddField("FillerInt1", TBtrieveFieldType.FT_INTEGER, 545, 2)
		tabela.AddField("FillerInt2", TBtrieveFieldType.FT_INTEGER, 547, 2)
		tabela.AddField("FillerInt3", TBtrieveFieldType.FT_LONG, 549, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 553, 250)
		tabela.AddField("Mensagem", TBtrieveFieldType.FT_MEMO, 803, 50000)

		tabela.AddIndex("CodPesquisa", 0, "CodPesquisa")
		' This index ties a survey to a schedule entry by using the schedule name plus the
		' appointment code as its key.
		tabela.AddIndex("NomeAgenda+Codigoagendamento", 1, "NomeAgenda", "Codigoagendamento")
		' Lists a patient's surveys in date-time order, because DataHora uses the sortable
		' YYYYMMDDHH:NN text.
		tabela.AddIndex("CodPaciente+DataHora", 2, "CodPaciente", "DataHora")

		Return tabela

	End Function

	''' <summary>
	''' Builds one answer record. The short answer takes 255 bytes at offset 29, and the long answer
	''' is a memo at 542.
	''' </summary>
	Public Shared Function PesquisaResposta() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "PesquisaResposta"
		tabela.DefaultFileName = "PESQRESP.DAT"

		tabela.AddField("CodPesquisaResposta", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("CodPesquisa", TBtrieveFieldType.FT_LONG, 4, 4)
		tabela.AddField("CodPesquisaItem", TBtrieveFieldType.FT_LONG, 8, 4)
		tabela.AddField("CodPaciente", TBtrieveFieldType.FT_LONG, 12, 4)
		' Uses the same 13-character date-time format as DataHora in the survey record.
		tabela.AddField("DataHoraResposta", TBtrieveFieldType.FT_STRING, 16, 13)    ' 'YYYYMMDDHH:NN'
		tabela.AddField("Resposta", TBtrieveFieldType.FT_STRING, 29, 255)
		tabela.AddField("FillerInt1", TBtrieveFieldType.FT_INTEGER, 284, 2)
		tabela.AddField("FillerInt2", TBtrieveFieldType.FT_INTEGER, 286, 2)
		tabela.AddField("FillerInt3", TBtrieveFieldType.FT_LONG, 288, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 292, 250)
		tabela.AddField("RespostaLonga", TBtrieveFieldType.FT_MEMO, 542, 50000)

		tabela.AddIndex("CodPesquisaResposta", 0, "CodPesquisaResposta")
		' Key 1 groups the answers of a survey by question, using the survey code plus the item
		' code.
		tabela.AddIndex("CodPesquisa+CodPesquisaItem", 1, "CodPesquisa", "CodPesquisaItem")

		Return tabela

	End Function

	''' <summary>
	''' Builds the survey template header, a 365-byte record that has no memo. It is indexed by code
	''' and by template name.
	''' </summary>
	Public Shared Function ModeloPesquisa() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "ModeloPesquisa"
		tabela.DefaultFileName = "MODPESQ.DAT"

		' The templates referenced by CodModeloPesquisa in the survey and item records come from
		' this auto-increment key.
		tabela.AddField("CodModeloPesquisa", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("NomeModelo", TBtrieveFieldType.FT_STRING, 4, 100)
		tabela.AddField("Status", TBtrieveFieldType.FT_STRING, 104, 1)
		tabela.AddField("TipoModelo", TBtrieveFieldType.FT_INTEGER, 105, 2)
		tabela.AddField("FillerInt1", TBtrieveFieldType.FT_INTEGER, 107, 2)
		tabela.AddField("FillerInt2", TBtrieveFieldType.FT_INTEGER, 109, 2)
		tabela.AddField("FillerInt3", TBtrieveFieldType.FT_LONG, 111, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 115, 250)

		tabela.AddIndex("CodModeloPesquisa", 0, "CodModeloPesquisa")
		tabela.AddIndex("NomeModelo", 1, "NomeModelo")

		Return tabela

	End Function

	''' <summary>
	''' Builds one question of a template. The record is 880 bytes, the last field being Filler at
	''' 630 with 250 bytes.
	''' </summary>
	Public Shared Function ModeloPesquisaItem() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "ModeloPesquisaItem"
		tabela.DefaultFileName = "MODPESQI.DAT"

		tabela.AddField("CodItemPesquisa", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("CodModeloPesquisa", TBtrieveFieldType.FT_LONG, 4, 4)
		tabela.AddField("DescPergunta", TBtrieveFieldType.FT_STRING, 8, 255)
		tabela.AddField("PerguntaSimplificada", TBtrieveFieldType.FT_STRING, 263, 100)
		tabela.AddField("Tipo", TBtrieveFieldType.FT_INTEGER, 363, 2)
		tabela.AddField("RespostaObrigatoria", TBtrieveFieldType.FT_STRING, 365, 1)
		' All answer options share one 255-byte string, so their total length is capped by that
		' size.
		tabela.AddField("ListaOpcoes", TBtrieveFieldType.FT_STRING, 366, 255)
		tabela.AddField("Status", TBtrieveFieldType.FT_STRING, 621, 1)
		tabela.AddField("FillerInt1", TBtrieveFieldType.FT_INTEGER, 622, 2)
		tabela.AddField("FillerInt2", TBtrieveFieldType.FT_INTEGER, 624, 2)
		tabela.AddField("FillerInt3", TBtrieveFieldType.FT_LONG, 626, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 630, 250)

		tabela.AddIndex("CodItemPesquisa", 0, "CodItemPesquisa")
		' Returns a template's questions in item-code order, because CodModeloPesquisa leads the
		' key.
		tabela.AddIndex("CodModeloPesquisa+CodItemPesquisa", 1, "CodModeloPesquisa", "CodItemPesquisa")

		Return tabela

	End Function

	''' <summary>
	''' Builds the per-appointment-type rule that chooses which template to send, how many days
	''' later and through which channels. The record is 333 bytes.
	''' </summary>
	Public Shared Function PesquisaTipoAtend() As BtrvTableDef

		Dim tabela As New BtrvTableDef

		tabela.DefaultTableName = "PesquisaTipoAtend"
		tabela.DefaultFileName = "PESQTPAT.DAT"

		tabela.AddField("CodPesquisaTpAtend", TBtrieveFieldType.FT_LONG, 0, 4, enumFlagsCampoTableDef._AUTO_INCREMENT, 0)
		tabela.AddField("CodTipoAtendimento", TBtrieveFieldType.FT_LONG, 4, 4)
		tabela.AddField("TipoAtendimento", TBtrieveFieldType.FT_STRING, 8, 50)
		' Holds the day count as a 2-byte integer, which limits the values it can store.
		tabela.AddField("DiasApos", TBtrieveFieldType.FT_INTEGER, 58, 2)
		tabela.AddField("ModeloEnviar", TBtrieveFieldType.FT_LONG, 60, 4)
		' There are three one-character flags, one each for SMS, ZAP and EMAIL, so each channel
		' can be switched on or off on its own.
		tabela.AddField("EnviarPesquisaSMS", TBtrieveFieldType.FT_STRING, 64, 1)
		tabela.AddField("EnviarPesquisaZAP", TBtrieveFieldType.FT_STRING, 65, 1)
		tabela.AddField("EnviarPesquisaEMAIL", TBtrieveFieldType.FT_STRING, 66, 1)
		tabela.AddField("NomeAgenda", TBtrieveFieldType.FT_STRING, 67, 8)
		tabela.AddField("FillerInt1", TBtrieveFieldType.FT_INTEGER, 75, 2)
		tabela.AddField("FillerInt2", TBtrieveFieldType.FT_INTEGER, 77, 2)
		tabela.AddField("FillerInt3", TBtrieveFieldType.FT_LONG, 79, 4)
		tabela.AddField("Filler", TBtrieveFieldType.FT_STRING, 83, 250)

		tabela.AddIndex("CodPesquisaTpAtend", 0, "CodPesquisaTpAtend")
		' Looks up the rule for a schedule and appointment type, with the schedule name as the
		' leading key segment.
		tabela.AddIndex("NomeAgenda+CodTipoAtendimento", 1, "NomeAgenda", "CodTipoAtendimento")

		Return tabela

	End Function

End Class
