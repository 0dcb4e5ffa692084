Imports Xunit
Imports System.Text.Encoding

' The jobs that go through the text converter frmTxConverter: its conversions, and the handlers
' LAUDO, OBSGERAL, HISTORICO, RECEITA, ANEXOS, IMPRESSOSGERAIS and ESTOQUE through the form's dispatch.
<Collection("DorreVex")>
Public Class DorreVexTextosTests
    Private ReadOnly Clinica As DorreVexClinica

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    ' frmTxConverter (007's wrapper over the control's stand-in): an RTF of its own as plain text, HTML and RTF.
    <Fact>
    Public Sub TxConverter_ConverteRtfEmTextoHtmlERtf()
        Tela.Executar(Sub()
                          Dim conversor As New DorreVex.frmTxConverter
                          conversor.SetValorRTF("{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Laudo \b normal\b0  do paciente\par}")
                          Assert.Contains("Laudo normal do paciente", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eAnsiText)))
                          Assert.Contains("<b>normal", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eHTML)))
                          Assert.StartsWith("{\rtf1", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eRTF)))
                          conversor.Close()
                      End Sub)
    End Sub

    ' OBSGERAL GET_OBSGERAL_BYID: the note 501 (RTF) comes back in JSON as text (2), or as RTF (1);
    ' without the format parameter the exception text comes back and the task is marked as failed,
    ' as it is for a format outside 1-4.
    <Fact>
    Public Sub ObsGeral_ObtemNotaComoTexto()
        Dim Nota = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501;2"))
        Assert.Equal("Retorno em trinta dias", Nota("Obs").ToString().Trim())
        Assert.StartsWith("{\rtf1", Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501;1"))("Obs").ToString())
        Assert.Contains("IndexOutOfRange", Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501"))
        Assert.True(DorreVex.cmdHandlers.cmdObsLembrete.LastEventHadError)
        Clinica.Executar("OBSGERAL", "GET_OBSGERAL_BYID", "501;9")
        Assert.True(DorreVex.cmdHandlers.cmdObsLembrete.LastEventHadError)
        Assert.Null(Clinica.Executar("OBSGERAL", "GET_OBS"))
    End Sub

    ' LAUDO: the report 701 of patient 1 as text (its RTF through frmTxConverter), the patient's
    ' report headers, the reports shown to the patient and one of them by header; a bad exam code.
    <Fact>
    Public Sub Laudos_ObtemLaudoCabecalhosEExibicao()
        Dim Laudo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_BY_CODEXAMPACI", "701;1"))
        Assert.Contains("Hemograma sem alteracoes", Laudo("LaudoTexto").ToString())
        Assert.Equal("HEMOGRAMA COMPLETO", Laudo("ProcedimentoNome").ToString().Trim())
        Assert.Contains("""CodExamePaciente"":701", Clinica.ExecutarTexto("LAUDO", "GET_LAUDOHEADERS_BY_CODPACIENTE", "1"))
        Assert.Contains("""CodCabLaudo"":700", Clinica.ExecutarTexto("LAUDO", "GET_LAUDOS_EXIBICAO", "1"))
        Assert.Contains("""ExamesPaciCodExamePaciente"":""701""", Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_EXIBICAO_BY_ID", "700;1"))
        Assert.Equal("erro;Codigo de exame invalido", Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_BY_CODEXAMPACI", "x"))
        Assert.Null(Clinica.Executar("LAUDO", "GET_LAUDO"))
    End Sub

    ' HISTORICO: a line updated, the formatted history with its positions, an RTF attachment as HTML,
    ' a history and a pre-consultation inserted, an image attached, a history format as JSON;
    ' a bad date, too few parameters, a missing date and an unknown code.
    <Fact>
    Public Sub Historico_AtualizaInsereAnexaEFormata()
        Dim Data = Today.ToString("dd/MM/yyyy"), DataInv = Today.ToString("yyyyMMdd")
        Assert.Equal("sucesso;Historico alterado com sucesso", Clinica.ExecutarTexto("HISTORICO", "UPDATE", Data & ";1;1;1;Sem febre"))
        Dim Formatado = Clinica.ExecutarTexto("HISTORICO", "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX", "DRSILVA;1;" & Data & ";1;1")
        Assert.Contains("|QUEIXA||Dor toracica leve<CR><LF>Sem febre|1|1", Formatado)
        Assert.Contains("A|EXAMES|\hist801.rtf%%|ECG|1|2", Formatado)
        Dim Anexo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("HISTORICO", "OBTER_ANEXO_HISTORICO", "1;" & Data & ";1;EXAMES"))
        Assert.Contains("Eletrocardiograma <b>normal", UTF8.GetString(System.Convert.FromBase64String(Anexo("TextoAnexo").ToString())))
        Dim Linhas = "[{""Atributo"":""QUEIXA"",""Obs"":"""",""Historico"":""Cefaleia""}]"
        Assert.StartsWith("sucesso;", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_HISTORICO", "1;2;" & DataInv & ";padrao;false;" & Linhas & ";"))
        Assert.Contains("|QUEIXA||Cefaleia|", Clinica.ExecutarTexto("HISTORICO", "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX", "DRSILVA;2;" & Data & ";;"))
        ' History texts that hold a ';' are kept whole
        Assert.Equal("sucesso;Historico alterado com sucesso", Clinica.ExecutarTexto("HISTORICO", "UPDATE", Data & ";1;1;1;Tosse; sem catarro"))
        Assert.StartsWith("sucesso;", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_HISTORICO", "1;2;" & DataInv & ";padrao;false;[{""Atributo"":""QUEIXA"",""Obs"":"""",""Historico"":""Nausea; vomito""}];"))
        Dim Formatados = Clinica.ExecutarTexto("HISTORICO", "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX", "DRSILVA;1;" & Data & ";1;1") & Clinica.ExecutarTexto("HISTORICO", "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX", "DRSILVA;2;" & Data & ";;")
        Assert.Contains("Tosse; sem catarro", Formatados)
        Assert.Contains("|QUEIXA||Nausea; vomito|", Formatados)
        Assert.StartsWith("sucesso;", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_PRECONSULTA", "1;2;" & DataInv & ";padrao;;1;" & Linhas))
        ' A pre-consultation's lines are numbered in order
        Assert.StartsWith("sucesso;", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_PRECONSULTA", "1;9;" & DataInv & ";padrao;;1;[{""Atributo"":""@PESO"",""Obs"":"""",""Historico"":""70 kg""},{""Atributo"":""@ALTURA"",""Obs"":"""",""Historico"":""1,75 m""}]"))
        Assert.Equal("1|2", String.Join("|", Clinica.Linhas("select CodLinhaPreCons from PRECONSULTA where CodPaciente=9").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString)))
        Assert.StartsWith("sucesso;", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_PRECONSULTA", "1;8;" & DataInv & ";padrao;;1;[{""Atributo"":""@PA"",""Obs"":"""",""Historico"":""12x8; sentado""}]"))
        Assert.Equal("12x8; sentado", Clinica.Linhas("select PreCons from PRECONSULTA where CodPaciente=8").Rows(0)(0).ToString.Trim)
        Dim Png = "iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg=="
        Assert.Equal("sucesso;Imagem salva com sucesso", Clinica.ExecutarTexto("HISTORICO", "ANEXAR_IMAGEM_HISTORICO", "3;" & DataInv & ";2;QUEIXA;1;1;png;" & Png))
        Assert.Contains(".jpg|Febre|", Clinica.ExecutarTexto("HISTORICO", "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX", "DRASOUZA;3;" & Data & ";;"))
        Assert.Contains("""Texto"":""Queixa principal""", Clinica.ExecutarTexto("HISTORICO", "OBTER_TEXTO_FORMATO_HISTORICO", "1;DRSILVA;padrao.his;4;"))
        Assert.Equal("erro|Erro na conversão da data do histórico", Clinica.ExecutarTexto("HISTORICO", "UPDATE", "2026-99-99;1;1;1;x"))
        Assert.Equal("erro;Quantidade de parâmetros incorreta", Clinica.ExecutarTexto("HISTORICO", "INSERT_NEW_HISTORICO", "1;2"))
        Assert.StartsWith("Data de histórico inválida", Clinica.ExecutarTexto("HISTORICO", "OBTER_ANEXO_HISTORICO", "1"))
        Assert.Null(Clinica.Executar("HISTORICO", "LISTAR_FORMATOS_HISTORICO"))
        Assert.Null(Clinica.Executar("HISTORICO", "APAGAR"))
        ' An attachment in a folder of DADOS\ANEXOS is read; one whose name leads out of it is not
        Dim Ontem = Today.AddDays(-1).ToString("dd/MM/yyyy")
        IO.Directory.CreateDirectory(IO.Path.Combine(Clinica.Pasta, "DADOS", "ANEXOS", "2026"))
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "DADOS", "ANEXOS", "2026", "dentro.txt"), "dentro")
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "DADOS", "fora.txt"), "fora")
        Clinica.Comando("insert into HISTORICO (CodPaciente,DataConsulta,Atributo,Observacao,CodMedico,PosicaoAtributoHistorico,PosicaoHistoricoDia,Historico) values (9,'" & Ontem & "','EXAMES','A',1,1,1,'Dentro%%\2026\dentro.txt%%')")
        Clinica.Comando("insert into HISTORICO (CodPaciente,DataConsulta,Atributo,Observacao,CodMedico,PosicaoAtributoHistorico,PosicaoHistoricoDia,Historico) values (9,'" & Ontem & "','EXAMES','A',1,2,2,'Fora%%\..\fora.txt%%')")
        Assert.Equal("dentro", UTF8.GetString(System.Convert.FromBase64String(Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("HISTORICO", "OBTER_ANEXO_HISTORICO", "9;" & Ontem & ";1;EXAMES"))("TextoAnexo").ToString())))
        Assert.Equal("", Clinica.ExecutarTexto("HISTORICO", "OBTER_ANEXO_HISTORICO", "9;" & Ontem & ";2;EXAMES"))
        ' One named by its plain file name is read from DADOS\ANEXOS
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "DADOS", "ANEXOS", "plano.txt"), "plano")
        Clinica.Comando("insert into HISTORICO (CodPaciente,DataConsulta,Atributo,Observacao,CodMedico,PosicaoAtributoHistorico,PosicaoHistoricoDia,Historico) values (9,'" & Ontem & "','EXAMES','A',1,3,3,'Plano%%plano.txt%%')")
        Assert.Equal("plano", UTF8.GetString(System.Convert.FromBase64String(Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("HISTORICO", "OBTER_ANEXO_HISTORICO", "9;" & Ontem & ";3;EXAMES"))("TextoAnexo").ToString())))
    End Sub

    ' RECEITA: the drugs as JSON (description from RTF) and as a table, one drug, the header file,
    ' the portal's list type written and read, the prescription settings and the RCE texts as HTML;
    ' a bad patient code for the RCE, a missing parameter, an unknown drug and an unknown code.
    <Fact>
    Public Sub Receita_MedicamentosCabecalhoConfiguracaoERce()
        Dim Todos = Clinica.ExecutarTexto("RECEITA", "GET_ALL_MEDICAMENTOS", "0;DRSILVA;DRSILVA")
        Assert.Contains("""NomeMedicamento"":""DIPIRONA 500MG""", Todos)
        Assert.Contains("""Descricao"":""Tomar um comprimido de 6 em 6 horas", Todos)
        Assert.Contains("61|DIPIRONA 500MG|ANALGESICO|NOVALGINA", Clinica.ExecutarTexto("RECEITA", "GET_ALL_MEDICAMENTOS", "2"))
        Assert.Contains("""NomeComercial1"":""NOVALGINA""", Clinica.ExecutarTexto("RECEITA", "GET_MEDICAMENTO", "61;DRSILVA;DRSILVA"))
        Assert.Equal("Dr.&nbsp;Joao&nbsp;da&nbsp;Silva&nbsp;-&nbsp;CRM&nbsp;12345", Clinica.ExecutarTexto("RECEITA", "GET_CABECALHO_RODAPE", "DRSILVA;0"))
        Assert.Equal("sucesso", Clinica.ExecutarTexto("RECEITA", "SET_TIPO_LISTA_REMEDIO", "DRSILVA;2"))
        Assert.Equal("2", Clinica.ExecutarTexto("RECEITA", "GET_TIPO_LISTA_REMEDIO", "DRSILVA"))
        Assert.StartsWith(";;S;;S;;;Municipio=;DataLocal=", Clinica.ExecutarTexto("RECEITA", "GET_CONFIG_RECEITA", "DRSILVA"))
        Dim Rce = Clinica.ExecutarTexto("RECEITA", "GET_RCE", "DRSILVA;1")
        Assert.Matches("<p>Receita de controle especial</p>[\s\S]*§§[\s\S]*<p>Segunda via</p>", Rce)
        Assert.StartsWith("erro; ", Clinica.ExecutarTexto("RECEITA", "GET_RCE", "DRSILVA;x"))
        Assert.StartsWith("erro; Exception no comando SET_TIPO_LISTA_REMEDIO", Clinica.ExecutarTexto("RECEITA", "SET_TIPO_LISTA_REMEDIO", "DRSILVA"))
        Assert.True(DorreVex.cmdHandlers.cmdReceita.LastEventHadError)
        Assert.Equal("", Clinica.ExecutarTexto("RECEITA", "GET_MEDICAMENTO", "999;DRSILVA;DRSILVA"))
        Assert.Null(Clinica.Executar("RECEITA", "GET_RECEITA"))
    End Sub

    ' ANEXOS: an attachment by id (with its patient and doctor), the list by date and patient, its
    ' file, the access code asked for where the form requires it, a signed PDF saved and read back by
    ' its temporary id, one saved from its ORM and one updated; a bad ORM and an unknown code.
    <Fact>
    Public Sub Anexos_ObtemSalvaEAtualiza()
        Dim Anexo = Clinica.ExecutarTexto("ANEXOS", "GET_ANEXO_BY_ID", "801")
        Assert.Contains("""NomeArquivo"":""receita801.pdf""", Anexo)
        Assert.Contains("""NomePaciente"":""ANA PEREIRA""", Anexo)
        Assert.Contains("801|A|1|receita801.pdf|1", Clinica.ExecutarTexto("ANEXOS", "GET_ANEXOS_BY_FILTER_DATA", ";20000101;20991231;1"))
        Assert.Equal("%PDF-1.4 receita de exemplo", Clinica.ExecutarTexto("ANEXOS", "GET_ARQUIVO_ANEXO", "801"))
        Assert.Equal("0001", Clinica.ExecutarTexto("ANEXOS", "GET_CODIGO_ACESSO_ANEXO", "DRSILVA;1;RECEITA"))
        Assert.Equal("0", Clinica.ExecutarTexto("ANEXOS", "GET_CODIGO_ACESSO_ANEXO", "DRSILVA;1;ATESTADO"))
        Dim Pdf = System.Convert.ToBase64String(UTF8.GetBytes("%PDF-1.4 assinado"))
        Dim Salvo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("ANEXOS", "SAVE_FROM_DOCTORSSIGN",
            "2;Receita assinada;1;1;S;DRSILVA;1;" & Pdf & "|dominio=tmp802;nomecertificado=JOAO DA SILVA;datasign=" & Today.ToString("yyyyMMdd") & ";horasign=10:00"))
        Assert.Equal("Receita assinada", Salvo("TituloAnexo").ToString().Trim())
        Assert.Contains("""IdSeq"":" & Salvo("IdSeq").ToString() & ",", Clinica.ExecutarTexto("ANEXOS", "GET_ANEXO_BY_TEMPID", "tmp802"))
        Assert.Equal("%PDF-1.4 assinado", Clinica.ExecutarTexto("ANEXOS", "GET_ARQUIVO_ANEXO", Salvo("IdSeq").ToString()))
        Dim Orm = "{""TituloAnexo"":""Atestado"",""TipoAnexo"":2,""CodPaciente"":3,""Status"":""A"",""Resumo"":""""}"
        Dim Inserido = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("ANEXOS", "SAVE_FROM_ORM", "DRASOUZA|" & Orm & "|" & Pdf & "|"))
        Assert.Equal("DRASOUZA", Inserido("UsrInsercao").ToString().Trim())
        Inserido("TituloAnexo") = "Atestado revisado"
        Assert.Equal("sucesso", Clinica.ExecutarTexto("ANEXOS", "UPDATE_ANEXO_FROM_ORM", Inserido.ToString(Newtonsoft.Json.Formatting.None)))
        Assert.Contains("""TituloAnexo"":""Atestado revisado""", Clinica.ExecutarTexto("ANEXOS", "GET_ANEXO_BY_ID", Inserido("IdSeq").ToString()))
        Assert.Equal("erro;Codigo do paciente inválido ou não informado", Clinica.ExecutarTexto("ANEXOS", "SAVE_FROM_ORM", "DRASOUZA|{}|" & Pdf & "|"))
        Assert.Null(Clinica.Executar("ANEXOS", "APAGAR_ANEXO", "801"))
    End Sub

    ' IMPRESSOSGERAIS: the doctor's certificate models, one certificate through the converter, the
    ' header of certificates and of another form, the exam groups, their exams and routines, the
    ' form settings; an unknown model, a missing parameter, a user outside the system and an unknown code.
    <Fact>
    Public Sub ImpressosGerais_AtestadosCabecalhosEExames()
        Assert.Equal("001=Atestado de comparecimento", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_MODELOS_ATESTADO", "DRSILVA"))
        Assert.Contains("Atesto que o paciente compareceu a consulta", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_ATESTADO", "DRSILVA;1;1"))
        Assert.StartsWith("Dr.&nbsp;Joao", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_CABECALHO_RODAPE_ATESTADO", "DRSILVA;0;Atestado"))
        Assert.StartsWith("Dr.&nbsp;Joao", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_CABECALHO_RODAPE_IMPRESSOS", "DRSILVA;0;RECEITA"))
        Assert.Contains("""NomeAtributo"":""LABORATORIO""", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_GRUPO_EXAMES", "DRSILVA;DRSILVA"))
        Assert.Contains("""Valor"":""HEMOGRAMA COMPLETO""", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_EXAMES_FROM_GRUPO", "DRSILVA;DRSILVA;1"))
        Assert.Equal("HEMOGRAMA COMPLETO;GLICEMIA DE JEJUM;", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_EXAMES_ROTINAS", "DRSILVA;DRSILVA;1"))
        Assert.StartsWith(";;S;;;;;Municipio=;DataLocal=", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_CONFIG_IMPRESSOS", "DRSILVA;Atestado"))
        Assert.Equal("erro;Arquivo não encontrado", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_ATESTADO", "DRSILVA;9;1"))
        Assert.StartsWith("erro; Exception no comando GET_ATESTADO", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_ATESTADO", "DRSILVA"))
        Assert.Equal("Erro;Usuario inválido", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_CONFIG_IMPRESSOS", "..\..\FORA;Atestado"))
        Assert.Null(Clinica.Executar("IMPRESSOSGERAIS", "GET_RECEITA"))
        ' The exams of a group are those of its code alone
        Assert.StartsWith("erro; Exception no comando GET_EXAMES_FROM_GRUPO", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_EXAMES_FROM_GRUPO", "DRSILVA;DRSILVA;0 AND CODATRIBUTO<=1"))
        ' A user's certificate and routines are read from his folder of DADOS (DRASOUZA does not share
        ' her exams), never from outside DADOS
        Dim Share As String = IO.Path.Combine(Clinica.Pasta, "share.inf"), Compartilha As String = IO.File.ReadAllText(Share)
        IO.File.AppendAllText(Share, "DRASOUZA,1,1,1,1,1,0" & vbCrLf)
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "DADOS", "DRSILVA", "exames.001"), "ROTINA DO MEDICO")
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "exames.001"), "FORA")
        IO.File.WriteAllText(IO.Path.Combine(Clinica.Pasta, "atestado.001"), "FORA")
        Try
            Assert.Equal("ROTINA DO MEDICO;", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_EXAMES_ROTINAS", "DRSILVA;DRASOUZA;1"))
            Assert.Equal("", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_EXAMES_ROTINAS", "..;DRASOUZA;1"))
            Assert.Equal("erro;Arquivo não encontrado", Clinica.ExecutarTexto("IMPRESSOSGERAIS", "GET_ATESTADO", "..;1;1"))
        Finally
            IO.File.WriteAllText(Share, Compartilha)
        End Try
    End Sub

    ' ESTOQUE: a supplier's quotation by its item's GUID (header, supplier, items with their note and
    ' the stock item's name), the supplier's offer and contact data updated; an offer with an unknown
    ' item, a bad offer, an unknown supplier and an unknown code.
    <Fact>
    Public Sub Estoque_CotacaoOfertaEFornecedor()
        Dim Cotacao = Clinica.ExecutarTexto("ESTOQUE", "COTACAO_GET_BY_GUID", "{ITEM-902}")
        Assert.Contains("""NomeFornecedor"":""DISTRIBUIDORA SAUDE""", Cotacao)
        Assert.Contains("""Observacoes"":""Entrega em ate 5 dias""", Cotacao)
        Assert.Contains("""ListMaterial"":{""77"":""LUVA DE PROCEDIMENTO""}", Cotacao)
        Dim Oferta = "[{""IDSeq"":902,""QtdOfertada"":10,""VlPorUnidade"":2.5,""Frete"":5,""Prazo"":3,""Observacoes"":""Entrega em 3 dias""}]"
        Assert.Equal("sucesso;Oferta feita com sucesso", Clinica.ExecutarTexto("ESTOQUE", "COTACAO_UPDATE_OFERTAS", Oferta))
        Assert.Equal("erro;Nem todos os produtos foram ser atualizados", Clinica.ExecutarTexto("ESTOQUE", "COTACAO_UPDATE_OFERTAS", Oferta.Replace("}]", "},{""IDSeq"":999,""QtdOfertada"":1}]")))
        Cotacao = Clinica.ExecutarTexto("ESTOQUE", "COTACAO_GET_BY_GUID", "{ITEM-902}")
        Assert.Contains("""ValorFinal"":30.0", Cotacao)
        Assert.Contains("""Observacoes"":""Entrega em 3 dias""", Cotacao)
        Assert.DoesNotContain("erro", Clinica.ExecutarTexto("ESTOQUE", "UPDATE_DADOS_FORNECEDOR", "5;1133334444;;;compras@exemplo.com;;Carlos"))
        Assert.Contains("""Contato"":""Carlos""", Clinica.ExecutarTexto("ESTOQUE", "COTACAO_GET_BY_GUID", "{ITEM-902}"))
        Assert.StartsWith("erro;", Clinica.ExecutarTexto("ESTOQUE", "COTACAO_UPDATE_OFERTAS", "[{""IDSeq"":"))
        Assert.StartsWith("erro;", Clinica.ExecutarTexto("ESTOQUE", "UPDATE_DADOS_FORNECEDOR", "99;;;;;;"))
        Assert.Null(Clinica.Executar("ESTOQUE", "BAIXA"))
    End Sub
End Class
