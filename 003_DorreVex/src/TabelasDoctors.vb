' Builds the catalogue of Btrieve tables for the clinic system. DataBaseDoctorsOffice maps a table
' key to a BtrieveTableInfo, which pairs a .DAT path in the system folder's DADOS subfolder with a
' BtrvTableDef. Every other shared function builds one such definition from scratch: default table
' and file names, fields by type, start byte and width, then indexes over those field names. The
' catalogue holds either a fixed set of definitions plus the agenda files and per-subfolder tables
' found on disk, or only the definitions a caller passes in. Each builder returns a new object, so
' each catalogue entry holds its own definition.
Imports DRLib
Imports System.IO
''' <summary>
''' Holds only shared functions and no fields, so nothing has to be created or initialised first,
''' and the builders can be called in any order and any number of times.
''' </summary>
Public Class TabelasDoctors

    ''' <summary>
    ''' Returns a ListaBtrieveTableInfo keyed by table name. With no VetTabelas, the keys are the
    ''' literal strings written below, not each definition's DefaultTableName, so Taxas is stored
    ''' under TAXA although it names itself TAXAS. With VetTabelas, both key and file name come from
    ''' the definition itself. A caller passing Fornecedores() therefore finds it under
    ''' FORNECEDORES, while the default build stores the same layout under FORNECEDOR.
    ''' </summary>
    Public Shared Function DataBaseDoctorsOffice(ByVal PastaSistema As String, ByVal ParamArray VetTabelas() As BtrvTableDef) As ListaBtrieveTableInfo
        Dim NomeArquivo As String
        Dim VetInfoTabela As New ListaBtrieveTableInfo
        Dim j As Integer
        ' Leaves exactly one trailing backslash so the "DADOS\" joins below are well formed:
        ' "C:\Clinica" and "C:\Clinica\\" both become "C:\Clinica\". An empty folder gives "\", so
        ' every path starts at the drive root. A Nothing folder fails here on TrimEnd, before any
        ' entry is added.
        PastaSistema = PastaSistema.TrimEnd(New Char() {"\"c}) & "\"
        ' Omitting the ParamArray gives an empty array and selects the full default catalogue plus
        ' both disk scans. Passing Nothing explicitly instead of omitting it would fail on Length.
        If VetTabelas.Length = 0 Then

            ' Each entry calls its builder (VB calls a parameterless function named without
            ' parentheses), so the BtrieveTableInfo receives a new BtrvTableDef. The file names
            ' are written out here rather than read from DefaultFileName. They currently match
            ' each builder's DefaultFileName, and both must be changed together or the two
            ' branches will open different files.
            VetInfoTabela.Add("PACIENTE", New BtrieveTableInfo(PastaSistema & "DADOS\PACIENTE.DAT", Pacientes))
            VetInfoTabela.Add("OBSPACIENTE", New BtrieveTableInfo(PastaSistema & "DADOS\OBS.DAT", ObsPaciente))
            ' DADOPACIENTE is part of the default set, while BancoImagens, whose fields and
            ' indexes are the same, is not listed here and is reached only through VetTabelas.
            VetInfoTabela.Add("DADOPACIENTE", New BtrieveTableInfo(PastaSistema & "DADOS\DADOPACI.DAT", DadosPaciente))
            VetInfoTabela.Add("OBSGERAL", New BtrieveTableInfo(PastaSistema & "DADOS\OBSGERAL.DAT", ObsGeral))

            ' CONVENIO, HISTORICO, CLINICA and TXTPACI keep the same key as their builder's
            ' DefaultTableName, so these four resolve to the same key on either branch.
            VetInfoTabela.Add("CONVENIO", New BtrieveTableInfo(PastaSistema & "DADOS\CONVENIO.DAT", Convenios))
            VetInfoTabela.Add("HISTORICO", New BtrieveTableInfo(PastaSistema & "DADOS\HISTORIC.DAT", Historico))
            VetInfoTabela.Add("CLINICA", New BtrieveTableInfo(PastaSistema & "DADOS\CLINICA.DAT", InformacoesClinicas))
            VetInfoTabela.Add("TXTPACI", New BtrieveTableInfo(PastaSistema & "DADOS\TXTPACI.DAT", TextoAnexoHistorico))

            ' The key GUIA points at InfoPaciente. The key follows the file and table name, not
            ' the builder's name, so code looking for patient extra data must ask for GUIA.
            VetInfoTabela.Add("GUIA", New BtrieveTableInfo(PastaSistema & "DADOS\GUIA.DAT", InfoPaciente))
            VetInfoTabela.Add("ESPERA", New BtrieveTableInfo(PastaSistema & "DADOS\ESPERA.DAT", Espera))
            VetInfoTabela.Add("CONSULTA", New BtrieveTableInfo(PastaSistema & "DADOS\CONSULTA.DAT", Visitas))

            ' AVISO and MENSAGEM are separate files with similar fields. Their DataEnvio fields
            ' use different date types, so records are not interchangeable between them.
            VetInfoTabela.Add("AVISO", New BtrieveTableInfo(PastaSistema & "DADOS\AVISOS.DAT", Avisos))
            VetInfoTabela.Add("MENSAGEM", New BtrieveTableInfo(PastaSistema & "DADOS\MENSAGEM.DAT", Mensagens))

            ' In this finance group the key FORNECEDOR differs from the FORNECEDORES that
            ' Fornecedores sets as DefaultTableName. The other four keys match their builders.
            VetInfoTabela.Add("LANCAMENTO", New BtrieveTableInfo(PastaSistema & "DADOS\LANCAMEN.DAT", Lancamentos))
            VetInfoTabela.Add("PLANOCONTAS", New BtrieveTableInfo(PastaSistema & "DADOS\CONTAS.DAT", PlanoContas))
            VetInfoTabela.Add("CONTABANCO", New BtrieveTableInfo(PastaSistema & "DADOS\CONTABAN.DAT", ContasBancarias))
            VetInfoTabela.Add("FORNECEDOR", New BtrieveTableInfo(PastaSistema & "DADOS\FORNECED.DAT", Fornecedores))
            VetInfoTabela.Add("BOLETOS", New BtrieveTableInfo(PastaSistema & "DADOS\BOLETO.DAT", Boletos))

            ' LEMBRETE and LICENCA are single-table groups. Their keys match their builders'
            ' DefaultTableName on both branches.
            VetInfoTabela.Add("LEMBRETE", New BtrieveTableInfo(PastaSistema & "DADOS\LEMBRETE.DAT", Lembrete))

            VetInfoTabela.Add("LICENCA", New BtrieveTableInfo(PastaSistema & "DADOS\LICENCA.DAT", Licenca))

            ' DESPESA and CABDESP are registered together. Despesas rows carry a CodCabDesp of the
            ' same TInt32 type as the CabDesp code field, and both have an index on it.
            VetInfoTabela.Add("DESPESA", New BtrieveTableInfo(PastaSistema & "DADOS\DESPESAS.DAT", Despesas))
            VetInfoTabela.Add("CABDESP", New BtrieveTableInfo(PastaSistema & "DADOS\CABDESP.DAT", CabDesp))

            ' TABELAAMB and NFSAIDA keep their builder names as keys, so lookups behave the same
            ' whichever branch built the catalogue.
            VetInfoTabela.Add("TABELAAMB", New BtrieveTableInfo(PastaSistema & "DADOS\TABELA.DAT", TabelaAMB))
            VetInfoTabela.Add("NFSAIDA", New BtrieveTableInfo(PastaSistema & "DADOS\NFSAIDA.DAT", NFSaida))

            ' PRECO matches its builder, but TAXA does not: Taxas declares TAXAS, so a catalogue
            ' built from VetTabelas holds that table under TAXAS instead.
            VetInfoTabela.Add("PRECO", New BtrieveTableInfo(PastaSistema & "DADOS\PRECOS.DAT", Precos))
            VetInfoTabela.Add("TAXA", New BtrieveTableInfo(PastaSistema & "DADOS\TAXAS.DAT", Taxas))

            ' MEDICAMENTO differs from the MEDICAMENTOS that Medicamentos declares, while
            ' INFOMEDICAMENTO matches. The subfolder scan below registers more copies of both
            ' builders under MEDICAMENTO_ and INFOMEDICAMENTO_ prefixes.
            VetInfoTabela.Add("MEDICAMENTO", New BtrieveTableInfo(PastaSistema & "DADOS\REMEDIO.DAT", Medicamentos))
            VetInfoTabela.Add("INFOMEDICAMENTO", New BtrieveTableInfo(PastaSistema & "DADOS\INFOMED.DAT", InfoMedicamentos))

            ' The key CUSTOADICIONAL differs from the CUSTOS that CustosAdicionais declares,
            ' although the file CUSTOS.DAT is the same on both branches.
            VetInfoTabela.Add("CUSTOADICIONAL", New BtrieveTableInfo(PastaSistema & "DADOS\CUSTOS.DAT", CustosAdicionais))

            ' The key INTERNACAO differs from the INTERNACOES that Internacao declares.
            VetInfoTabela.Add("INTERNACAO", New BtrieveTableInfo(PastaSistema & "DADOS\INTERNA.DAT", Internacao))

            ' TELEFONE and BIBLIOTECA are the top-level copies. The scan below adds
            ' TELEFONE_<folder> and BIBLIOTECA_<folder> entries built by the same functions.
            ' OBSFONE and CHAVEBIBLIOTECA get no per-folder copies.
            VetInfoTabela.Add("TELEFONE", New BtrieveTableInfo(PastaSistema & "DADOS\FONES.DAT", Telefones))
            VetInfoTabela.Add("OBSFONE", New BtrieveTableInfo(PastaSistema & "DADOS\OBSFONE.DAT", ObsTelefone))
            VetInfoTabela.Add("BIBLIOTECA", New BtrieveTableInfo(PastaSistema & "DADOS\BIBLIO.DAT", Biblioteca))
            VetInfoTabela.Add("CHAVEBIBLIOTECA", New BtrieveTableInfo(PastaSistema & "DADOS\CHAVES.DAT", ChaveBiblioteca))

            ' LAUDO, CABLAUDO and EXAMEPACIENTE are linked through CodCabLaudo and
            ' CodExamePaciente. ExamesPaciente indexes CodCabLaudo and Laudos indexes
            ' CodExamePaciente, so each link can be followed by key.
            VetInfoTabela.Add("LAUDO", New BtrieveTableInfo(PastaSistema & "DADOS\LAUDO.DAT", Laudos))
            VetInfoTabela.Add("CABLAUDO", New BtrieveTableInfo(PastaSistema & "DADOS\CABLAUDO.DAT", CabecalhoLaudos))
            VetInfoTabela.Add("EXAMEPACIENTE", New BtrieveTableInfo(PastaSistema & "DADOS\PROCPACI.DAT", ExamesPaciente))

            ' The agenda scan has its own Try with an empty Catch. An exception from Dir or from
            ' an Add ends only this scan: entries already added stay, and the subfolder scan below
            ' still runs.
            Try
                ' Dir with a pattern starts a new enumeration. Each later Dir() with no argument
                ' returns the next match, and "" once the matches run out, which ends the While.
                ' That enumeration state is process-wide, so no other Dir call with arguments may
                ' run between these steps.
                NomeArquivo = Dir(PastaSistema & "DADOS\*.MED", FileAttribute.Normal)
                While NomeArquivo <> ""
                    ' Skips names starting with a dot. Substring(0, 1) needs at least one
                    ' character, which holds here because an empty name has already ended the
                    ' loop.
                    If NomeArquivo.Substring(0, 1) <> "." Then
                        ' The key is AGENDA_ followed by the upper-cased StrCLeft result for the
                        ' file name. The prefix keeps these keys apart from the fixed ones.
                        ' ContainsKey keeps the first file that yields a given key and skips any
                        ' later one with the same key.
                        If Not VetInfoTabela.ContainsKey("AGENDA_" & UString.StrCLeft(NomeArquivo, ".").ToUpper) Then
                            ' Each agenda file gets its own AgendaMedica definition. The path uses
                            ' the file name as Dir returned it, not the upper-cased key.
                            ' AgendaMedica's DefaultFileName AGENDMED.DAT plays no part on this
                            ' branch.
                            VetInfoTabela.Add("AGENDA_" & UString.StrCLeft(NomeArquivo, ".").ToUpper, New BtrieveTableInfo(PastaSistema & "DADOS\" & NomeArquivo, AgendaMedica))
                        End If
                    End If
                    ' Moves the enumeration to the next .MED file. Nothing inside the loop calls
                    ' Dir with arguments, so the sequence started above stays intact.
                    NomeArquivo = Dir()
                End While
            Catch
            End Try

            ' Second independent Try: a failure while scanning subfolders discards nothing already
            ' registered, including the agenda entries above.
            Try
                ' With FileAttribute.Directory, Dir returns folders as well as plain files, and
                ' the pattern "*." keeps names with no extension. An extensionless plain file can
                ' therefore also appear; the FileExists checks below pass over it because nothing
                ' can lie beneath a file.
                NomeArquivo = Dir(PastaSistema & "DADOS\*.", FileAttribute.Directory)
                While NomeArquivo <> ""
                    ' Excludes the "." and ".." entries, and any other dot-prefixed name, so the
                    ' current and parent folders are never treated as data subfolders.
                    If NomeArquivo.Substring(0, 1) <> "." Then
                        ' FileSystem.FileExists is used here rather than Dir because a Dir call
                        ' with a pattern would restart the enumeration this loop is walking. For a
                        ' folder FILIAL holding FONES.DAT, the entry TELEFONE_FILIAL points to
                        ' DADOS\FILIAL\FONES.DAT with a Telefones definition.
                        If FileIO.FileSystem.FileExists(PastaSistema & "DADOS\" & NomeArquivo & "\FONES.DAT") Then
                            If Not VetInfoTabela.ContainsKey("TELEFONE_" & NomeArquivo.ToUpper) Then
                                VetInfoTabela.Add("TELEFONE_" & NomeArquivo.ToUpper, New BtrieveTableInfo(PastaSistema & "DADOS\" & NomeArquivo & "\FONES.DAT", Telefones))
                            End If
                        End If
                        ' Same test for the library file. A folder holding only BIBLIO.DAT gets
                        ' BIBLIOTECA_<folder> but no TELEFONE_ entry, because each file is checked
                        ' on its own.
                        If FileIO.FileSystem.FileExists(PastaSistema & "DADOS\" & NomeArquivo & "\BIBLIO.DAT") Then
                            If Not VetInfoTabela.ContainsKey("BIBLIOTECA_" & NomeArquivo.ToUpper) Then
                                VetInfoTabela.Add("BIBLIOTECA_" & NomeArquivo.ToUpper, New BtrieveTableInfo(PastaSistema & "DADOS\" & NomeArquivo & "\BIBLIO.DAT", Biblioteca))
                            End If
                        End If
                        ' Only REMEDIO.DAT is tested, but two entries follow it:
                        ' MEDICAMENTO_<folder> and INFOMEDICAMENTO_<folder>. The second points at
                        ' INFOMED.DAT in the same folder whether or not that file is present.
                        If FileIO.FileSystem.FileExists(PastaSistema & "DADOS\" & NomeArquivo & "\REMEDIO.DAT") Then
                            If Not VetInfoTabela.ContainsKey("MEDICAMENTO_" & NomeArquivo.ToUpper) Then
                                VetInfoTabela.Add("MEDICAMENTO_" & NomeArquivo.ToUpper, New BtrieveTableInfo(PastaSistema & "DADOS\" & NomeArquivo & "\REMEDIO.DAT", Medicamentos))
                            End If
                            ' Guarded separately from the MEDICAMENTO_ key, so an existing
                            ' INFOMEDICAMENTO_ entry does not stop the drug entry from being
                            ' added, and the reverse also holds.
                            If Not VetInfoTabela.ContainsKey("INFOMEDICAMENTO_" & NomeArquivo.ToUpper) Then
                                VetInfoTabela.Add("INFOMEDICAMENTO_" & NomeArquivo.ToUpper, New BtrieveTableInfo(PastaSistema & "DADOS\" & NomeArquivo & "\INFOMED.DAT", InfoMedicamentos))
                            End If
                        End If
                    End If
                    ' Advances to the next directory entry. The FileExists calls above leave Dir's
                    ' state untouched, so the walk continues where it stopped.
                    NomeArquivo = Dir()
                End While
            Catch
            End Try
        Else
            ' Caller-chosen subset: each definition is stored under its own DefaultTableName at
            ' DADOS\ plus its DefaultFileName, with no disk scan and no ContainsKey guard.
            ' AgendaMedica passed here yields the key AGENDA and file AGENDMED.DAT.
            For j = 0 To VetTabelas.Length - 1
                VetInfoTabela.Add(VetTabelas(j).DefaultTableName, New BtrieveTableInfo(PastaSistema & "DADOS\" & VetTabelas(j).DefaultFileName, VetTabelas(j)))
            Next
        End If
        ' The fixed entries are built without checking the disk, so a missing DADOS folder still
        ' returns them. Only the scanned entries depend on what exists.
        Return VetInfoTabela
    End Function

    ''' <summary>
    ''' Patient master record. The third and fourth numbers of each AddField chain, so each field
    ''' starts where the previous one ends: CodPaciente covers bytes 0–3, Nome 4–53, and DtEntrada
    ''' begins at 54. The declared fields end with Filler at 625 + 8, a span of 633 bytes. Moving
    ''' one field shifts the bytes every later field reads.
    ''' </summary>
    Public Shared Function Pacientes() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        ' Within this class, DefaultTableName and DefaultFileName are read only on the VetTabelas
        ' branch of DataBaseDoctorsOffice. The default catalogue uses its own literal key and
        ' path.
        Definicao.DefaultTableName = "PACIENTE"
        Definicao.DefaultFileName = "PACIENTE.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)

        Definicao.AddField("Nome", TBtrieveFieldType.TString, 4, 50)

        Definicao.AddField("DtEntrada", TBtrieveFieldType.TReverseDate, 54, 8)
        Definicao.AddField("DtUltimaConsulta", TBtrieveFieldType.TReverseDate, 62, 8)
        Definicao.AddField("DtRetorno", TBtrieveFieldType.TReverseDate, 70, 8)
        ' DtNascimento covers bytes 78–85. The next two fields reuse those bytes: AnoNascimento
        ' the first four (78–81) and MesDiaNascimento the last four (82–85). Writing either of
        ' them also changes DtNascimento, and the reverse holds. The chain resumes at 86 with
        ' CodMedico.
        Definicao.AddField("DtNascimento", TBtrieveFieldType.TReverseDate, 78, 8)
        Definicao.AddField("AnoNascimento", TBtrieveFieldType.TString, 78, 4)
        Definicao.AddField("MesDiaNascimento", TBtrieveFieldType.TString, 82, 4)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 86, 2)
        Definicao.AddField("NomeFonetico", TBtrieveFieldType.TString, 88, 30)
        Definicao.AddField("Sexo", TBtrieveFieldType.TString, 118, 1)
        Definicao.AddField("Cor", TBtrieveFieldType.TInt16, 119, 2)
        Definicao.AddField("EstadoCivil", TBtrieveFieldType.TInt16, 121, 2)

        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 123, 80)
        Definicao.AddField("Estado", TBtrieveFieldType.TString, 203, 2)
        Definicao.AddField("Cidade", TBtrieveFieldType.TString, 205, 20)
        Definicao.AddField("CEP", TBtrieveFieldType.TString, 225, 8)
        Definicao.AddField("Fone", TBtrieveFieldType.TString, 233, 14)
        Definicao.AddField("TipoFone", TBtrieveFieldType.TString, 247, 1)
        Definicao.AddField("Profissao", TBtrieveFieldType.TString, 248, 40)
        Definicao.AddField("Procedencia", TBtrieveFieldType.TString, 288, 30)
        Definicao.AddField("Naturalidade", TBtrieveFieldType.TString, 318, 28)
        Definicao.AddField("Pai", TBtrieveFieldType.TString, 346, 30)
        Definicao.AddField("Mae", TBtrieveFieldType.TString, 376, 30)
        Definicao.AddField("Conjuge", TBtrieveFieldType.TString, 406, 40)
        Definicao.AddField("ProfConjuge", TBtrieveFieldType.TString, 446, 40)
        Definicao.AddField("TemLembrete", TBtrieveFieldType.TString, 486, 1)
        Definicao.AddField("TemObs", TBtrieveFieldType.TString, 487, 1)
        Definicao.AddField("Medico", TBtrieveFieldType.TString, 488, 42)

        Definicao.AddField("NomeUsrMedico", TBtrieveFieldType.TString, 530, 8)
        Definicao.AddField("FoneIndicacao", TBtrieveFieldType.TString, 538, 15)
        Definicao.AddField("CodConvenio", TBtrieveFieldType.TInt16, 553, 2)
        ' ValorPagar and ValorPago are 4-byte singles, which carry about seven significant digits.
        ' 12345.67 is held to the cent, while at 123456.78 the cents start to round.
        Definicao.AddField("ValorPagar", TBtrieveFieldType.TSingle, 555, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 559, 4)
        Definicao.AddField("HoraMarcada", TBtrieveFieldType.TString, 563, 5)
        Definicao.AddField("NVisitas", TBtrieveFieldType.TInt16, 568, 2)
        Definicao.AddField("UltimoAtendimento", TBtrieveFieldType.TString, 570, 5)
        Definicao.AddField("FoneAdicional", TBtrieveFieldType.TString, 575, 15)
        Definicao.AddField("TipoFoneAdicional", TBtrieveFieldType.TString, 590, 1)
        Definicao.AddField("RecadoCom", TBtrieveFieldType.TString, 591, 10)
        Definicao.AddField("PacienteInternado", TBtrieveFieldType.TString, 601, 1)
        Definicao.AddField("TemFoto", TBtrieveFieldType.TString, 602, 1)
        Definicao.AddField("TemInfoClinicas", TBtrieveFieldType.TString, 603, 1)
        Definicao.AddField("CodigoPrimeiroMedico", TBtrieveFieldType.TInt16, 604, 2)
        Definicao.AddField("EspecialidadeFicha", TBtrieveFieldType.TInt16, 606, 2)
        Definicao.AddField("EnviarMalaDireta", TBtrieveFieldType.TString, 608, 1)
        Definicao.AddField("FotoFicha", TBtrieveFieldType.TInt16, 609, 2)
        ' UltimaAlteracao is 13 characters wide, the same width as in ObsPaciente, ObsGeral and
        ' ObsTelefone and as AlteracaoPaciente in InfoPaciente.
        Definicao.AddField("UltimaAlteracao", TBtrieveFieldType.TString, 611, 13)
        Definicao.AddField("StatusFinanceiro", TBtrieveFieldType.TString, 624, 1)

        ' Filler reserves bytes 625–632. A new field can be carved from its front without moving
        ' anything: a 2-byte TInt16 at 625 leaves Filler at 627 with width 6, and the span stays
        ' 633.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 625, 8)


        ' Indexes are numbered 0 to 7 in declaration order, so a new one would take 8. Each lists
        ' fields declared above by name, and a multi-field index orders by its fields in the order
        ' given.
        Definicao.AddIndex("CodPaciente", 0, "CodPaciente")
        Definicao.AddIndex("Nome", 1, "Nome")
        Definicao.AddIndex("DataEntrada", 2, "DtEntrada")
        Definicao.AddIndex("DataUltimaConsulta", 3, "DtUltimaConsulta")
        Definicao.AddIndex("DataRetorno", 4, "DtRetorno")
        ' The index named MesDiaNascimento is built on the whole 8-byte DtNascimento field, not on
        ' the 4-byte field of that name declared above.
        Definicao.AddIndex("MesDiaNascimento", 5, "DtNascimento")
        ' Orders by doctor code, then by last-visit date within each doctor, so one doctor's
        ' patients come out together in date order.
        Definicao.AddIndex("MedicoAtendimento", 6, "CodMedico", "DtUltimaConsulta")
        Definicao.AddIndex("NomeFonetico", 7, "NomeFonetico")


        Return Definicao
    End Function

    ''' <summary>
    ''' Free-text note per patient code: a 54-byte head (code, 13-character UltimaAlteracao, 37-byte
    ''' Filler) and then a TNote of up to 10000 at byte 54. ObsTelefone uses the same layout with
    ''' CodTelefone in place of CodPaciente.
    ''' </summary>
    Public Shared Function ObsPaciente() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "OBSPACIENTE"
        Definicao.DefaultFileName = "OBS.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("UltimaAlteracao", TBtrieveFieldType.TString, 4, 13)

        ' 4 + 13 + 37 = 54, where the note starts. A field added later should be taken from this
        ' Filler so that the note still begins at 54.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 17, 37)
        Definicao.AddField("Observacao", TBtrieveFieldType.TNote, 54, 10000)

        Definicao.AddIndex("CodPaciente", 0, "CodPaciente")

        Return Definicao
    End Function

    ''' <summary>
    ''' General notes keyed by a TInt32 CodObsGeral with a one-character Tipo. CabDesp and NFSaida
    ''' each declare a TInt32 CodObsGeral of the same type as this key.
    ''' </summary>
    Public Shared Function ObsGeral() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "OBSGERAL"
        Definicao.DefaultFileName = "OBSGERAL.DAT"

        Definicao.AddField("CodObsGeral", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 4, 1)
        Definicao.AddField("UltimaAlteracao", TBtrieveFieldType.TString, 5, 13)


        'Compativel com o codigo de obs nas tabelas acima. Soh se pode apagar do OBSGERAL depois que não tiver mais
        'nas outras tabelas.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 28, 37)
        ' Filler at 28 plus its 37 bytes puts the note at 65, eleven bytes later than the 54 used
        ' by the other note tables in this file.
        Definicao.AddField("Observacao", TBtrieveFieldType.TNote, 65, 10000)

        Definicao.AddIndex("CodObsGeral", 0, "CodObsGeral")

        Return Definicao
    End Function

    ''' <summary>
    ''' Health-plan record with 321 bytes of declared fields, ending with the one-byte ParticipaTISS
    ''' at 320. The numbered Filler fields sit between live fields rather than only at the end, so
    ''' new fields can go into those holes without shifting their neighbours.
    ''' </summary>
    Public Shared Function Convenios() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "CONVENIO"
        Definicao.DefaultFileName = "CONVENIO.DAT"

        Definicao.AddField("CodConvenio", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("NomeConvenio", TBtrieveFieldType.TString, 2, 29)
        Definicao.AddField("StatusConvenio", TBtrieveFieldType.TString, 31, 1)
        ' ValorPagar here is a TInt16, while the field of the same name in Pacientes is a TSingle.
        ' A shared name across tables does not imply the same type or width.
        Definicao.AddField("ValorPagar", TBtrieveFieldType.TInt16, 32, 2)
        Definicao.AddField("Guia", TBtrieveFieldType.TInt16, 34, 2)
        Definicao.AddField("FatorMultiplicativo", TBtrieveFieldType.TSingle, 36, 4)
        Definicao.AddField("TabelaTaxas", TBtrieveFieldType.TInt16, 40, 2)
        Definicao.AddField("ValorCH", TBtrieveFieldType.TSingle, 42, 8)
        Definicao.AddField("TabelaMateriais", TBtrieveFieldType.TInt16, 50, 2)
        Definicao.AddField("FatorMultiTaxas", TBtrieveFieldType.TSingle, 52, 4)
        Definicao.AddField("FatorMultiMateriais", TBtrieveFieldType.TSingle, 56, 4)
        Definicao.AddField("TabelaUsada", TBtrieveFieldType.TInt16, 60, 2)
        Definicao.AddField("LoteAtual", TBtrieveFieldType.TInt32, 62, 4)
        Definicao.AddField("CGC", TBtrieveFieldType.TString, 66, 20)
        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 86, 61)

        ' Filler4 (147–155), Filler3 (227–235), Filler2 (262–269) and Filler1 (300–319) are the
        ' reserved holes. For example, a 4-byte field at 300 would leave Filler1 at 304 with width
        ' 16.
        Definicao.AddField("Filler4", TBtrieveFieldType.TString, 147, 9)

        Definicao.AddField("Contato", TBtrieveFieldType.TString, 156, 30)
        Definicao.AddField("CodigoConsulta", TBtrieveFieldType.TString, 186, 10)
        Definicao.AddField("Fones", TBtrieveFieldType.TString, 196, 31)
        Definicao.AddField("Filler3", TBtrieveFieldType.TString, 227, 9)

        Definicao.AddField("DiaEntrega", TBtrieveFieldType.TString, 236, 2)
        Definicao.AddField("DiaPagamento", TBtrieveFieldType.TString, 238, 2)

        Definicao.AddField("BancoConta", TBtrieveFieldType.TString, 240, 22)

        Definicao.AddField("Filler2", TBtrieveFieldType.TString, 262, 8)

        Definicao.AddField("PrazoPgto", TBtrieveFieldType.TInt16, 270, 2)

        Definicao.AddField("CHTaxas", TBtrieveFieldType.TSingle, 272, 4)
        Definicao.AddField("CHMatMed", TBtrieveFieldType.TSingle, 276, 4)
        Definicao.AddField("PercentAnestesista1", TBtrieveFieldType.TSingle, 280, 4)
        Definicao.AddField("PercentAnestesista2", TBtrieveFieldType.TSingle, 284, 4)
        Definicao.AddField("PercentAnestesista3", TBtrieveFieldType.TSingle, 288, 4)
        Definicao.AddField("MoedaAnestesista", TBtrieveFieldType.TInt16, 292, 2)
        Definicao.AddField("ValorMoedaAnestesist", TBtrieveFieldType.TSingle, 294, 4)
        Definicao.AddField("CasasDecimais", TBtrieveFieldType.TInt16, 298, 2)

        Definicao.AddField("Filler1", TBtrieveFieldType.TString, 300, 20)

        Definicao.AddField("ParticipaTISS", TBtrieveFieldType.TString, 320, 1)

        ' Only code and name are indexed, so these are the two orderings by which plan records can
        ' be reached by key.
        Definicao.AddIndex("CodConvenio", 0, "CodConvenio")
        Definicao.AddIndex("NomeConvenio", 1, "NomeConvenio")

        Return Definicao
    End Function

    ''' <summary>
    ''' History entries per patient and visit date: a 49-byte head followed by a TNote of up to 5000
    ''' at byte 49.
    ''' </summary>
    Public Shared Function Historico() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "HISTORICO"
        Definicao.DefaultFileName = "HISTORIC.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 4, 8)

        Definicao.AddField("Atributo", TBtrieveFieldType.TString, 12, 30)

        Definicao.AddField("Observacao", TBtrieveFieldType.TString, 42, 3)
        Definicao.AddField("PosicaoAtributo", TBtrieveFieldType.TString, 45, 1)
        Definicao.AddField("CodigoHistorico", TBtrieveFieldType.TString, 46, 1)

        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 47, 2)
        ' These two TByte fields cover bytes 45 and 46, the same bytes as the string fields
        ' PosicaoAtributo and CodigoHistorico above. Writing either view changes the other, so the
        ' two pairs must be kept consistent.
        Definicao.AddField("PosicaoAtributoHistorico", TBtrieveFieldType.TByte, 45, 1)
        Definicao.AddField("PosicaoHistoricoDia", TBtrieveFieldType.TByte, 46, 1)
        Definicao.AddField("Historico", TBtrieveFieldType.TNote, 49, 5000)

        ' Chave orders by patient, then date. AtributoData groups one Atributo across patients by
        ' date. Index 2 brings together every patient seen on one date, then orders by patient and
        ' Atributo.
        Definicao.AddIndex("Chave", 0, "CodPaciente", "DataConsulta")
        Definicao.AddIndex("AtributoData", 1, "Atributo", "DataConsulta")
        Definicao.AddIndex("DataCodPacienteAtributo", 2, "DataConsulta", "CodPaciente", "Atributo")

        Return Definicao
    End Function

    ''' <summary>
    ''' Clinical attributes per patient within a Formato. Unlike Historico, the 5000-character
    ''' Historico body here is a TString at byte 57, not a TNote.
    ''' </summary>
    Public Shared Function InformacoesClinicas() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "CLINICA"
        Definicao.DefaultFileName = "CLINICA.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("Formato", TBtrieveFieldType.TString, 4, 8)
        Definicao.AddField("Atributo", TBtrieveFieldType.TString, 12, 30)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 42, 2)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 44, 8)
        Definicao.AddField("Observacao", TBtrieveFieldType.TString, 52, 5)

        Definicao.AddField("Historico", TBtrieveFieldType.TString, 57, 5000)

        Definicao.AddIndex("CodPaciente", 0, "CodPaciente")
        ' Chave covers patient, format and attribute. Index 2 drops Atributo, to list every
        ' attribute of one format. Index 3 leads with Atributo, to find the patients who have a
        ' given attribute.
        Definicao.AddIndex("Chave", 1, "CodPaciente", "Formato", "Atributo")
        Definicao.AddIndex("CodPacienteFormato", 2, "CodPaciente", "Formato")
        Definicao.AddIndex("AtributoPacienteFormato", 3, "Atributo", "CodPaciente", "Formato")

        Return Definicao
    End Function

    ''' <summary>
    ''' Text attached to a history entry, keyed by patient, date, Atributo and a one-byte position.
    ''' Atributo here is 29 characters wide, one fewer than the 30 used in Historico and
    ''' InformacoesClinicas.
    ''' </summary>
    Public Shared Function TextoAnexoHistorico() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "TXTPACI"
        Definicao.DefaultFileName = "TXTPACI.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 4, 8)

        Definicao.AddField("Atributo", TBtrieveFieldType.TString, 12, 29)

        Definicao.AddField("PosicaoHistorico", TBtrieveFieldType.TByte, 41, 1)
        Definicao.AddField("Texto", TBtrieveFieldType.TString, 42, 30000)

        ' The only index spans all four head fields, so texts sharing patient, date and attribute
        ' are ordered by PosicaoHistorico.
        Definicao.AddIndex("Chave", 0, "CodPaciente", "DataConsulta", "Atributo", "PosicaoHistorico")

        Return Definicao
    End Function

    ''' <summary>
    ''' One appointment. DataBaseDoctorsOffice calls this builder once for each .MED file it finds,
    ''' so all agenda files share this layout, and a change here applies to every one of them.
    ''' </summary>
    Public Shared Function AgendaMedica() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "AGENDA"
        Definicao.DefaultFileName = "AGENDMED.DAT"

        Definicao.AddField("Data", TBtrieveFieldType.TReverseDate, 0, 8)
        Definicao.AddField("Hora", TBtrieveFieldType.TString, 8, 5)
        Definicao.AddField("NomePaciente", TBtrieveFieldType.TString, 13, 40)
        Definicao.AddField("Atendente", TBtrieveFieldType.TString, 53, 8)
        Definicao.AddField("PacienteConfirmado", TBtrieveFieldType.TString, 61, 1)
        Definicao.AddField("TemObs", TBtrieveFieldType.TString, 62, 1)
        Definicao.AddField("Convenio", TBtrieveFieldType.TInt16, 63, 2)
        Definicao.AddField("TemFicha", TBtrieveFieldType.TInt16, 65, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 67, 13)
        ' HoraChegada is a TInt16, while the other times in this record are 5-character strings,
        ' so code handling appointment times must treat it separately.
        Definicao.AddField("HoraChegada", TBtrieveFieldType.TInt16, 80, 2)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 82, 4)

        Definicao.AddField("Efetivada", TBtrieveFieldType.TString, 86, 1)
        Definicao.AddField("Telefone", TBtrieveFieldType.TString, 87, 15)
        Definicao.AddField("UsrMarcacao", TBtrieveFieldType.TString, 102, 8)
        Definicao.AddField("DtMarcacao", TBtrieveFieldType.TReverseDate, 110, 8)
        Definicao.AddField("HoraMarcacao", TBtrieveFieldType.TString, 118, 5)
        Definicao.AddField("UsrConfirmacao", TBtrieveFieldType.TString, 123, 8)
        Definicao.AddField("DtConfirmacao", TBtrieveFieldType.TReverseDate, 131, 8)
        Definicao.AddField("HoraConfirmacao", TBtrieveFieldType.TString, 139, 5)
        Definicao.AddField("DtUltimaAlteracao", TBtrieveFieldType.TReverseDate, 144, 8)
        Definicao.AddField("HoraUltimaAlteracao", TBtrieveFieldType.TString, 152, 5)
        Definicao.AddField("CodAgendamento", TBtrieveFieldType.TInt32, 157, 4)
        Definicao.AddField("NomeAgenda", TBtrieveFieldType.TString, 161, 8)
        Definicao.AddField("EnviarSMS", TBtrieveFieldType.TString, 169, 1)

        Definicao.AddField("Observacao", TBtrieveFieldType.TString, 257, 5000)

        ' Index 0 gives one day's records. Index 1 orders them by Hora within the day, index 2 by
        ' patient name within the day, and index 3 reaches a single booking by CodAgendamento.
        Definicao.AddIndex("Data", 0, "Data")
        Definicao.AddIndex("DataHora", 1, "Data", "Hora")
        Definicao.AddIndex("DataNomePaciente", 2, "Data", "NomePaciente")
        Definicao.AddIndex("CodAgendamento", 3, "CodAgendamento")

        Return Definicao
    End Function

    ''' <summary>
    ''' Exam ordered for a patient, 75 bytes. CodCabLaudo ties it to a CabecalhoLaudos header, and
    ''' each link has its own index.
    ''' </summary>
    Public Shared Function ExamesPaciente() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "EXAMEPACIENTE"
        Definicao.DefaultFileName = "PROCPACI.DAT"

        Definicao.AddField("CodExamePaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodCabLaudo", TBtrieveFieldType.TInt32, 4, 4)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 8, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 12, 8)
        Definicao.AddField("CodProcedimento", TBtrieveFieldType.TInt16, 20, 2)
        Definicao.AddField("Status", TBtrieveFieldType.TInt16, 22, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 24, 1)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 25, 50)

        Definicao.AddIndex("DataConsulta", 0, "DataConsulta")
        ' Index 1 groups a patient's exams by date, while index 0 gives every exam of one date
        ' regardless of patient.
        Definicao.AddIndex("CodPaciente+DataConsulta", 1, "CodPaciente", "DataConsulta")
        Definicao.AddIndex("CodExamePaciente", 2, "CodExamePaciente")
        Definicao.AddIndex("CodCabLaudo", 3, "CodCabLaudo")

        Return Definicao
    End Function

    ''' <summary>
    ''' Report header, 262 bytes, with date and time pairs for launch, typing, delivery and pick-up,
    ''' and a TInt16 Status.
    ''' </summary>
    Public Shared Function CabecalhoLaudos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "CABLAUDO"
        Definicao.DefaultFileName = "CABLAUDO.DAT"

        Definicao.AddField("CodCabLaudo", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 4, 4)
        Definicao.AddField("ResponsavelTecnico", TBtrieveFieldType.TString, 8, 50)
        Definicao.AddField("Solicitante", TBtrieveFieldType.TString, 58, 50)
        Definicao.AddField("Usuario", TBtrieveFieldType.TString, 108, 8)
        Definicao.AddField("DtLancamento", TBtrieveFieldType.TReverseDate, 116, 8)
        Definicao.AddField("DtDigitacao", TBtrieveFieldType.TReverseDate, 124, 8)
        Definicao.AddField("LancadoDespesas", TBtrieveFieldType.TInt16, 132, 2)
        Definicao.AddField("DtEntrega", TBtrieveFieldType.TReverseDate, 134, 8)
        Definicao.AddField("HoraEntrega", TBtrieveFieldType.TString, 142, 5)
        Definicao.AddField("DtPegou", TBtrieveFieldType.TReverseDate, 147, 8)
        Definicao.AddField("HoraPegou", TBtrieveFieldType.TString, 155, 5)
        Definicao.AddField("Status", TBtrieveFieldType.TInt16, 160, 2)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 162, 100)

        Definicao.AddIndex("CodCabLaudo", 0, "CodCabLaudo")
        ' Status appears in three indexes. Indexes 1 and 2 lead with a date and add Status; index
        ' 4 leads with Status and then the delivery date, so the records of one status are listed
        ' by DtEntrega.
        Definicao.AddIndex("DtLancamento+Status", 1, "DtLancamento", "Status")
        Definicao.AddIndex("DtEntrega+Status", 2, "DtEntrega", "Status")
        Definicao.AddIndex("CodPaciente+DtLancamento", 3, "CodPaciente", "DtLancamento")
        Definicao.AddIndex("Status+DtEntrega", 4, "Status", "DtEntrega")
        Return Definicao
    End Function

    ''' <summary>
    ''' Report text: a 55-byte head, then a TNote of up to 50000 at byte 55, the second-largest note
    ''' width in this file after Biblioteca's 57000.
    ''' </summary>
    Public Shared Function Laudos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "LAUDO"
        Definicao.DefaultFileName = "LAUDO.DAT"

        Definicao.AddField("CodLaudo", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodExamePaciente", TBtrieveFieldType.TInt32, 4, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 8, 8)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 16, 4)
        Definicao.AddField("CodProcedimento", TBtrieveFieldType.TInt16, 20, 2)
        Definicao.AddField("Resultado", TBtrieveFieldType.TString, 22, 1)
        Definicao.AddField("Status", TBtrieveFieldType.TInt16, 23, 2)
        Definicao.AddField("DataHoraAlteracao", TBtrieveFieldType.TString, 25, 12)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 37, 18)
        Definicao.AddField("Laudo", TBtrieveFieldType.TNote, 55, 50000)

        ' Chave is led by date, then patient and procedure, so one day's reports form a contiguous
        ' range.
        Definicao.AddIndex("Chave", 0, "DataConsulta", "CodPaciente", "CodProcedimento")
        Definicao.AddIndex("CodLaudo", 1, "CodLaudo")
        Definicao.AddIndex("CodExamePaciente", 2, "CodExamePaciente")
        Return Definicao
    End Function

    ''' <summary>
    ''' Message record with delivery options, read status and a TNote body at byte 180. Mensagens
    ''' holds a similar set without CodMensagem, the read fields or Protocolo.
    ''' </summary>
    Public Shared Function Avisos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "AVISO"
        Definicao.DefaultFileName = "AVISOS.DAT"

        Definicao.AddField("CodMensagem", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("Destino", TBtrieveFieldType.TString, 4, 8)
        Definicao.AddField("TipoDestino", TBtrieveFieldType.TString, 12, 1)
        Definicao.AddField("Origem", TBtrieveFieldType.TString, 13, 8)

        Definicao.AddField("HoraEnvio", TBtrieveFieldType.TString, 21, 5)
        Definicao.AddField("HoraMarcada", TBtrieveFieldType.TString, 26, 5)

        ' DataEnvio is a TReverseDate here but a TDoubleDate in Mensagens, at a different offset,
        ' so records cannot be copied between the two tables byte for byte.
        Definicao.AddField("DataEnvio", TBtrieveFieldType.TReverseDate, 31, 8)

        Definicao.AddField("Urgente", TBtrieveFieldType.TString, 39, 1)
        Definicao.AddField("ValidaSomenteHoje", TBtrieveFieldType.TString, 40, 1)
        Definicao.AddField("ReceberRecibo", TBtrieveFieldType.TString, 41, 1)
        Definicao.AddField("MinutosValidos", TBtrieveFieldType.TInt16, 42, 2)
        Definicao.AddField("EstacaoOrigem", TBtrieveFieldType.TString, 44, 8)
        Definicao.AddField("DataMensagem", TBtrieveFieldType.TReverseDate, 52, 8)
        Definicao.AddField("HoraMensagem", TBtrieveFieldType.TString, 60, 5)
        Definicao.AddField("TipoMensagem", TBtrieveFieldType.TString, 65, 1)
        Definicao.AddField("Lida", TBtrieveFieldType.TString, 66, 1)
        Definicao.AddField("DataLida", TBtrieveFieldType.TReverseDate, 67, 8)
        Definicao.AddField("HoraLida", TBtrieveFieldType.TString, 75, 5)
        Definicao.AddField("Todos", TBtrieveFieldType.TInt16, 80, 2)
        Definicao.AddField("Permanente", TBtrieveFieldType.TInt16, 82, 2)
        Definicao.AddField("Assunto", TBtrieveFieldType.TString, 84, 64)

        Definicao.AddField("Protocolo", TBtrieveFieldType.TInt32, 148, 4)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 152, 28)

        Definicao.AddField("Mensagem", TBtrieveFieldType.TNote, 180, 10000)

        ' These four calls use the AddIndex form without an index number, unlike every other
        ' builder in this file. Adding a numbered index here would mix the two forms.
        Definicao.AddIndex("CodMensagem", "CodMensagem")
        ' DestinoLida and DestinoTipoLida reach a recipient's records by Destino and Lida.
        ' OrigemTipoLida does the same from the Origem side.
        Definicao.AddIndex("DestinoLida", "Destino", "Lida")
        Definicao.AddIndex("DestinoTipoLida", "Destino", "TipoDestino", "Lida")
        Definicao.AddIndex("OrigemTipoLida", "Origem", "TipoDestino", "Lida")

        Return Definicao
    End Function

    ''' <summary>
    ''' Head fields end at byte 62, and the TNote starts at 78. The only index is on Destino.
    ''' </summary>
    Public Shared Function Mensagens() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "MENSAGEM"
        Definicao.DefaultFileName = "MENSAGEM.DAT"

        Definicao.AddField("Destino", TBtrieveFieldType.TString, 0, 8)
        Definicao.AddField("TipoDestino", TBtrieveFieldType.TString, 8, 1)
        Definicao.AddField("Origem", TBtrieveFieldType.TString, 9, 8)

        Definicao.AddField("HoraEnvio", TBtrieveFieldType.TString, 17, 5)
        Definicao.AddField("HoraMarcada", TBtrieveFieldType.TString, 22, 5)

        Definicao.AddField("DataEnvio", TBtrieveFieldType.TDoubleDate, 27, 8)

        Definicao.AddField("Urgente", TBtrieveFieldType.TString, 35, 1)
        Definicao.AddField("ValidaSomenteHoje", TBtrieveFieldType.TString, 36, 1)
        Definicao.AddField("ReceberRecibo", TBtrieveFieldType.TString, 37, 1)
        Definicao.AddField("MinutosValidos", TBtrieveFieldType.TInt16, 38, 2)
        Definicao.AddField("EstacaoOrigem", TBtrieveFieldType.TString, 40, 8)
        Definicao.AddField("DataMensagem", TBtrieveFieldType.TReverseDate, 48, 8)
        Definicao.AddField("HoraMensagem", TBtrieveFieldType.TString, 56, 5)
        Definicao.AddField("TipoMensagem", TBtrieveFieldType.TString, 61, 1)

        Definicao.AddField("Mensagem", TBtrieveFieldType.TNote, 78, 10000)

        Definicao.AddIndex("Destino", 0, "Destino")

        Return Definicao
    End Function

    ''' <summary>
    ''' Waiting list per day. Medico here is an 8-character string, not the TInt16 doctor code used
    ''' in Visitas and Pacientes, so DataMedico groups a day's records by that string.
    ''' </summary>
    Public Shared Function Espera() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "ESPERA"
        Definicao.DefaultFileName = "ESPERA.DAT"

        Definicao.AddField("Data", TBtrieveFieldType.TReverseDate, 0, 8)
        Definicao.AddField("Medico", TBtrieveFieldType.TString, 8, 8)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 16, 4)
        Definicao.AddField("Hora", TBtrieveFieldType.TString, 20, 5)
        Definicao.AddField("CodConvenio", TBtrieveFieldType.TInt16, 25, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 27, 20)
        Definicao.AddField("HoraMarcada", TBtrieveFieldType.TString, 47, 5)

        Definicao.AddIndex("Data", 0, "Data")
        Definicao.AddIndex("DataMedico", 1, "Data", "Medico")
        Definicao.AddIndex("DataPaciente", 2, "Data", "CodPaciente")

        Return Definicao
    End Function

    ''' <summary>
    ''' Visit record, 131 bytes. DataConsulta is the last or only field of every index, combined
    ''' with patient, health plan or doctor, so each view lists visits by date within its group.
    ''' </summary>
    Public Shared Function Visitas() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "CONSULTA"
        Definicao.DefaultFileName = "CONSULTA.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("Convenio", TBtrieveFieldType.TInt16, 12, 2)
        Definicao.AddField("CodConsulta", TBtrieveFieldType.TInt16, 14, 2)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 16, 2)
        Definicao.AddField("HoraConsulta", TBtrieveFieldType.TString, 18, 5)
        Definicao.AddField("DeveGuia", TBtrieveFieldType.TString, 23, 15)
        Definicao.AddField("TipoConsulta", TBtrieveFieldType.TString, 38, 15)
        Definicao.AddField("Guia", TBtrieveFieldType.TString, 53, 20)
        Definicao.AddField("ValorTotal", TBtrieveFieldType.TSingle, 73, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 77, 4)
        Definicao.AddField("Atendente", TBtrieveFieldType.TString, 81, 8)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 89, 1)
        Definicao.AddField("Autorizado", TBtrieveFieldType.TString, 90, 1)

        Definicao.AddField("HoraAtendimento", TBtrieveFieldType.TString, 91, 5)
        Definicao.AddField("HoraMarcada", TBtrieveFieldType.TString, 96, 5)
        Definicao.AddField("DataEntrega", TBtrieveFieldType.TReverseDate, 101, 8)

        Definicao.AddField("UsrInsercao", TBtrieveFieldType.TString, 109, 8)
        ' CodCabDespesa is a TInt32, the same type as the CodCabDesp code of CabDesp.
        Definicao.AddField("CodCabDespesa", TBtrieveFieldType.TInt32, 117, 4)
        Definicao.AddField("DtInsercao", TBtrieveFieldType.TInt32, 121, 4) 'Date internamente

        Definicao.AddField("CodObservacao", TBtrieveFieldType.TInt32, 125, 4) 'Int32
        Definicao.AddField("VersaoSincronismo", TBtrieveFieldType.TInt16, 129, 2)

        Definicao.AddIndex("PacienteDtConsulta", 0, "CodPaciente", "DataConsulta")
        Definicao.AddIndex("ConvenioDtConsulta", 1, "Convenio", "DataConsulta")
        Definicao.AddIndex("MedicoDtConsulta", 2, "CodMedico", "DataConsulta")
        Definicao.AddIndex("ConvenioMedicoDtConsulta", 3, "Convenio", "CodMedico", "DataConsulta")
        Definicao.AddIndex("DtConsulta", 4, "DataConsulta")

        Return Definicao
    End Function

    ''' <summary>
    ''' Extra patient data stored in GUIA.DAT and registered under GUIA, keyed by CodPaciente like
    ''' Pacientes. It also has indexes on Matricula, AlteracaoPaciente and CPF.
    ''' </summary>
    Public Shared Function InfoPaciente() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "GUIA"
        Definicao.DefaultFileName = "GUIA.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DtConsulta", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("NomeSegurado", TBtrieveFieldType.TString, 12, 50)
        Definicao.AddField("Matricula", TBtrieveFieldType.TString, 62, 25)
        Definicao.AddField("Validade", TBtrieveFieldType.TString, 87, 10)
        Definicao.AddField("Documento", TBtrieveFieldType.TString, 97, 20)
        Definicao.AddField("CPF", TBtrieveFieldType.TString, 117, 20)

        Definicao.AddField("EMail", TBtrieveFieldType.TString, 137, 40)
        Definicao.AddField("AlteracaoPaciente", TBtrieveFieldType.TString, 177, 13)
        Definicao.AddField("Plano", TBtrieveFieldType.TString, 190, 20)

        ' SaldoFisioterapia is a TInt16 and Saldo a TInt32, so both hold whole numbers only.
        Definicao.AddField("SaldoFisioterapia", TBtrieveFieldType.TInt16, 210, 2)
        Definicao.AddField("Saldo", TBtrieveFieldType.TInt32, 212, 4)

        Definicao.AddField("SenhaSite", TBtrieveFieldType.TString, 216, 10)

        Definicao.AddIndex("CodPaciente", 0, "CodPaciente")
        Definicao.AddIndex("Matricula", 1, "Matricula")
        Definicao.AddIndex("AlteracaoPaciente", 2, "AlteracaoPaciente")
        Definicao.AddIndex("CPF", 3, "CPF")

        Return Definicao
    End Function

    ''' <summary>
    ''' Ledger entry, 387 bytes, with the largest index set in this file: 13 indexes, numbered 0 to
    ''' 12. Every index after 0 starts with CodMedico, so each doctor's entries form their own
    ''' ordered range.
    ''' </summary>
    Public Shared Function Lancamentos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "LANCAMENTO"
        Definicao.DefaultFileName = "LANCAMEN.DAT"

        Definicao.AddField("CodLancamento", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DtLancamento", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("DtVencimento", TBtrieveFieldType.TReverseDate, 12, 8)
        Definicao.AddField("DtPgto", TBtrieveFieldType.TReverseDate, 20, 8)

        Definicao.AddField("TipoLancamento", TBtrieveFieldType.TString, 28, 1) 'Debito ou Credito

        Definicao.AddField("Conta", TBtrieveFieldType.TString, 29, 20) '>20 da sub-conta

        Definicao.AddField("CentroCusto", TBtrieveFieldType.TInt32, 49, 4) 'Codigo!
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 53, 2)
        Definicao.AddField("CodCategoria", TBtrieveFieldType.TInt16, 55, 2) 'Nao usado mais
        Definicao.AddField("CodDespesa", TBtrieveFieldType.TInt32, 57, 4) 'CodigoUnico 
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 61, 4)
        Definicao.AddField("Descricao", TBtrieveFieldType.TString, 65, 80)
        Definicao.AddField("Valor", TBtrieveFieldType.TSingle, 145, 4)

        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 149, 4)
        Definicao.AddField("MeioPgto", TBtrieveFieldType.TInt16, 153, 2) 'Dinheiro ou transferencia bancaria

        Definicao.AddField("UsrLancamento", TBtrieveFieldType.TString, 155, 8)
        Definicao.AddField("UsrAlteracao", TBtrieveFieldType.TString, 163, 8)
        Definicao.AddField("UsrBaixa", TBtrieveFieldType.TString, 171, 8)

        ' Cancelado, Pago, Secreto and Caixa are TInt16, while many single-value markers in other
        ' tables are one-character strings, so comparisons on these must be numeric.
        Definicao.AddField("Cancelado", TBtrieveFieldType.TInt16, 179, 2)
        Definicao.AddField("Pago", TBtrieveFieldType.TInt16, 181, 2)
        Definicao.AddField("Secreto", TBtrieveFieldType.TInt16, 183, 2)

        Definicao.AddField("Caixa", TBtrieveFieldType.TInt16, 185, 2)

        Definicao.AddField("Documento1", TBtrieveFieldType.TString, 187, 30)
        Definicao.AddField("Documento2", TBtrieveFieldType.TString, 217, 30)
        Definicao.AddField("DocPgto", TBtrieveFieldType.TString, 247, 30)


        Definicao.AddField("CodFornecedorCliente", TBtrieveFieldType.TInt32, 277, 4)

        Definicao.AddField("CodBancoConta", TBtrieveFieldType.TInt32, 281, 4)
        Definicao.AddField("Transferencia", TBtrieveFieldType.TInt16, 285, 2)
        Definicao.AddField("Previsao", TBtrieveFieldType.TInt16, 287, 2)

        Definicao.AddField("RecebimentoDuvidoso", TBtrieveFieldType.TInt16, 289, 2)

        Definicao.AddField("CodLancamentoAutomatico", TBtrieveFieldType.TInt32, 291, 4)
        Definicao.AddField("CodParcela", TBtrieveFieldType.TInt32, 295, 4)
        Definicao.AddField("NumParcelas", TBtrieveFieldType.TInt16, 299, 2)
        Definicao.AddField("Protegido", TBtrieveFieldType.TInt16, 301, 2)
        Definicao.AddField("CaixaFechado", TBtrieveFieldType.TInt16, 303, 2)
        Definicao.AddField("CodConta", TBtrieveFieldType.TInt32, 305, 4)
        Definicao.AddField("CodContaPai", TBtrieveFieldType.TInt32, 309, 4)
        Definicao.AddField("CodMedicoDespesa", TBtrieveFieldType.TInt16, 313, 2)

        Definicao.AddField("LancamentoTransferido", TBtrieveFieldType.TString, 315, 1)
        Definicao.AddField("HoraLancamento", TBtrieveFieldType.TString, 316, 5)

        Definicao.AddField("CodSincronismo", TBtrieveFieldType.TInt32, 321, 4)
        ' These 8-byte doubles sit beside the 4-byte Valor (145) and ValorPago (149), and
        ' UsaValorDouble is a one-character string next to them. Each pair occupies its own bytes,
        ' so writing one pair leaves the other unchanged.
        Definicao.AddField("ValorDouble", TBtrieveFieldType.TDouble, 325, 8)
        Definicao.AddField("ValorPagoDouble", TBtrieveFieldType.TDouble, 333, 8)
        Definicao.AddField("UsaValorDouble", TBtrieveFieldType.TString, 341, 1)
        Definicao.AddField("CodObservacao", TBtrieveFieldType.TInt32, 342, 4)

        ' Filler covers 346–386. A new TInt32 placed at 346 would leave Filler at 350 with width
        ' 37, keeping the 387-byte span.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 346, 41)

        Definicao.AddIndex("CodLancamento", 0, "CodLancamento")
        Definicao.AddIndex("MedicoVencimento", 1, "CodMedico", "DtVencimento")
        Definicao.AddIndex("MedicoTipoVencimento", 2, "CodMedico", "TipoLancamento", "DtVencimento")
        ' Index 3 includes the 20-character Conta string, so entries are ordered by that text, not
        ' by the numeric CodConta at 305.
        Definicao.AddIndex("MedicoTipoContaVencimento", 3, "CodMedico", "TipoLancamento", "Conta", "DtVencimento")
        Definicao.AddIndex("MedicoTipoFornecedorCliente", 4, "CodMedico", "TipoLancamento", "CodFornecedorCliente")
        Definicao.AddIndex("MedicoPgto", 5, "CodMedico", "DtPgto")
        Definicao.AddIndex("MedicoDoc1", 6, "CodMedico", "Documento1")
        Definicao.AddIndex("MedicoDoc2", 7, "CodMedico", "Documento2")
        Definicao.AddIndex("MedicoTipoLancamento", 8, "CodMedico", "TipoLancamento", "DtLancamento")
        Definicao.AddIndex("MedicoTipoPgto", 9, "CodMedico", "TipoLancamento", "DtPgto")
        Definicao.AddIndex("MedicoLancamento", 10, "CodMedico", "DtLancamento")
        Definicao.AddIndex("MedicoPgtoBancoConta", 11, "CodMedico", "DtPgto", "CodBancoConta")
        Definicao.AddIndex("MedicoDocPgto", 12, "CodMedico", "DocPgto")


        Return Definicao
    End Function

    ''' <summary>
    ''' Chart of accounts, 159 bytes. Pai is a TInt32 like CodConta, index 3 groups rows by
    ''' CodMedico and Pai, and the 20-character CodPai_CodConta string is indexed alone as index 5.
    ''' </summary>
    Public Shared Function PlanoContas() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "PLANOCONTAS"
        Definicao.DefaultFileName = "CONTAS.DAT"

        Definicao.AddField("CodConta", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("NomeConta", TBtrieveFieldType.TString, 4, 50)
        Definicao.AddField("TipoConta", TBtrieveFieldType.TString, 54, 1)
        Definicao.AddField("Pai", TBtrieveFieldType.TInt32, 55, 4)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 59, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TInt16, 61, 2)
        Definicao.AddField("CodPai_CodConta", TBtrieveFieldType.TString, 63, 20)
        Definicao.AddField("ArquivoMorto", TBtrieveFieldType.TString, 83, 1)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 84, 75)


        Definicao.AddIndex("CodConta", 0, "CodConta")
        Definicao.AddIndex("CodMedico+CodConta", 1, "CodMedico", "CodConta")
        Definicao.AddIndex("CodMedico+NomeConta", 2, "CodMedico", "NomeConta")
        Definicao.AddIndex("CodMedico+Pai", 3, "CodMedico", "Pai")
        Definicao.AddIndex("CodMedico+TipoConta+CodConta", 4, "CodMedico", "TipoConta", "CodConta")
        Definicao.AddIndex("CodPai_CodConta", 5, "CodPai_CodConta")
        Definicao.AddIndex("CodMedico+TipoConta+NomeConta", 6, "CodMedico", "TipoConta", "NomeConta")

        Return Definicao
    End Function

    ''' <summary>
    ''' Bank account, 492 bytes. Money fields are TSingle, and the record ends in a 200-character
    ''' Obs string rather than a TNote.
    ''' </summary>
    Public Shared Function ContasBancarias() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "CONTABANCO"
        Definicao.DefaultFileName = "CONTABAN.DAT"

        Definicao.AddField("CodConta", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 4, 2)
        Definicao.AddField("NomeConta", TBtrieveFieldType.TString, 6, 30)
        Definicao.AddField("StatusConta", TBtrieveFieldType.TInt16, 36, 2)
        Definicao.AddField("Banco", TBtrieveFieldType.TString, 38, 30)
        Definicao.AddField("Gerente", TBtrieveFieldType.TString, 68, 40)
        Definicao.AddField("Contato", TBtrieveFieldType.TString, 108, 40)

        Definicao.AddField("Telefone", TBtrieveFieldType.TString, 148, 20)

        Definicao.AddField("Saldo", TBtrieveFieldType.TSingle, 168, 4)

        Definicao.AddField("SaldoMedio1", TBtrieveFieldType.TSingle, 172, 4)
        Definicao.AddField("SaldoMedio2", TBtrieveFieldType.TSingle, 176, 4)
        Definicao.AddField("SaldoMedio3", TBtrieveFieldType.TSingle, 180, 4)
        Definicao.AddField("Limite", TBtrieveFieldType.TSingle, 184, 4) 'FIXO!!! Nao pode mudar mais
        Definicao.AddField("JuroChequeEspecial", TBtrieveFieldType.TSingle, 188, 4)

        Definicao.AddField("Agencia", TBtrieveFieldType.TString, 192, 20)

        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 212, 1)

        Definicao.AddField("NaoMostraLancamento", TBtrieveFieldType.TInt16, 213, 2)
        Definicao.AddField("NaoMostraFluxo", TBtrieveFieldType.TInt16, 215, 2)
        Definicao.AddField("NaoMostrarSaldo", TBtrieveFieldType.TInt16, 217, 2)

        ' The last two dates come straight after the three TInt16 display settings, and Filler
        ' (235–291) separates them from Obs.
        Definicao.AddField("DtUltimoFechamento", TBtrieveFieldType.TReverseDate, 219, 8)
        Definicao.AddField("DtCaixaReaberto", TBtrieveFieldType.TReverseDate, 227, 8)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 235, 57)

        Definicao.AddField("Obs", TBtrieveFieldType.TString, 292, 200)

        Definicao.AddIndex("CodConta", 0, "CodConta")
        Definicao.AddIndex("NomeConta", 1, "NomeConta")
        Definicao.AddIndex("CodMedico+Banco+NomeConta", 2, "CodMedico", "Banco", "NomeConta")

        Return Definicao
    End Function

    ''' <summary>
    ''' Bank slip, 658 bytes. CodigoBanco and CodigoInterno are 20-character strings, not numbers,
    ''' and each has its own index.
    ''' </summary>
    Public Shared Function Boletos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "BOLETOS"
        Definicao.DefaultFileName = "BOLETO.DAT"

        'A da bb eh o numero do documento acima de 100000
        Definicao.AddField("CodigoBanco", TBtrieveFieldType.TString, 0, 20)
        Definicao.AddField("CodigoInterno", TBtrieveFieldType.TString, 20, 20)

        Definicao.AddField("DtEmissao", TBtrieveFieldType.TReverseDate, 40, 8)
        Definicao.AddField("DtVencimento", TBtrieveFieldType.TReverseDate, 48, 8)
        Definicao.AddField("DtPagamento", TBtrieveFieldType.TReverseDate, 56, 8)
        Definicao.AddField("Impresso", TBtrieveFieldType.TString, 64, 1)

        Definicao.AddField("Valor", TBtrieveFieldType.TSingle, 65, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 69, 4)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 73, 1)

        Definicao.AddField("Referencia", TBtrieveFieldType.TString, 74, 255)

        Definicao.AddField("CodigoCliente", TBtrieveFieldType.TInt32, 329, 4)
        Definicao.AddField("NomeCliente", TBtrieveFieldType.TString, 333, 50)
        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 383, 80)
        Definicao.AddField("Cidade", TBtrieveFieldType.TString, 463, 20)
        Definicao.AddField("Estado", TBtrieveFieldType.TString, 483, 2)
        Definicao.AddField("CEP", TBtrieveFieldType.TString, 485, 8)
        Definicao.AddField("CGC_CPF", TBtrieveFieldType.TString, 493, 14)

        Definicao.AddField("Revenda", TBtrieveFieldType.TString, 507, 50)
        Definicao.AddField("TipoEndereco", TBtrieveFieldType.TString, 557, 1)

        Definicao.AddField("Banco", TBtrieveFieldType.TInt16, 558, 2)
        Definicao.AddField("Comissao", TBtrieveFieldType.TSingle, 560, 4)

        ' BoletoCancelado, BoletoExportado and AvisaBaixa are TInt16, while Impresso is a
        ' one-character string that is indexed by itself (index 5).
        Definicao.AddField("BoletoCancelado", TBtrieveFieldType.TInt16, 564, 2)
        Definicao.AddField("BoletoExportado", TBtrieveFieldType.TInt16, 566, 2)

        Definicao.AddField("CodigoRevenda", TBtrieveFieldType.TInt32, 568, 4)

        Definicao.AddField("CodCabDesp", TBtrieveFieldType.TInt32, 572, 4)
        Definicao.AddField("CodNF", TBtrieveFieldType.TInt32, 576, 4)
        Definicao.AddField("AvisaBaixa", TBtrieveFieldType.TInt16, 580, 2)

        Definicao.AddField("DataAcessoWeb", TBtrieveFieldType.TReverseDate, 582, 8)
        Definicao.AddField("DataEmailLembrete", TBtrieveFieldType.TReverseDate, 590, 8)
        Definicao.AddField("IgnoraCobranca", TBtrieveFieldType.TInt16, 598, 2) 'INT16 para facilitar posterior
        Definicao.AddField("TipoEnvio", TBtrieveFieldType.TString, 600, 20)
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 620, 38)

        Definicao.AddIndex("CodigoBanco", 0, "CodigoBanco")
        Definicao.AddIndex("CodigoInterno", 1, "CodigoInterno")
        Definicao.AddIndex("DtEmissao", 2, "DtEmissao")
        Definicao.AddIndex("DtVencimento", 3, "DtVencimento")
        Definicao.AddIndex("DtPagamento", 4, "DtPagamento")
        Definicao.AddIndex("Impresso", 5, "Impresso")
        Definicao.AddIndex("CodigoCliente", 6, "CodigoCliente")
        Definicao.AddIndex("NomeCliente", 7, "NomeCliente")
        Definicao.AddIndex("Revenda", 8, "Revenda")
        Definicao.AddIndex("CodigoRevenda", 9, "CodigoRevenda")

        ' Index 10 reaches slips by CodCabDesp, a TInt32 like the code of the same name in
        ' CabDesp.
        Definicao.AddIndex("CodCabDesp", 10, "CodCabDesp")
        Return Definicao
    End Function

    ''' <summary>
    ''' Reminder per patient: a 4-byte code, 178 characters of text and a 2-character
    ''' AvisoAutomatico, 184 bytes in all. The code field is spelled CodigoPaciente, not CodPaciente
    ''' as in most patient tables, so lookups by field name must use this spelling.
    ''' </summary>
    Public Shared Function Lembrete() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "LEMBRETE"
        Definicao.DefaultFileName = "LEMBRETE.DAT"

        Definicao.AddField("CodigoPaciente", TBtrieveFieldType.TInt32, 0, 4)

        Definicao.AddField("Lembrete", TBtrieveFieldType.TString, 4, 178)

        Definicao.AddField("AvisoAutomatico", TBtrieveFieldType.TString, 182, 2)

        Definicao.AddIndex("CodigoPaciente", 0, "CodigoPaciente")

        Return Definicao
    End Function

    ''' <summary>
    ''' License event log, 276 bytes. Data and Hora are 4-byte TBtrieveDate and TBtrieveTime, the
    ''' only fields of those types in this file, rather than the 8-byte TReverseDate used elsewhere.
    ''' </summary>
    Public Shared Function Licenca() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "LICENCA"
        Definicao.DefaultFileName = "LICENCA.DAT"

        Definicao.AddField("Data", TBtrieveFieldType.TBtrieveDate, 0, 4)
        Definicao.AddField("Hora", TBtrieveFieldType.TBtrieveTime, 4, 4)

        Definicao.AddField("Usuario", TBtrieveFieldType.TString, 8, 8)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 16, 1)
        Definicao.AddField("Cliente", TBtrieveFieldType.TInt32, 17, 4)
        Definicao.AddField("NumeroSerie", TBtrieveFieldType.TString, 21, 20)
        ' Chave is a 22-character string with its own index (3), separate from NumeroSerie, which
        ' index 4 pairs with Data.
        Definicao.AddField("Chave", TBtrieveFieldType.TString, 41, 22)

        Definicao.AddField("NumeroSerieAntigo", TBtrieveFieldType.TString, 63, 20)
        Definicao.AddField("NumeroSerieNovo", TBtrieveFieldType.TString, 83, 20)
        Definicao.AddField("LicencasAntigo", TBtrieveFieldType.TInt32, 103, 4)
        Definicao.AddField("LicencasNovo", TBtrieveFieldType.TInt32, 107, 4)
        Definicao.AddField("VersaoAntigo", TBtrieveFieldType.TString, 111, 5)
        Definicao.AddField("VersaoNovo", TBtrieveFieldType.TString, 116, 5)
        Definicao.AddField("ModeloProteq", TBtrieveFieldType.TString, 121, 1)
        Definicao.AddField("BufferProteq", TBtrieveFieldType.TString, 122, 50)
        Definicao.AddField("NomeCliente", TBtrieveFieldType.TString, 172, 50)
        Definicao.AddField("Revenda", TBtrieveFieldType.TString, 222, 30)
        Definicao.AddField("CodCabDesp", TBtrieveFieldType.TInt32, 252, 4)

        Definicao.AddField("CodRevenda", TBtrieveFieldType.TInt32, 256, 4)

        ' Filer reserves bytes 260–275, the room left for new fields at the end of the record.
        Definicao.AddField("Filer", TBtrieveFieldType.TString, 260, 16)

        Definicao.AddIndex("Data", 0, "Data")
        Definicao.AddIndex("ClienteData", 1, "Cliente", "Data")
        Definicao.AddIndex("TipoData", 2, "Tipo", "Data")
        Definicao.AddIndex("Chave", 3, "Chave")
        Definicao.AddIndex("NumeroSerieData", 4, "NumeroSerie", "Data")
        Definicao.AddIndex("CodCabDesp", 5, "CodCabDesp")

        Return Definicao
    End Function
    ''' <summary>
    ''' Expense line per visit, 138 bytes. CodDespesa is a TInt16 here, while Lancamentos declares a
    ''' TInt32 CodDespesa. CodUnicoDespesas is this table's TInt32 code, with its own index 4.
    ''' </summary>
    Public Shared Function Despesas() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "DESPESA"
        Definicao.DefaultFileName = "DESPESAS.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("TipoDespesa", TBtrieveFieldType.TString, 12, 1)
        Definicao.AddField("CodDespesa", TBtrieveFieldType.TInt16, 13, 2)
        Definicao.AddField("CodigoSup", TBtrieveFieldType.TString, 15, 20)
        Definicao.AddField("Quantidade", TBtrieveFieldType.TSingle, 35, 4)
        Definicao.AddField("ValorUnitario", TBtrieveFieldType.TSingle, 39, 4)
        Definicao.AddField("Valor", TBtrieveFieldType.TSingle, 43, 4)
        Definicao.AddField("Medico", TBtrieveFieldType.TInt16, 47, 2)
        Definicao.AddField("ValorCH", TBtrieveFieldType.TSingle, 49, 4)
        Definicao.AddField("Convenio", TBtrieveFieldType.TInt16, 53, 2)

        Definicao.AddField("CodigoStr", TBtrieveFieldType.TString, 55, 6)
        Definicao.AddField("CampoAux", TBtrieveFieldType.TInt16, 61, 2)

        Definicao.AddField("Grupo", TBtrieveFieldType.TString, 63, 20)

        Definicao.AddField("Status", TBtrieveFieldType.TString, 83, 1)
        ' DataFaturamento is declared TString, while DataConsulta and DtRepasse are TReverseDate,
        ' so the three dates are not stored the same way.
        Definicao.AddField("DataFaturamento", TBtrieveFieldType.TString, 84, 8)

        Definicao.AddField("CodCabDesp", TBtrieveFieldType.TInt32, 92, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 96, 4)
        Definicao.AddField("DtRepasse", TBtrieveFieldType.TReverseDate, 100, 8)
        Definicao.AddField("CodUnicoDespesas", TBtrieveFieldType.TInt32, 108, 4)
        Definicao.AddField("ValorOriginal", TBtrieveFieldType.TSingle, 112, 4)

        Definicao.AddField("Filler", TBtrieveFieldType.TString, 116, 22)

        Definicao.AddIndex("CodPacDtConsCodDespTipoDesp", 0, "CodPaciente", "DataConsulta", "CodDespesa", "TipoDespesa")
        Definicao.AddIndex("DataConsultaTipoDespesa", 1, "DataConsulta", "TipoDespesa")
        ' The index named CodPaciente is built on DataConsulta alone, so it orders every patient's
        ' lines by date.
        Definicao.AddIndex("CodPaciente", 2, "DataConsulta")
        Definicao.AddIndex("CodCabDesp", 3, "CodCabDesp")
        Definicao.AddIndex("CodUnicoDespesas", 4, "CodUnicoDespesas")
        Return Definicao
    End Function

    ''' <summary>
    ''' Expense header per visit, 267 bytes, holding totals, up to four payment date and value
    ''' pairs, CID codes and repass figures. CodCabDesp at 134 is its TInt32 code, and Despesas,
    ''' Boletos and Licenca declare TInt32 fields of the same name.
    ''' </summary>
    Public Shared Function CabDesp() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "CABDESP"
        Definicao.DefaultFileName = "CABDESP.DAT"

        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataConsulta", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("AutorizacaoConvenio", TBtrieveFieldType.TString, 12, 20)

        Definicao.AddField("TotalServicos", TBtrieveFieldType.TSingle, 32, 4)
        ' Valor is a TInt16 between two TSingle totals, so it holds whole numbers only.
        Definicao.AddField("Valor", TBtrieveFieldType.TInt16, 36, 2)
        Definicao.AddField("ValorTotal", TBtrieveFieldType.TSingle, 38, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 42, 4)
        Definicao.AddField("Pagamento1", TBtrieveFieldType.TReverseDate, 46, 8)
        Definicao.AddField("Valor1", TBtrieveFieldType.TSingle, 54, 4)
        Definicao.AddField("Pagamento2", TBtrieveFieldType.TReverseDate, 58, 8)
        Definicao.AddField("Valor2", TBtrieveFieldType.TSingle, 66, 4)
        Definicao.AddField("Pagamento3", TBtrieveFieldType.TReverseDate, 70, 8)
        Definicao.AddField("Valor3", TBtrieveFieldType.TSingle, 78, 4)

        Definicao.AddField("CRMMedicoSolicitante", TBtrieveFieldType.TInt32, 82, 4)

        Definicao.AddField("TotalCH", TBtrieveFieldType.TInt16, 86, 2)
        Definicao.AddField("TotalProcedimentos", TBtrieveFieldType.TSingle, 88, 4)
        Definicao.AddField("TotalMateriais", TBtrieveFieldType.TSingle, 92, 4)
        Definicao.AddField("TotalTaxas", TBtrieveFieldType.TSingle, 96, 4)
        Definicao.AddField("Executado", TBtrieveFieldType.TInt16, 100, 2)
        Definicao.AddField("ValorDescontoRepasse", TBtrieveFieldType.TSingle, 102, 4)
        Definicao.AddField("EstoqueJaBaixado", TBtrieveFieldType.TInt16, 106, 2)
        Definicao.AddField("CodMedico", TBtrieveFieldType.TInt16, 108, 2)
        Definicao.AddField("TemObs", TBtrieveFieldType.TInt16, 110, 2)
        Definicao.AddField("ParcelaDespesas", TBtrieveFieldType.TInt16, 112, 2)
        Definicao.AddField("TotalOutros", TBtrieveFieldType.TSingle, 114, 4)
        Definicao.AddField("Convenio", TBtrieveFieldType.TInt16, 118, 2)
        Definicao.AddField("CodObsGeral", TBtrieveFieldType.TInt32, 120, 4)

        Definicao.AddField("UFCRMSolicitante", TBtrieveFieldType.TString, 124, 2)

        Definicao.AddField("DespesaExportada", TBtrieveFieldType.TString, 126, 1)
        Definicao.AddField("Urgencia", TBtrieveFieldType.TString, 127, 1)
        Definicao.AddField("PercentualMedicoHosp", TBtrieveFieldType.TInt16, 128, 2)

        Definicao.AddField("Status", TBtrieveFieldType.TString, 130, 1)

        Definicao.AddField("Filler", TBtrieveFieldType.TString, 131, 2)

        Definicao.AddField("DiaHorarioEspecial", TBtrieveFieldType.TString, 133, 1)

        Definicao.AddField("CodCabDesp", TBtrieveFieldType.TInt32, 134, 4)

        Definicao.AddField("Guia", TBtrieveFieldType.TString, 138, 20)
        Definicao.AddField("CodLote", TBtrieveFieldType.TInt32, 158, 4)

        Definicao.AddField("CID1", TBtrieveFieldType.TString, 162, 7)
        Definicao.AddField("CID2", TBtrieveFieldType.TString, 169, 7)
        Definicao.AddField("CID3", TBtrieveFieldType.TString, 176, 7)
        Definicao.AddField("ValorHospital", TBtrieveFieldType.TSingle, 183, 4)
        Definicao.AddField("ValorRepasse", TBtrieveFieldType.TSingle, 187, 4)
        Definicao.AddField("UsrInsercao", TBtrieveFieldType.TString, 191, 8)
        Definicao.AddField("UsrAlteracao", TBtrieveFieldType.TString, 199, 8)
        Definicao.AddField("GrupoUsrInsercao", TBtrieveFieldType.TString, 207, 8)
        Definicao.AddField("ValorDesconto", TBtrieveFieldType.TSingle, 215, 4)


        Definicao.AddField("InfoRepasse", TBtrieveFieldType.TString, 219, 16)
        Definicao.AddField("InfoFaturamento", TBtrieveFieldType.TString, 235, 16)

        Definicao.AddField("CodCentroReceita", TBtrieveFieldType.TInt32, 251, 4)

        ' Unlike Pagamento1 to 3, which are TReverseDate, Pagamento4 is declared TString, so code
        ' that treats the four payments alike must handle this one separately.
        Definicao.AddField("Pagamento4", TBtrieveFieldType.TString, 255, 8) 'Date
        Definicao.AddField("Valor4", TBtrieveFieldType.TSingle, 263, 4)


        ' Index 0 joins patient and date, the same pair Despesas leads with in its index 0.
        ' Indexes 4 and 5 both end with the 20-character Guia, and the index named Convenio is
        ' keyed on Convenio then Guia.
        Definicao.AddIndex("CodPacienteDataConsulta", 0, "CodPaciente", "DataConsulta")
        Definicao.AddIndex("DataConsulta", 1, "DataConsulta")

        Definicao.AddIndex("CodCabDesp", 2, "CodCabDesp")

        Definicao.AddIndex("CodLote", 3, "CodLote")
        Definicao.AddIndex("CodLoteGuia", 4, "CodLote", "Guia")
        Definicao.AddIndex("Convenio", 5, "Convenio", "Guia")

        Return Definicao
    End Function

    ''' <summary>
    ''' Procedure table, 247 bytes, keyed by a TInt16 CodProcedimento, the same type used by
    ''' ExamesPaciente, Laudos, CustosAdicionais and the three Procedimento fields of Internacao.
    ''' </summary>
    Public Shared Function TabelaAMB() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "TABELAAMB"
        Definicao.DefaultFileName = "TABELA.DAT"

        Definicao.AddField("CodProcedimento", TBtrieveFieldType.TInt16, 0, 2)

        Definicao.AddField("Procedimento", TBtrieveFieldType.TString, 2, 120)


        Definicao.AddField("CodTabela", TBtrieveFieldType.TString, 122, 11)
        Definicao.AddField("Filme", TBtrieveFieldType.TSingle, 133, 4)
        Definicao.AddField("CustosOperacionais", TBtrieveFieldType.TInt16, 137, 2)
        Definicao.AddField("NumCh", TBtrieveFieldType.TInt16, 139, 2)
        Definicao.AddField("TemLaudo", TBtrieveFieldType.TInt16, 141, 2)
        Definicao.AddField("OutrosCustos", TBtrieveFieldType.TInt16, 143, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 145, 1)
        Definicao.AddField("CustoParticular", TBtrieveFieldType.TSingle, 146, 4)
        Definicao.AddField("ValorParticular", TBtrieveFieldType.TSingle, 150, 4)
        Definicao.AddField("Honorarios", TBtrieveFieldType.TSingle, 154, 4)
        Definicao.AddField("Auxiliar", TBtrieveFieldType.TSingle, 158, 4)
        Definicao.AddField("Anestesia", TBtrieveFieldType.TSingle, 162, 4)
        Definicao.AddField("Materiais", TBtrieveFieldType.TSingle, 166, 4)
        Definicao.AddField("Taxas", TBtrieveFieldType.TSingle, 170, 4)
        Definicao.AddField("Outros", TBtrieveFieldType.TSingle, 174, 4)
        Definicao.AddField("TempoRealizacao", TBtrieveFieldType.TInt16, 178, 2)

        Definicao.AddField("TipoAtendimento", TBtrieveFieldType.TInt16, 180, 2)

        ' This Filler sits mid-record (182–228), so fields added after it (229 onward) did not
        ' shift TempoRealizacao or TipoAtendimento. New fields can take bytes from its front.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 182, 47)

        Definicao.AddField("CodCentroReceita", TBtrieveFieldType.TInt32, 229, 4) 'Funcao Equivale no CABDESP
        Definicao.AddField("Auxiliares", TBtrieveFieldType.TInt16, 233, 2)
        Definicao.AddField("Grupo", TBtrieveFieldType.TString, 235, 10)
        Definicao.AddField("Porte", TBtrieveFieldType.TInt16, 245, 2)

        Definicao.AddIndex("CodProcedimento", 0, "CodProcedimento")
        Definicao.AddIndex("Procedimento", 1, "Procedimento")
        Definicao.AddIndex("CodTabela", 2, "CodTabela")

        Return Definicao
    End Function

    ''' <summary>
    ''' Price per exam per price table, 46 bytes: two TSingle values around a 30-character Codigo.
    ''' Index 0 groups one exam's prices across tables, and index 2 lists all rows of one table.
    ''' </summary>
    Public Shared Function Precos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "PRECO"
        Definicao.DefaultFileName = "PRECOS.DAT"

        Definicao.AddField("CodTabelaPrecos", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodExame", TBtrieveFieldType.TInt32, 4, 4)



        Definicao.AddField("Valor1", TBtrieveFieldType.TSingle, 8, 4)
        Definicao.AddField("Codigo", TBtrieveFieldType.TString, 12, 30)
        Definicao.AddField("Valor2", TBtrieveFieldType.TSingle, 42, 4)

        Definicao.AddIndex("CodExame", 0, "CodExame", "CodTabelaPrecos")
        Definicao.AddIndex("CodigoCodTabelaPrecos", 1, "Codigo", "CodTabelaPrecos")
        Definicao.AddIndex("CodTabelaPrecos", 2, "CodTabelaPrecos")

        Return Definicao
    End Function

    ''' <summary>
    ''' Outgoing invoice record, 462 bytes. Because CodPacienteConvenio is indexed alone, a lookup
    ''' by that code can return rows of either Tipo, and Tipo has to be checked on each row.
    ''' </summary>
    Public Shared Function NFSaida() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "NFSAIDA"
        Definicao.DefaultFileName = "NFSAIDA.DAT"

        Definicao.AddField("Codigo", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("CodPacienteConvenio", TBtrieveFieldType.TInt32, 4, 4) 'Ou Paciente ou Convenio
        Definicao.AddField("Tipo", TBtrieveFieldType.TInt16, 8, 2) 'Convenio ou paciente
        Definicao.AddField("CodLote", TBtrieveFieldType.TInt32, 10, 4)
        Definicao.AddField("CodCabDespInternacao", TBtrieveFieldType.TInt32, 14, 4)
        Definicao.AddField("Internado", TBtrieveFieldType.TInt16, 18, 2)
        Definicao.AddField("Nome", TBtrieveFieldType.TString, 20, 60)
        Definicao.AddField("CNPJCPF", TBtrieveFieldType.TString, 80, 14)
        Definicao.AddField("InscricaoMunicipal", TBtrieveFieldType.TString, 94, 20)
        Definicao.AddField("InscricaoEstadual", TBtrieveFieldType.TString, 114, 20)
        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 134, 80)
        Definicao.AddField("Numero", TBtrieveFieldType.TInt32, 214, 4)
        Definicao.AddField("Complemento", TBtrieveFieldType.TString, 218, 40)
        Definicao.AddField("Bairro", TBtrieveFieldType.TString, 258, 40)
        Definicao.AddField("CEP", TBtrieveFieldType.TString, 298, 8)

        Definicao.AddField("CodMunicipio", TBtrieveFieldType.TInt32, 306, 4)

        Definicao.AddField("Cidade", TBtrieveFieldType.TString, 310, 40)
        Definicao.AddField("Estado", TBtrieveFieldType.TString, 350, 2)
        Definicao.AddField("DataEmissao", TBtrieveFieldType.TReverseDate, 352, 8)

        Definicao.AddField("CodMunicipioServico", TBtrieveFieldType.TInt32, 360, 4)

        Definicao.AddField("CidadeServico", TBtrieveFieldType.TString, 364, 40)
        Definicao.AddField("EstadoServico", TBtrieveFieldType.TString, 404, 2)
        Definicao.AddField("CodObsGeral", TBtrieveFieldType.TInt32, 406, 4)

        ' Amounts and taxes are TSingle, each 4 bytes, laid end to end from 410 to 453 before
        ' NumeroNF.
        Definicao.AddField("ValorServico", TBtrieveFieldType.TSingle, 410, 4)
        Definicao.AddField("Desconto", TBtrieveFieldType.TSingle, 414, 4)
        Definicao.AddField("ValorNota", TBtrieveFieldType.TSingle, 418, 4)

        Definicao.AddField("BaseCalculo", TBtrieveFieldType.TSingle, 422, 4)
        Definicao.AddField("Deducoes", TBtrieveFieldType.TSingle, 426, 4)
        Definicao.AddField("PIS", TBtrieveFieldType.TSingle, 430, 4)
        Definicao.AddField("COFINS", TBtrieveFieldType.TSingle, 434, 4)
        Definicao.AddField("INSS", TBtrieveFieldType.TSingle, 438, 4)
        Definicao.AddField("IR", TBtrieveFieldType.TSingle, 442, 4)
        Definicao.AddField("CSLL", TBtrieveFieldType.TSingle, 446, 4)

        Definicao.AddField("NumeroNF", TBtrieveFieldType.TInt32, 450, 4)
        Definicao.AddField("FilerValor1", TBtrieveFieldType.TSingle, 454, 4)
        Definicao.AddField("FilerValor2", TBtrieveFieldType.TSingle, 458, 4)

        Definicao.AddIndex("Codigo", 0, "Codigo")
        Definicao.AddIndex("CodPacienteConvenio", 1, "CodPacienteConvenio")
        Definicao.AddIndex("CodLote", 2, "CodLote")
        Return Definicao
    End Function

    ''' <summary>
    ''' A TInt16 fee code and a 50-character name, indexed both ways. CustosAdicionais refers to
    ''' fees through TInt16 CodigoTaxa fields of the same width.
    ''' </summary>
    Public Shared Function Taxas() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "TAXAS"
        Definicao.DefaultFileName = "TAXAS.DAT"

        Definicao.AddField("CodTaxa", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("Taxa", TBtrieveFieldType.TString, 2, 50)

        Definicao.AddIndex("CodTaxa", 0, "CodTaxa")
        Definicao.AddIndex("Taxa", 1, "Taxa")

        Return Definicao
    End Function

    ''' <summary>
    ''' Supplier record: a 505-byte head, then a TNote Obs of up to 1000. CodFornecedor is a TInt16,
    ''' while Lancamentos holds CodFornecedorCliente as a TInt32, so codes up to 32767 fit in both.
    ''' </summary>
    Public Shared Function Fornecedores() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "FORNECEDORES"
        Definicao.DefaultFileName = "FORNECED.DAT"

        Definicao.AddField("CodFornecedor", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("NomeFornecedor", TBtrieveFieldType.TString, 2, 50)

        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 52, 80)
        Definicao.AddField("Cidade", TBtrieveFieldType.TString, 132, 30)
        Definicao.AddField("Estado", TBtrieveFieldType.TString, 162, 2)
        Definicao.AddField("CEP", TBtrieveFieldType.TString, 164, 9)
        Definicao.AddField("EMail1", TBtrieveFieldType.TString, 173, 40)
        Definicao.AddField("EMail2", TBtrieveFieldType.TString, 213, 40)
        Definicao.AddField("Contato", TBtrieveFieldType.TString, 253, 50)
        Definicao.AddField("Fone1", TBtrieveFieldType.TString, 303, 20)
        Definicao.AddField("Fone2", TBtrieveFieldType.TString, 323, 20)
        Definicao.AddField("Fone3", TBtrieveFieldType.TString, 343, 20)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 363, 30)
        Definicao.AddField("DtUltimaCompra", TBtrieveFieldType.TReverseDate, 393, 8)
        Definicao.AddField("ValorUltimaCompra", TBtrieveFieldType.TSingle, 401, 4)
        ' The account links are TInt32, the same type as CodConta in PlanoContas.
        Definicao.AddField("CodContaPrincipal", TBtrieveFieldType.TInt32, 405, 4)
        Definicao.AddField("CodContaSecundaria", TBtrieveFieldType.TInt32, 409, 4)
        Definicao.AddField("DescricaoLancamento", TBtrieveFieldType.TString, 413, 50)
        Definicao.AddField("CGC", TBtrieveFieldType.TString, 463, 18)
        Definicao.AddField("InscricaoEstadual", TBtrieveFieldType.TString, 481, 16)

        Definicao.AddField("Filler", TBtrieveFieldType.TString, 497, 8)

        Definicao.AddField("Obs", TBtrieveFieldType.TNote, 505, 1000)

        Definicao.AddIndex("CodFornecedor", 0, "CodFornecedor")
        Definicao.AddIndex("NomeFornecedor", 1, "NomeFornecedor")

        Return Definicao
    End Function

    ''' <summary>
    ''' Hospital stay record that ends at byte 826. It grows in blocks: TISS data from 296,
    ''' responsible-party data from 432, obstetric and death data from 642, and payment pairs from
    ''' 756.
    ''' </summary>
    Public Shared Function Internacao() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "INTERNACOES"
        Definicao.DefaultFileName = "INTERNA.DAT"

        Definicao.AddField("CodInternacao", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("DataInternacao", TBtrieveFieldType.TReverseDate, 4, 8)
        Definicao.AddField("DataAlta", TBtrieveFieldType.TReverseDate, 12, 8)
        Definicao.AddField("CodPaciente", TBtrieveFieldType.TInt32, 20, 4)
        Definicao.AddField("Convenio", TBtrieveFieldType.TInt16, 24, 2)
        Definicao.AddField("Medico", TBtrieveFieldType.TInt16, 26, 2)

        Definicao.AddField("HoraInternacao", TBtrieveFieldType.TString, 28, 5)

        Definicao.AddField("Quarto", TBtrieveFieldType.TString, 33, 20) 'Aqui não mais numerico

        Definicao.AddField("ObsInternacao", TBtrieveFieldType.TString, 53, 100)

        Definicao.AddField("HoraAlta", TBtrieveFieldType.TString, 153, 5)

        Definicao.AddField("MotivoAlta", TBtrieveFieldType.TInt16, 158, 2)

        Definicao.AddField("ObsAlta", TBtrieveFieldType.TString, 160, 100)

        Definicao.AddField("Valor", TBtrieveFieldType.TSingle, 260, 4)
        Definicao.AddField("ValorPago", TBtrieveFieldType.TSingle, 264, 4)

        Definicao.AddField("DiasInternacao", TBtrieveFieldType.TInt16, 268, 2)

        ' Lixo reserves bytes 270–275 between DiasInternacao and TipoInternacao, a hole that new
        ' fields can take without moving anything.
        Definicao.AddField("Lixo", TBtrieveFieldType.TString, 270, 6)

        Definicao.AddField("TipoInternacao", TBtrieveFieldType.TString, 276, 20)

        'TISS
        Definicao.AddField("CID1", TBtrieveFieldType.TString, 296, 8)
        ' CID fields here are 8 characters wide, while CabDesp's CID1 to CID3 are 7, so copying a
        ' value from here to there may not fit.
        Definicao.AddField("CID2", TBtrieveFieldType.TString, 304, 8)
        Definicao.AddField("CID3", TBtrieveFieldType.TString, 312, 8)
        Definicao.AddField("Atendente", TBtrieveFieldType.TString, 320, 8)
        Definicao.AddField("TipoAtendimento", TBtrieveFieldType.TString, 328, 1)
        Definicao.AddField("DataCirurgia", TBtrieveFieldType.TReverseDate, 329, 8)
        Definicao.AddField("HoraCirurgia", TBtrieveFieldType.TString, 337, 5)
        Definicao.AddField("AIH", TBtrieveFieldType.TString, 342, 20)
        Definicao.AddField("ContaNegociada", TBtrieveFieldType.TString, 362, 1)
        Definicao.AddField("ContaPaga", TBtrieveFieldType.TString, 363, 1)
        Definicao.AddField("ValorCaucao", TBtrieveFieldType.TSingle, 364, 4)
        Definicao.AddField("HoraFimCirurgia", TBtrieveFieldType.TString, 368, 5)
        Definicao.AddField("MedicoResponsavel", TBtrieveFieldType.TString, 373, 40)
        'Total de caracteres ate aqui: 413
        Definicao.AddField("UltimaAlteracao", TBtrieveFieldType.TString, 413, 13)

        ' The three procedure slots are TInt16, the same as TabelaAMB's CodProcedimento.
        Definicao.AddField("Procedimento1", TBtrieveFieldType.TInt16, 426, 2)
        Definicao.AddField("Procedimento2", TBtrieveFieldType.TInt16, 428, 2)
        Definicao.AddField("Procedimento3", TBtrieveFieldType.TInt16, 430, 2)
        Definicao.AddField("Responsavel", TBtrieveFieldType.TString, 432, 39)

        Definicao.AddField("FaturamentoParcial", TBtrieveFieldType.TString, 471, 1)
        Definicao.AddField("NumDeclaracaoNascimento1", TBtrieveFieldType.TString, 472, 10)
        Definicao.AddField("CPFResponsavel", TBtrieveFieldType.TString, 482, 20)
        Definicao.AddField("RGResponsavel", TBtrieveFieldType.TString, 502, 20)
        Definicao.AddField("FoneResponsavel", TBtrieveFieldType.TString, 522, 20)
        Definicao.AddField("ParentescoResponsavel", TBtrieveFieldType.TString, 542, 20)
        Definicao.AddField("EnderecoResponsavel", TBtrieveFieldType.TString, 562, 50)

        Definicao.AddField("NumDeclaracaoNascimento2", TBtrieveFieldType.TString, 612, 10)
        Definicao.AddField("AcomodacaoAutorizada", TBtrieveFieldType.TInt16, 622, 2)
        Definicao.AddField("DataEmissaoGuia", TBtrieveFieldType.TReverseDate, 624, 8)
        Definicao.AddField("CRMMedico", TBtrieveFieldType.TString, 632, 6)
        Definicao.AddField("UFCRMMedico", TBtrieveFieldType.TString, 638, 2)
        ' Two reserved bytes (640–641) between the CRM data and the obstetric fields.
        Definicao.AddField("Filler", TBtrieveFieldType.TString, 640, 2)

        Definicao.AddField("TipoParto", TBtrieveFieldType.TInt16, 642, 2)
        Definicao.AddField("Gestacoes", TBtrieveFieldType.TInt16, 644, 2)
        Definicao.AddField("Nascimentos", TBtrieveFieldType.TInt16, 646, 2)

        Definicao.AddField("NumGuiaSolicitacao", TBtrieveFieldType.TString, 648, 20)
        Definicao.AddField("DataAutorizacao", TBtrieveFieldType.TReverseDate, 668, 8)
        Definicao.AddField("DtValidadeSenha", TBtrieveFieldType.TReverseDate, 676, 8)

        Definicao.AddField("RegimeInternacao", TBtrieveFieldType.TString, 684, 1)
        Definicao.AddField("InfoObstetrica", TBtrieveFieldType.TString, 685, 13)

        Definicao.AddField("ObitoMulher", TBtrieveFieldType.TString, 698, 1)
        Definicao.AddField("QntObitoPrecoce", TBtrieveFieldType.TInt16, 699, 2)
        Definicao.AddField("QntObitoTardio", TBtrieveFieldType.TInt16, 701, 2)
        Definicao.AddField("QntNascidosPrematuros", TBtrieveFieldType.TInt16, 703, 2)
        Definicao.AddField("IndicadorAcidente", TBtrieveFieldType.TString, 705, 1)
        Definicao.AddField("CIDObito", TBtrieveFieldType.TString, 706, 5)
        Definicao.AddField("NDeclaracaoObito", TBtrieveFieldType.TString, 711, 7)


        Definicao.AddField("CRMPediatra", TBtrieveFieldType.TString, 718, 8)
        Definicao.AddField("StatusInternacao", TBtrieveFieldType.TString, 726, 1)
        Definicao.AddField("DtLancamento", TBtrieveFieldType.TReverseDate, 727, 8)
        Definicao.AddField("HoraLancamento", TBtrieveFieldType.TString, 735, 5)

        Definicao.AddField("UsrLancamento", TBtrieveFieldType.TString, 740, 8)
        Definicao.AddField("Total", TBtrieveFieldType.TSingle, 748, 4)
        Definicao.AddField("TotalConvenio", TBtrieveFieldType.TSingle, 752, 4)

        'PAGAMENTOS
        Definicao.AddField("DtPagamento1", TBtrieveFieldType.TReverseDate, 756, 8)
        ' Each payment pair takes 12 bytes, an 8-byte date and a 4-byte value, so pair n starts at
        ' 756 + 12 × (n − 1). Pair 4 starts at 792 and its value ends at 803.
        Definicao.AddField("ValorPagamento1", TBtrieveFieldType.TSingle, 764, 4)
        Definicao.AddField("DtPagamento2", TBtrieveFieldType.TReverseDate, 768, 8)
        Definicao.AddField("ValorPagamento2", TBtrieveFieldType.TSingle, 776, 4)
        Definicao.AddField("DtPagamento3", TBtrieveFieldType.TReverseDate, 780, 8)
        Definicao.AddField("ValorPagamento3", TBtrieveFieldType.TSingle, 788, 4)
        Definicao.AddField("DtPagamento4", TBtrieveFieldType.TReverseDate, 792, 8)
        Definicao.AddField("ValorPagamento4", TBtrieveFieldType.TSingle, 800, 4)

        Definicao.AddField("GuiaOk", TBtrieveFieldType.TString, 804, 1)
        Definicao.AddField("Autorizacao", TBtrieveFieldType.TString, 805, 17)
        Definicao.AddField("CodObsAcerto", TBtrieveFieldType.TInt32, 822, 4)

        ' Index 1 lists a patient's stays by admission date. Indexes 2 and 3 give every stay
        ' ordered by admission or by discharge date.
        Definicao.AddIndex("CodInternacao", 0, "CodInternacao")
        Definicao.AddIndex("PacienteDataInternacao", 1, "CodPaciente", "DataInternacao")
        Definicao.AddIndex("DataInternacao", 2, "DataInternacao")
        Definicao.AddIndex("DataAlta", 3, "DataAlta")

        Return Definicao
    End Function


    ''' <summary>
    ''' Drug record: a 338-byte head and a TNote Descricao of up to 30000 at byte 338. The same
    ''' builder serves the top-level REMEDIO.DAT and each MEDICAMENTO_&lt;folder&gt; entry.
    ''' </summary>
    Public Shared Function Medicamentos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "MEDICAMENTOS"
        Definicao.DefaultFileName = "REMEDIO.DAT"

        Definicao.AddField("CodMedicamento", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("NomeMedicamento", TBtrieveFieldType.TString, 2, 50)
        Definicao.AddField("TipoMedicamento", TBtrieveFieldType.TString, 52, 30)
        Definicao.AddField("NomeComercial1", TBtrieveFieldType.TString, 82, 50)
        Definicao.AddField("NomeComercial2", TBtrieveFieldType.TString, 132, 50)
        Definicao.AddField("NomeComercial3", TBtrieveFieldType.TString, 182, 50)
        Definicao.AddField("TipoUso", TBtrieveFieldType.TInt16, 232, 2)
        Definicao.AddField("DoseKg", TBtrieveFieldType.TString, 234, 80)
        Definicao.AddField("Outros", TBtrieveFieldType.TString, 314, 23)

        Definicao.AddField("UsarReceituarioEspecial", TBtrieveFieldType.TString, 337, 1)

        Definicao.AddField("Descricao", TBtrieveFieldType.TNote, 338, 30000)

        Definicao.AddIndex("CodMedicamento", 0, "CodMedicamento")
        Definicao.AddIndex("NomeMedicamento", 1, "NomeMedicamento")
        Definicao.AddIndex("TipoMedicamento", 2, "TipoMedicamento")
        Return Definicao
    End Function


    ''' <summary>
    ''' Several typed texts per drug. Index 0 is CodMedicamento then Tipo, so one drug's texts come
    ''' together ordered by Tipo. Index 1 lists the texts of one Tipo across all drugs.
    ''' </summary>
    Public Shared Function InfoMedicamentos() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "INFOMEDICAMENTO"
        Definicao.DefaultFileName = "INFOMED.DAT"

        Definicao.AddField("CodMedicamento", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("Tipo", TBtrieveFieldType.TInt16, 2, 2)
        Definicao.AddField("Descricao", TBtrieveFieldType.TNote, 4, 10000)

        Definicao.AddIndex("CodMedicamentoTipo", 0, "CodMedicamento", "Tipo")
        Definicao.AddIndex("Tipo", 1, "Tipo")
        Return Definicao
    End Function

    ''' <summary>
    ''' Contact book, 500 bytes, used for the top-level FONES.DAT and for each DADOS subfolder that
    ''' holds its own FONES.DAT. DtAniversario is an 8-character string, so index 2 orders by that
    ''' text.
    ''' </summary>
    Public Shared Function Telefones() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "TELEFONE"
        Definicao.DefaultFileName = "FONES.DAT"

        Definicao.AddField("CodTelefone", TBtrieveFieldType.TInt16, 0, 2)

        Definicao.AddField("Nome", TBtrieveFieldType.TString, 2, 50)
        Definicao.AddField("DtAniversario", TBtrieveFieldType.TString, 52, 8)
        Definicao.AddField("Endereco", TBtrieveFieldType.TString, 60, 50)
        Definicao.AddField("Bairro", TBtrieveFieldType.TString, 110, 20)
        Definicao.AddField("Cidade", TBtrieveFieldType.TString, 130, 30)
        Definicao.AddField("Estado", TBtrieveFieldType.TString, 160, 2)
        Definicao.AddField("CEP", TBtrieveFieldType.TString, 162, 8)
        Definicao.AddField("Fone", TBtrieveFieldType.TString, 170, 15)
        Definicao.AddField("Empresa", TBtrieveFieldType.TString, 185, 50)
        Definicao.AddField("EnderecoEmp", TBtrieveFieldType.TString, 235, 50)
        Definicao.AddField("BairroEmp", TBtrieveFieldType.TString, 285, 20)
        Definicao.AddField("CidadeEmp", TBtrieveFieldType.TString, 305, 30)
        Definicao.AddField("EstadoEmp", TBtrieveFieldType.TString, 335, 2)
        Definicao.AddField("CEPEmp", TBtrieveFieldType.TString, 337, 8)
        Definicao.AddField("FoneEmp", TBtrieveFieldType.TString, 345, 15)
        Definicao.AddField("Tratamento", TBtrieveFieldType.TString, 360, 10)
        Definicao.AddField("Chave", TBtrieveFieldType.TString, 370, 30)

        Definicao.AddField("EMailPessoal", TBtrieveFieldType.TString, 400, 35)
        Definicao.AddField("EMailEmpresa", TBtrieveFieldType.TString, 435, 35)

        Definicao.AddField("Fone2", TBtrieveFieldType.TString, 470, 15)

        Definicao.AddField("Filler", TBtrieveFieldType.TString, 485, 15)

        Definicao.AddIndex("CodTelefone", 0, "CodTelefone")
        Definicao.AddIndex("Nome", 1, "Nome")
        Definicao.AddIndex("DtAniversario", 2, "DtAniversario")

        Return Definicao
    End Function

    Public Shared Function ObsTelefone() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "OBSFONE"
        Definicao.DefaultFileName = "OBSFONE.DAT"

        ' CodTelefone is a TInt32 here, while Telefones declares it as a TInt16, so the two fields
        ' share a name but differ in width, 4 bytes against 2.
        Definicao.AddField("CodTelefone", TBtrieveFieldType.TInt32, 0, 4)
        Definicao.AddField("UltimaAlteracao", TBtrieveFieldType.TString, 4, 13)

        Definicao.AddField("Filler", TBtrieveFieldType.TString, 17, 37)
        Definicao.AddField("Observacao", TBtrieveFieldType.TNote, 54, 10000)

        Definicao.AddIndex("CodTelefone", 0, "CodTelefone")

        Return Definicao
    End Function

    ''' <summary>
    ''' Per-procedure cost list, 422 bytes: 50 material and medicine slots and 20 fee slots, each a
    ''' TInt16 code plus a TSingle quantity, keyed only by CodProcedimento.
    ''' </summary>
    Public Shared Function CustosAdicionais() As BtrvTableDef
        Dim Definicao As New BtrvTableDef

        Definicao.DefaultTableName = "CUSTOS"
        Definicao.DefaultFileName = "CUSTOS.DAT"

        Definicao.AddField("CodProcedimento", TBtrieveFieldType.TInt16, 0, 2)

        'Materiais e Medicamentos
        Definicao.AddField("CodigoMatMed1", TBtrieveFieldType.TInt16, 2, 2)
        ' Slot n takes 6 bytes: CodigoMatMedn at 2 + 6 × (n − 1), and QntMatMedn two bytes later.
        ' Slot 50 sits at 296 and 298 and ends at 301, so the fee block begins at 302.
        Definicao.AddField("QntMatMed1", TBtrieveFieldType.TSingle, 4, 4)
        Definicao.AddField("CodigoMatMed2", TBtrieveFieldType.TInt16, 8, 2)
        Definicao.AddField("QntMatMed2", TBtrieveFieldType.TSingle, 10, 4)
        Definicao.AddField("CodigoMatMed3", TBtrieveFieldType.TInt16, 14, 2)
        Definicao.AddField("QntMatMed3", TBtrieveFieldType.TSingle, 16, 4)
        Definicao.AddField("CodigoMatMed4", TBtrieveFieldType.TInt16, 20, 2)
        Definicao.AddField("QntMatMed4", TBtrieveFieldType.TSingle, 22, 4)
        Definicao.AddField("CodigoMatMed5", TBtrieveFieldType.TInt16, 26, 2)
        Definicao.AddField("QntMatMed5", TBtrieveFieldType.TSingle, 28, 4)
        Definicao.AddField("CodigoMatMed6", TBtrieveFieldType.TInt16, 32, 2)
        Definicao.AddField("QntMatMed6", TBtrieveFieldType.TSingle, 34, 4)
        Definicao.AddField("CodigoMatMed7", TBtrieveFieldType.TInt16, 38, 2)
        Definicao.AddField("QntMatMed7", TBtrieveFieldType.TSingle, 40, 4)
        Definicao.AddField("CodigoMatMed8", TBtrieveFieldType.TInt16, 44, 2)
        Definicao.AddField("QntMatMed8", TBtrieveFieldType.TSingle, 46, 4)
        Definicao.AddField("CodigoMatMed9", TBtrieveFieldType.TInt16, 50, 2)
        Definicao.AddField("QntMatMed9", TBtrieveFieldType.TSingle, 52, 4)
        Definicao.AddField("CodigoMatMed10", TBtrieveFieldType.TInt16, 56, 2)
        Definicao.AddField("QntMatMed10", TBtrieveFieldType.TSingle, 58, 4)
        Definicao.AddField("CodigoMatMed11", TBtrieveFieldType.TInt16, 62, 2)
        Definicao.AddField("QntMatMed11", TBtrieveFieldType.TSingle, 64, 4)
        Definicao.AddField("CodigoMatMed12", TBtrieveFieldType.TInt16, 68, 2)
        Definicao.AddField("QntMatMed12", TBtrieveFieldType.TSingle, 70, 4)
        Definicao.AddField("CodigoMatMed13", TBtrieveFieldType.TInt16, 74, 2)
        Definicao.AddField("QntMatMed13", TBtrieveFieldType.TSingle, 76, 4)
        Definicao.AddField("CodigoMatMed14", TBtrieveFieldType.TInt16, 80, 2)
        Definicao.AddField("QntMatMed14", TBtrieveFieldType.TSingle, 82, 4)
        Definicao.AddField("CodigoMatMed15", TBtrieveFieldType.TInt16, 86, 2)
        Definicao.AddField("QntMatMed15", TBtrieveFieldType.TSingle, 88, 4)
        Definicao.AddField("CodigoMatMed16", TBtrieveFieldType.TInt16, 92, 2)
        Definicao.AddField("QntMatMed16", TBtrieveFieldType.TSingle, 94, 4)
        Definicao.AddField("CodigoMatMed17", TBtrieveFieldType.TInt16, 98, 2)
        Definicao.AddField("QntMatMed17", TBtrieveFieldType.TSingle, 100, 4)
        Definicao.AddField("CodigoMatMed18", TBtrieveFieldType.TInt16, 104, 2)
        Definicao.AddField("QntMatMed18", TBtrieveFieldType.TSingle, 106, 4)
        Definicao.AddField("CodigoMatMed19", TBtrieveFieldType.TInt16, 110, 2)
        Definicao.AddField("QntMatMed19", TBtrieveFieldType.TSingle, 112, 4)
        Definicao.AddField("CodigoMatMed20", TBtrieveFieldType.TInt16, 116, 2)
        Definicao.AddField("QntMatMed20", TBtrieveFieldType.TSingle, 118, 4)

        ' Slots 21 to 40 keep the same stride: slot 21 starts at 2 + 6 × 20 = 122.
        Definicao.AddField("CodigoMatMed21", TBtrieveFieldType.TInt16, 122, 2)
        Definicao.AddField("QntMatMed21", TBtrieveFieldType.TSingle, 124, 4)
        Definicao.AddField("CodigoMatMed22", TBtrieveFieldType.TInt16, 128, 2)
        Definicao.AddField("QntMatMed22", TBtrieveFieldType.TSingle, 130, 4)
        Definicao.AddField("CodigoMatMed23", TBtrieveFieldType.TInt16, 134, 2)
        Definicao.AddField("QntMatMed23", TBtrieveFieldType.TSingle, 136, 4)
        Definicao.AddField("CodigoMatMed24", TBtrieveFieldType.TInt16, 140, 2)
        Definicao.AddField("QntMatMed24", TBtrieveFieldType.TSingle, 142, 4)
        Definicao.AddField("CodigoMatMed25", TBtrieveFieldType.TInt16, 146, 2)
        Definicao.AddField("QntMatMed25", TBtrieveFieldType.TSingle, 148, 4)
        Definicao.AddField("CodigoMatMed26", TBtrieveFieldType.TInt16, 152, 2)
        Definicao.AddField("QntMatMed26", TBtrieveFieldType.TSingle, 154, 4)
        Definicao.AddField("CodigoMatMed27", TBtrieveFieldType.TInt16, 158, 2)
        Definicao.AddField("QntMatMed27", TBtrieveFieldType.TSingle, 160, 4)
        Definicao.AddField("CodigoMatMed28", TBtrieveFieldType.TInt16, 164, 2)
        Definicao.AddField("QntMatMed28", TBtrieveFieldType.TSingle, 166, 4)
        Definicao.AddField("CodigoMatMed29", TBtrieveFieldType.TInt16, 170, 2)
        Definicao.AddField("QntMatMed29", TBtrieveFieldType.TSingle, 172, 4)
        Definicao.AddField("CodigoMatMed30", TBtrieveFieldType.TInt16, 176, 2)
        Definicao.AddField("QntMatMed30", TBtrieveFieldType.TSingle, 178, 4)
        Definicao.AddField("CodigoMatMed31", TBtrieveFieldType.TInt16, 182, 2)
        Definicao.AddField("QntMatMed31", TBtrieveFieldType.TSingle, 184, 4)
        Definicao.AddField("CodigoMatMed32", TBtrieveFieldType.TInt16, 188, 2)
        Definicao.AddField("QntMatMed32", TBtrieveFieldType.TSingle, 190, 4)
        Definicao.AddField("CodigoMatMed33", TBtrieveFieldType.TInt16, 194, 2)
        Definicao.AddField("QntMatMed33", TBtrieveFieldType.TSingle, 196, 4)
        Definicao.AddField("CodigoMatMed34", TBtrieveFieldType.TInt16, 200, 2)
        Definicao.AddField("QntMatMed34", TBtrieveFieldType.TSingle, 202, 4)
        Definicao.AddField("CodigoMatMed35", TBtrieveFieldType.TInt16, 206, 2)
        Definicao.AddField("QntMatMed35", TBtrieveFieldType.TSingle, 208, 4)
        Definicao.AddField("CodigoMatMed36", TBtrieveFieldType.TInt16, 212, 2)
        Definicao.AddField("QntMatMed36", TBtrieveFieldType.TSingle, 214, 4)
        Definicao.AddField("CodigoMatMed37", TBtrieveFieldType.TInt16, 218, 2)
        Definicao.AddField("QntMatMed37", TBtrieveFieldType.TSingle, 220, 4)
        Definicao.AddField("CodigoMatMed38", TBtrieveFieldType.TInt16, 224, 2)
        Definicao.AddField("QntMatMed38", TBtrieveFieldType.TSingle, 226, 4)
        Definicao.AddField("CodigoMatMed39", TBtrieveFieldType.TInt16, 230, 2)
        Definicao.AddField("QntMatMed39", TBtrieveFieldType.TSingle, 232, 4)
        Definicao.AddField("CodigoMatMed40", TBtrieveFieldType.TInt16, 236, 2)
        Definicao.AddField("QntMatMed40", TBtrieveFieldType.TSingle, 238, 4)

        ' Slot 41 starts at 2 + 6 × 40 = 242, and slot 50 is the last material slot.
        Definicao.AddField("CodigoMatMed41", TBtrieveFieldType.TInt16, 242, 2)
        Definicao.AddField("QntMatMed41", TBtrieveFieldType.TSingle, 244, 4)
        Definicao.AddField("CodigoMatMed42", TBtrieveFieldType.TInt16, 248, 2)
        Definicao.AddField("QntMatMed42", TBtrieveFieldType.TSingle, 250, 4)
        Definicao.AddField("CodigoMatMed43", TBtrieveFieldType.TInt16, 254, 2)
        Definicao.AddField("QntMatMed43", TBtrieveFieldType.TSingle, 256, 4)
        Definicao.AddField("CodigoMatMed44", TBtrieveFieldType.TInt16, 260, 2)
        Definicao.AddField("QntMatMed44", TBtrieveFieldType.TSingle, 262, 4)
        Definicao.AddField("CodigoMatMed45", TBtrieveFieldType.TInt16, 266, 2)
        Definicao.AddField("QntMatMed45", TBtrieveFieldType.TSingle, 268, 4)
        Definicao.AddField("CodigoMatMed46", TBtrieveFieldType.TInt16, 272, 2)
        Definicao.AddField("QntMatMed46", TBtrieveFieldType.TSingle, 274, 4)
        Definicao.AddField("CodigoMatMed47", TBtrieveFieldType.TInt16, 278, 2)
        Definicao.AddField("QntMatMed47", TBtrieveFieldType.TSingle, 280, 4)
        Definicao.AddField("CodigoMatMed48", TBtrieveFieldType.TInt16, 284, 2)
        Definicao.AddField("QntMatMed48", TBtrieveFieldType.TSingle, 286, 4)
        Definicao.AddField("CodigoMatMed49", TBtrieveFieldType.TInt16, 290, 2)
        Definicao.AddField("QntMatMed49", TBtrieveFieldType.TSingle, 292, 4)
        Definicao.AddField("CodigoMatMed50", TBtrieveFieldType.TInt16, 296, 2)
        Definicao.AddField("QntMatMed50", TBtrieveFieldType.TSingle, 298, 4)

        'Taxas
        Definicao.AddField("CodigoTaxa1", TBtrieveFieldType.TInt16, 302, 2)
        ' Fee slot n has CodigoTaxan at 302 + 6 × (n − 1): slot 20 at 416, with its quantity at
        ' 418–421, which ends the record at 422. A slot 21 would start at 422 and lengthen the
        ' record.
        Definicao.AddField("QntTaxa1", TBtrieveFieldType.TSingle, 304, 4)
        Definicao.AddField("CodigoTaxa2", TBtrieveFieldType.TInt16, 308, 2)
        Definicao.AddField("QntTaxa2", TBtrieveFieldType.TSingle, 310, 4)
        Definicao.AddField("CodigoTaxa3", TBtrieveFieldType.TInt16, 314, 2)
        Definicao.AddField("QntTaxa3", TBtrieveFieldType.TSingle, 316, 4)
        Definicao.AddField("CodigoTaxa4", TBtrieveFieldType.TInt16, 320, 2)
        Definicao.AddField("QntTaxa4", TBtrieveFieldType.TSingle, 322, 4)
        Definicao.AddField("CodigoTaxa5", TBtrieveFieldType.TInt16, 326, 2)
        Definicao.AddField("QntTaxa5", TBtrieveFieldType.TSingle, 328, 4)
        Definicao.AddField("CodigoTaxa6", TBtrieveFieldType.TInt16, 332, 2)
        Definicao.AddField("QntTaxa6", TBtrieveFieldType.TSingle, 334, 4)
        Definicao.AddField("CodigoTaxa7", TBtrieveFieldType.TInt16, 338, 2)
        Definicao.AddField("QntTaxa7", TBtrieveFieldType.TSingle, 340, 4)
        Definicao.AddField("CodigoTaxa8", TBtrieveFieldType.TInt16, 344, 2)
        Definicao.AddField("QntTaxa8", TBtrieveFieldType.TSingle, 346, 4)
        Definicao.AddField("CodigoTaxa9", TBtrieveFieldType.TInt16, 350, 2)
        Definicao.AddField("QntTaxa9", TBtrieveFieldType.TSingle, 352, 4)
        Definicao.AddField("CodigoTaxa10", TBtrieveFieldType.TInt16, 356, 2)
        Definicao.AddField("QntTaxa10", TBtrieveFieldType.TSingle, 358, 4)
        Definicao.AddField("CodigoTaxa11", TBtrieveFieldType.TInt16, 362, 2)
        Definicao.AddField("QntTaxa11", TBtrieveFieldType.TSingle, 364, 4)
        Definicao.AddField("CodigoTaxa12", TBtrieveFieldType.TInt16, 368, 2)
        Definicao.AddField("QntTaxa12", TBtrieveFieldType.TSingle, 370, 4)
        Definicao.AddField("CodigoTaxa13", TBtrieveFieldType.TInt16, 374, 2)
        Definicao.AddField("QntTaxa13", TBtrieveFieldType.TSingle, 376, 4)
        Definicao.AddField("CodigoTaxa14", TBtrieveFieldType.TInt16, 380, 2)
        Definicao.AddField("QntTaxa14", TBtrieveFieldType.TSingle, 382, 4)
        Definicao.AddField("CodigoTaxa15", TBtrieveFieldType.TInt16, 386, 2)
        Definicao.AddField("QntTaxa15", TBtrieveFieldType.TSingle, 388, 4)
        Definicao.AddField("CodigoTaxa16", TBtrieveFieldType.TInt16, 392, 2)
        Definicao.AddField("QntTaxa16", TBtrieveFieldType.TSingle, 394, 4)
        Definicao.AddField("CodigoTaxa17", TBtrieveFieldType.TInt16, 398, 2)
        Definicao.AddField("QntTaxa17", TBtrieveFieldType.TSingle, 400, 4)
        Definicao.AddField("CodigoTaxa18", TBtrieveFieldType.TInt16, 404, 2)
        Definicao.AddField("QntTaxa18", TBtrieveFieldType.TSingle, 406, 4)
        Definicao.AddField("CodigoTaxa19", TBtrieveFieldType.TInt16, 410, 2)
        Definicao.AddField("QntTaxa19", TBtrieveFieldType.TSingle, 412, 4)
        Definicao.AddField("CodigoTaxa20", TBtrieveFieldType.TInt16, 416, 2)
        Definicao.AddField("QntTaxa20", TBtrieveFieldType.TSingle, 418, 4)

        ' The only index is the procedure code, so slot contents cannot be reached by key.
        Definicao.AddIndex("CodProcedimento", 0, "CodProcedimento")

        Return Definicao
    End Function

    ''' <summary>
    ''' Library entry with a 216-byte head and the largest note width in this file, a 57000 TNote
    ''' Resumo. The same builder serves BIBLIO.DAT and each BIBLIOTECA_&lt;folder&gt; found by the
    ''' scan.
    ''' </summary>
    Public Shared Function Biblioteca() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "BIBLIOTECA"
        Definicao.DefaultFileName = "BIBLIO.DAT"

        Definicao.AddField("CodBiblioteca", TBtrieveFieldType.TInt16, 0, 2)

        Definicao.AddField("Titulo", TBtrieveFieldType.TString, 2, 50)
        Definicao.AddField("Autor", TBtrieveFieldType.TString, 52, 50)
        Definicao.AddField("Ano", TBtrieveFieldType.TString, 102, 4)
        Definicao.AddField("Assunto", TBtrieveFieldType.TString, 106, 30)
        Definicao.AddField("Tipo", TBtrieveFieldType.TString, 136, 20)
        Definicao.AddField("Local", TBtrieveFieldType.TString, 156, 60)
        Definicao.AddField("Resumo", TBtrieveFieldType.TNote, 216, 57000)

        Definicao.AddIndex("CodBiblioteca", 0, "CodBiblioteca")
        Definicao.AddIndex("Titulo", 1, "Titulo")
        Definicao.AddIndex("Autor", 2, "Autor")
        Definicao.AddIndex("Ano", 3, "Ano")
        Definicao.AddIndex("Assunto", 4, "Assunto")

        Return Definicao
    End Function

    ''' <summary>
    ''' Word rows tied to a Biblioteca code. Index 1 finds rows by Palavra, and index 0 lists the
    ''' words of one CodBiblioteca.
    ''' </summary>
    Public Shared Function ChaveBiblioteca() As BtrvTableDef
        Dim Definicao As New BtrvTableDef
        Definicao.DefaultTableName = "CHAVEBIBLIOTECA"
        Definicao.DefaultFileName = "CHAVES.DAT"

        Definicao.AddField("CodBiblioteca", TBtrieveFieldType.TInt16, 0, 2)
        Definicao.AddField("Palavra", TBtrieveFieldType.TString, 2, 30)

        Definicao.AddIndex("CodBiblioteca", 0, "CodBiblioteca")
        Definicao.AddIndex("Palavra", 1, "Palavra")

        Return Definicao
    End Function

    ''' <summary>
    ''' Typed patient data, a 151-byte head and a TNote Valor of up to 5000. Indexes 1, 2, 3 and 5
    ''' start with Tipo, so rows of one Tipo form their own ordered range.
    ''' </summary>
    Public Shared Function DadosPaciente() As BtrvTableDef
        Dim DefBtrq As New BtrvTableDef
        DefBtrq.DefaultTableName = "DADOPACIENTE"
        DefBtrq.DefaultFileName = "DADOPACI.DAT"

        DefBtrq.AddField("CodDadoPaciente", TBtrieveFieldType.TInt32, 0, 4)
        DefBtrq.AddField("CodPaciente", TBtrieveFieldType.TInt32, 4, 4)
        DefBtrq.AddField("Tipo", TBtrieveFieldType.TInt32, 8, 4)
        DefBtrq.AddField("Usuario", TBtrieveFieldType.TString, 12, 8)
        DefBtrq.AddField("Data", TBtrieveFieldType.TReverseDate, 20, 8)
        DefBtrq.AddField("Hora", TBtrieveFieldType.TString, 28, 5)
        DefBtrq.AddField("Status", TBtrieveFieldType.TInt32, 33, 4)
        DefBtrq.AddField("Info", TBtrieveFieldType.TString, 37, 30)
        DefBtrq.AddField("FillerInt", TBtrieveFieldType.TInt32, 67, 4)
        DefBtrq.AddField("FillerStr", TBtrieveFieldType.TString, 71, 30)
        DefBtrq.AddField("Atributo", TBtrieveFieldType.TString, 101, 50)
        DefBtrq.AddField("Valor", TBtrieveFieldType.TNote, 151, 5000)

        DefBtrq.AddIndex("CodDadoPaciente", 0, "CodDadoPaciente")
        DefBtrq.AddIndex("Tipo+Atributo", 1, "Tipo", "Atributo")
        DefBtrq.AddIndex("Tipo+CodPaciente+Data", 2, "Tipo", "CodPaciente", "Data")
        DefBtrq.AddIndex("Tipo+Status+Atributo", 3, "Tipo", "Status", "Atributo")
        DefBtrq.AddIndex("Atributo", 4, "Atributo")
        DefBtrq.AddIndex("Tipo+CodPaciente+Atributo", 5, "Tipo", "CodPaciente", "Atributo")
        DefBtrq.AddIndex("CodPaciente+Tipo", 6, "CodPaciente", "Tipo")

        Return DefBtrq
    End Function

    ''' <summary>
    ''' Same fields, offsets and indexes as DadosPaciente; only BANCOIMAGEM and IMAGEM.DAT differ,
    ''' so a layout change to one should be copied to the other to keep them alike. It has no
    ''' default catalogue entry, so in this class only the VetTabelas branch of
    ''' DataBaseDoctorsOffice registers it.
    ''' </summary>
    Public Shared Function BancoImagens() As BtrvTableDef
        Dim DefBtrq As New BtrvTableDef
        DefBtrq.DefaultTableName = "BANCOIMAGEM"
        DefBtrq.DefaultFileName = "IMAGEM.DAT"

        DefBtrq.AddField("CodDadoPaciente", TBtrieveFieldType.TInt32, 0, 4)
        DefBtrq.AddField("CodPaciente", TBtrieveFieldType.TInt32, 4, 4)
        DefBtrq.AddField("Tipo", TBtrieveFieldType.TInt32, 8, 4)
        DefBtrq.AddField("Usuario", TBtrieveFieldType.TString, 12, 8)
        DefBtrq.AddField("Data", TBtrieveFieldType.TReverseDate, 20, 8)
        DefBtrq.AddField("Hora", TBtrieveFieldType.TString, 28, 5)
        DefBtrq.AddField("Status", TBtrieveFieldType.TInt32, 33, 4)
        DefBtrq.AddField("Info", TBtrieveFieldType.TString, 37, 30)
        DefBtrq.AddField("FillerInt", TBtrieveFieldType.TInt32, 67, 4)
        DefBtrq.AddField("FillerStr", TBtrieveFieldType.TString, 71, 30)
        DefBtrq.AddField("Atributo", TBtrieveFieldType.TString, 101, 50)
        DefBtrq.AddField("Valor", TBtrieveFieldType.TNote, 151, 5000)

        DefBtrq.AddIndex("CodDadoPaciente", 0, "CodDadoPaciente")
        DefBtrq.AddIndex("Tipo+Atributo", 1, "Tipo", "Atributo")
        DefBtrq.AddIndex("Tipo+CodPaciente+Data", 2, "Tipo", "CodPaciente", "Data")
        DefBtrq.AddIndex("Tipo+Status+Atributo", 3, "Tipo", "Status", "Atributo")
        DefBtrq.AddIndex("Atributo", 4, "Atributo")
        DefBtrq.AddIndex("Tipo+CodPaciente+Atributo", 5, "Tipo", "CodPaciente", "Atributo")
        DefBtrq.AddIndex("CodPaciente+Tipo", 6, "CodPaciente", "Tipo")
        Return DefBtrq
    End Function

End Class
