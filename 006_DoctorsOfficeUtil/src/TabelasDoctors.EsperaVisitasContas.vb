Imports PribeVio

Partial Public Class TabelasDoctors

    ''' <summary>
    ''' Each offset here is the previous offset plus the previous size. Changing any size shifts
    ''' every later offset. The fixed part covers bytes 0–369, and Observacao follows it.
    ''' </summary>
    Public Shared Function Espera() As BtrvTableDef
        Dim boxer As New BtrvTableDef
        boxer.DefaultTableName = "Espera"
        boxer.DefaultFileName = "ESPERA.DAT"

        ' IDSeq sits at offset 0 and is flagged as the principal key. Key 0 below is built on it
        ' alone.
        boxer.AddField("IDSeq", TBtrieveFieldType.IntegerPuro, 0, 4, enumFlagsCampoTableDef.chaveDuplicada + enumFlagsCampoTableDef.chavePrincipal)
        boxer.AddField("CodEspera", TBtrieveFieldType.IntegerPuro, 4, 4)
        ' Data is 8 characters rather than the Data type EsperaOld uses for the same name, so keys
        ' 1–5 and 8 order it as text.
        boxer.AddField("Data", TBtrieveFieldType.Caracteres, 4 + 4, 8)
        boxer.AddField("Hora", TBtrieveFieldType.Caracteres, 4 + 4 + 8, 5)
        boxer.AddField("TipoPessoa", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5, 1)
        boxer.AddField("Status", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5 + 1, 1)
        ' 23 is the written-out sum 4+4+8+5+1+1 that the neighbouring lines spell as an
        ' expression.
        boxer.AddField("Ordem", TBtrieveFieldType.IntegerPuro, 23, 4)
        boxer.AddField("Medico", TBtrieveFieldType.Caracteres, 4 + 4 + 8 + 5 + 1 + 1 + 4, 8)
        ' The expression starts with Medico's size 8, so 27 + 8 = 35. NomePaciente then ends at
        ' 84, which is why CodPaciente starts at 85.
        boxer.AddField("NomePaciente", TBtrieveFieldType.Caracteres, 8 + 4 + 4 + 8 + 5 + 1 + 1 + 4, 50)
        boxer.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 85, 4)
        boxer.AddField("CodVisita", TBtrieveFieldType.IntegerPuro, 89, 4)

        boxer.AddField("CodConvenio", TBtrieveFieldType.IntegerCurto, 93, 2)
        boxer.AddField("TipoAtendimento", TBtrieveFieldType.Caracteres, 95, 40)
        boxer.AddField("Urgente", TBtrieveFieldType.Caracteres, 135, 1)
        boxer.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 136, 5)
        boxer.AddField("DataRetirada", TBtrieveFieldType.Caracteres, 141, 8)
        boxer.AddField("HoraRetirada", TBtrieveFieldType.Caracteres, 149, 5)
        boxer.AddField("UsuarioRetirada", TBtrieveFieldType.Caracteres, 154, 8)
        boxer.AddField("StatusEspera", TBtrieveFieldType.Caracteres, 162, 30)
        boxer.AddField("Lida", TBtrieveFieldType.Caracteres, 192, 3)
        boxer.AddField("Prioridade", TBtrieveFieldType.Caracteres, 195, 1)
        boxer.AddField("HoraStatus", TBtrieveFieldType.Caracteres, 196, 5)
        ' Filler covers bytes 201–361. A new field should take bytes from it and shrink it by the
        ' same amount, so FillerInt1 stays at 362 and the fixed part stays 370 bytes.
        boxer.AddField("Filler", TBtrieveFieldType.Caracteres, 201, 161)
        boxer.AddField("FillerInt1", TBtrieveFieldType.IntegerPuro, 362, 4)
        boxer.AddField("FillerInt2", TBtrieveFieldType.IntegerPuro, 366, 4)
        ' Observacao starts right after the 370 fixed bytes and is the last field. Every other
        ' field keeps an offset below it.
        boxer.AddField("Observacao", TBtrieveFieldType.Memo, 370, 20000)

        ' The second argument is the key number, and it must match the key order stored in the
        ' file. Renumbering or reordering changes which index a read by number uses.
        boxer.AddIndex("IDSeq", 0, "IDSeq")
        boxer.AddIndex("Data", 1, "Data")
        boxer.AddIndex("Data+Medico", 2, "Data", "Medico")
        boxer.AddIndex("Data+CodPaciente", 3, "Data", "CodPaciente")
        boxer.AddIndex("Status+Medico+Data+Hora", 4, "Status", "Medico", "Data", "Hora")
        boxer.AddIndex("Status+CodEspera+Data+Hora", 5, "Status", "CodEspera", "Data", "Hora")
        boxer.AddIndex("Status+Medico+Ordem", 6, "Status", "Medico", "Ordem")
        boxer.AddIndex("Status+CodEspera+Ordem", 7, "Status", "CodEspera", "Ordem")
        boxer.AddIndex("CodPaciente+Data", 8, "CodPaciente", "Data")

        Return boxer
    End Function
    ''' <summary>
    ''' This uses the same ESPERA.DAT name as Espera, but the record is only 52 bytes and Data sits
    ''' at 0, where Espera has IDSeq. A file has to be read with the layout it was written in.
    ''' </summary>
    Public Shared Function EsperaOld() As BtrvTableDef
        Dim boxer As New BtrvTableDef
        boxer.DefaultTableName = "ESPERA"
        boxer.DefaultFileName = "ESPERA.DAT"

        ' Data is the 8-byte Data type here, not characters as in Espera.
        boxer.AddField("Data", TBtrieveFieldType.Data, 0, 8)
        boxer.AddField("Medico", TBtrieveFieldType.Caracteres, 8, 8)
        boxer.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 16, 4)
        boxer.AddField("Hora", TBtrieveFieldType.Caracteres, 20, 5)
        boxer.AddField("CodConvenio", TBtrieveFieldType.IntegerCurto, 25, 2)
        boxer.AddField("Tipo", TBtrieveFieldType.Caracteres, 27, 20)
        boxer.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 47, 5)
        boxer.AddIndex("Data", 0, "Data")
        boxer.AddIndex("DataMedico", 1, "Data", "Medico")
        boxer.AddIndex("DataPaciente", 2, "Data", "CodPaciente")

        Return boxer
    End Function
    ''' <summary>
    ''' The CONSULTA record is 131 bytes, ending with VersaoSincronismo at 129–130. It has no
    ''' filler, so any added field lengthens the record.
    ''' </summary>
    Public Shared Function Visitas() As BtrvTableDef
        Dim boxer As New BtrvTableDef

        boxer.DefaultTableName = "CONSULTA"
        boxer.DefaultFileName = "CONSULTA.DAT"

        '=======================================================================================
        boxer.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 0, 4)
        boxer.AddField("DataConsulta", TBtrieveFieldType.Data, 4, 8)
        boxer.AddField("Convenio", TBtrieveFieldType.IntegerCurto, 12, 2)
        boxer.AddField("CodConsulta", TBtrieveFieldType.IntegerCurto, 14, 2)
        boxer.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 16, 2)
        boxer.AddField("HoraConsulta", TBtrieveFieldType.Caracteres, 18, 5)
        boxer.AddField("DeveGuia", TBtrieveFieldType.Caracteres, 23, 15)
        boxer.AddField("TipoConsulta", TBtrieveFieldType.Caracteres, 38, 15)
        boxer.AddField("Guia", TBtrieveFieldType.Caracteres, 53, 20)
        boxer.AddField("ValorTotal", TBtrieveFieldType.Singles, 73, 4)
        boxer.AddField("ValorPago", TBtrieveFieldType.Singles, 77, 4)
        boxer.AddField("Atendente", TBtrieveFieldType.Caracteres, 81, 8)
        boxer.AddField("Tipo", TBtrieveFieldType.Caracteres, 89, 1)
        boxer.AddField("Autorizado", TBtrieveFieldType.Caracteres, 90, 1)
        boxer.AddField("HoraAtendimento", TBtrieveFieldType.Caracteres, 91, 5)
        boxer.AddField("HoraMarcada", TBtrieveFieldType.Caracteres, 96, 5)
        boxer.AddField("DataEntrega", TBtrieveFieldType.Data, 101, 8)
        boxer.AddField("UsrInsercao", TBtrieveFieldType.Caracteres, 109, 8)
        boxer.AddField("CodCabDespesa", TBtrieveFieldType.IntegerPuro, 117, 4)

        ' DtInsercao is a 4-byte integer, while DataConsulta and DataEntrega use the 8-byte Data
        ' type. Values of the two forms need converting before they can be compared.
        boxer.AddField("DtInsercao", TBtrieveFieldType.IntegerPuro, 121, 4)
        boxer.AddField("CodObservacao", TBtrieveFieldType.IntegerPuro, 125, 4)
        boxer.AddField("VersaoSincronismo", TBtrieveFieldType.IntegerCurto, 129, 2)

        ' Key 0 combines CodPaciente and DataConsulta, so one patient's visits read in date order.
        boxer.AddIndex("PacienteDtConsulta", 0, "CodPaciente", "DataConsulta")
        boxer.AddIndex("ConvenioDtConsulta", 1, "Convenio", "DataConsulta")
        boxer.AddIndex("MedicoDtConsulta", 2, "CodMedico", "DataConsulta")
        boxer.AddIndex("ConvenioMedicoDtConsulta", 3, "Convenio", "CodMedico", "DataConsulta")
        boxer.AddIndex("DtConsulta", 4, "DataConsulta")

        Return boxer
    End Function
    ''' <summary>
    ''' The GUIA.DAT record is 697 bytes: SenhaSite at 216–225, then the newer members. Key 0 is CodPaciente
    ''' alone, even though DtConsulta follows it at offset 4.
    ''' </summary>
    Public Shared Function InfoPaciente() As BtrvTableDef
        Dim boxer As New BtrvTableDef
        boxer.DefaultTableName = "GUIA"
        boxer.DefaultFileName = "GUIA.DAT"

        boxer.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 0, 4)

        boxer.AddField("DtConsulta", TBtrieveFieldType.Data, 4, 8)

        boxer.AddField("NomeSegurado", TBtrieveFieldType.Caracteres, 12, 50)
        boxer.AddField("Matricula", TBtrieveFieldType.Caracteres, 62, 25)
        ' Validade is 10 characters, not the Data type, so it holds whatever text was written.
        boxer.AddField("Validade", TBtrieveFieldType.Caracteres, 87, 10)
        boxer.AddField("Documento", TBtrieveFieldType.Caracteres, 97, 20)
        boxer.AddField("CPF", TBtrieveFieldType.Caracteres, 117, 20)
        boxer.AddField("EMail", TBtrieveFieldType.Caracteres, 137, 40)
        boxer.AddField("AlteracaoPaciente", TBtrieveFieldType.Caracteres, 177, 13)
        boxer.AddField("Plano", TBtrieveFieldType.Caracteres, 190, 20)

        boxer.AddField("SaldoFisioterapia", TBtrieveFieldType.IntegerCurto, 210, 2)
        boxer.AddField("Saldo", TBtrieveFieldType.IntegerPuro, 212, 4)
        boxer.AddField("SenhaSite", TBtrieveFieldType.Caracteres, 216, 10)
        ' The members ClasseORMInfoPaciente adds after SenhaSite, in its order (697 bytes in all).
        boxer.AddField("CartaoNacionalSaude", TBtrieveFieldType.Caracteres, 226, 20)
        boxer.AddField("ProfissaoPai", TBtrieveFieldType.Caracteres, 246, 30)
        boxer.AddField("ProfissaoMae", TBtrieveFieldType.Caracteres, 276, 30)
        boxer.AddField("PaiPaciente", TBtrieveFieldType.Caracteres, 306, 50)
        boxer.AddField("IndicacaoPaciente", TBtrieveFieldType.Caracteres, 356, 50)
        boxer.AddField("MaePaciente", TBtrieveFieldType.Caracteres, 406, 50)
        boxer.AddField("ParentescoIndicacao", TBtrieveFieldType.Caracteres, 456, 20)
        boxer.AddField("FoneAdicional2", TBtrieveFieldType.Caracteres, 476, 20)
        boxer.AddField("TipoFoneAdicional2", TBtrieveFieldType.Caracteres, 496, 10)
        boxer.AddField("ZAPFone1", TBtrieveFieldType.Caracteres, 506, 20)
        boxer.AddField("ZAPFone2", TBtrieveFieldType.Caracteres, 526, 20)
        boxer.AddField("ZAPFone3", TBtrieveFieldType.Caracteres, 546, 20)
        boxer.AddField("FoneSMS", TBtrieveFieldType.Caracteres, 566, 1)
        boxer.AddField("OperadoraFone1", TBtrieveFieldType.Caracteres, 567, 10)
        boxer.AddField("OperadoraFone2", TBtrieveFieldType.Caracteres, 577, 10)
        boxer.AddField("OperadoraFone3", TBtrieveFieldType.Caracteres, 587, 10)
        boxer.AddField("NomeSocial", TBtrieveFieldType.Caracteres, 597, 50)
        boxer.AddField("Filler", TBtrieveFieldType.Caracteres, 647, 50)

        boxer.AddIndex("CodPaciente", 0, "CodPaciente")
        boxer.AddIndex("Matricula", 1, "Matricula")
        boxer.AddIndex("AlteracaoPaciente", 2, "AlteracaoPaciente")
        boxer.AddIndex("CPF", 3, "CPF")

        Return boxer
    End Function
    ''' <summary>
    ''' The LANCAMEN.DAT record is 387 bytes, with Filler taking the last 41 bytes (346–386).
    ''' </summary>
    Public Shared Function Lancamentos() As BtrvTableDef
        Dim boxer As New BtrvTableDef

        boxer.DefaultTableName = "LANCAMENTO"
        boxer.DefaultFileName = "LANCAMEN.DAT"

        '=======================================================================================
        boxer.AddField("CodLancamento", TBtrieveFieldType.IntegerPuro, 0, 4)
        boxer.AddField("DtLancamento", TBtrieveFieldType.Data, 4, 8)
        boxer.AddField("DtVencimento", TBtrieveFieldType.Data, 12, 8)
        boxer.AddField("DtPgto", TBtrieveFieldType.Data, 20, 8)
        boxer.AddField("TipoLancamento", TBtrieveFieldType.Caracteres, 28, 1)
        boxer.AddField("Conta", TBtrieveFieldType.Caracteres, 29, 20)
        boxer.AddField("CentroCusto", TBtrieveFieldType.IntegerPuro, 49, 4)
        boxer.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 53, 2)
        boxer.AddField("CodCategoria", TBtrieveFieldType.IntegerCurto, 55, 2)
        boxer.AddField("CodDespesa", TBtrieveFieldType.IntegerPuro, 57, 4)
        boxer.AddField("CodPaciente", TBtrieveFieldType.IntegerPuro, 61, 4)
        boxer.AddField("Descricao", TBtrieveFieldType.Caracteres, 65, 80)
        ' Valor and ValorPago are 4-byte singles. Double copies sit at 325 and 333, with
        ' UsaValorDouble at 341. Both pairs keep their space in every record.
        boxer.AddField("Valor", TBtrieveFieldType.Singles, 145, 4)
        boxer.AddField("ValorPago", TBtrieveFieldType.Singles, 149, 4)

        boxer.AddField("MeioPgto", TBtrieveFieldType.IntegerCurto, 153, 2)
        boxer.AddField("UsrLancamento", TBtrieveFieldType.Caracteres, 155, 8)
        boxer.AddField("UsrAlteracao", TBtrieveFieldType.Caracteres, 163, 8)
        boxer.AddField("UsrBaixa", TBtrieveFieldType.Caracteres, 171, 8)
        boxer.AddField("Cancelado", TBtrieveFieldType.IntegerCurto, 179, 2)
        boxer.AddField("Pago", TBtrieveFieldType.IntegerCurto, 181, 2)
        boxer.AddField("Secreto", TBtrieveFieldType.IntegerCurto, 183, 2)
        boxer.AddField("Caixa", TBtrieveFieldType.IntegerCurto, 185, 2)
        boxer.AddField("Documento1", TBtrieveFieldType.Caracteres, 187, 30)
        boxer.AddField("Documento2", TBtrieveFieldType.Caracteres, 217, 30)
        boxer.AddField("DocPgto", TBtrieveFieldType.Caracteres, 247, 30)

        boxer.AddField("CodFornecedorCliente", TBtrieveFieldType.IntegerPuro, 277, 4)
        boxer.AddField("CodBancoConta", TBtrieveFieldType.IntegerPuro, 281, 4)
        boxer.AddField("Transferencia", TBtrieveFieldType.IntegerCurto, 285, 2)
        boxer.AddField("Previsao", TBtrieveFieldType.IntegerCurto, 287, 2)
        boxer.AddField("RecebimentoDuvidoso", TBtrieveFieldType.IntegerCurto, 289, 2)
        boxer.AddField("CodLancamentoAutomatico", TBtrieveFieldType.IntegerPuro, 291, 4)
        boxer.AddField("CodParcela", TBtrieveFieldType.IntegerPuro, 295, 4)
        boxer.AddField("NumParcelas", TBtrieveFieldType.IntegerCurto, 299, 2)
        boxer.AddField("Protegido", TBtrieveFieldType.IntegerCurto, 301, 2)
        boxer.AddField("CaixaFechado", TBtrieveFieldType.IntegerCurto, 303, 2)
        boxer.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 305, 4)
        boxer.AddField("CodContaPai", TBtrieveFieldType.IntegerPuro, 309, 4)
        boxer.AddField("CodMedicoDespesa", TBtrieveFieldType.IntegerCurto, 313, 2)
        boxer.AddField("LancamentoTransferido", TBtrieveFieldType.Caracteres, 315, 1)
        boxer.AddField("HoraLancamento", TBtrieveFieldType.Caracteres, 316, 5)

        ' These fields start at 321, right after HoraLancamento (316–320). New fields should be
        ' carved out of Filler so the record stays 387 bytes.
        boxer.AddField("CodSincronismo", TBtrieveFieldType.IntegerPuro, 321, 4)
        boxer.AddField("ValorDouble", TBtrieveFieldType.Doubles, 325, 8)
        boxer.AddField("ValorPagoDouble", TBtrieveFieldType.Doubles, 333, 8)
        boxer.AddField("UsaValorDouble", TBtrieveFieldType.Caracteres, 341, 1)
        boxer.AddField("CodObservacao", TBtrieveFieldType.IntegerPuro, 342, 4)

        boxer.AddField("Filler", TBtrieveFieldType.Caracteres, 346, 41)
        '=============================================================================================0
        boxer.AddIndex("CodLancamento", 0, "CodLancamento")

        '1=CodMedico+DtVencimento
        boxer.AddIndex("MedicoVencimento", 1, "CodMedico", "DtVencimento")

        '2=CodMedico+TipoLancamento+DtVencimento
        boxer.AddIndex("MedicoTipoVencimento", 2, "CodMedico", "TipoLancamento", "DtVencimento")

        '3=CodMedico+TipoLanc+Conta+DtVencimento
        boxer.AddIndex("MedicoTipoContaVencimento", 3, "CodMedico", "TipoLancamento", "Conta", "DtVencimento")

        '4=CodMedico+TipoLanc+Fornecedor
        boxer.AddIndex("MedicoTipoFornecedorCliente", 4, "CodMedico", "TipoLancamento", "CodFornecedorCliente")

        '5=CodMedico+DtPgto
        boxer.AddIndex("MedicoPgto", 5, "CodMedico", "DtPgto")

        '6=CodMedico+Documento1
        boxer.AddIndex("MedicoDoc1", 6, "CodMedico", "Documento1")
        '7=CodMedico+Documento2
        boxer.AddIndex("MedicoDoc2", 7, "CodMedico", "Documento2")

        '8=CodMedico+TipoLancamento+DtLancamento
        boxer.AddIndex("MedicoTipoLancamento", 8, "CodMedico", "TipoLancamento", "DtLancamento")

        '9=CodMedico+TipoLancamento+DtPgto
        boxer.AddIndex("MedicoTipoPgto", 9, "CodMedico", "TipoLancamento", "DtPgto")

        '10=CodMedico+DtLancamento
        boxer.AddIndex("MedicoLancamento", 10, "CodMedico", "DtLancamento")

        '11=CodMedico+DtPgto BancoConta
        boxer.AddIndex("MedicoPgtoBancoConta", 11, "CodMedico", "DtPgto", "CodBancoConta")

        '12=CodMedico+DocPgto
        boxer.AddIndex("MedicoDocPgto", 12, "CodMedico", "DocPgto")

        Return boxer
    End Function
    ''' <summary>
    ''' The CONTAS.DAT record is 159 bytes, and Filler (84–158) is the last field.
    ''' </summary>
    Public Shared Function PlanoContas() As BtrvTableDef
        Dim boxer As New BtrvTableDef

        boxer.DefaultTableName = "PLANOCONTAS"
        boxer.DefaultFileName = "CONTAS.DAT"

        '=======================================================================================
        boxer.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 0, 4)
        boxer.AddField("NomeConta", TBtrieveFieldType.Caracteres, 4, 50)
        boxer.AddField("TipoConta", TBtrieveFieldType.Caracteres, 54, 1)
        boxer.AddField("Pai", TBtrieveFieldType.IntegerPuro, 55, 4)
        boxer.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 59, 2)
        boxer.AddField("Tipo", TBtrieveFieldType.IntegerCurto, 61, 2)
        ' CodPai_CodConta is a single 20-character field, so key 5 orders it as text. Digits
        ' inside compare character by character, not by numeric value.
        boxer.AddField("CodPai_CodConta", TBtrieveFieldType.Caracteres, 63, 20)
        boxer.AddField("ArquivoMorto", TBtrieveFieldType.Caracteres, 83, 1)
        boxer.AddField("Filler", TBtrieveFieldType.Caracteres, 84, 75)
        ' Key 0 is the integer CodConta alone. Keys 1–6 all lead with CodMedico, so they read one
        ' doctor's accounts together.
        boxer.AddIndex("CodConta", 0, "CodConta")

        '1=CodMedico + CodConta
        boxer.AddIndex("CodMedico+CodConta", 1, "CodMedico", "CodConta")

        '2=CodMedico + Nome
        boxer.AddIndex("CodMedico+NomeConta", 2, "CodMedico", "NomeConta")

        '3=CodMedico + Pai
        boxer.AddIndex("CodMedico+Pai", 3, "CodMedico", "Pai")

        '4=CodMedico+TipoConta+CodConta
        boxer.AddIndex("CodMedico+TipoConta+CodConta", 4, "CodMedico", "TipoConta", "CodConta")

        '5=Codigo+CodPai
        boxer.AddIndex("CodPai_CodConta", 5, "CodPai_CodConta")

        '6=CodMedico+TipoConta+Nome
        boxer.AddIndex("CodMedico+TipoConta+NomeConta", 6, "CodMedico", "TipoConta", "NomeConta")

        Return boxer
    End Function
    ''' <summary>
    ''' The CONTABAN.DAT record is 492 bytes. Unlike the other layouts, Filler (235–291) is not
    ''' last: Obs occupies 292–491, so resizing Filler would move Obs.
    ''' </summary>
    Public Shared Function ContasBancarias() As BtrvTableDef
        Dim boxer As New BtrvTableDef
        boxer.DefaultTableName = "CONTABANCO"
        boxer.DefaultFileName = "CONTABAN.DAT"

        '=======================================================================================
        boxer.AddField("CodConta", TBtrieveFieldType.IntegerPuro, 0, 4)
        boxer.AddField("CodMedico", TBtrieveFieldType.IntegerCurto, 4, 2)
        boxer.AddField("NomeConta", TBtrieveFieldType.Caracteres, 6, 30)
        boxer.AddField("StatusConta", TBtrieveFieldType.IntegerCurto, 36, 2)
        boxer.AddField("Banco", TBtrieveFieldType.Caracteres, 38, 30)
        boxer.AddField("Gerente", TBtrieveFieldType.Caracteres, 68, 40)
        boxer.AddField("Contato", TBtrieveFieldType.Caracteres, 108, 40)
        boxer.AddField("Telefone", TBtrieveFieldType.Caracteres, 148, 20)
        ' Saldo through JuroChequeEspecial are six 4-byte singles filling bytes 168–191.
        boxer.AddField("Saldo", TBtrieveFieldType.Singles, 168, 4)
        boxer.AddField("SaldoMedio1", TBtrieveFieldType.Singles, 172, 4)
        boxer.AddField("SaldoMedio2", TBtrieveFieldType.Singles, 176, 4)
        boxer.AddField("SaldoMedio3", TBtrieveFieldType.Singles, 180, 4)
        boxer.AddField("Limite", TBtrieveFieldType.Singles, 184, 4)
        boxer.AddField("JuroChequeEspecial", TBtrieveFieldType.Singles, 188, 4)
        boxer.AddField("Agencia", TBtrieveFieldType.Caracteres, 192, 20)
        boxer.AddField("Tipo", TBtrieveFieldType.Caracteres, 212, 1)
        boxer.AddField("NaoMostraLancamento", TBtrieveFieldType.IntegerCurto, 213, 2)
        boxer.AddField("NaoMostraFluxo", TBtrieveFieldType.IntegerCurto, 215, 2)
        boxer.AddField("NaoMostrarSaldo", TBtrieveFieldType.IntegerCurto, 217, 2)
        ' Both closing dates use the 8-byte Data type, filling bytes 219–234 right before Filler.
        boxer.AddField("DtUltimoFechamento", TBtrieveFieldType.Data, 219, 8)
        boxer.AddField("DtCaixaReaberto", TBtrieveFieldType.Data, 227, 8)
        boxer.AddField("Filler", TBtrieveFieldType.Caracteres, 235, 57)
        boxer.AddField("Obs", TBtrieveFieldType.Caracteres, 292, 200)
        '=============================================================================================0
        boxer.AddIndex("CodConta", 0, "CodConta")

        '1=NomeConta
        boxer.AddIndex("NomeConta", 1, "NomeConta")

        '2=CodMedico+Banco+NomeConta
        boxer.AddIndex("CodMedico+Banco+NomeConta", 2, "CodMedico", "Banco", "NomeConta")
        Return boxer

    End Function

End Class
