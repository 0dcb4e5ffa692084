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

    Private Const Todos As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    Private Shared Function NovaPasta() As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "painel_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function

    Private Shared Function Chamada(id As Integer, mensagem As String) As ClasseChamada
        Return New ClasseChamada(ClasseChamada.EnumPadraoMensagem.ePAINEL_PACIENTE, id, mensagem)
    End Function

    <Fact>
    Public Sub TemplatePreenchidoComChamadaAtualEAnterior()
        CfgGlobal.ParamsOficial = New ParametrosConfig With {.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente,
            .DiretorioTemplates = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates")}
        Dim html As String = utilArquivos.getHtmlFromTemplate("Template01.html", CfgGlobal.ParamsOficial.DiretorioTemplates)
        frmPainelChamadasMain.ListaChamadas = New List(Of ClasseChamada) From {
            Chamada(1, "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=JOAO LIMA;CONSULTORIO=Sala 1"),
            Chamada(2, "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=MARIA & FILHA;CONSULTORIO=Sala 3")}

        Dim frm As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmPainelChamadasMain))
        GC.SuppressFinalize(frm)
        Dim pagina As String = GetType(frmPainelChamadasMain).GetMethod("FillPanelPaciente", Todos).Invoke(frm, {frmPainelChamadasMain.ListaChamadas, html})

        Assert.Contains("PainelPaciente", pagina)
        Assert.Contains("<b>MARIA &amp; FILHA</b>", pagina)
        Assert.Contains("<b>Sala 3</b>", pagina)
        Assert.Contains(">JOAO LIMA<", pagina)
        Assert.DoesNotContain("[@NOME PACIENTE RECENTE 01]", pagina)
    End Sub

    <Fact>
    Public Sub UltimasChamadasDoLogVoltamNaPartida()
        CfgGlobal.ParamsOficial = New ParametrosConfig With {.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente}
        Dim logs As String = Path.Combine(utilArquivos.getDiretorioAplicacao, "logs")
        Directory.CreateDirectory(logs)
        Try
            utilArquivos.setLogLastPacientCalls(CfgGlobal.EnumTipoPainel.ePainelPaciente, New List(Of ClasseChamada) From {
                Chamada(8, "NOMEPACIENTE=ANA;CONSULTORIO=Sala 2;CODPACIENTE=15"),
                Chamada(7, "NOMEPACIENTE=BETO;CONSULTORIO=Sala 4;CODPACIENTE=16")})

            Dim lidas As List(Of ClasseChamada) = utilArquivos.getLastPacientCallsFromLog(CfgGlobal.EnumTipoPainel.ePainelPaciente)

            Assert.Equal({"BETO", "ANA", "AGUARDANDO...", "AGUARDANDO...", "AGUARDANDO..."}, lidas.Select(Function(c) c.NomePaciente))
            Assert.Equal("Sala 2", lidas(1).NomeConsultorio)
            Assert.Equal(15, lidas(1).CodPaciente)
        Finally
            File.Delete(Path.Combine(logs, "lastpacientcalls.inf"))
        End Try
    End Sub

    <Fact>
    Public Sub ConfigGeralRecusaPastaSemDoctorsIni()
        Dim pasta As String = NovaPasta()
        Using frm As New frmConfigGeral
            Dim t As Type = GetType(frmConfigGeral)
            Dim valida As MethodInfo = t.GetMethod("AjustaControlesEValidaConfiguracoes", Todos)
            CType(t.GetProperty("txtDiretorioDoctors", Todos).GetValue(frm), TextBox).Text = pasta

            Assert.False(CBool(valida.Invoke(frm, Nothing)))
            Assert.Equal("Caminho inválido", CType(t.GetProperty("lbErroDirSistema", Todos).GetValue(frm), Label).Text)

            ' With doctors.ini the folder is taken, and the check moves on to the registered panels.
            File.WriteAllText(Path.Combine(pasta, "doctors.ini"), "")
            Assert.False(CBool(valida.Invoke(frm, Nothing)))
            Assert.StartsWith("Painéis não cadastrados", CType(t.GetProperty("lbErroNomePainel", Todos).GetValue(frm), Label).Text)
        End Using
        Directory.Delete(pasta, True)
    End Sub

    <Fact>
    Public Sub NoticiasDaClinicaSeRevezam()
        Dim pasta As String = NovaPasta()
        Directory.CreateDirectory(Path.Combine(pasta, "DADOS"))
        File.WriteAllText(Path.Combine(pasta, "DADOS", "PaineisNoticias.INI"),
            "[N1]" & vbCrLf & "Paineis=P01,P02" & vbCrLf & "Titulo=Campanha de vacinas" & vbCrLf & "Ativada=true" & vbCrLf &
            "[N2]" & vbCrLf & "Paineis=P01" & vbCrLf & "Titulo=Novo horario" & vbCrLf & "Ativada=true" & vbCrLf &
            "[N3]" & vbCrLf & "Paineis=P02" & vbCrLf & "Titulo=So no outro painel" & vbCrLf & "Ativada=true" & vbCrLf)
        ' utilNews takes its paths from the settings when first used.
        CfgGlobal.ParamsOficial = New ParametrosConfig With {.DiretorioDoctors = pasta, .NomeEstacao = "P01", .DiretorioTemplates = pasta}

        Dim paginas As List(Of String) = PaginasDeNoticias(3)

        Assert.Equal("Campanha de vacinas|Novo horario", paginas(0))
        Assert.Equal("Sem conexao com internet|Sem conexao com internet", paginas(1))
        Assert.Equal(paginas(0), paginas(2))
        Directory.Delete(pasta, True)
    End Sub

    <Fact>
    Public Sub PainelMostraEMarcaComoLidasAsChamadasDaEstacao()
        ' The clinic: the sample one, with the panel P01 registered and two calls for it.
        Dim clinica As String = NovaPasta()
        SampleClinic.ClinicaExemplo.Cria(clinica, Today)
        File.WriteAllLines(Path.Combine(clinica, "DADOS", "paineis.ini"), {"[P01]", "Descricao=Recepcao", "Tipo=paciente"})
        Dim mensagens As New PribeVio.BtrvTable(Path.Combine(clinica, "DADOS", "MENSAGEM.DAT"), DoctorsOffice.Util.TabelasDoctors.Mensagens)
        Assert.Equal(0, mensagens.OpenTable())
        For Each m As String() In {
                New String() {"10", "TIPO=PAINEL_PACIENTE;NOMEPACIENTE=ANA PEREIRA;CONSULTORIO=Consultorio 2;CODPACIENTE=1;CODESPERA=1"},
                New String() {"11", "TIPO=PAINEL_SENHA;NOMEPACIENTE=A015;CONSULTORIO=Guiche 3"}}
            mensagens.Clear()
            For Each campo As String() In {({"IDSeq", m(0)}), ({"Destino", "P01"}), ({"HoraEnvio", "10:" & m(0)}), ({"DataEnvio", Today.ToString("yyyyMMdd")}),
                                             ({"Urgente", "N"}), ({"Lida", "N"}), ({"Mensagem", m(1)})}
                mensagens.FieldValue(campo(0)) = campo(1)
            Next
            Assert.Equal(0, mensagens.Insert())
        Next
        mensagens.CloseTable()

        ' The panel, from a folder of its own, with its settings in its exe's config, started as its users start it.
        Dim programa As String = NovaPasta()
        For Each arquivo As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(arquivo, Path.Combine(programa, Path.GetFileName(arquivo)))
        Next
        Directory.CreateDirectory(Path.Combine(programa, "Templates"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates", "Template01.html"), Path.Combine(programa, "Templates", "Template01.html"))
        Directory.CreateDirectory(Path.Combine(programa, "logs"))
        Dim config As XDocument = XDocument.Load(Path.Combine(programa, "PainelChamadas.exe.config"))
        For Each ajuste As String() In {({"DiretorioDoctors", clinica}), ({"DiretorioTemplates", Path.Combine(programa, "Templates")}), ({"NomeEstacao", "P01"})}
            config.Descendants("add").Single(Function(e) e.@key = ajuste(0)).@value = ajuste(1)
        Next
        config.Save(Path.Combine(programa, "PainelChamadas.exe.config"))
        Dim log As String = Path.Combine(programa, "logs", "lastpacientcalls.inf")
        Dim psi As New ProcessStartInfo("mono", "PainelChamadas.exe") With {.UseShellExecute = False, .WorkingDirectory = programa}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using painel As Process = Process.Start(psi)
            ' It polls every 3 s and pauses 10 s after a call.
            Dim limite As Date = Now.AddSeconds(90)
            While Now < limite AndAlso Not (File.Exists(log) AndAlso File.ReadAllText(log).Contains("A015"))
                Threading.Thread.Sleep(500)
            End While
            painel.Kill()
            painel.WaitForExit()
        End Using

        Dim ultimas As String = File.ReadAllText(log)
        Assert.Contains("NOMEPACIENTE=A015;", ultimas)
        Assert.Contains("NOMEPACIENTE=ANA PEREIRA;", ultimas)
        PainelChamadas.DAL.dalGenerics.AbreConexao(clinica)
        Dim lidas As DataTable = PainelChamadas.DAL.dalGenerics.getDataTableFromSQL("select * from MENSAGEM where DESTINO='P01'")
        Assert.Equal({"S", "S"}, lidas.Rows.Cast(Of DataRow).Select(Function(r) r("LIDA").ToString.Trim))
        DoctorsOffice.Util.ClasseDataAccess.DataBasePath = clinica & "\dados"
        Dim espera As New DoctorsOffice.Util.ClasseDataAccess
        Dim fila As New DoctorsOffice.Util.Orms.ClasseORMEspera
        Assert.True(espera.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Fila) AndAlso espera.GetById(fila, 1))
        Assert.Equal("P", fila.Lida.Trim)
        espera.CloseTable()
        PainelChamadas.DAL.dalGenerics.FechaConexao()
        Directory.Delete(programa, True)
        Directory.Delete(clinica, True)
    End Sub

    <Fact>
    Public Sub SobreMostraAVersaoDoPainelEDoNavegador()
        Using frm As New frmAboutPC
            frm.Show()
            Dim t As Type = GetType(frmAboutPC)
            Assert.Equal("0.4", CType(t.GetProperty("lbVersao", Todos).GetValue(frm), Label).Text)
            Assert.Contains("CefSharp: ", CType(t.GetProperty("lbOutrasInfos", Todos).GetValue(frm), Label).Text)
        End Using
    End Sub

    ''' <summary>As the panel starts without internet: the error news, then the clinic's news, then one page per change.</summary>
    Private Shared Function PaginasDeNoticias(quantas As Integer) As List(Of String)
        utilNews.setNewsErrorConexao("", "")
        Assert.True(utilNews.getNewsClinicaFromINI())
        Dim paginas As New List(Of String)
        For i As Integer = 1 To quantas
            Dim pagina As String = "[@TituloNews01]|[@TituloNews02]"
            utilNews.setNoticiaReplaceHTMLEx(pagina, 2, True)
            paginas.Add(pagina)
        Next
        Return paginas
    End Function

End Class
