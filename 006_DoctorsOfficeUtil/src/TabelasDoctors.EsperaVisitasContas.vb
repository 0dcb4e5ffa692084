' Builds descriptions of fixed-layout Btrieve record files for the waiting list, visits,
' per-patient insurance details, financial entries, the chart of accounts and bank accounts. Each
' shared function creates a new BtrvTableDef and sets its default table and file names. It then
' declares each field by name, type, byte offset and length, declares numbered keys whose segments
' follow the listed field order, and returns the definition. No state is shared between calls.
' Offsets are absolute, and each field starts where the previous one ends, so resizing or
' inserting a field shifts every later offset and the record size.
Imports PribeVio

Partial Public Class TabelasDoctors

    ''' <summary>
    ''' The fixed part of the record runs from byte 0 to 369, and the memo field follows it at 370.
    ''' </summary>
    Public Shared Function Espera() As BtrvTableDef
        Dim tabela As New BtrvTableDef
        tabela.DefaultTableName = "Espera"
        tabela.DefaultFileName = "ESPERA.DAT"

        ' Both flags are added into a single argument for IDSeq, which is also the sole segment of
        ' key 0.
        tabela.AddField("IDSeq", TBtrieveFieldType.IntegerPuro, 0, 4, enumFlagsCampoTableDef.chaveDuplicada + enumFlagsCampoTableDef.chavePrincipal)
        tabela.AddField("CodEspera", TBtrieveFieldType.IntegerPuro, 4, 4)
        ' Offsets are written as sums of the earlier field lengths. For example, Hora sits at
        ' 4+4+8 = 16, right after Data's 8 bytes starting at 8. Data and Hora are character text
        ' here, not the Data type that EsperaOld uses.
        tabela.AddField("Data", TBtrieveFieldType.Caracteres, 4 + 4, 8)
        tabela.AddField("Hora", TBtrieveFieldType.Caracteres, 4 + 4 + 8, 5)
        tabela.AddField("TipoPessoa", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5, 1)
        tabela.AddField("Status", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5 + 1, 1)
        ' The literal 23 equals 4+4+8+5+1+1, the end of Status, so it agrees with the summed
        ' offsets around it.
        tabela.AddField("Ordem", TBtrieveFieldType.IntegerPuro, 23, 4)
        tabela.AddField("Medico", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5 + 1 + 1 + 4, 8)
        ' This sum starts with 8 and has one more term than Medico's, so it totals 35. That is
        ' Medico's offset 27 plus its 8 bytes.
        tabela.AddField("NomePaciente", TBtrieveFieldType.Caracteres, 8 + 4 + 4 + 8 + 5 + 1 + 1 + 4, 50)
        ' From here the offsets are literals. CodPaciente at 85 is NomePaciente's 35 plus its 50
        ' bytes.
        tabela.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 85, 4)
        tabela.AddField("CodVisita", TBtrieveFieldType.IntegerPuro, 89, 4)

        tabela.AddField("CodConvenio", TBtrieveFieldType.IntegerCurto, 93, 2)
        tabela.AddField("TipoAtendimento", TBtrieveFieldType.Caracteres, 95, 40)
        tabela.AddField("Urgente", TBtrieveFieldType.Caracteres, 135, 1)
        tabela.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 136, 5)
        tabela.AddField("DataRetirada", TBtrieveFieldType.Caracteres, 141, 8)
        tabela.AddField("HoraRetirada", TBtrieveFieldType.Caracteres, 149, 5)
        tabela.AddField("UsuarioRetirada", TBtrieveFieldType.Caracteres, 154, 8)
        tabela.AddField("StatusEspera", TBtrieveFieldType.Caracteres, 162, 30)
        tabela.AddField("Lida", TBtrieveFieldType.Caracteres, 192, 3)
        tabela.AddField("Prioridade", TBtrieveFieldType.Caracteres, 195, 1)
        tabela.AddField("HoraStatus", TBtrieveFieldType.Caracteres, 196, 5)
        ' Filler covers bytes 201 to 361. The two 4-byte integers that follow bring the fixed part
        ' to exactly 370.
        tabela.AddField("Filler", TBtrieveFieldType.Caracteres, 201, 161)
        tabela.AddField("FillerInt1", TBtrieveFieldType.IntegerPuro, 362, 4)
        tabela.AddField("FillerInt2", TBtrieveFieldType.IntegerPuro, 366, 4)
        ' Observacao is declared as a memo starting right after the fixed bytes, with a declared
        ' length of 20000.
        tabela.AddField("Observacao", TBtrieveFieldType.Memo, 370, 20000)

        ' Key numbers are passed explicitly. A multi-segment key compares its fields in the listed
        ' order, so key 2 groups entries by Data and then by Medico within each day.
        tabela.AddIndex("IDSeq", 0, "IDSeq")
        tabela.AddIndex("Data", 1, "Data")
        tabela.AddIndex("Data+Medico", 2, "Data", "Medico")
        tabela.AddIndex("Data+CodPaciente", 3, "Data", "CodPaciente")
        ' Keys 4 to 7 all lead with the one-byte Status. Keys 4 and 5 then order by date and time,
        ' while 6 and 7 end with Ordem, giving a numeric position within each status and doctor or
        ' CodEspera.
        tabela.AddIndex("Status+Medico+Data+Hora", 4, "Status", "Medico", "Data", "Hora")
        tabela.AddIndex("Status+CodEspera+Data+Hora", 5, "Status", "CodEspera", "Data", "Hora")
        tabela.AddIndex("Status+Medico+Ordem", 6, "Status", "Medico", "Ordem")
        tabela.AddIndex("Status+CodEspera+Ordem", 7, "Status", "CodEspera", "Ordem")
        tabela.AddIndex("CodPaciente+Data", 8, "CodPaciente", "Data")

        Return tabela
    End Function
    ''' <summary>
    ''' Describes a 52-byte layout under the same ESPERA.DAT file name as Espera. The two layouts
    ''' disagree from byte 0 (Data here, IDSeq there), so a given file's records match only one of
    ''' these definitions.
    ''' </summary>
    Public Shared Function EsperaOld() As BtrvTableDef
        Dim tabela As New BtrvTableDef
        tabela.DefaultTableName = "ESPERA"
        tabela.DefaultFileName = "ESPERA.DAT"

        ' Here Data uses TBtrieveFieldType.Data at offset 0, and it leads all three keys.
        tabela.AddField("Data", TBtrieveFieldType.Data, 0, 8)
        tabela.AddField("Medico", TBtrieveFieldType.Caracteres, 8, 8)
        tabela.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 16, 4)
        tabela.AddField("Hora", TBtrieveFieldType.Caracteres, 20, 5)
        tabela.AddField("CodConvenio", TBtrieveFieldType.IntegerCurto, 25, 2)
        tabela.AddField("Tipo", TBtrieveFieldType.Caracteres, 27, 20)
        tabela.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 47, 5)
        tabela.AddIndex("Data", 0, "Data")
        tabela.AddIndex("DataMedico", 1, "Data", "Medico")
        tabela.AddIndex("DataPaciente", 2, "Data", "CodPaciente")

        Return tabela
    End Function
    ''' <summary>
    ''' The CONSULTA record is 131 bytes with no filler: VersaoSincronismo at 129 is the last field,
    ''' 2 bytes long.
    ''' </summary>
    Public Shared Function Visitas() As BtrvTableDef
        Dim tabela As New BtrvTableDef

        tabela.DefaultTableName = "CONSULTA"
        tabela.DefaultFileName = "CONSULTA.DAT"

        '=======================================================================================
        tabela.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 0, 4)
        ' DataConsulta is the last segment of keys 0 to 3 and the only segment of key 4. Each key
        ' therefore orders visits by date within its leading codes.
        tabela.AddField("DataConsulta", TBtrieveFieldType.Data, 4, 8)
        tabela.AddField("Convenio", TBtrieveFieldType.IntegerCurto, 12, 2)
        tabela.AddField("CodConsulta", TBtrieveFieldType.IntegerCurto, 14, 2)
        tabela.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 16, 2)
        tabela.AddField("HoraConsulta", TBtrieveFieldType.Caracteres, 18, 5)
        tabela.AddField("DeveGuia", TBtrieveFieldType.Caracteres, 23, 15)
        tabela.AddField("TipoConsulta", TBtrieveFieldType.Caracteres, 38, 15)
        tabela.AddField("Guia", TBtrieveFieldType.Caracteres, 53, 20)
        ' The two money fields are 4-byte Singles, back to back at 73 and 77.
        tabela.AddField("ValorTotal", TBtrieveFieldType.Singles, 73, 4)
        tabela.AddField("ValorPago", TBtrieveFieldType.Singles, 77, 4)
        tabela.AddField("Atendente", TBtrieveFieldType.Caracteres, 81, 8)
        tabela.AddField("Tipo", TBtrieveFieldType.Caracteres, 89, 1)
        tabela.AddField("Autorizado", TBtrieveFieldType.Caracteres, 90, 1)
        tabela.AddField("HoraAtendimento", TBtrieveFieldType.Caracteres, 91, 5)
        tabela.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 96, 5)
        tabela.AddField("DataEntrega", TBtrieveFieldType.Data, 101, 8)
        tabela.AddField("UsrInsercao", TBtrieveFieldType.Caracteres, 109, 8)
        tabela.AddField("CodCabDespesa", TBtrieveFieldType.IntegerPuro, 117, 4)

        ' DtInsercao is a 4-byte integer field, not the 8-byte Data type used by DataConsulta and
        ' DataEntrega.
        tabela.AddField("DtInsercao", TBtrieveFieldType.IntegerPuro, 121, 4)
        tabela.AddField("CodObservacao", TBtrieveFieldType.IntegerPuro, 125, 4)
        tabela.AddField("VersaoSincronismo", TBtrieveFieldType.IntegerCurto, 129, 2)

        ' Key 0 pairs the patient with the visit date, so one patient's visits sort by date. Key 3
        ' nests Convenio, then CodMedico, then date.
        tabela.AddIndex("PacienteDtConsulta", 0, "CodPaciente", "DataConsulta")
        tabela.AddIndex("ConvenioDtConsulta", 1, "Convenio", "DataConsulta")
        tabela.AddIndex("MedicoDtConsulta", 2, "CodMedico", "DataConsulta")
        tabela.AddIndex("ConvenioMedicoDtConsulta", 3, "Convenio", "CodMedico", "DataConsulta")
        tabela.AddIndex("DtConsulta", 4, "DataConsulta")

        Return tabela
    End Function
    ''' <summary>
    ''' The GUIA.DAT record is 697 bytes: SenhaSite at 216–225, then the newer members. Key 0 is CodPaciente
    ''' alone, even though DtConsulta follows it at offset 4.
    ''' </summary>
    Public Shared Function InfoPaciente() As BtrvTableDef
        Dim tabela As New BtrvTableDef
        tabela.DefaultTableName = "GUIA"
        tabela.DefaultFileName = "GUIA.DAT"

        tabela.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 0, 4)

        ' DtConsulta is not a segment of any of the four keys declared below.
        tabela.AddField("DtConsulta", TBtrieveFieldType.Data, 4, 8)

        tabela.AddField("NomeSegurado", TBtrieveFieldType.Caracteres, 12, 50)
        tabela.AddField("Matricula", TBtrieveFieldType.Caracteres, 62, 25)
        tabela.AddField("Validade", TBtrieveFieldType.Caracteres, 87, 10)
        tabela.AddField("Documento", TBtrieveFieldType.Caracteres, 97, 20)
        tabela.AddField("CPF", TBtrieveFieldType.Caracteres, 117, 20)
        tabela.AddField("EMail", TBtrieveFieldType.Caracteres, 137, 40)
        tabela.AddField("AlteracaoPaciente", TBtrieveFieldType.Caracteres, 177, 13)
        tabela.AddField("Plano", TBtrieveFieldType.Caracteres, 190, 20)

        ' SaldoFisioterapia is a 2-byte integer and Saldo a 4-byte one, so together they fill 210
        ' to 215 before SenhaSite.
        tabela.AddField("SaldoFisioterapia", TBtrieveFieldType.IntegerCurto, 210, 2)
        tabela.AddField("Saldo", TBtrieveFieldType.IntegerPuro, 212, 4)
        tabela.AddField("SenhaSite", TBtrieveFieldType.Caracteres, 216, 10)
        ' The members ClasseORMInfoPaciente adds after SenhaSite, in its order (697 bytes in all).
        tabela.AddField("CartaoNacionalSaude", TBtrieveFieldType.Caracteres, 226, 20)
        tabela.AddField("ProfissaoPai", TBtrieveFieldType.Caracteres, 246, 30)
        tabela.AddField("ProfissaoMae", TBtrieveFieldType.Caracteres, 276, 30)
        tabela.AddField("PaiPaciente", TBtrieveFieldType.Caracteres, 306, 50)
        tabela.AddField("IndicacaoPaciente", TBtrieveFieldType.Caracteres, 356, 50)
        tabela.AddField("MaePaciente", TBtrieveFieldType.Caracteres, 406, 50)
        tabela.AddField("ParentescoIndicacao", TBtrieveFieldType.Caracteres, 456, 20)
        tabela.AddField("FoneAdicional2", TBtrieveFieldType.Caracteres, 476, 20)
        tabela.AddField("TipoFoneAdicional2", TBtrieveFieldType.Caracteres, 496, 10)
        tabela.AddField("ZAPFone1", TBtrieveFieldType.Caracteres, 506, 20)
        tabela.AddField("ZAPFone2", TBtrieveFieldType.Caracteres, 526, 20)
        tabela.AddField("ZAPFone3", TBtrieveFieldType.Caracteres, 546, 20)
        tabela.AddField("FoneSMS", TBtrieveFieldType.Caracteres, 566, 1)
        tabela.AddField("OperadoraFone1", TBtrieveFieldType.Caracteres, 567, 10)
        tabela.AddField("OperadoraFone2", TBtrieveFieldType.Caracteres, 577, 10)
        tabela.AddField("OperadoraFone3", TBtrieveFieldType.Caracteres, 587, 10)
        tabela.AddField("NomeSocial", TBtrieveFieldType.Caracteres, 597, 50)
        ' Filler spans 647 to 696 and closes the record at 697 bytes.
        tabela.AddField("Filler", TBtrieveFieldType.Caracteres, 647, 50)

        ' Keys 1 to 3 are each a single character segment: Matricula (25 bytes), AlteracaoPaciente
        ' (13) and CPF (20).
        tabela.AddIndex("CodPaciente", 0, "CodPaciente")
        tabela.AddIndex("Matricula", 1, "Matricula")
        tabela.AddIndex("AlteracaoPaciente", 2, "AlteracaoPaciente")
        tabela.AddIndex("CPF", 3, "CPF")

        Return tabela
    End Function
    ''' <summary>
    ''' LANCAMEN.DAT holds 387-byte records, from CodLancamento at 0 to the Filler ending at 386.
    ''' </summary>
    Public Shared Function Lancamentos() As BtrvTableDef
        Dim tabela As New BtrvTableDef

        tabela.DefaultTableName = "LANCAMENTO"
        tabela.DefaultFileName = "LANCAMEN.DAT"

        '=======================================================================================
        tabela.AddField("CodLancamento", TBtrieveFieldType.IntegerPuro, 0, 4)
        ' Three 8-byte Data fields sit back to back from 4 to 27. Each later appears as the
        ' trailing segment of various doctor keys.
        tabela.AddField("DtLancamento", TBtrieveFieldType.Data, 4, 8)
        tabela.AddField("DtVencimento", TBtrieveFieldType.Data, 12, 8)
        tabela.AddField("DtPgto", TBtrieveFieldType.Data, 20, 8)
        tabela.AddField("TipoLancamento", TBtrieveFieldType.Caracteres, 28, 1)
        tabela.AddField("Conta", TBtrieveFieldType.Caracteres, 29, 20)
        tabela.AddField("CentroCusto", TBtrieveFieldType.IntegerPuro, 49, 4)
        tabela.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 53, 2)
        tabela.AddField("CodCategoria", TBtrieveFieldType.IntegerCurto, 55, 2)
        tabela.AddField("CodDespesa", TBtrieveFieldType.IntegerPuro, 57, 4)
        tabela.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 61, 4)
        tabela.AddField("Descricao", TBtrieveFieldType.Caracteres, 65, 80)
        ' Amounts are kept as 4-byte Singles here and again as 8-byte Doubles at 325 and 333, with
        ' the one-byte UsaValorDouble flag at 341. Every record carries both pairs.
        tabela.AddField("Valor", TBtrieveFieldType.Singles, 145, 4)
        tabela.AddField("ValorPago", TBtrieveFieldType.Singles, 149, 4)

        tabela.AddField("MeioPgto", TBtrieveFieldType.IntegerCurto, 153, 2)
        tabela.AddField("UsrLancamento", TBtrieveFieldType.Caracteres, 155, 8)
        tabela.AddField("UsrAlteracao", TBtrieveFieldType.Caracteres, 163, 8)
        tabela.AddField("UsrBaixa", TBtrieveFieldType.Caracteres, 171, 8)
        ' Cancelado, Pago, Secreto and Caixa are 2-byte integers occupying 179 to 186.
        tabela.AddField("Cancelado", TBtrieveFieldType.IntegerCurto, 179, 2)
        tabela.AddField("Pago", TBtrieveFieldType.IntegerCurto, 181, 2)
        tabela.AddField("Secreto", TBtrieveFieldType.IntegerCurto, 183, 2)
        tabela.AddField("Caixa", TBtrieveFieldType.IntegerCurto, 185, 2)
        tabela.AddField("Documento1", TBtrieveFieldType.Caracteres, 187, 30)
        tabela.AddField("Documento2", TBtrieveFieldType.Caracteres, 217, 30)
        tabela.AddField("DocPgto", TBtrieveFieldType.Caracteres, 247, 30)

        tabela.AddField("CodFornecedorCliente", TBtrieveFieldType.IntegerPuro, 277, 4)
        tabela.AddField("CodBancoConta", TBtrieveFieldType.IntegerPuro, 281, 4)
        tabela.AddField("Transferencia", TBtrieveFieldType.IntegerCurto, 285, 2)
        tabela.AddField("Previsao", TBtrieveFieldType.IntegerCurto, 287, 2)
        tabela.AddField("RecebimentoDuvidoso", TBtrieveFieldType.IntegerCurto, 289, 2)
        tabela.AddField("CodLancamentoAutomatico", TBtrieveFieldType.IntegerPuro, 291, 4)
        tabela.AddField("CodParcela", TBtrieveFieldType.IntegerPuro, 295, 4)
        tabela.AddField("NumParcelas", TBtrieveFieldType.IntegerCurto, 299, 2)
        tabela.AddField("Protegido", TBtrieveFieldType.IntegerCurto, 301, 2)
        tabela.AddField("CaixaFechado", TBtrieveFieldType.IntegerCurto, 303, 2)
        tabela.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 305, 4)
        tabela.AddField("CodContaPai", TBtrieveFieldType.IntegerPuro, 309, 4)
        tabela.AddField("CodMedicoDespesa", TBtrieveFieldType.IntegerCurto, 313, 2)
        tabela.AddField("LancamentoTransferido", TBtrieveFieldType.Caracteres, 315, 1)
        tabela.AddField("HoraLancamento", TBtrieveFieldType.Caracteres, 316, 5)

        tabela.AddField("CodSincronismo", TBtrieveFieldType.IntegerPuro, 321, 4)
        ' The Double amounts follow CodSincronismo (321 to 324) and fill 325 to 340.
        tabela.AddField("ValorDouble", TBtrieveFieldType.Doubles, 325, 8)
        tabela.AddField("ValorPagoDouble", TBtrieveFieldType.Doubles, 333, 8)
        tabela.AddField("UsaValorDouble", TBtrieveFieldType.Caracteres, 341, 1)
        tabela.AddField("CodObservacao", TBtrieveFieldType.IntegerPuro, 342, 4)

        ' Filler 346 plus 41 bytes ends the record at 387.
        tabela.AddField("Filler", TBtrieveFieldType.Caracteres, 346, 41)
        '=============================================================================================0
        tabela.AddIndex("CodLancamento", 0, "CodLancamento")

        '1=CodMedico+DtVencimento
        tabela.AddIndex("MedicoVencimento", 1, "CodMedico", "DtVencimento")

        '2=CodMedico+TipoLancamento+DtVencimento
        tabela.AddIndex("MedicoTipoVencimento", 2, "CodMedico", "TipoLancamento", "DtVencimento")

        '3=CodMedico+TipoLanc+Conta+DtVencimento
        tabela.AddIndex("MedicoTipoContaVencimento", 3, "CodMedico", "TipoLancamento", "Conta", "DtVencimento")

        '4=CodMedico+TipoLanc+Fornecedor
        tabela.AddIndex("MedicoTipoFornecedorCliente", 4, "CodMedico", "TipoLancamento", "CodFornecedorCliente")

        '5=CodMedico+DtPgto
        tabela.AddIndex("MedicoPgto", 5, "CodMedico", "DtPgto")

        '6=CodMedico+Documento1
        tabela.AddIndex("MedicoDoc1", 6, "CodMedico", "Documento1")
        '7=CodMedico+Documento2
        tabela.AddIndex("MedicoDoc2", 7, "CodMedico", "Documento2")

        '8=CodMedico+TipoLancamento+DtLancamento
        tabela.AddIndex("MedicoTipoLancamento", 8, "CodMedico", "TipoLancamento", "DtLancamento")

        '9=CodMedico+TipoLancamento+DtPgto
        tabela.AddIndex("MedicoTipoPgto", 9, "CodMedico", "TipoLancamento", "DtPgto")

        '10=CodMedico+DtLancamento
        tabela.AddIndex("MedicoLancamento", 10, "CodMedico", "DtLancamento")

        '11=CodMedico+DtPgto BancoConta
        tabela.AddIndex("MedicoPgtoBancoConta", 11, "CodMedico", "DtPgto", "CodBancoConta")

        '12=CodMedico+DocPgto
        tabela.AddIndex("MedicoDocPgto", 12, "CodMedico", "DocPgto")

        ' The definition carries 13 keys, numbered 0 to 12. Key 0 is CodLancamento alone, and keys
        ' 1 to 12 all lead with CodMedico, so each orders entries within one doctor.
        Return tabela
    End Function
    ''' <summary>
    ''' CONTAS.DAT records are 159 bytes, ending with a 75-byte Filler that starts at 84.
    ''' </summary>
    Public Shared Function PlanoContas() As BtrvTableDef
        Dim tabela As New BtrvTableDef

        tabela.DefaultTableName = "PLANOCONTAS"
        tabela.DefaultFileName = "CONTAS.DAT"

        '=======================================================================================
        tabela.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 0, 4)
        tabela.AddField("NomeConta", TBtrieveFieldType.Caracteres, 4, 50)
        tabela.AddField("TipoConta", TBtrieveFieldType.Caracteres, 54, 1)
        ' Pai has the same 4-byte integer type as CodConta, and key 3 orders accounts by CodMedico
        ' and then Pai.
        tabela.AddField("Pai", TBtrieveFieldType.IntegerPuro, 55, 4)
        tabela.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 59, 2)
        tabela.AddField("Tipo", TBtrieveFieldType.IntegerCurto, 61, 2)
        ' CodPai_CodConta is one 20-byte character field, so key 5 has a single text segment.
        ' Unlike keys 1 to 4 and 6, it does not start with CodMedico.
        tabela.AddField("CodPai_CodConta", TBtrieveFieldType.Caracteres, 63, 20)
        tabela.AddField("ArquivoMorto", TBtrieveFieldType.Caracteres, 83, 1)
        tabela.AddField("Filler", TBtrieveFieldType.Caracteres, 84, 75)
        tabela.AddIndex("CodConta", 0, "CodConta")

        '1=CodMedico + CodConta
        tabela.AddIndex("CodMedico+CodConta", 1, "CodMedico", "CodConta")

        '2=CodMedico + Nome
        tabela.AddIndex("CodMedico+NomeConta", 2, "CodMedico", "NomeConta")

        '3=CodMedico + Pai
        tabela.AddIndex("CodMedico+Pai", 3, "CodMedico", "Pai")

        '4=CodMedico+TipoConta+CodConta
        tabela.AddIndex("CodMedico+TipoConta+CodConta", 4, "CodMedico", "TipoConta", "CodConta")

        '5=Codigo+CodPai
        tabela.AddIndex("CodPai_CodConta", 5, "CodPai_CodConta")

        '6=CodMedico+TipoConta+Nome
        tabela.AddIndex("CodMedico+TipoConta+NomeConta", 6, "CodMedico", "TipoConta", "NomeConta")

        ' Key 0 is CodConta alone. Keys 4 and 6 both put TipoConta after CodMedico and then differ
        ' only in the last segment, code versus name.
        Return tabela
    End Function
    ''' <summary>
    ''' CONTABAN.DAT records are 492 bytes, with the 200-byte Obs field placed last.
    ''' </summary>
    Public Shared Function ContasBancarias() As BtrvTableDef
        Dim tabela As New BtrvTableDef
        tabela.DefaultTableName = "CONTABANCO"
        tabela.DefaultFileName = "CONTABAN.DAT"

        '=======================================================================================
        tabela.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 0, 4)
        tabela.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 4, 2)
        tabela.AddField("NomeConta", TBtrieveFieldType.Caracteres, 6, 30)
        tabela.AddField("StatusConta", TBtrieveFieldType.IntegerCurto, 36, 2)
        tabela.AddField("Banco", TBtrieveFieldType.Caracteres, 38, 30)
        tabela.AddField("Gerente", TBtrieveFieldType.Caracteres, 68, 40)
        tabela.AddField("Contato", TBtrieveFieldType.Caracteres, 108, 40)
        tabela.AddField("Telefone", TBtrieveFieldType.Caracteres, 148, 20)
        ' Saldo, the three SaldoMedio fields, Limite and JuroChequeEspecial are six consecutive
        ' 4-byte Singles covering 168 to 191.
        tabela.AddField("Saldo", TBtrieveFieldType.Singles, 168, 4)
        tabela.AddField("SaldoMedio1", TBtrieveFieldType.Singles, 172, 4)
        tabela.AddField("SaldoMedio2", TBtrieveFieldType.Singles, 176, 4)
        tabela.AddField("SaldoMedio3", TBtrieveFieldType.Singles, 180, 4)
        tabela.AddField("Limite", TBtrieveFieldType.Singles, 184, 4)
        tabela.AddField("JuroChequeEspecial", TBtrieveFieldType.Singles, 188, 4)
        tabela.AddField("Agencia", TBtrieveFieldType.Caracteres, 192, 20)
        tabela.AddField("Tipo", TBtrieveFieldType.Caracteres, 212, 1)
        tabela.AddField("NaoMostraLancamento", TBtrieveFieldType.IntegerCurto, 213, 2)
        tabela.AddField("NaoMostraFluxo", TBtrieveFieldType.IntegerCurto, 215, 2)
        tabela.AddField("NaoMostrarSaldo", TBtrieveFieldType.IntegerCurto, 217, 2)
        ' Both dates use the 8-byte Data type, covering 219 to 234.
        tabela.AddField("DtUltimoFechamento", TBtrieveFieldType.Data, 219, 8)
        tabela.AddField("DtCaixaReaberto", TBtrieveFieldType.Data, 227, 8)
        ' Filler (235 to 291) sits before Obs rather than at the end, so Obs runs from 292 to 491.
        tabela.AddField("Filler", TBtrieveFieldType.Caracteres, 235, 57)
        tabela.AddField("Obs", TBtrieveFieldType.Caracteres, 292, 200)
        '=============================================================================================0
        tabela.AddIndex("CodConta", 0, "CodConta")

        '1=NomeConta
        tabela.AddIndex("NomeConta", 1, "NomeConta")

        '2=CodMedico+Banco+NomeConta
        tabela.AddIndex("CodMedico+Banco+NomeConta", 2, "CodMedico", "Banco", "NomeConta")
        ' Key 1 orders by NomeConta across all doctors. Key 2 groups by CodMedico, then Banco,
        ' then NomeConta.
        Return tabela

    End Function

End Class
