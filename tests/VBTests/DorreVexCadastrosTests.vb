Imports Xunit

''' <summary>
''' DorreVex's cadastre and message tasks (DADOS_CALROLIA, PACIENTE, CONVENIO, IMAGENS, SMS, WHATSAPP,
''' REVENDA, PESQUISA) through the main form's dispatch, on the shared sample clinic. Queueing tasks
''' only write LSTMSG.DAT; nothing here reaches an outside server.
''' </summary>
<Collection("DorreVex")>
Public Class DorreVexCadastrosTests
    ''' <summary>
    ''' The fixture is shared by the "DorreVex" collection, so rows written here stay for other
    ''' tests; each test uses its own phone numbers and names.
    ''' </summary>
    Private ReadOnly Clinica As DorreVexClinica
    ''' <summary>
    ''' Any other serial, such as 9999 below, finds no customer.
    ''' </summary>
    Private Const NSAna As String = "0001234500"   ' GUIA.Matricula of patient 1 (the vendor's customer file)

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    ''' <summary>
    ''' The helper sends "user;doctor code;JSON" and takes the patient code from the text after the
    ''' last ';'. For example, "sucesso;x;42" gives 42, however many ';' come earlier.
    ''' </summary>
    Private Function NovoPaciente(ByVal CodMedico As Integer, ByVal Json As String) As Integer
        Dim Resposta = Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", "DRSILVA;" & CodMedico & ";" & Json)
        Assert.StartsWith("sucesso;", Resposta)
        Return CInt(Resposta.Substring(Resposta.LastIndexOf(";"c) + 1))
    End Function

    <Fact>
    Public Sub DadosCalrolia_AutenticaClienteDoNS()
        ' The answer is JSON. NSAna resolves to customer 1, ANA PEREIRA, with CodRevenda 2 and
        ' Assinante false.
        Dim Cliente = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("DADOS_CALROLIA", "AUTENTICA_START_DORREVEX", NSAna))
        Assert.Equal("ANA PEREIRA", CStr(Cliente("NomeCALROLIA")))
        Assert.Equal(1, CInt(Cliente("CodCliente")))
        Assert.Equal(2, CInt(Cliente("CodRevenda")))
        Assert.False(CBool(Cliente("Assinante")))
        ' An unknown serial gives an empty customer
        Assert.Equal(0, CInt(Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("DADOS_CALROLIA", "AUTENTICA_START_DORREVEX", "9999"))("CodCliente")))
    End Sub

    <Fact>
    Public Sub DadosCalrolia_EProteqEstendeLocacao()
        ' The serial comes first and the call parameters come last. A success answer carries the
        ' lease validity as today plus 30 days in dd/MM/yyyy.
        Dim Resposta = Clinica.ExecutarTexto("DADOS_CALROLIA", "GET_EPROTEQ_AUTENTICA", NSAna & ";127.0.0.1;5.0;1.0;modulo=mgt")
        Assert.StartsWith("Status=0;Locacao=True;DtValidade=" & Now.AddDays(30).ToString("dd/MM/yyyy") & ";", Resposta)
        Assert.Contains(";EProteqAtivo=True;", Resposta)
        Assert.Contains(";Hash=", Resposta)
        ' The last parameter, modulo=mgt, is stored as Historico in a CLINICA row of patient 1
        ' with Atributo 'Parametros Chamada'; DataTable.Select filters the rows in memory.
        Assert.NotEmpty(Clinica.Linhas("select Historico from CLINICA where CodPaciente=1 and Atributo='Parametros Chamada'").Select("Historico='modulo=mgt'"))
        ' An unknown serial gives Status=1 and the error text, with none of the other fields.
        Assert.Equal("Status=1;Erro=Busca no InfoPaciente retornou vazio ao buscar este Número de Série", Clinica.ExecutarTexto("DADOS_CALROLIA", "GET_EPROTEQ_AUTENTICA", "9999"))
    End Sub

    <Fact>
    Public Sub DadosCalrolia_ClientesDaRevenda()
        ' The insert uses doctor code 6 and CodConvenio 2, so the reseller listing afterwards must
        ' contain the new patient.
        Dim Codigo = NovoPaciente(6, "{""Nome"":""CLINICA REVENDIDA"",""DtNascimento"":""01/02/2001"",""CodConvenio"":""2""}")
        Dim Tabela = Clinica.ExecutarTexto("DADOS_CALROLIA", "GET_CLIENTES_REVENDA", NSAna)
        ' The answer opens with "TABLE.COLUMN,Type" pairs separated by '|', and row values follow
        ' in that column order.
        Assert.StartsWith("PACIENTE.CODPACIENTE,Integer|PACIENTE.NOME,String|", Tabela)
        Assert.Contains(Codigo & "|CLINICA REVENDIDA|2|6|", Tabela)
    End Sub

    <Fact>
    Public Sub Paciente_InsereAlteraEConsultaPorCPF()
        Dim Codigo = NovoPaciente(1, "{""Nome"":""DANIEL ROCHA"",""DtNascimento"":""05/03/1990"",""CPF"":""52998224725"",""CodConvenio"":""1"",""Observacoes"":""alergico""}")
        ' MesDiaNascimento is built from DtNascimento in dd/MM/yyyy: 05/03/1990 becomes month 03
        ' and day 05, giving "0305".
        Assert.Equal("DANIEL ROCHA|0305", String.Join("|", Clinica.Linhas("select Nome, MesDiaNascimento from PACIENTE where CodPaciente=" & Codigo).Rows(0).ItemArray))
        ' Observacoes is saved in its own table, OBSPACIENTE, not in PACIENTE.
        Assert.Equal("alergico", Clinica.Linhas("select Observacao from OBSPACIENTE where CodPaciente=" & Codigo).Rows(0)(0))
        ' An observation that holds a ';' is saved whole
        Dim Outro = NovoPaciente(1, "{""Nome"":""ELIAS PRADO"",""DtNascimento"":""07/08/1985"",""CodConvenio"":""1"",""Observacoes"":""alergico a dipirona; asma""}")
        Assert.Equal("alergico a dipirona; asma", Clinica.Linhas("select Observacao from OBSPACIENTE where CodPaciente=" & Outro).Rows(0)(0))
        ' DtEntrada is set straight to an old date so the next update can show it is kept.
        Clinica.Comando("update PACIENTE set DtEntrada='01/12/2020' where CodPaciente=" & Codigo)
        ' An update from another doctor keeps the first doctor and the date of registration
        NovoPaciente(2, "{""CodPaciente"":" & Codigo & ",""Nome"":""DANIEL ROCHA"",""DtNascimento"":""05/03/1990"",""Email"":""daniel@exemplo.com"",""CodConvenio"":""1""}")
        ' After doctor 2's update, CodMedico is 2, CodigoPrimeiroMedico is still 1, and DtEntrada
        ' is still 01/12/2020.
        Dim Linha = Clinica.Linhas("select CodMedico, CodigoPrimeiroMedico, DtEntrada from PACIENTE where CodPaciente=" & Codigo).Rows(0)
        Assert.Equal("2|1|01/12/2020", Linha(0) & "|" & Linha(1) & "|" & CDate(Linha(2)).ToString("dd/MM/yyyy"))
        ' The lookup takes the CPF as bare digits, while the duplicate check below also catches
        ' the formatted 529.982.247-25.
        Dim Resumo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("PACIENTE", "AgOnlineGet_ByCPF", "52998224725"))
        Assert.Equal(Codigo, CInt(Resumo("Codigo")))
        Assert.Equal("daniel@exemplo.com", CStr(Resumo("Email")))   ' the update keeps the CPF, a blank field clears nothing
        Assert.Equal("05/03/1990", CStr(Resumo("DtNascimento")))
        ' A second patient with the same CPF is refused
        Assert.Equal("erro;Já existe um cadastro de InfoPaciente com este número de CPF.", Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", "DRSILVA;1;{""Nome"":""OUTRO"",""CPF"":""529.982.247-25""}"))
    End Sub

    <Fact>
    Public Sub Paciente_ParametrosInvalidos()
        ' The parameters are checked in order: empty user, doctor code 0, doctor code 40000 that
        ' matches no one, then a missing JSON. Each failure answers "erro;" plus its message.
        Assert.Equal("erro;Usuário não identificado", Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", ";1;{}"))
        Assert.Equal("erro;Código médico que está cadastrando é inválido.", Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", "DRSILVA;0;{}"))
        Assert.Equal("erro;Codigo Medico não identificado", Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", "DRSILVA;40000;{}"))
        Assert.Equal("erro;Objeto Json com dados do paciente é inválido", Clinica.ExecutarTexto("PACIENTE", "INSERT_UPDATE_PACIENTE", "DRSILVA;1"))
        ' An unknown CPF is not an error; it gives a summary with Codigo 0.
        Assert.Equal(0, CInt(Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("PACIENTE", "AgOnlineGet_ByCPF", "00000000000"))("Codigo")))
        ' A command the handler does not know answers Nothing.
        Assert.Null(Clinica.Executar("PACIENTE", "DESCONHECIDO"))
    End Sub

    ' REVENDA and DADOS_CALROLIA's AUTENTICA_USUARIO_CLINICA have no answer in their handlers: they run
    ' without error and answer nothing.
    <Fact>
    Public Sub RevendaEAutenticaUsuario_RespondemNada()
        Assert.Null(Clinica.Executar("REVENDA", "PING_CLIENTES"))
        ' LastEventHadError is a shared flag read after the call, so it must be checked before
        ' another REVENDA task runs.
        Assert.False(DorreVex.cmdHandlers.cmdRevendas.LastEventHadError)
        Assert.Null(Clinica.Executar("DADOS_CALROLIA", "AUTENTICA_USUARIO_CLINICA"))
    End Sub

    <Fact>
    Public Sub Imagens_PorCodigoCaminhoEPessoa()
        ' The reference bytes are read straight from the clinic folder's file.
        Dim Foto = IO.File.ReadAllBytes(IO.Path.Combine(Clinica.Pasta, "DADOS", "IMAGENS", "FOTO1.PNG"))
        ' A known numeric code returns the raw file bytes, a non-numeric code returns a message,
        ' and an unknown number (99) returns Nothing.
        Assert.Equal(Foto, Clinica.Executar("IMAGENS", "OBTEM_POR_CODIMAGEM", "1"))
        Assert.Equal("Código de Imagem/Foto inválido ou inexistente", Clinica.ExecutarTexto("IMAGENS", "OBTEM_POR_CODIMAGEM", "x"))
        Assert.Null(Clinica.Executar("IMAGENS", "OBTEM_POR_CODIMAGEM", "99"))
        ' The path is relative to the system folder and starts with a backslash.
        Assert.Equal(Foto, Clinica.Executar("IMAGENS", "OBTEM_POR_CAMINHO", "\DADOS\IMAGENS\FOTO1.PNG"))
        Assert.Null(Clinica.Executar("IMAGENS", "OBTEM_POR_CAMINHO", "\..\FOTO1.PNG"))   ' outside the system folder
        ' User 1's person record shows photo 1, re-encoded as PNG
        Dim Bytes = Clinica.Executar("IMAGENS", "OBTEM_IMAGEM_DETALHE_PESSOA", "1")
        ' In the PNG format, bytes 1 to 3 are the ASCII letters "PNG", which shows the image was
        ' re-encoded.
        Assert.Equal("PNG", Text.Encoding.ASCII.GetString(Bytes, 1, 3))
        ' An agenda name that is no user code finds no person record and gives Nothing.
        Assert.Null(Clinica.Executar("IMAGENS", "OBTEM_IMAGEM_DETALHE_PESSOA", "DRSILVA"))
    End Sub

    ' SMS and WhatsApp tasks queue their message as pending in LSTMSG.DAT, numbered by the engine.
    <Fact>
    Public Sub Sms_ColocaNaFila()
        ' The answer is compared as exact text, so its spelling is part of the contract.
        Assert.Equal("Sucess", Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11988880001"",""Mensagem"":""Consulta amanha""}"))
        Assert.Equal("Sucess", Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11988880002"",""Mensagem"":""Exame pronto""}"))
        Dim Fila = Clinica.Linhas("select IDSeq, Tipo, Status, DataCriou from LISTAENVIOMENSAGENS where Destinatarios='11988880001' or Destinatarios='11988880002'")
        Assert.Equal(2, Fila.Rows.Count)
        ' Skip(1) drops IDSeq. Tipo S marks SMS (WhatsApp is W below), P marks pending, and
        ' DataCriou is today's date as yyyyMMdd.
        Assert.Equal("S|P|" & Now.ToString("yyyyMMdd"), String.Join("|", Fila.Rows(0).ItemArray.Skip(1)))
        Assert.NotEqual(0, CInt(Fila.Rows(0)(0)))
        ' The engine gives each queued message its own non-zero IDSeq.
        Assert.NotEqual(Fila.Rows(0)(0), Fila.Rows(1)(0))
        ' A message that holds a ';' is queued whole; one that is not JSON is reported and not queued
        Assert.Equal("Sucess", Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11988880004"",""Mensagem"":""Exame pronto; retire na recepcao""}"))
        Assert.Equal("Exame pronto; retire na recepcao", Clinica.Linhas("select Mensagem from LISTAENVIOMENSAGENS where Destinatarios='11988880004'").Rows(0)(0).ToString.Trim)
        ' Text that is not JSON is not queued; the handler answers "Error" and records error code
        ' 8000 in its shared fields.
        Assert.Equal("Error", Clinica.ExecutarTexto("SMS", "ColocaSMSFilaPendentes", "nao e json"))
        Assert.True(DorreVex.cmdEnvioSMS.LastEventHadError)
        Assert.Equal(8000, DorreVex.cmdEnvioSMS.LastErrorCode)
        Assert.Null(Clinica.Executar("SMS", "DESCONHECIDO"))
    End Sub

    <Fact>
    Public Sub WhatsApp_ColocaNaFilaEApiCadastrada()
        Assert.Equal("Sucess", Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11988880003"",""Mensagem"":""Ola""}"))
        ' WhatsApp messages go to the same LISTAENVIOMENSAGENS queue, told apart by Tipo W.
        Assert.Equal("W|P", String.Join("|", Clinica.Linhas("select Tipo, Status from LISTAENVIOMENSAGENS where Destinatarios='11988880003'").Rows(0).ItemArray))
        Assert.Equal("Sucess", Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "{""Remetente"":""DRSILVA"",""Destinatarios"":""11988880006"",""Mensagem"":""Ola; tudo bem""}"))
        Assert.Equal("Ola; tudo bem", Clinica.Linhas("select Mensagem from LISTAENVIOMENSAGENS where Destinatarios='11988880006'").Rows(0)(0).ToString.Trim)
        Assert.Equal("Error", Clinica.ExecutarTexto("WHATSAPP", "SET_WPP_PENDENTE", "nao e json"))
        ' With the Whatsapp section of DOCTORS.INI empty, no API counts as registered.
        Assert.Equal("False", Clinica.ExecutarTexto("WHATSAPP", "POSSUI_API_CADASTRADA"))
        Dim Ini = IO.Path.Combine(Clinica.Pasta, "DOCTORS.INI")
        Try
            ' TOKEN and INSTANCE get placeholder text and ProvedorWhatsApp gets -1; with these
            ' three set, the same query answers "True".
            For Each Chave In {"TOKEN", "INSTANCE", "ProvedorWhatsApp"}
                ZenleTro.UIni.INIWrite(Ini, "Whatsapp", Chave, If(Chave = "ProvedorWhatsApp", "-1", "teste"))
            Next
            Assert.Equal("True", Clinica.ExecutarTexto("WHATSAPP", "POSSUI_API_CADASTRADA"))
        Finally
            ' The keys are cleared in Finally so later tests in the shared collection still see no
            ' API, even if the assert fails.
            For Each Chave In {"TOKEN", "INSTANCE", "ProvedorWhatsApp"}
                ZenleTro.UIni.INIWrite(Ini, "Whatsapp", Chave, "")   ' no API for the other tests
            Next
        End Try
        ' A send task short of parameters stops before any request
        Assert.StartsWith("erro; Exception no comando SEND_TEXT_MESSAGE.", Clinica.ExecutarTexto("WHATSAPP", "SEND_TEXT_MESSAGE", "11988880003"))
    End Sub

    <Fact>
    Public Sub Pesquisa_ObtemModeloEGravaRespostas()
        ' The second field, 1, is the survey code. The item list comes back as a JSON string
        ' inside the JSON, so it is parsed a second time.
        Dim Modelo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("PESQUISA", "GET_PESQUISA", "0;1"))
        Assert.Equal("SATISFACAO", CStr(Modelo("NomeModelo")))
        Assert.Equal("ANA PEREIRA", CStr(Modelo("NomePaciente")))
        Assert.Equal(2, Newtonsoft.Json.Linq.JArray.Parse(CStr(Modelo("LstItensModeloPesquisaJSON"))).Count)
        ' The answer row takes its item code and RespostaLonga from the array, and the survey's
        ' Status changes to R.
        Assert.Equal("SUCESSO;OK", Clinica.ExecutarTexto("PESQUISA", "INSERT_PESQUISA_RESPOSTA", "1;[{""CodPesquisaItem"":1,""RespostaLonga"":""Bom""}];1"))
        Assert.Equal("1|Bom", String.Join("|", Clinica.Linhas("select CodPesquisaItem, Resposta from PESQUISARESPOSTA where CodPesquisa=1").Rows(0).ItemArray))
        Assert.Equal("R", Clinica.Linhas("select Status from PESQUISA where CodPesquisa=1").Rows(0)(0))
        ' An empty survey code, an unknown code (99) and a call with only one field each give a
        ' different error text, and the last comes from the exception path.
        Assert.Equal("Erro: Codigo de pesquisa invalido ou não informado", Clinica.ExecutarTexto("PESQUISA", "GET_PESQUISA", "0;"))
        Assert.Equal("ERRO: Erro não ação de busca de pesqusia", Clinica.ExecutarTexto("PESQUISA", "GET_PESQUISA", "0;99"))
        Assert.StartsWith("erro; Exception no comando GET_PESQUISA.", Clinica.ExecutarTexto("PESQUISA", "GET_PESQUISA", "1"))
    End Sub
End Class
