' Builds BtrvTableDef layouts for a set of record files: the table name, file name, every field's
' storage type, byte offset and length, and the keys over those fields. Each shared function
' creates a new definition on every call, fills it field by field and then key by key, and returns
' it. The functions share no state and can be called in any order. Offsets are given explicitly
' rather than computed, so resizing a field means moving every later offset by hand.
Imports System
Imports ZenleTro
Imports PribeVio

Partial Public Class TabelasDoctors

  ''' <summary>
  ''' Lays out CONVENIO.DAT end to end from offset 0, with each field starting where the previous
  ''' one ends. For example, NomeConvenio starts at 2 after the 2-byte CodConvenio, and 2 + 29 = 31
  ''' is where StatusConvenio begins. The last field, ParticipaTISS, ends the fixed record at byte
  ''' 321.
  ''' </summary>
  Public Shared Function Convenios() As PribeVio.BtrvTableDef
    Dim btDefConvenios As New PribeVio.BtrvTableDef
    btDefConvenios.DefaultTableName = "CONVENIO"
    btDefConvenios.DefaultFileName = "CONVENIO.DAT"
    btDefConvenios.AddField("CodConvenio", TBtrieveFieldType.btInteger, 0, 2)               '1
    btDefConvenios.AddField("NomeConvenio", TBtrieveFieldType.btStrNullPad, 2, 29)
    btDefConvenios.AddField("StatusConvenio", TBtrieveFieldType.btStrNullPad, 31, 1)
    btDefConvenios.AddField("ValorPagar", TBtrieveFieldType.btInteger, 32, 2)
    btDefConvenios.AddField("Guia", TBtrieveFieldType.btInteger, 34, 2)
    btDefConvenios.AddField("FatorMultiplicativo", TBtrieveFieldType.btSingle, 36, 4)
    btDefConvenios.AddField("TabelaTaxas", TBtrieveFieldType.btInteger, 40, 2)               '1
    btDefConvenios.AddField("ValorCH", TBtrieveFieldType.btSingle, 42, 8)
    btDefConvenios.AddField("TabelaMateriais", TBtrieveFieldType.btInteger, 50, 2) '7
    btDefConvenios.AddField("FatorMultiTaxas", TBtrieveFieldType.btSingle, 52, 4)
    btDefConvenios.AddField("FatorMultiMateriais", TBtrieveFieldType.btSingle, 56, 4)
    btDefConvenios.AddField("TabelaUsada", TBtrieveFieldType.btInteger, 60, 2)
    btDefConvenios.AddField("LoteAtual", TBtrieveFieldType.btInteger4bytes, 62, 4)
    btDefConvenios.AddField("CGC", TBtrieveFieldType.btStrNullPad, 66, 20)
    btDefConvenios.AddField("Endereco", TBtrieveFieldType.btStrNullPad, 86, 61)
    ' Filler4 (147–155), Filler3 (227–235) and Filler2 (262–269) are unnamed gaps between named
    ' fields. A new field can be taken from a filler only by shortening that filler by the same
    ' number of bytes, so the fields after it keep their offsets.
    btDefConvenios.AddField("Filler4", TBtrieveFieldType.btStrNullPad, 147, 9)
    btDefConvenios.AddField("Contato", TBtrieveFieldType.btStrNullPad, 156, 30)
    btDefConvenios.AddField("CodigoConsulta", TBtrieveFieldType.btStrNullPad, 186, 10)
    btDefConvenios.AddField("Fones", TBtrieveFieldType.btStrNullPad, 196, 31)
    btDefConvenios.AddField("Filler3", TBtrieveFieldType.btStrNullPad, 227, 9)
    btDefConvenios.AddField("DiaEntrega", TBtrieveFieldType.btStrNullPad, 236, 2)
    btDefConvenios.AddField("DiaPagamento", TBtrieveFieldType.btStrNullPad, 238, 2)
    btDefConvenios.AddField("BancoConta", TBtrieveFieldType.btStrNullPad, 240, 22)
    btDefConvenios.AddField("Filler2", TBtrieveFieldType.btStrNullPad, 262, 8)
    btDefConvenios.AddField("PrazoPgto", TBtrieveFieldType.btInteger, 270, 2)
    btDefConvenios.AddField("CHTaxas", TBtrieveFieldType.btSingle, 272, 4)
    btDefConvenios.AddField("CHMatMed", TBtrieveFieldType.btSingle, 276, 4)
    btDefConvenios.AddField("PercentAnestesista1", TBtrieveFieldType.btSingle, 280, 4)
    btDefConvenios.AddField("PercentAnestesista2", TBtrieveFieldType.btSingle, 284, 4)
    btDefConvenios.AddField("PercentAnestesista3", TBtrieveFieldType.btSingle, 288, 4)
    btDefConvenios.AddField("MoedaAnestesista", TBtrieveFieldType.btInteger, 292, 2)
    btDefConvenios.AddField("ValorMoedaAnestesist", TBtrieveFieldType.btSingle, 294, 4)
    btDefConvenios.AddField("CasasDecimais", TBtrieveFieldType.btInteger, 298, 2)       '3 casas decimais
    btDefConvenios.AddField("TabelaMedicamento", TBtrieveFieldType.btInteger, 300, 2)       '7 1996
    btDefConvenios.AddField("TabelaGases", TBtrieveFieldType.btInteger, 302, 2)             '7 1996
    ' TabelaTiss1 through TabelaTiss5 are consecutive 2-byte integers filling 304–313. A further
    ' one would overlap CamposObrigatorios at 314 unless every later offset moved.
    btDefConvenios.AddField("TabelaTiss1", TBtrieveFieldType.btInteger, 304, 2)
    btDefConvenios.AddField("TabelaTiss2", TBtrieveFieldType.btInteger, 306, 2)
    btDefConvenios.AddField("TabelaTiss3", TBtrieveFieldType.btInteger, 308, 2)
    btDefConvenios.AddField("TabelaTiss4", TBtrieveFieldType.btInteger, 310, 2)
    btDefConvenios.AddField("TabelaTiss5", TBtrieveFieldType.btInteger, 312, 2)
    ' The one-character string flags from 314 to 320 close the record. Each holds a single
    ' character, not a number.
    btDefConvenios.AddField("CamposObrigatorios", TBtrieveFieldType.btStrNullPad, 314, 1)
    btDefConvenios.AddField("GerarGuiaSatdHono", TBtrieveFieldType.btStrNullPad, 315, 1)
    btDefConvenios.AddField("Versao", TBtrieveFieldType.btInteger, 316, 2)
    btDefConvenios.AddField("ObrigaLancarPgtoDesp", TBtrieveFieldType.btStrNullPad, 318, 1)
    btDefConvenios.AddField("MostrarAgendamentoONLine", TBtrieveFieldType.btStrNullPad, 319, 1)
    btDefConvenios.AddField("ParticipaTISS", TBtrieveFieldType.btStrNullPad, 320, 1)

    ' Key 0 orders by CodConvenio alone and key 1 by NomeConvenio alone, so the file can be walked
    ' either by code or by name.
    btDefConvenios.AddIndex("CodConvenio", 0, "CodConvenio")
    btDefConvenios.AddIndex("NomeConvenio", 1, "NomeConvenio")

    Return btDefConvenios
  End Function
'Ok
  Public Shared Function Historico() As PribeVio.BtrvTableDef
    ' HISTORIC.DAT has a fixed part from 0 to 48 (4 + 8 + 30 + 3 + 1 + 1 + 2 = 49 bytes). The
    ' Historico blob follows at 49, with up to 5000 bytes.
    Dim btDefHistorico As New PribeVio.BtrvTableDef
    btDefHistorico.DefaultTableName = "HISTORICO"
    btDefHistorico.DefaultFileName = "HISTORIC.DAT"
    btDefHistorico.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 0, 4)                      '1
    btDefHistorico.AddField("DataConsulta", TBtrieveFieldType.btDate6Bytes, 4, 8)
    btDefHistorico.AddField("Atributo", TBtrieveFieldType.btStrNullPad, 12, 30)
    btDefHistorico.AddField("Observacao", TBtrieveFieldType.btStrNullPad, 42, 3)
    btDefHistorico.AddField("PosicaoAtributo", TBtrieveFieldType.btStrNullPad, 45, 1)
    btDefHistorico.AddField("CodigoHistorico", TBtrieveFieldType.btStrNullPad, 46, 1)
    btDefHistorico.AddField("CodMedico", TBtrieveFieldType.btInteger, 47, 2)                             '3
    ' PosicaoAtributoHistorico and PosicaoHistoricoDia reuse offsets 45 and 46, which are already
    ' named PosicaoAtributo and CodigoHistorico. The same byte is therefore described both as a
    ' one-character string and as a byte value, and these two fields add nothing to the record
    ' length.
    btDefHistorico.AddField("PosicaoAtributoHistorico", TBtrieveFieldType.btByte, 45, 1)
    btDefHistorico.AddField("PosicaoHistoricoDia", TBtrieveFieldType.btByte, 46, 1)
    btDefHistorico.AddField("Historico", TBtrieveFieldType.btBlob, 49, 5000)

    ' Key 0 keeps one patient's entries together in DataConsulta order. Key 1 groups entries by
    ' Atributo across patients, ordered by date. Key 2 places entries of one date together,
    ' ordered by patient and then Atributo.
    btDefHistorico.AddIndex("Chave", 0, _
      "CodPaciente", _
      "DataConsulta")
    btDefHistorico.AddIndex("AtributoData", 1, _
      "Atributo", _
      "DataConsulta")
    btDefHistorico.AddIndex("DataCodPacienteAtributo", 2, _
      "DataConsulta", _
      "CodPaciente", _
      "Atributo")
    Return btDefHistorico
  End Function
'Ok
  Public Shared Function InformacoesClinicas() As PribeVio.BtrvTableDef
    ' CLINICA.DAT packs its fixed fields into 0–56. Historico starts at 57 and is declared as a
    ' 5000-byte null-padded string, not as the blob type that HISTORIC.DAT uses for a field of the
    ' same name.
    Dim btDefClinica As New PribeVio.BtrvTableDef
    btDefClinica.DefaultTableName = "CLINICA"
    btDefClinica.DefaultFileName = "CLINICA.DAT"
    btDefClinica.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 0, 4)
    btDefClinica.AddField("Formato", TBtrieveFieldType.btStrNullPad, 4, 8)
    btDefClinica.AddField("Atributo", TBtrieveFieldType.btStrNullPad, 12, 30)
    btDefClinica.AddField("CodMedico", TBtrieveFieldType.btInteger, 42, 2)           '3
    btDefClinica.AddField("DataConsulta", TBtrieveFieldType.btDate6Bytes, 44, 8)
    btDefClinica.AddField("Observacao", TBtrieveFieldType.btStrNullPad, 52, 5)
    btDefClinica.AddField("Historico", TBtrieveFieldType.btStrNullPad, 57, 5000)

    ' Every key here contains CodPaciente. Key 0 is CodPaciente alone, key 2 adds Formato, and key
    ' 1 adds Formato and then Atributo, so one patient's rows come out ordered by Formato and then
    ' Atributo. Key 3 leads with Atributo, grouping rows by attribute across patients.
    btDefClinica.AddIndex("CodPaciente", 0, _
      "CodPaciente")
    btDefClinica.AddIndex("Chave", 1, _
      "CodPaciente", _
        "Formato", _
        "Atributo")
    btDefClinica.AddIndex("CodPacienteFormato", 2, _
      "CodPaciente", _
        "Formato")
    btDefClinica.AddIndex("AtributoPacienteFormato", 3, _
      "Atributo", _
        "CodPaciente", _
        "Formato")

    Return btDefClinica
  End Function
'Ok
  Public Shared Function TextoAnexoHistorico() As PribeVio.BtrvTableDef
    ' Atributo is 29 bytes here, against 30 in HISTORIC.DAT and CLINICA.DAT, so a 30-character
    ' value from those files does not fit in full. PosicaoHistorico is the byte at 41, and Texto
    ' starts at 42 with up to 30000 bytes.
    Dim btdefTextoAnexo As New PribeVio.BtrvTableDef
    btdefTextoAnexo.DefaultTableName = "TXTPACI"
    btdefTextoAnexo.DefaultFileName = "TXTPACI.DAT"
    btdefTextoAnexo.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 0, 4)
    btdefTextoAnexo.AddField("DataConsulta", TBtrieveFieldType.btDate6Bytes, 4, 8)
    btdefTextoAnexo.AddField("Atributo", TBtrieveFieldType.btStrNullPad, 12, 29)
    btdefTextoAnexo.AddField("PosicaoHistorico", TBtrieveFieldType.btByte, 41, 1)
    btdefTextoAnexo.AddField("Texto", TBtrieveFieldType.btStrNullPad, 42, 30000)

    ' The single key spans all four fixed fields. Texts that share patient, date and Atributo are
    ' told apart, and ordered, only by PosicaoHistorico.
    btdefTextoAnexo.AddIndex("Chave", 0, _
          "CodPaciente", _
            "DataConsulta", _
          "Atributo", _
          "PosicaoHistorico")

    Return btdefTextoAnexo
  End Function

  Public Shared Function AgendaMedica() As PribeVio.BtrvTableDef
    ' AGENDMED.DAT is contiguous from Data at 0 to Observacao at 257, followed by up to 5000 bytes
    ' of Observacao. Hora, HoraMarcacao, HoraConfirmacao and HoraUltimaAlteracao are 5-character
    ' strings, while HoraChegada is a 2-byte integer.
    Dim btdef As New PribeVio.BtrvTableDef
    btdef.DefaultTableName = "AgendaMedica"
    btdef.DefaultFileName = "AGENDMED.DAT"

    btdef.AddField("Data", TBtrieveFieldType.btDate6Bytes, 0, 8)
    btdef.AddField("Hora", TBtrieveFieldType.btStrNullPad, 8, 5)
    btdef.AddField("NomePaciente", TBtrieveFieldType.btStrNullPad, 13, 40)
    btdef.AddField("Atendente", TBtrieveFieldType.btStrNullPad, 53, 8)
    btdef.AddField("PacienteConfirmado", TBtrieveFieldType.btStrNullPad, 61, 1)
    btdef.AddField("TemObs", TBtrieveFieldType.btStrNullPad, 62, 1)
    btdef.AddField("Convenio", TBtrieveFieldType.btInteger, 63, 2)
    btdef.AddField("TemFicha", TBtrieveFieldType.btInteger, 65, 2)
    btdef.AddField("Tipo", TBtrieveFieldType.btStrNullPad, 67, 13)     '11+2
    btdef.AddField("HoraChegada", TBtrieveFieldType.btInteger, 80, 2)
    btdef.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 82, 4) '1
    btdef.AddField("Efetivada", TBtrieveFieldType.btStrNullPad, 86, 1)
    btdef.AddField("Telefone", TBtrieveFieldType.btStrNullPad, 87, 15)
    btdef.AddField("UsrMarcacao", TBtrieveFieldType.btStrNullPad, 102, 8)
    btdef.AddField("DtMarcacao", TBtrieveFieldType.btDate6Bytes, 110, 8)
    btdef.AddField("HoraMarcacao", TBtrieveFieldType.btStrNullPad, 118, 5)
    btdef.AddField("UsrConfirmacao", TBtrieveFieldType.btStrNullPad, 123, 8)
    btdef.AddField("DtConfirmacao", TBtrieveFieldType.btDate6Bytes, 131, 8)
    btdef.AddField("HoraConfirmacao", TBtrieveFieldType.btStrNullPad, 139, 5)
    btdef.AddField("DtUltimaAlteracao", TBtrieveFieldType.btDate6Bytes, 144, 8)
    btdef.AddField("HoraUltimaAlteracao", TBtrieveFieldType.btStrNullPad, 152, 5)
    ' CodAgendamento is flagged IsForeignKey and IsUsed. The trailing 3 equals the number of the
    ' key declared on CodAgendamento below, just as IDSeq in Mensagens carries 0 for its key 0.
    btdef.AddField("CodAgendamento", TBtrieveFieldType.btInteger4bytes, 157, 4, enumFlagsCampoTableDef.IsForeignKey Or enumFlagsCampoTableDef.IsUsed, 3)
    btdef.AddField("NomeAgenda", TBtrieveFieldType.btStrNullPad, 161, 8)
    btdef.AddField("EnviarSMS", TBtrieveFieldType.btStrNullPad, 169, 1)
    btdef.AddField("EnviarEmail", TBtrieveFieldType.btStrNullPad, 170, 1)
    btdef.AddField("EMail", TBtrieveFieldType.btStrNullPad, 171, 50)

    btdef.AddField("Telefone2", TBtrieveFieldType.btStrNullPad, 221, 15)
    btdef.AddField("NumAgendamento", TBtrieveFieldType.btInteger, 236, 2)
    btdef.AddField("QntAgendamentos", TBtrieveFieldType.btInteger, 238, 2)
    btdef.AddField("CodProximoAgendamento", TBtrieveFieldType.btInteger4bytes, 240, 4)
    ' TipoAgendamento and EnviarPesquisa are taken from the start of the filler, in the order
    ' DorreVex's mdlAgendaMedica writes its fields.
    btdef.AddField("TipoAgendamento", TBtrieveFieldType.btStrNullPad, 244, 1)
    btdef.AddField("EnviarPesquisa", TBtrieveFieldType.btStrNullPad, 245, 1)
    ' The filler is 11 bytes so that Observacao stays at 257, since 244 + 1 + 1 + 11 = 257. Any
    ' further field taken from it must shrink this length by the new field's size.
    btdef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 246, 11)
    btdef.AddField("Observacao", TBtrieveFieldType.btStrNullPad, 257, 5000)

    ' Key 0 is Data alone, and keys 1 and 2 add Hora or NomePaciente after the date. Because Hora
    ' is a string, key 1 orders the slots of one date by the characters stored in Hora. Key 3
    ' finds a row by CodAgendamento.
    btdef.AddIndex("Data", 0, "Data")
    btdef.AddIndex("DataHora", 1, "Data", "Hora")
    btdef.AddIndex("Data+NomePaciente", 2, "Data", "NomePaciente")
    btdef.AddIndex("CodAgendamento", 3, "CodAgendamento")
    Return btdef
  End Function

'Ok
  Public Shared Function ExamesPaciente() As PribeVio.BtrvTableDef
    ' The table is named EXAMEPACIENTE but stored in PROCPACI.DAT, in 75 bytes with a 50-byte
    ' filler at the end. DataConsulta is declared as an 8-byte string, not a date type, so keys 0
    ' and 1 order by its stored characters.
    Dim btDef As New PribeVio.BtrvTableDef
    btDef.DefaultTableName = "EXAMEPACIENTE"
    btDef.DefaultFileName = "PROCPACI.DAT"
    btDef.AddField("CodExamePaciente", TBtrieveFieldType.btInteger4bytes, 0, 4)
    btDef.AddField("CodCabLaudo", TBtrieveFieldType.btInteger4bytes, 4, 4)
    btDef.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 8, 4)
    btDef.AddField("DataConsulta", TBtrieveFieldType.btStrNullPad, 12, 8)                            '1
    btDef.AddField("CodProcedimento", TBtrieveFieldType.btInteger, 20, 2) '7
    btDef.AddField("Estado", TBtrieveFieldType.btInteger, 22, 2)
    btDef.AddField("Tipo", TBtrieveFieldType.btStrNullPad, 24, 1)
    btDef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 25, 50)

    btDef.AddIndex("DataConsulta", 0, _
      "DataConsulta")
    btDef.AddIndex("CodPaciente+DataConsulta", 1, _
      "CodPaciente", _
        "DataConsulta")
    btDef.AddIndex("CodExamePaciente", 2, _
        "CodExamePaciente")
    ' CodCabLaudo has the same name and 4-byte integer type as key 0 of CabecalhoLaudo. Through
    ' key 3, all rows carrying one CodCabLaudo value can be read together.
    btDef.AddIndex("CodCabLaudo", 3, _
          "CodCabLaudo")
    Return btDef
  End Function
  Public Shared Function CabecalhoLaudo() As PribeVio.BtrvTableDef
    ' CABLAUDO.DAT occupies 262 bytes: the fixed fields fill 0–161 and a 100-byte filler follows.
    ' Each date is paired with a separate 5-character hour string, for example DtEntrega at 134
    ' and HoraEntrega at 142.
    Dim BtrvTableDef As New PribeVio.BtrvTableDef
    BtrvTableDef.DefaultTableName = "CabecalhoLaudo"
    BtrvTableDef.DefaultFileName = "CABLAUDO.DAT"

    BtrvTableDef.AddField("CodCabLaudo", TBtrieveFieldType.btInteger4bytes, 0, 4)
    BtrvTableDef.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 4, 4)
    BtrvTableDef.AddField("Medico", TBtrieveFieldType.btStrNullPad, 8, 50)
    BtrvTableDef.AddField("Solicitante", TBtrieveFieldType.btStrNullPad, 58, 50)
    BtrvTableDef.AddField("Usuario", TBtrieveFieldType.btStrNullPad, 108, 8)
    BtrvTableDef.AddField("DtLancamento", TBtrieveFieldType.btDate6Bytes, 116, 8)
    BtrvTableDef.AddField("DtDigitacao", TBtrieveFieldType.btDate6Bytes, 124, 8)
    BtrvTableDef.AddField("LancadoDespesas", TBtrieveFieldType.btInteger, 132, 2)          '1
    BtrvTableDef.AddField("DtEntrega", TBtrieveFieldType.btDate6Bytes, 134, 8)
    BtrvTableDef.AddField("HoraEntrega", TBtrieveFieldType.btStrNullPad, 142, 5)
    BtrvTableDef.AddField("DtPegou", TBtrieveFieldType.btDate6Bytes, 147, 8)
    BtrvTableDef.AddField("HoraPegou", TBtrieveFieldType.btStrNullPad, 155, 5)
    BtrvTableDef.AddField("Status", TBtrieveFieldType.btInteger, 160, 2)
    BtrvTableDef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 162, 100)

    ' Keys 1 and 2 lead with a date and then Status. Key 4 reverses key 2's fields, so rows of one
    ' Status come together ordered by DtEntrega. Key 3 lists one patient's headers by
    ' DtLancamento.
    BtrvTableDef.AddIndex("CodCabLaudo", 0, _
          "CodCabLaudo")
    BtrvTableDef.AddIndex("DtLancamento+Status", 1, _
      "DtLancamento", "Status")
    BtrvTableDef.AddIndex("DtEntrega+Status", 2, _
      "DtEntrega", "Status")
    BtrvTableDef.AddIndex("CodPaciente+DtLancamento", 3, _
      "CodPaciente", "DtLancamento")
    BtrvTableDef.AddIndex("Status+DtEntrega", 4, _
      "Status", "DtEntrega")

    Return BtrvTableDef
  End Function
'OK
  Public Shared Function Laudos() As PribeVio.BtrvTableDef
    ' LAUDO.DAT has a 55-byte fixed part ending in an 18-byte filler, followed by the Laudo blob
    ' of up to 50000 bytes. DataHoraAlteracao is a 12-character string rather than a date type.
    Dim btdef As New PribeVio.BtrvTableDef
    btdef.DefaultTableName = "LAUDO"
    btdef.DefaultFileName = "LAUDO.DAT"
    btdef.AddField("CodLaudo", TBtrieveFieldType.btInteger4bytes, 0, 4)
    btdef.AddField("CodExamePaciente", TBtrieveFieldType.btInteger4bytes, 4, 4)
    btdef.AddField("DataConsulta", TBtrieveFieldType.btDate6Bytes, 8, 8)
    btdef.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 16, 4)
    btdef.AddField("CodProcedimento", TBtrieveFieldType.btInteger, 20, 2)
    btdef.AddField("Resultado", TBtrieveFieldType.btStrNullPad, 22, 1)
    btdef.AddField("Status", TBtrieveFieldType.btInteger, 23, 2)
    btdef.AddField("DataHoraAlteracao", TBtrieveFieldType.btStrNullPad, 25, 12)
    btdef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 37, 18)
    btdef.AddField("Laudo", TBtrieveFieldType.btBlob, 55, 50000)

    ' Key 0 orders reports by DataConsulta, then CodPaciente, then CodProcedimento. Key 2 uses the
    ' same 4-byte CodExamePaciente that is key 2 of ExamesPaciente, so a report can be looked up
    ' from an exam row's code.
    btdef.AddIndex("Chave", 0, _
      "DataConsulta", "CodPaciente", "CodProcedimento")
    btdef.AddIndex("CodLaudo", 1, _
      "CodLaudo")
    btdef.AddIndex("CodExamePaciente", 2, _
      "CodExamePaciente")

    Return btdef
  End Function

  Public Shared Function Avisos() As PribeVio.BtrvTableDef
    ' AVISOS.DAT uses the same offsets and lengths as Mensagens from Destino at 4 through Lida at
    ' 66. Here, however, DataEnvio and DataMensagem are date-typed, and from 67 onward the record
    ' holds the read date and time, Assunto and Protocolo before the filler ends at 180.
    Dim btdef As New PribeVio.BtrvTableDef
    btdef.DefaultTableName = "AVISO"
    btdef.DefaultFileName = "AVISOS.DAT"

    ' CodMensagem is flagged IsForeignKey only, without the trailing number that CodAgendamento
    ' and IDSeq carry.
    btdef.AddField("CodMensagem", TBtrieveFieldType.btInteger4bytes, 0, 4, enumFlagsCampoTableDef.IsForeignKey)  '1
    btdef.AddField("Destino", TBtrieveFieldType.btStrNullPad, 4, 8)   '5
    btdef.AddField("TipoDestino", TBtrieveFieldType.btStrNullPad, 12, 1)
    btdef.AddField("Origem", TBtrieveFieldType.btStrNullPad, 13, 8)
    btdef.AddField("HoraEnvio", TBtrieveFieldType.btStrNullPad, 21, 5)
    btdef.AddField("HoraMarcada", TBtrieveFieldType.btStrNullPad, 26, 5)
    btdef.AddField("DataEnvio", TBtrieveFieldType.btDate6Bytes, 31, 8)
    btdef.AddField("Urgente", TBtrieveFieldType.btStrNullPad, 39, 1)
    btdef.AddField("ValidaSomenteHoje", TBtrieveFieldType.btStrNullPad, 40, 1)
    btdef.AddField("ReceberRecibo", TBtrieveFieldType.btStrNullPad, 41, 1)
    btdef.AddField("MinutosValidos", TBtrieveFieldType.btInteger, 42, 2)
    btdef.AddField("EstacaoOrigem", TBtrieveFieldType.btStrNullPad, 44, 8)
    btdef.AddField("DataMensagem", TBtrieveFieldType.btDate6Bytes, 52, 8)
    btdef.AddField("HoraMensagem", TBtrieveFieldType.btStrNullPad, 60, 5)
    btdef.AddField("TipoMensagem", TBtrieveFieldType.btStrNullPad, 65, 1)
    btdef.AddField("Lida", TBtrieveFieldType.btStrNullPad, 66, 1)
    btdef.AddField("DataLida", TBtrieveFieldType.btDate6Bytes, 67, 8)     '1
    btdef.AddField("HoraLida", TBtrieveFieldType.btStrNullPad, 75, 5)     '1
    btdef.AddField("Todos", TBtrieveFieldType.btInteger, 80, 2)
    btdef.AddField("Permanente", TBtrieveFieldType.btInteger, 82, 2)
    btdef.AddField("Assunto", TBtrieveFieldType.btStrNullPad, 84, 64)
    btdef.AddField("Protocolo", TBtrieveFieldType.btInteger4bytes, 148, 4)               '9
    btdef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 152, 28)
    btdef.AddField("Mensagem", TBtrieveFieldType.btBlob, 180, 10000)

    ' These AddIndex calls omit the key number that every other function here passes, so they rely
    ' on the overload taking only a name and field list. The last three keys start with Destino or
    ' Origem and end with Lida.
    btdef.AddIndex("CodMensagem", _
      "CodMensagem")
    btdef.AddIndex("DestinoLida", _
      "Destino", _
      "Lida")
    btdef.AddIndex("DestinoTipoLida", _
      "Destino", _
      "TipoDestino", _
      "Lida")
    btdef.AddIndex("OrigemTipoLida", _
      "Origem", _
      "TipoDestino", _
      "Lida")
    Return btdef
  End Function

  Public Shared Function Mensagens() As PribeVio.BtrvTableDef
    ' MENSAGEM.DAT places a 4-byte IDSeq in front of the message fields. TipoTexto at 67 and
    ' CodPaciente at 68 follow Lida, and a 100-byte filler brings the fixed part to 172, where the
    ' Mensagem blob of up to 2000 bytes begins.
    Dim btdef As New PribeVio.BtrvTableDef
    btdef.DefaultTableName = "Mensagem"
    btdef.DefaultFileName = "MENSAGEM.DAT"
    ' IDSeq is flagged IsAutoIncrement and IsUsed, and the trailing 0 equals the number of key
    ' "ID", which is built on IDSeq alone.
    btdef.AddField("IDSeq", TBtrieveFieldType.btInteger4bytes, 0, 4, enumFlagsCampoTableDef.IsAutoIncrement Or enumFlagsCampoTableDef.IsUsed, 0)
    btdef.AddField("Destino", TBtrieveFieldType.btStrNullPad, 4, 8)
    btdef.AddField("TipoDestino", TBtrieveFieldType.btStrNullPad, 12, 1)
    btdef.AddField("Origem", TBtrieveFieldType.btStrNullPad, 13, 8)
    btdef.AddField("HoraEnvio", TBtrieveFieldType.btStrNullPad, 21, 5)
    btdef.AddField("HoraMarcada", TBtrieveFieldType.btStrNullPad, 26, 5)
    ' DataEnvio is an 8-byte string here, whereas Avisos and MensagensOld give it date types. Keys
    ' 3 and 4 therefore order DataEnvio by its stored characters.
    btdef.AddField("DataEnvio", TBtrieveFieldType.btStrNullPad, 31, 8)
    btdef.AddField("Urgente", TBtrieveFieldType.btStrNullPad, 39, 1)
    btdef.AddField("ValidaSomenteHoje", TBtrieveFieldType.btStrNullPad, 40, 1)
    btdef.AddField("ReceberRecibo", TBtrieveFieldType.btStrNullPad, 41, 1)
    btdef.AddField("MinutosValidos", TBtrieveFieldType.btInteger, 42, 2)
    btdef.AddField("EstacaoOrigem", TBtrieveFieldType.btStrNullPad, 44, 8)
    btdef.AddField("DataMensagem", TBtrieveFieldType.btStrNullPad, 52, 8)
    btdef.AddField("HoraMensagem", TBtrieveFieldType.btStrNullPad, 60, 5)
    btdef.AddField("TipoMensagem", TBtrieveFieldType.btStrNullPad, 65, 1)
    btdef.AddField("Lida", TBtrieveFieldType.btStrNullPad, 66, 1)
    btdef.AddField("TipoTexto", TBtrieveFieldType.btStrNullPad, 67, 1)
    btdef.AddField("CodPaciente", TBtrieveFieldType.btInteger4bytes, 68, 4)
    btdef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 72, 100)
    btdef.AddField("Mensagem", TBtrieveFieldType.btBlob, 172, 2000)

    ' Keys 2, 3 and 4 combine Lida, DataEnvio and Destino in different orders. Key 2 groups by
    ' Lida and then destination, key 3 inserts the date between them, and key 4 leads with the
    ' date.
    btdef.AddIndex("ID", 0, _
      "IDSeq")
    btdef.AddIndex("Destino", 1, "Destino")
    btdef.AddIndex("Lida+Destino", 2, _
      "Lida", _
      "Destino")
    btdef.AddIndex("Lida+Data+Dest", 3, _
      "Lida", "DataEnvio", "Destino")
    btdef.AddIndex("Data+Dest+Lida", 4, _
      "DataEnvio", "Destino", "Lida")
    Return btdef
  End Function
  Public Shared Function MensagensOld() As PribeVio.BtrvTableDef
    ' MENSAGEMOLD.DAT has no IDSeq, so Destino starts at 0 and every field up to Lida sits 4 bytes
    ' earlier than in Mensagens, for example Lida at 62 instead of 66. DataEnvio uses
    ' btDate8Bytes, and the Mensagem blob starts at 78 with up to 20000 bytes.
    Dim btdef As New PribeVio.BtrvTableDef
    btdef.DefaultTableName = "MensagemOld"
    btdef.DefaultFileName = "MENSAGEMOLD.DAT"
    btdef.AddField("Destino", TBtrieveFieldType.btStrNullPad, 0, 8)
    btdef.AddField("TipoDestino", TBtrieveFieldType.btStrNullPad, 8, 1)
    btdef.AddField("Origem", TBtrieveFieldType.btStrNullPad, 9, 8)
    btdef.AddField("HoraEnvio", TBtrieveFieldType.btStrNullPad, 17, 5)
    btdef.AddField("HoraMarcada", TBtrieveFieldType.btStrNullPad, 22, 5)
    btdef.AddField("DataEnvio", TBtrieveFieldType.btDate8Bytes, 27, 8)
    btdef.AddField("Urgente", TBtrieveFieldType.btStrNullPad, 35, 1)
    btdef.AddField("ValidaSomenteHoje", TBtrieveFieldType.btStrNullPad, 36, 1)
    btdef.AddField("ReceberRecibo", TBtrieveFieldType.btStrNullPad, 37, 1)
    btdef.AddField("MinutosValidos", TBtrieveFieldType.btInteger, 38, 2)
    btdef.AddField("EstacaoOrigem", TBtrieveFieldType.btStrNullPad, 40, 8)
    btdef.AddField("DataMensagem", TBtrieveFieldType.btDate6Bytes, 48, 8)
    btdef.AddField("HoraMensagem", TBtrieveFieldType.btStrNullPad, 56, 5)
    btdef.AddField("TipoMensagem", TBtrieveFieldType.btStrNullPad, 61, 1)
    btdef.AddField("Lida", TBtrieveFieldType.btStrNullPad, 62, 1)
    btdef.AddField("Filler", TBtrieveFieldType.btStrNullPad, 63, 15)
    btdef.AddField("Mensagem", TBtrieveFieldType.btBlob, 78, 20000)

    ' Only two keys exist, both ending in Destino. Key 1 puts Lida first, so rows with the same
    ' Lida value come together ordered by destination.
    btdef.AddIndex("Destino", 0, _
      "Destino")
    btdef.AddIndex("LidaDestino", 1, _
      "Lida", _
      "Destino")
    Return btdef
  End Function

End Class
