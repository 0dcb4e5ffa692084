' Each shared function builds and returns a new BtrvTableDef that describes the fixed-length
' record of one data file. It sets the default table name and file name, then lists fields with
' their type, absolute starting byte offset and byte length, and then numbered indexes that name
' one or more of those fields as key segments. The functions share no state, and each call creates
' its own definition, so a caller can change the result without affecting other callers. In most
' tables each field starts where the previous one ends. Changing a field's length therefore shifts
' every later offset in that table.
Imports PribeVio

Partial Public Class TabelasDoctors
  ''' <summary>
  ''' Builds the BOLETOS layout for BOLETO.DAT. The fields run back to back from byte 0 to the
  ''' trailing Filler at 620 with length 38, so the described record ends at byte 658. A new field
  ''' placed before Filler has to take its bytes from Filler to keep that end point.
  ''' </summary>
  Public Shared Function Boletos() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "BOLETOS"
      .DefaultFileName = "BOLETO.DAT"
      ' AddField takes the name, the type, an absolute offset and a length. CodigoInterno at 20
      ' follows the 20-byte CodigoBanco because 0+20=20.
      .AddField("CodigoBanco", TBtrieveFieldType.tBtrString, 0, 20)
      .AddField("CodigoInterno", TBtrieveFieldType.tBtrString, 20, 20)
      ' Fields of type tBtrDate take 8 bytes each. DtEmissao, DtVencimento and DtPagamento sit at
      ' 40, 48 and 56, and Impresso starts at 64.
      .AddField("DtEmissao", TBtrieveFieldType.tBtrDate, 40, 8)
      .AddField("DtVencimento", TBtrieveFieldType.tBtrDate, 48, 8)
      .AddField("DtPagamento", TBtrieveFieldType.tBtrDate, 56, 8)
      .AddField("Impresso", TBtrieveFieldType.tBtrString, 64, 1)
      ' Currency fields are 4 bytes wide, so ValorPago follows Valor at 65+4=69.
      .AddField("Valor", TBtrieveFieldType.tBtrCurrency, 65, 4)
      .AddField("ValorPago", TBtrieveFieldType.tBtrCurrency, 69, 4)
      .AddField("Tipo", TBtrieveFieldType.tBtrString, 73, 1)
      ' Referencia is the widest field in this layout. It starts at 74 and is 255 bytes long, so
      ' CodigoCliente starts at 74+255=329.
      .AddField("Referencia", TBtrieveFieldType.tBtrString, 74, 255)
      .AddField("CodigoCliente", TBtrieveFieldType.tBtrLongInteger, 329, 4)
      .AddField("NomeCliente", TBtrieveFieldType.tBtrString, 333, 50)
      .AddField("Endereco", TBtrieveFieldType.tBtrString, 383, 80)
      .AddField("Cidade", TBtrieveFieldType.tBtrString, 463, 20)
      .AddField("Estado", TBtrieveFieldType.tBtrString, 483, 2)
      .AddField("CEP", TBtrieveFieldType.tBtrString, 485, 8)
      .AddField("CGC_CPF", TBtrieveFieldType.tBtrString, 493, 14)
      .AddField("Revenda", TBtrieveFieldType.tBtrString, 507, 50)
      .AddField("TipoEndereco", TBtrieveFieldType.tBtrString, 557, 1)
      .AddField("Banco", TBtrieveFieldType.tBtrInteger, 558, 2)
      .AddField("Comissao", TBtrieveFieldType.tBtrCurrency, 560, 4)
      .AddField("BoletoCancelado", TBtrieveFieldType.tBtrInteger, 564, 2)
      .AddField("BoletoExportado", TBtrieveFieldType.tBtrInteger, 566, 2)
      .AddField("CodigoRevenda", TBtrieveFieldType.tBtrLongInteger, 568, 4)
      .AddField("CodCabDesp", TBtrieveFieldType.tBtrLongInteger, 572, 4)
      .AddField("CodNF", TBtrieveFieldType.tBtrLongInteger, 576, 4)
      .AddField("AvisaBaixa", TBtrieveFieldType.tBtrInteger, 580, 2)
      .AddField("DataAcessoWeb", TBtrieveFieldType.tBtrDate, 582, 8)
      .AddField("DataEmailLembrete", TBtrieveFieldType.tBtrDate, 590, 8)
      .AddField("IgnoraCobranca", TBtrieveFieldType.tBtrInteger, 598, 2)
      .AddField("TipoEnvio", TBtrieveFieldType.tBtrString, 600, 20)
      .AddField("Filler", TBtrieveFieldType.tBtrString, 620, 38)

      ' The index numbers run from 0 to 10 without gaps, and each index has a single segment named
      ' after its field. Later fields such as CodNF, DataAcessoWeb or TipoEnvio get no index here.
      .AddIndex("CodigoBanco", 0, "CodigoBanco")
      .AddIndex("CodigoInterno", 1, "CodigoInterno")
      .AddIndex("DtEmissao", 2, "DtEmissao")
      .AddIndex("DtVencimento", 3, "DtVencimento")
      .AddIndex("DtPagamento", 4, "DtPagamento")
      .AddIndex("Impresso", 5, "Impresso")
      .AddIndex("CodigoCliente", 6, "CodigoCliente")
      .AddIndex("NomeCliente", 7, "NomeCliente")
      .AddIndex("Revenda", 8, "Revenda")
      .AddIndex("CodigoRevenda", 9, "CodigoRevenda")
      .AddIndex("CodCabDesp", 10, "CodCabDesp")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the LICENCA layout, whose fields end at byte 276 with Filer. Data is declared as
  ''' tBtrBtrieveDate in 4 bytes, not as an 8-byte tBtrDate, and Hora is a 4-byte tBtrTime. Together
  ''' they fill bytes 0 to 7, so Usuario starts at 8.
  ''' </summary>
  Public Shared Function Licenca() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "LICENCA"
      .DefaultFileName = "LICENCA.DAT"

      .AddField("Data", TBtrieveFieldType.tBtrBtrieveDate, 0, 4)
      .AddField("Hora", TBtrieveFieldType.tBtrTime, 4, 4)
      .AddField("Usuario", TBtrieveFieldType.tBtrString, 8, 8)
      .AddField("Tipo", TBtrieveFieldType.tBtrString, 16, 1)
      .AddField("Cliente", TBtrieveFieldType.tBtrLongInteger, 17, 4)
      .AddField("NumeroSerie", TBtrieveFieldType.tBtrString, 21, 20)
      .AddField("Chave", TBtrieveFieldType.tBtrString, 41, 22)
      .AddField("NumeroSerieAntigo", TBtrieveFieldType.tBtrString, 63, 20)
      .AddField("NumeroSerieNovo", TBtrieveFieldType.tBtrString, 83, 20)
      .AddField("LicencasAntigo", TBtrieveFieldType.tBtrLongInteger, 103, 4)
      .AddField("LicencasNovo", TBtrieveFieldType.tBtrLongInteger, 107, 4)
      .AddField("VersaoAntigo", TBtrieveFieldType.tBtrString, 111, 5)
      .AddField("VersaoNovo", TBtrieveFieldType.tBtrString, 116, 5)
      .AddField("ModeloProteq", TBtrieveFieldType.tBtrString, 121, 1)
      .AddField("BufferProteq", TBtrieveFieldType.tBtrString, 122, 50)
      .AddField("NomeCliente", TBtrieveFieldType.tBtrString, 172, 50)
      .AddField("Revenda", TBtrieveFieldType.tBtrString, 222, 30)
      .AddField("CodCabDesp", TBtrieveFieldType.tBtrLongInteger, 252, 4)
      .AddField("CodRevenda", TBtrieveFieldType.tBtrLongInteger, 256, 4)
      .AddField("Filer", TBtrieveFieldType.tBtrString, 260, 16)

      .AddIndex("Data", 0, "Data")
      ' The order of the names sets the key order. Under index 1, all records for one Cliente are
      ' adjacent and sorted by Data. TipoData and NumeroSerieData follow the same pattern, with
      ' Data as the second segment.
      .AddIndex("ClienteData", 1, "Cliente", "Data")
      .AddIndex("TipoData", 2, "Tipo", "Data")
      .AddIndex("Chave", 3, "Chave")
      .AddIndex("NumeroSerieData", 4, "NumeroSerie", "Data")
      .AddIndex("CodCabDesp", 5, "CodCabDesp")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the DESPESA layout in DESPESAS.DAT. The fields end at byte 138, with Filler at 116 for
  ''' 22 bytes. The 2-byte tBtrInteger fields, CodDespesa, Medico, Convenio and CampoAux, make the
  ''' offsets odd at points. For example, Quantidade starts at 15+20=35.
  ''' </summary>
  Public Shared Function Despesas() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "DESPESA"
      .DefaultFileName = "DESPESAS.DAT"

      .AddField("CodPaciente", TBtrieveFieldType.tBtrLongInteger, 0, 4)
      .AddField("DataConsulta", TBtrieveFieldType.tBtrDate, 4, 8)
      .AddField("TipoDespesa", TBtrieveFieldType.tBtrString, 12, 1)
      .AddField("CodDespesa", TBtrieveFieldType.tBtrInteger, 13, 2)
      .AddField("CodigoSup", TBtrieveFieldType.tBtrString, 15, 20)
      .AddField("Quantidade", TBtrieveFieldType.tBtrCurrency, 35, 4)
      .AddField("ValorUnitario", TBtrieveFieldType.tBtrCurrency, 39, 4)
      .AddField("Valor", TBtrieveFieldType.tBtrCurrency, 43, 4)
      .AddField("Medico", TBtrieveFieldType.tBtrInteger, 47, 2)
      .AddField("ValorCH", TBtrieveFieldType.tBtrCurrency, 49, 4)
      .AddField("Convenio", TBtrieveFieldType.tBtrInteger, 53, 2)
      .AddField("CodigoStr", TBtrieveFieldType.tBtrString, 55, 6)
      .AddField("CampoAux", TBtrieveFieldType.tBtrInteger, 61, 2)
      .AddField("Grupo", TBtrieveFieldType.tBtrString, 63, 20)
      .AddField("Status", TBtrieveFieldType.tBtrString, 83, 1)
      .AddField("DataFaturamento", TBtrieveFieldType.tBtrString, 84, 8)
      .AddField("CodCabDesp", TBtrieveFieldType.tBtrLongInteger, 92, 4)
      .AddField("ValorPago", TBtrieveFieldType.tBtrCurrency, 96, 4)
      .AddField("DtRepasse", TBtrieveFieldType.tBtrDate, 100, 8)
      .AddField("CodUnicoDespesas", TBtrieveFieldType.tBtrLongInteger, 108, 4)
      .AddField("ValorOriginal", TBtrieveFieldType.tBtrCurrency, 112, 4)
      .AddField("Filler", TBtrieveFieldType.tBtrString, 116, 22)
      ' Index 0 has four segments. Expense lines sort by patient first, then by consultation date,
      ' then by expense code and then by expense type.
      .AddIndex("CodPacDtConsCodDespTipoDesp", 0, "CodPaciente", "DataConsulta", "CodDespesa", "TipoDespesa")
      .AddIndex("DataConsultaTipoDespesa", 1, "DataConsulta", "TipoDespesa")
      .AddIndex("CodPaciente", 2, "DataConsulta")
      ' CodCabDesp is also declared and indexed in the BOLETOS, LICENCA and CABDESP layouts in
      ' this file. Here it is key number 3.
      .AddIndex("CodCabDesp", 3, "CodCabDesp")
      .AddIndex("CodUnicoDespesas", 4, "CodUnicoDespesas")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the CABDESP layout, whose fields end at byte 267 with Valor4 at 263. Pagamento1 through
  ''' Pagamento3 each pair an 8-byte date with a 4-byte currency value, so each pair takes 12 bytes.
  ''' For example, 46+8=54 for Valor1 and 54+4=58 for Pagamento2.
  ''' </summary>
  Public Shared Function CabDesp() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "CABDESP"
      .DefaultFileName = "CABDESP.DAT"

      .AddField("CodPaciente", TBtrieveFieldType.tBtrLongInteger, 0, 4)
      .AddField("DataConsulta", TBtrieveFieldType.tBtrDate, 4, 8)
      .AddField("AutorizacaoConvenio", TBtrieveFieldType.tBtrString, 12, 20)
      .AddField("TotalServicos", TBtrieveFieldType.tBtrCurrency, 32, 4)
      ' Valor is declared as a 2-byte tBtrInteger between two currency fields. ValorTotal
      ' therefore starts at 36+2=38.
      .AddField("Valor", TBtrieveFieldType.tBtrInteger, 36, 2)
      .AddField("ValorTotal", TBtrieveFieldType.tBtrCurrency, 38, 4)
      .AddField("ValorPago", TBtrieveFieldType.tBtrCurrency, 42, 4)
      .AddField("Pagamento1", TBtrieveFieldType.tBtrDate, 46, 8)
      .AddField("Valor1", TBtrieveFieldType.tBtrCurrency, 54, 4)
      .AddField("Pagamento2", TBtrieveFieldType.tBtrDate, 58, 8)
      .AddField("Valor2", TBtrieveFieldType.tBtrCurrency, 66, 4)
      .AddField("Pagamento3", TBtrieveFieldType.tBtrDate, 70, 8)
      .AddField("Valor3", TBtrieveFieldType.tBtrCurrency, 78, 4)
      .AddField("CRMMedicoSolicitante", TBtrieveFieldType.tBtrLongInteger, 82, 4)
      .AddField("TotalCH", TBtrieveFieldType.tBtrInteger, 86, 2)
      .AddField("TotalProcedimentos", TBtrieveFieldType.tBtrCurrency, 88, 4)
      .AddField("TotalMateriais", TBtrieveFieldType.tBtrCurrency, 92, 4)
      .AddField("TotalTaxas", TBtrieveFieldType.tBtrCurrency, 96, 4)
      .AddField("Executado", TBtrieveFieldType.tBtrInteger, 100, 2)
      .AddField("ValorDescontoRepasse", TBtrieveFieldType.tBtrCurrency, 102, 4)
      .AddField("EstoqueJaBaixado", TBtrieveFieldType.tBtrInteger, 106, 2)
      .AddField("CodMedico", TBtrieveFieldType.tBtrInteger, 108, 2)
      .AddField("TemObs", TBtrieveFieldType.tBtrInteger, 110, 2)
      .AddField("ParcelaDespesas", TBtrieveFieldType.tBtrInteger, 112, 2)
      .AddField("TotalOutros", TBtrieveFieldType.tBtrCurrency, 114, 4)
      .AddField("Convenio", TBtrieveFieldType.tBtrInteger, 118, 2)
      .AddField("CodObsGeral", TBtrieveFieldType.tBtrLongInteger, 120, 4)
      .AddField("UFCRMSolicitante", TBtrieveFieldType.tBtrString, 124, 2)
      .AddField("DespesaExportada", TBtrieveFieldType.tBtrString, 126, 1)
      .AddField("Urgencia", TBtrieveFieldType.tBtrString, 127, 1)
      .AddField("PercentualMedicoHosp", TBtrieveFieldType.tBtrInteger, 128, 2)
      .AddField("Status", TBtrieveFieldType.tBtrString, 130, 1)
      ' This Filler sits in the middle of the record rather than at the end. It holds bytes 131
      ' and 132, so DiaHorarioEspecial starts at 133.
      .AddField("Filler", TBtrieveFieldType.tBtrString, 131, 2)
      .AddField("DiaHorarioEspecial", TBtrieveFieldType.tBtrString, 133, 1)
      .AddField("CodCabDesp", TBtrieveFieldType.tBtrLongInteger, 134, 4)
      .AddField("Guia", TBtrieveFieldType.tBtrString, 138, 20)
      .AddField("CodLote", TBtrieveFieldType.tBtrLongInteger, 158, 4)
      .AddField("CID1", TBtrieveFieldType.tBtrString, 162, 7)
      .AddField("CID2", TBtrieveFieldType.tBtrString, 169, 7)
      .AddField("CID3", TBtrieveFieldType.tBtrString, 176, 7)
      .AddField("ValorHospital", TBtrieveFieldType.tBtrCurrency, 183, 4)
      .AddField("ValorRepasse", TBtrieveFieldType.tBtrCurrency, 187, 4)
      .AddField("UsrInsercao", TBtrieveFieldType.tBtrString, 191, 8)
      .AddField("UsrAlteracao", TBtrieveFieldType.tBtrString, 199, 8)
      .AddField("GrupoUsrInsercao", TBtrieveFieldType.tBtrString, 207, 8)
      .AddField("ValorDesconto", TBtrieveFieldType.tBtrCurrency, 215, 4)
      .AddField("InfoRepasse", TBtrieveFieldType.tBtrString, 219, 16)
      .AddField("InfoFaturamento", TBtrieveFieldType.tBtrString, 235, 16)
      .AddField("CodCentroReceita", TBtrieveFieldType.tBtrLongInteger, 251, 4)
      .AddField("Pagamento4", TBtrieveFieldType.tBtrString, 255, 8)
      .AddField("Valor4", TBtrieveFieldType.tBtrCurrency, 263, 4)

      ' Index 0 groups a patient's records by consultation date. Indexes 4 and 5 are both
      ' two-segment keys that end in Guia: the first is ordered by CodLote, and the one named
      ' Convenio is ordered by Convenio.
      .AddIndex("CodPacienteDataConsulta", 0, "CodPaciente", "DataConsulta")
      .AddIndex("DataConsulta", 1, "DataConsulta")
      .AddIndex("CodCabDesp", 2, "CodCabDesp")
      .AddIndex("CodLote", 3, "CodLote")
      .AddIndex("CodLoteGuia", 4, "CodLote", "Guia")
      .AddIndex("Convenio", 5, "Convenio", "Guia")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds TABELAAMB, which is stored in TABELA.DAT. CodProcedimento is the only field in this
  ''' file that gets a flag argument, tBtrRepeatingDups. It is also the single segment of index 0.
  ''' </summary>
  Public Shared Function TabelaAMB() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "TABELAAMB"
      .DefaultFileName = "TABELA.DAT"

      .AddField("CodProcedimento", TBtrieveFieldType.tBtrInteger, 0, 2, enumFlagsCampoTableDef.tBtrRepeatingDups)
      .AddField("Procedimento", TBtrieveFieldType.tBtrString, 2, 120)
      .AddField("CodTabela", TBtrieveFieldType.tBtrString, 122, 11)
      .AddField("Filme", TBtrieveFieldType.tBtrCurrency, 133, 4)
      .AddField("CustosOperacionais", TBtrieveFieldType.tBtrInteger, 137, 2)
      .AddField("NumCh", TBtrieveFieldType.tBtrInteger, 139, 2)
      .AddField("TemLaudo", TBtrieveFieldType.tBtrInteger, 141, 2)
      .AddField("OutrosCustos", TBtrieveFieldType.tBtrInteger, 143, 2)
      .AddField("Tipo", TBtrieveFieldType.tBtrString, 145, 1)
      .AddField("CustoParticular", TBtrieveFieldType.tBtrCurrency, 146, 4)
      .AddField("ValorParticular", TBtrieveFieldType.tBtrCurrency, 150, 4)
      .AddField("Honorarios", TBtrieveFieldType.tBtrCurrency, 154, 4)
      .AddField("Auxiliar", TBtrieveFieldType.tBtrCurrency, 158, 4)
      .AddField("Anestesia", TBtrieveFieldType.tBtrCurrency, 162, 4)
      .AddField("Materiais", TBtrieveFieldType.tBtrCurrency, 166, 4)
      .AddField("Taxas", TBtrieveFieldType.tBtrCurrency, 170, 4)
      .AddField("Outros", TBtrieveFieldType.tBtrCurrency, 174, 4)
      .AddField("TempoRealizacao", TBtrieveFieldType.tBtrInteger, 178, 2)
      .AddField("TipoAtendimento", TBtrieveFieldType.tBtrInteger, 180, 2)
      .AddField("Pacote", TBtrieveFieldType.tBtrString, 182, 1)
      .AddField("Versao", TBtrieveFieldType.tBtrInteger, 183, 2)
      ' Filler covers bytes 185 and 186, but the next field starts at 229, so no field describes
      ' bytes 187 through 228. From here on, the offsets cannot be worked out by adding the
      ' earlier lengths. Each one has to be read as written.
      .AddField("Filler", TBtrieveFieldType.tBtrString, 185, 2)
      .AddField("CodCentroReceita", TBtrieveFieldType.tBtrLongInteger, 229, 4)
      .AddField("Auxiliares", TBtrieveFieldType.tBtrInteger, 233, 2)
      .AddField("Grupo", TBtrieveFieldType.tBtrString, 235, 10)
      ' Porte starts at 245 and is 2 bytes long, so the described fields of this table end at byte
      ' 247.
      .AddField("Porte", TBtrieveFieldType.tBtrInteger, 245, 2)

      .AddIndex("CodProcedimento", 0, "CodProcedimento")
      .AddIndex("Procedimento", 1, "Procedimento")
      .AddIndex("CodTabela", 2, "CodTabela")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the PRECO layout in PRECOS.DAT, with fields ending at byte 46. The 30-byte Codigo sits
  ''' between the two currency values, which puts Valor2 at 12+30=42.
  ''' </summary>
  Public Shared Function Precos() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "PRECO"
      .DefaultFileName = "PRECOS.DAT"
      .AddField("CodTabelaPrecos", TBtrieveFieldType.tBtrLongInteger, 0, 4)
      .AddField("CodExame", TBtrieveFieldType.tBtrLongInteger, 4, 4)
      .AddField("Valor1", TBtrieveFieldType.tBtrCurrency, 8, 4)
      .AddField("Codigo", TBtrieveFieldType.tBtrString, 12, 30)
      .AddField("Valor2", TBtrieveFieldType.tBtrCurrency, 42, 4)
      ' Each price row is keyed by both an exam and a price table. Index 0 puts CodExame first, so
      ' the rows for one exam across all price tables are adjacent. Index 1 does the same for the
      ' text Codigo, and index 2 gathers every row of one price table.
      .AddIndex("CodExame", 0, "CodExame", "CodTabelaPrecos")
      .AddIndex("CodigoCodTabelaPrecos", 1, "Codigo", "CodTabelaPrecos")
      .AddIndex("CodTabelaPrecos", 2, "CodTabelaPrecos")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the NFSAIDA layout, whose fields end at byte 462. The record has no trailing string
  ''' filler. Instead, its last two fields, FilerValor1 and FilerValor2, are 4-byte currency slots.
  ''' </summary>
  Public Shared Function NFSaida() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "NFSAIDA"
      .DefaultFileName = "NFSAIDA.DAT"

      .AddField("Codigo", TBtrieveFieldType.tBtrLongInteger, 0, 4)
      .AddField("CodPacienteConvenio", TBtrieveFieldType.tBtrLongInteger, 4, 4)
      .AddField("Tipo", TBtrieveFieldType.tBtrInteger, 8, 2)
      .AddField("CodLote", TBtrieveFieldType.tBtrLongInteger, 10, 4)
      .AddField("CodCabDespInternacao", TBtrieveFieldType.tBtrLongInteger, 14, 4)
      .AddField("Internado", TBtrieveFieldType.tBtrInteger, 18, 2)
      .AddField("Nome", TBtrieveFieldType.tBtrString, 20, 60)
      .AddField("CNPJCPF", TBtrieveFieldType.tBtrString, 80, 14)
      .AddField("InscricaoMunicipal", TBtrieveFieldType.tBtrString, 94, 20)
      .AddField("InscricaoEstadual", TBtrieveFieldType.tBtrString, 114, 20)
      .AddField("Endereco", TBtrieveFieldType.tBtrString, 134, 80)
      .AddField("Numero", TBtrieveFieldType.tBtrLongInteger, 214, 4)
      .AddField("Complemento", TBtrieveFieldType.tBtrString, 218, 40)
      .AddField("Bairro", TBtrieveFieldType.tBtrString, 258, 40)
      .AddField("CEP", TBtrieveFieldType.tBtrString, 298, 8)
      .AddField("CodMunicipio", TBtrieveFieldType.tBtrLongInteger, 306, 4)
      .AddField("Cidade", TBtrieveFieldType.tBtrString, 310, 40)
      .AddField("Estado", TBtrieveFieldType.tBtrString, 350, 2)
      .AddField("DataEmissao", TBtrieveFieldType.tBtrDate, 352, 8)
      .AddField("CodMunicipioServico", TBtrieveFieldType.tBtrLongInteger, 360, 4)
      .AddField("CidadeServico", TBtrieveFieldType.tBtrString, 364, 40)
      .AddField("EstadoServico", TBtrieveFieldType.tBtrString, 404, 2)
      .AddField("CodObsGeral", TBtrieveFieldType.tBtrLongInteger, 406, 4)
      ' Ten 4-byte currency fields, from ValorServico through CSLL, run back to back from byte
      ' 410. They end at 410+10*4=450, which is where NumeroNF starts.
      .AddField("ValorServico", TBtrieveFieldType.tBtrCurrency, 410, 4)
      .AddField("Desconto", TBtrieveFieldType.tBtrCurrency, 414, 4)
      .AddField("ValorNota", TBtrieveFieldType.tBtrCurrency, 418, 4)
      .AddField("BaseCalculo", TBtrieveFieldType.tBtrCurrency, 422, 4)
      .AddField("Deducoes", TBtrieveFieldType.tBtrCurrency, 426, 4)
      .AddField("PIS", TBtrieveFieldType.tBtrCurrency, 430, 4)
      .AddField("COFINS", TBtrieveFieldType.tBtrCurrency, 434, 4)
      .AddField("INSS", TBtrieveFieldType.tBtrCurrency, 438, 4)
      .AddField("IR", TBtrieveFieldType.tBtrCurrency, 442, 4)
      .AddField("CSLL", TBtrieveFieldType.tBtrCurrency, 446, 4)
      .AddField("NumeroNF", TBtrieveFieldType.tBtrLongInteger, 450, 4)
      .AddField("FilerValor1", TBtrieveFieldType.tBtrCurrency, 454, 4)
      .AddField("FilerValor2", TBtrieveFieldType.tBtrCurrency, 458, 4)

      ' Only three single-segment indexes are defined: Codigo, CodPacienteConvenio and CodLote.
      ' NumeroNF, DataEmissao and Nome have no key here.
      .AddIndex("Codigo", 0, "Codigo")
      .AddIndex("CodPacienteConvenio", 1, "CodPacienteConvenio")
      .AddIndex("CodLote", 2, "CodLote")
    End With

    Return ReturnTable
  End Function

  ''' <summary>
  ''' Builds the TAXAS layout, with a 2-byte code followed by a 50-byte name, for 52 bytes in all.
  ''' Index 0 orders the rows by code and index 1 orders them by the Taxa text.
  ''' </summary>
  Public Shared Function Taxas() As BtrvTableDef
    Dim ReturnTable As New BtrvTableDef

    With ReturnTable
      .DefaultTableName = "TAXAS"
      .DefaultFileName = "TAXAS.DAT"

      .AddField("CodTaxa", TBtrieveFieldType.tBtrInteger, 0, 2)
      .AddField("Taxa", TBtrieveFieldType.tBtrString, 2, 50)
      .AddIndex("CodTaxa", 0, "CodTaxa")
      .AddIndex("Taxa", 1, "Taxa")
    End With

    Return ReturnTable
  End Function

End Class
