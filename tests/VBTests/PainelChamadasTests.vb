Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports PainelChamadas

''' <summary>
''' 004 PainelChamadas: the panel's jobs that need no Btrieve data. Paths are built the program's
''' way (Windows style), so the run needs MONO_IOMAP=all; the forms need an X display (xvfb-run).
''' </summary>
Public Class PainelChamadasTests

    ''' <summary>
    ''' Reaches public and private, instance and shared members alike, because the tests call the
    ''' panel's private methods and read its designer-made controls by reflection.
    ''' </summary>
    Private Const Todos As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Each call makes a new folder named with a GUID in "N" format (32 hex digits, no hyphens), so
    ''' tests never share a folder; the caller deletes it.
    ''' </summary>
    Private Shared Function NovaPasta() As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "painel_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function

    ''' <summary>
    ''' The message is a "KEY=value;" list; the assertions below rely on the name, room and patient
    ''' code that ClasseChamada takes from it.
    ''' </summary>
    Private Shared Function Chamada(id As Integer, mensagem As String) As ClasseChamada
        Return New ClasseChamada(ClasseChamada.EnumPadraoMensagem.ePAINEL_PACIENTE, id, mensagem)
    End Function

    <Fact>
    Public Sub TemplatePreenchidoComChamadaAtualEAnterior()
        ' The template folder is the test output's own Templates folder; the same path is passed
        ' to the template read on the next line.
        CfgGlobal.ParamsOficial = New ParametrosConfig With {.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente,
            .DiretorioTemplates = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates")}
        Dim html As String = utilArquivos.getHtmlFromTemplate("Template01.html", CfgGlobal.ParamsOficial.DiretorioTemplates)
        ' ListaChamadas is shared state read by the panel; the third call carries an empty
        ' CODESPERA, so an empty value must not stop its name from being shown.
        frmPainelChamadasMain.ListaChamadas = New List(Of ClasseChamada) From {
            Chamada(1, "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=JOAO LIMA;CONSULTORIO=Sala 1"),
            Chamada(2, "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=MARIA & FILHA;CONSULTORIO=Sala 3"),
            Chamada(0, "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=CARLOS;CONSULTORIO=Sala 5;CODESPERA=")}

        ' The form is created without running its constructor, so no window, browser or timer
        ' exists; FillPanelPaciente therefore must work from its arguments and shared state alone.
        Dim frm As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmPainelChamadasMain))
        ' The object never went through its constructor, so its finalizer is kept from running on
        ' it when it is collected.
        GC.SuppressFinalize(frm)
        ' The private method returns Object; assigning it to a String works through VB's late
        ' conversion.
        Dim pagina As String = GetType(frmPainelChamadasMain).GetMethod("FillPanelPaciente", Todos).Invoke(frm, {frmPainelChamadasMain.ListaChamadas, html})

        Assert.Contains("PainelPaciente", pagina)
        ' The current call is shown in bold, and its "&" must come out HTML-escaped as "&amp;".
        Assert.Contains("<b>MARIA &amp; FILHA</b>", pagina)
        Assert.Contains("<b>Sala 3</b>", pagina)
        Assert.Contains(">JOAO LIMA<", pagina)
        ' The marker of the first recent-call slot must be replaced, not left in the page.
        Assert.DoesNotContain("[@NOME PACIENTE RECENTE 01]", pagina)
        Assert.Contains(">CARLOS<", pagina)

        ' A template that places the calls through the slot markers
        Dim pasta As String = NovaPasta()
        ' A template with only the two slot markers: slot 0 must get the current call's name
        ' followed directly by its room span, and slot 1 the next name in bold.
        File.WriteAllText(Path.Combine(pasta, "Slots.html"), "<body>[@slotMacro0][@slotMacro1]</body>")
        pagina = GetType(frmPainelChamadasMain).GetMethod("FillPanelPaciente", Todos).Invoke(frm, {frmPainelChamadasMain.ListaChamadas, utilArquivos.getHtmlFromTemplate("Slots.html", pasta)})
        Assert.Contains("<b>MARIA &amp; FILHA</b></span><br/><span class='TextoGuicheAtual TextoGuicheAtualPaciente'><b>Sala 3</b>", pagina)
        Assert.Contains("<b>JOAO LIMA</b>", pagina)
        Directory.Delete(pasta, True)
    End Sub

    <Fact>
    Public Sub UltimasChamadasDoLogVoltamNaPartida()
        ' The shared settings are reset, so values left by another test do not leak into this one.
        CfgGlobal.ParamsOficial = New ParametrosConfig With {.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente}
        Dim logs As String = Path.Combine(utilArquivos.getDiretorioAplicacao, "logs")
        ' The log is written under the application folder's logs subfolder, which is created here
        ' so the write has a place to go.
        Directory.CreateDirectory(logs)
        Try
            utilArquivos.setLogLastPacientCalls(CfgGlobal.EnumTipoPainel.ePainelPaciente, New List(Of ClasseChamada) From {
                Chamada(8, "NOMEPACIENTE=ANA;CONSULTORIO=Sala 2;CODPACIENTE=15"),
                Chamada(7, "NOMEPACIENTE=BETO;CONSULTORIO=Sala 4;CODPACIENTE=16")})

            ' The calls come back in reverse of the order written (BETO before ANA), and the list
            ' is filled up to five entries with "AGUARDANDO...", as the next assertion checks.
            Dim lidas As List(Of ClasseChamada) = utilArquivos.getLastPacientCallsFromLog(CfgGlobal.EnumTipoPainel.ePainelPaciente)

            Assert.Equal({"BETO", "ANA", "AGUARDANDO...", "AGUARDANDO...", "AGUARDANDO..."}, lidas.Select(Function(c) c.NomePaciente))
            Assert.Equal("Sala 2", lidas(1).NomeConsultorio)
            ' The code read back is the integer 15 taken from CODPACIENTE in ANA's message.
            Assert.Equal(15, lidas(1).CodPaciente)
        Finally
            ' Removed even when an assertion fails, so a later read of the last calls does not
            ' find these two.
            File.Delete(Path.Combine(logs, "lastpacientcalls.inf"))
        End Try
    End Sub

    <Fact>
    Public Sub SemOServicoDeNoticiasMostraOErroEAsNoticiasDaClinica()
        ' N3 is for P02 only and N4 for "P010", whose name starts with "P01"; neither may appear,
        ' so panels are matched by whole name, not by prefix.
        Dim clinica As String = ClinicaComMensagens()
        File.WriteAllText(Path.Combine(clinica, "DADOS", "PaineisNoticias.INI"),
            "[N1]" & vbCrLf & "Paineis=P01,P02" & vbCrLf & "Titulo=Campanha de vacinas" & vbCrLf & "Ativada=true" & vbCrLf &
            "[N2]" & vbCrLf & "Paineis=P01" & vbCrLf & "Titulo=Novo horario" & vbCrLf & "Ativada=true" & vbCrLf &
            "[N3]" & vbCrLf & "Paineis=P02" & vbCrLf & "Titulo=So no outro painel" & vbCrLf & "Ativada=true" & vbCrLf &
            "[N4]" & vbCrLf & "Paineis=P010" & vbCrLf & "Titulo=So no painel P010" & vbCrLf & "Ativada=true" & vbCrLf)

        ' The news service's stand-in is not started: its address answers nothing, the internet check fails.
        Dim paginas As String() = PaginasDoPainel(clinica, "troca", "troca").Select(AddressOf TitulosDasNoticias).ToArray

        ' With two news blocks: the clinic's two items after the start, the no-connection text in
        ' both blocks after the first change, then the clinic's items again after the second.
        Assert.Equal({"Campanha de vacinas|Novo horario", "Sem conexao com internet|Sem conexao com internet", "Campanha de vacinas|Novo horario"}, paginas)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub NoticiasDoServicoSeRevezamSemAsQueOFiltroDeixaDeFora()
        Dim artigos As String = NovaPasta()
        ' Five articles; the one without an image URL and the last one, from a source the panel
        ' filters, must appear on no page.
        For Each artigo As String() In {({"A1", "Agencia Um", "1"}), ({"A2", "Agencia Dois", "2"}), ({"A3", "Agencia Tres", "3"}),
                                        ({"Sem imagem", "Agencia Um", ""}), ({"Da lista negra", "Brasil 247", "4"})}
            ' Each article file has a title, description, source and image line; for the article
            ' with no image the fourth line is left empty.
            File.WriteAllLines(Path.Combine(artigos, artigo(0) & ".txt"), {"title=" & artigo(0), "description=Resumo de " & artigo(0) & ".",
                "source=" & artigo(1), If(artigo(2) = "", "", "urlToImage=http://localhost:23787/img/" & artigo(2) & ".jpg")})
        Next
        Dim clinica As String = ClinicaComMensagens()
        ' Starts the news service program from the repository's stubs folder, four levels above
        ' the test output, passing it the articles folder.
        Dim servico As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..",
            "stubs", "NewsService", "bin", "Debug", "NewsService.exe") & """ """ & artigos & """") With {.UseShellExecute = False})
        Dim paginas As String()
        Try
            ' Waits until the local address answers, so the panel's first internet check does not
            ' fail and show the connection error as in the test above.
            Tela.Esperar(Function() utilGeral.ValidaInternet("http://localhost:23787/"))
            paginas = PaginasDoPainel(clinica, "troca", "troca")
        Finally
            ' Killed and awaited in Finally, so the port is free for the next test even if
            ' building the pages throws.
            servico.Kill()
            servico.WaitForExit()
        End Try

        ' The service gives them by title (no dates); the slots show the 2nd and 3rd, then go round the list.
        Assert.Equal({"A2|A3", "A1|A2", "A3|A1"}, paginas.Select(AddressOf TitulosDasNoticias))
        ' The first block of the first page is A2, with its image URL and its source in the markup
        ' the panel builds.
        Assert.Contains("<img class=""NewsImage"" src=""http://localhost:23787/img/2.jpg"" alt="""" /><div class=""NewsSource"">Agencia Dois</div>", paginas(0))
        Assert.DoesNotContain("Sem imagem", String.Concat(paginas))
        Assert.DoesNotContain("lista negra", String.Concat(paginas))
        Directory.Delete(artigos, True)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub PainelMostraEMarcaComoLidasAsChamadasDaEstacao()
        ' The first is a user's message, of no type the panel handles: it stays unread and the calls after it are shown.
        Dim clinica As String = ClinicaComMensagens(
            "Favor ligar para o laboratorio",
            "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=ANA PEREIRA;CONSULTORIO=Consultorio 2;CODPACIENTE=1;CODESPERA=1",
            "TIPO=PAINEL_SENHA;NOMEPACIENTE=A015;CONSULTORIO=Guiche 3")
        ' A full copy of the panel; its last-calls log lies under that copy's logs folder, which
        ' the loop below watches.
        Dim programa As String = PastaDoPainel(clinica)
        Dim log As String = Path.Combine(programa, "logs", "lastpacientcalls.inf")
        ' The real program runs in its own process from the copy's folder; MONO_IOMAP=all lets
        ' Mono resolve its Windows-style paths.
        Dim psi As New ProcessStartInfo("mono", "PainelChamadas.exe") With {.UseShellExecute = False, .WorkingDirectory = programa}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using painel As Process = Process.Start(psi)
            ' It polls every 3 s and pauses 10 s after a call.
            Dim limite As Date = Now.AddSeconds(90)
            ' "A015" is in the last message, so once it is in the log every call has been handled;
            ' 90 s leaves room for two calls with a 10 s pause after each.
            While Now < limite AndAlso Not (File.Exists(log) AndAlso File.ReadAllText(log).Contains("A015"))
                Threading.Thread.Sleep(500)
            End While
            ' The panel is ended by force once the log shows the last call, before the log and
            ' tables are read.
            painel.Kill()
            painel.WaitForExit()
        End Using

        Dim ultimas As String = File.ReadAllText(log)
        Assert.Contains("NOMEPACIENTE=A015;", ultimas)
        Assert.Contains("NOMEPACIENTE=ANA PEREIRA;", ultimas)
        ' In table order: the user message stays unread ("N"), while both calls are marked read
        ' ("S").
        Assert.Equal({"N", "S", "S"}, LidasDaEstacao(clinica))
        ' The waiting-queue record 1 is the one named by CODESPERA=1 in ANA's call; Lida is
        ' padded, hence Trim.
        DoctorsOffice.Util.ClasseDataAccess.DataBasePath = clinica & "\dados"
        Dim espera As New DoctorsOffice.Util.ClasseDataAccess
        Dim fila As New DoctorsOffice.Util.Orms.ClasseORMEspera
        Assert.True(espera.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Fila) AndAlso espera.GetById(fila, 1))
        Assert.Equal("P", fila.Lida.Trim)
        ' The table is closed before the clinic folder is deleted.
        espera.CloseTable()
        Directory.Delete(programa, True)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub MensagensDeConfiguracaoMudamAsNoticiasEOVisual()
        ' The visual message lists its settings separated by commas after the last ";".
        Dim clinica As String = ClinicaComMensagens(
            "TIPO=PAINEL_CONFIG_NEWSCLINICA;SALVAR=true;ANIMAR=false;SOM=false",
            "TIPO=PAINEL_CONFIG_VISUAL;SALVAR=true;ANIMAR=false;SOM=true;FontColorTituloNews=#FF0000,FundoColorChamadaAtual=#008000")

        ' Started with the news block on; after the start the clinic publishes a news item, then the messages come.
        Dim paginas As String() = PaginasDoPainel(clinica, "noticias", "chamadas", "chamadas")

        ' Page 0 is taken at start, before the "noticias" step writes the news item.
        Assert.DoesNotContain("Vacinas amanha", paginas(0))
        ' Each poll handles one message here: the news-config message on the first poll makes the
        ' new item appear, while the colour from the visual message does not show until the second
        ' poll.
        Assert.Contains("<div class=""NewsTitulo"">Vacinas amanha</div>", paginas(2))
        Assert.DoesNotContain("color:#FF0000", paginas(2))
        ' Each visual setting becomes a CSS rule for its class on the page.
        Assert.Contains(".NewsTitulo{color:#FF0000;}", paginas(3))
        Assert.Contains(".quadroLimitadorPacAtual{background-color:#008000;}", paginas(3))
        ' The page animates and sounds as the message's ANIMAR and SOM say.
        Assert.Contains("var pAnimarPainel = false;", paginas(3))
        Assert.Contains("var pEmitirSom = true;", paginas(3))
        Assert.DoesNotContain("[@", paginas(3))
        ' Exactly two background rules are written, each with no image name after the folder.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(paginas(3), "url\('assets/bgs/'\)").Count)
        Assert.Equal({"S", "S"}, LidasDaEstacao(clinica))
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub OpcoesRefreshMostraDeNovoAPaginaComAsChamadas()
        ' The visual message has SALVAR=false, so its look is only a preview.
        Dim clinica As String = ClinicaComMensagens(
            "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=ANA PEREIRA;CONSULTORIO=Consultorio 2",
            "TIPO=PAINEL_CONFIG_VISUAL;SALVAR=false;ANIMAR=false;SOM=false;FontColorTituloNews=#FF0000,CaminhoLogo=outro.png")

        ' Pages 0 to 3: start, first poll, second poll, after Refresh.
        Dim paginas As String() = PaginasDoPainel(clinica, "chamadas", "chamadas", "Refresh")

        ' The look a config message previews lasts until the page is refreshed from the template.
        Assert.Contains("color:#FF0000", paginas(2))
        Assert.Contains("<img src=""outro.png""", paginas(2))
        Assert.DoesNotContain("color:#FF0000", paginas(3))
        Assert.DoesNotContain("outro.png", paginas(3))
        Assert.DoesNotContain("[@", paginas(3))
        ' After Refresh the page is rebuilt from the template: the custom CSS element is empty,
        ' while the call held in memory is shown again.
        Assert.Contains("<customcss />", paginas(3))
        Assert.Contains("<b>ANA PEREIRA</b>", paginas(3))
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub ConfigGeralRecusaPastaSemDoctorsIniEGravaOsAjustes()
        Dim clinica As String = ClinicaComMensagens()
        Dim vazia As String = NovaPasta()
        ' The empty values override those PastaDoPainel set, as on a first start with no settings.
        Dim programa As String = PastaDoPainel(clinica, "DiretorioDoctors=", "DiretorioTemplates=", "NomeEstacao=")

        Dim resultado As String() = NoDominioDoPainel(programa, AddressOf ConfiguraPeloFormulario, "clinica", clinica, "vazia", vazia)

        ' An empty folder is rejected with the error text; the clinic folder is accepted, and
        ' choosing the first panel fills the station name.
        Assert.Equal({"False Caminho inválido", "True P01"}, resultado)
        ' Reads the appSettings the form's Salvar wrote into the copy's config, as key to value.
        Dim gravados = XDocument.Load(Path.Combine(programa, "PainelChamadas.exe.config")).Descendants("add").ToDictionary(Function(e) e.@key, Function(e) e.@value)
        Assert.Equal(clinica, gravados("DiretorioDoctors"))
        Assert.Equal("P01", gravados("NomeEstacao"))
        Assert.Equal(Path.Combine(programa, "Templates"), gravados("DiretorioTemplates"))
        Assert.Equal("Template01.html", gravados("TemplateHTMLEmUso"))
        Assert.Equal("3000", gravados("IntervaloAtualizacaoDados"))
        Directory.Delete(programa, True)
        Directory.Delete(vazia, True)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub PrimeiraPartidaLeOsAjustesQueAConfiguracaoGrava()
        Dim clinica As String = ClinicaComMensagens()
        Dim programa As String = PastaDoPainel(clinica, "DiretorioDoctors=", "DiretorioTemplates=", "NomeEstacao=")

        Dim validacoes As String() = NoDominioDoPainel(programa, AddressOf ValidaAntesEDepoisDeGravar, "clinica", clinica)

        ' Fails with the cleared settings and passes once the three settings are written, with no
        ' reload in between.
        Assert.Equal({"False", "True"}, validacoes)
        Directory.Delete(programa, True)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub ConfigGeralListaOsFundosPeloNomeDoArquivo()
        ' Runs on the UI thread, where the form must be created.
        Tela.Executar(Sub()
                          Using frm As New frmConfigGeral
                              Dim t As Type = GetType(frmConfigGeral)
                              t.GetMethod("AjustaCombosDeTemplates", Todos).Invoke(frm, {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates")})
                              ' The background combo lists the image by file name only, not its
                              ' full path.
                              Assert.Equal({"fundo01.png"}, CType(t.GetProperty("cbxImagemFundo", Todos).GetValue(frm), ComboBox).Items.Cast(Of String))
                          End Using
                      End Sub)
    End Sub

    <Fact>
    Public Sub SobreMostraAVersaoDoPainelEDoNavegador()
        Tela.Executar(Sub()
                          ' Shown, so its Load fills the labels before they are read.
                          Using frm As New frmAboutPC
                              frm.Show()
                              Dim t As Type = GetType(frmAboutPC)
                              Assert.Equal("0.4", CType(t.GetProperty("lbVersao", Todos).GetValue(frm), Label).Text)
                              Assert.Contains("CefSharp: ", CType(t.GetProperty("lbOutrasInfos", Todos).GetValue(frm), Label).Text)
                          End Using
                      End Sub)
    End Sub

    ''' <summary>The sample clinic with the panel P01 registered and the given messages for it (IDSEQ 10, 11, ...).</summary>
    Private Shared Function ClinicaComMensagens(ParamArray textos As String()) As String
        Dim clinica As String = NovaPasta()
        ' The sample clinic is built for today's date; paineis.ini registers P01 as a patient-type
        ' panel.
        SampleClinic.ClinicaExemplo.Cria(clinica, Today)
        File.WriteAllLines(Path.Combine(clinica, "DADOS", "paineis.ini"), {"[P01]", "Descricao=Recepcao", "Tipo=paciente"})
        ' MENSAGEM.DAT is opened with the message table's layout; each call below reports success
        ' as status 0, which is asserted.
        Dim mensagens As New PribeVio.BtrvTable(Path.Combine(clinica, "DADOS", "MENSAGEM.DAT"), DoctorsOffice.Util.TabelasDoctors.Mensagens)
        Assert.Equal(0, mensagens.OpenTable())
        For i As Integer = 0 To textos.Length - 1
            ' Clears the record buffer, so no field carries over from the previous message.
            mensagens.Clear()
            ' For message i, IDSeq is 10+i and HoraEnvio "10:" with the same number: the third
            ' message gets IDSeq 12 sent at "10:12", dated today and unread.
            For Each campo As String() In {({"IDSeq", (10 + i).ToString}), ({"Destino", "P01"}), ({"HoraEnvio", "10:" & (10 + i).ToString}),
                                             ({"DataEnvio", Today.ToString("yyyyMMdd")}), ({"Urgente", "N"}), ({"Lida", "N"}), ({"Mensagem", textos(i)})}
                mensagens.FieldValue(campo(0)) = campo(1)
            Next
            Assert.Equal(0, mensagens.Insert())
        Next
        mensagens.CloseTable()
        Return clinica
    End Function

    Private Shared Function LidasDaEstacao(clinica As String) As String()
        Dim mensagens As New PribeVio.BtrvTable(Path.Combine(clinica, "DADOS", "MENSAGEM.DAT"), DoctorsOffice.Util.TabelasDoctors.Mensagens)
        Dim lidas As New List(Of String)
        Assert.Equal(0, mensagens.OpenTable())
        ' Walks the table until MoveFirst or MoveNext returns a non-zero status, keeping Lida of
        ' P01's messages in the order the table gives them.
        Dim status As Integer = mensagens.MoveFirst()
        While status = 0
            If mensagens.FieldValue("Destino").ToString.Trim = "P01" Then lidas.Add(mensagens.FieldValue("Lida").ToString.Trim)
            status = mensagens.MoveNext()
        End While
        mensagens.CloseTable()
        Return lidas.ToArray
    End Function

    ''' <summary>
    ''' The panel installed in a folder of its own (its files, Templates, logs), its exe's settings pointing at the clinic,
    ''' its Templates, the station P01 and the news service's stand-in (port 23787), then the given "key=value" settings.
    ''' </summary>
    Private Shared Function PastaDoPainel(clinica As String, ParamArray ajustes As String()) As String
        Dim programa As String = NovaPasta()
        ' Every file of the test output is copied, so the copy holds the panel program, its
        ' libraries and its config.
        For Each arquivo As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(arquivo, Path.Combine(programa, Path.GetFileName(arquivo)))
        Next
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates"), Path.Combine(programa, "Templates"))
        Directory.CreateDirectory(Path.Combine(programa, "logs"))
        Dim config As XDocument = XDocument.Load(Path.Combine(programa, "PainelChamadas.exe.config"))
        ' Defaults first, then the given settings, so a given "NomeEstacao=" replaces "P01" with
        ' an empty value.
        For Each ajuste As String In {"DiretorioDoctors=" & clinica, "DiretorioTemplates=" & Path.Combine(programa, "Templates"), "NomeEstacao=P01",
                                   "EnderecoTesteInternet=http://localhost:23787/", "EnderecoServicoNoticias=http://localhost:23787"}.Concat(ajustes)
            ' Single needs exactly one add element with the key; the value is everything after the
            ' first "=", so a URL with its own ":" or "=" stays whole.
            config.Descendants("add").Single(Function(e) e.@key = ajuste.Split("="c)(0)).@value = ajuste.Substring(ajuste.IndexOf("="c) + 1)
        Next
        config.Save(Path.Combine(programa, "PainelChamadas.exe.config"))
        Return programa
    End Function

    ''' <summary>
    ''' Runs acao as in the panel's own process: in a domain whose base is the panel's folder and whose configuration
    ''' file is its exe's (in the test host's domain ConfigurationManager reads the test host's file, where the panel's
    ''' appSettings are not). dados are name/value pairs for acao; acao leaves its answer as "resultado".
    ''' </summary>
    Private Shared Function NoDominioDoPainel(programa As String, acao As CrossAppDomainDelegate, ParamArray dados As String()) As String()
        ' The new domain's base and configuration file are the copy's, so the panel's
        ' ConfigurationManager reads the copy's settings.
        Dim dominio As AppDomain = AppDomain.CreateDomain("painel", Nothing, New AppDomainSetup With {
            .ApplicationBase = programa, .ConfigurationFile = Path.Combine(programa, "PainelChamadas.exe.config")})
        Try
            ' dados are read two at a time as name and value, so they must come in pairs.
            For i As Integer = 0 To dados.Length - 1 Step 2
                dominio.SetData(dados(i), dados(i + 1))
            Next
            ' On the UI thread, where the panel's Main makes its forms
            Tela.Executar(Sub() dominio.DoCallBack(acao))
            ' The callback returns nothing; the result comes back as the string array it left in
            ' the domain data.
            Return CType(dominio.GetData("resultado"), String())
        Finally
            ' Unloaded even on failure, so the panel's shared state in that domain does not reach
            ' the next test.
            AppDomain.Unload(dominio)
        End Try
    End Function

    ''' <summary>
    ''' The panel started on the clinic with two news blocks, and its page after the start and after each step:
    ''' "noticias" (the clinic publishes a news item for P01), "chamadas" (a poll of MENSAGEM), "troca" (the timer's tick
    ''' when the news shown is due to change) or "Refresh" (Opções > Refresh).
    ''' </summary>
    Private Shared Function PaginasDoPainel(clinica As String, ParamArray passos As String()) As String()
        Dim programa As String = PastaDoPainel(clinica, "UtilizaBlocoDeNoticias=True", "QtdeBlocosDeNoticias=2")
        Try
            ' The steps travel as one string joined with "|", which Paginas splits again; a step
            ' name must not contain "|".
            Return NoDominioDoPainel(programa, AddressOf Paginas, "clinica", clinica, "passos", String.Join("|", passos))
        Finally
            Directory.Delete(programa, True)
        End Try
    End Function

    Private Shared Sub Paginas()
        Dim dominio As AppDomain = AppDomain.CurrentDomain
        ' As Main starts it once the settings are valid.
        CfgGlobal.AtualizaVariaveisGlobaisDeConfiguracao()
        ' Assigned before the form is built, as in the panel's own start.
        frmPainelChamadasMain.Splash = New SplashScreen1
        Using frm As New frmPainelChamadasMain
            Dim t As Type = GetType(frmPainelChamadasMain)
            Dim browser As CefSharp.WinForms.ChromiumWebBrowser = t.GetProperty("browser", Todos).GetValue(frm)
            ' The page right after the form is built is the first entry; one more is added after
            ' each step.
            Dim paginas As New List(Of String) From {browser.Html}
            For Each passo As String In CStr(dominio.GetData("passos")).Split("|"c)
                If passo = "noticias" Then
                    File.WriteAllLines(Path.Combine(CStr(dominio.GetData("clinica")), "DADOS", "PaineisNoticias.INI"),
                                       {"[N1]", "Paineis=P01", "Titulo=Vacinas amanha", "Ativada=true", "Fixar=true"})
                ElseIf passo = "chamadas" Then
                    frm.ChecarPorNovasChamadas()
                ElseIf passo = "troca" Then
                    ' Set low so that the tick below finds the news shown due to change.
                    frmPainelChamadasMain.TempoRefrescarNoticiaMostrada = 100
                    ' The timer's handler is called directly instead of waiting for the timer.
                    t.GetMethod("timerCheckChamadas_Tick", Todos).Invoke(frm, {Nothing, EventArgs.Empty})
                Else
                    CType(t.GetProperty("RefreshToolStripMenuItem", Todos).GetValue(frm), ToolStripMenuItem).PerformClick()
                End If
                paginas.Add(browser.Html)
            Next
            ' Stored for NoDominioDoPainel to read back in the test's domain.
            dominio.SetData("resultado", paginas.ToArray)
        End Using
    End Sub

    ''' <summary>In the configuration screen: the folders as the user picks them, the panel chosen, Salvar.</summary>
    Private Shared Sub ConfiguraPeloFormulario()
        Dim dominio As AppDomain = AppDomain.CurrentDomain
        Dim t As Type = GetType(frmConfigGeral)
        Dim resultado As New List(Of String)
        Using frm As New frmConfigGeral
            ' Shown and its messages pumped, so its Load runs before the controls are set.
            frm.Show()
            Application.DoEvents()
            Dim controle = Function(nome As String) CType(t.GetProperty(nome, Todos).GetValue(frm), Control)
            Dim valida = Function() CBool(t.GetMethod("AjustaControlesEValidaConfiguracoes", Todos).Invoke(frm, Nothing))
            ' Points at Templates under the copy, which is this domain's application folder.
            controle("txtDiretorioTemplates").Text = Path.Combine(utilArquivos.getDiretorioAplicacao, "Templates")
            t.GetMethod("AjustaCombosDeTemplates", Todos).Invoke(frm, {""})
            controle("txtDiretorioDoctors").Text = CStr(dominio.GetData("vazia"))
            ' Validation with the empty folder, recorded with the error text it shows.
            resultado.Add(valida() & " " & controle("lbErroDirSistema").Text)
            controle("txtDiretorioDoctors").Text = CStr(dominio.GetData("clinica"))
            Dim aceita As Boolean = valida()
            ' The station name is recorded after the first panel is chosen, since choosing it
            ' fills the name.
            CType(controle("cbxNomePainel"), ComboBox).SelectedIndex = 0
            resultado.Add(aceita & " " & controle("txtNomeEstacao").Text)
            ' Calls Salvar's handler directly; it writes the settings to the copy's config file.
            t.GetMethod("btSalvar_Click", Todos).Invoke(frm, {Nothing, EventArgs.Empty})
        End Using
        dominio.SetData("resultado", resultado.ToArray)
    End Sub

    ''' <summary>As Main: its check of the settings, the settings saved as the configuration screen's Salvar saves them, its check again.</summary>
    Private Shared Sub ValidaAntesEDepoisDeGravar()
        ' The check is shared, so it is called with no instance; its result is turned into a
        ' string for comparison.
        Dim valida = Function() CStr(GetType(frmPainelChamadasMain).GetMethod("ValidaConfiguracoesMinimas", Todos).Invoke(Nothing, {""}))
        CfgGlobal.AtualizaVariaveisGlobaisDeConfiguracao()
        Dim antes As String = valida()
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioTemplates, Path.Combine(utilArquivos.getDiretorioAplicacao, "Templates"))
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eNomeEstacao, "P01")
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioDoctors, CStr(AppDomain.CurrentDomain.GetData("clinica")))
        AppDomain.CurrentDomain.SetData("resultado", {antes, valida()})
    End Sub

    Private Shared Function TitulosDasNoticias(pagina As String) As String
        ' The lazy group stops each match at the first "</div>", so titles are taken one block at
        ' a time: two blocks showing A2 and A3 give "A2|A3".
        Return String.Join("|", Text.RegularExpressions.Regex.Matches(pagina, "<div class=""NewsTitulo"">(.*?)</div>").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value))
    End Function

End Class
