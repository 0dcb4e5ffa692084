Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The cloud service stand-in (stubs/CloudService, from its build folder) on its fixed port
''' 23785, with its own state folder; a task goes in as tarefas\N.txt and its result comes back as
''' resultados\N.res.
''' </summary>
Public Class NuvemLocal
    Implements IDisposable

    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "nuvem" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Servico As Process

    Public Sub New()
        ' Only one stand-in at a time: another one still running gets a minute to end
        Dim Limite As Date = Now.AddSeconds(60)
        While Responde()
            If Now > Limite Then Throw New InvalidOperationException("a porta 23785 já está em uso: só um CloudService por vez")
            Threading.Thread.Sleep(500)
        End While
        Dim Raiz As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
        Servico = Mono(Path.Combine(Raiz, "stubs", "CloudService", "bin", "Debug", "CloudService.exe"), """" & Pasta & """")
        Limite = Now.AddSeconds(60)
        While Not Responde()
            If Servico.HasExited OrElse Now > Limite Then Throw New TimeoutException("CloudService não respondeu na porta 23785")
            Threading.Thread.Sleep(200)
        End While
    End Sub

    Public Shared Function Responde(Optional ByVal Porta As Integer = 23785) As Boolean
        Try
            Using Cliente As New Net.Sockets.TcpClient("localhost", Porta)
            End Using
            Return True
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    Public Shared Function Mono(ByVal Exe As String, ByVal Argumentos As String, ParamArray Ambiente() As String) As Process
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """ " & Argumentos) With {.UseShellExecute = False}
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        For i As Integer = 0 To Ambiente.Length - 1 Step 2
            Info.EnvironmentVariables(Ambiente(i)) = Ambiente(i + 1)
        Next
        Return Process.Start(Info)
    End Function

    ''' <summary>Queues a task and waits (up to a minute) for the result a DorreVex sends back.</summary>
    Public Function Tarefa(ByVal Protocolo As Integer, ByVal TipoComando As String, Optional ByVal Comando As String = "") As String
        Dim Arq As String = Path.Combine(Pasta, "tarefas", Protocolo & ".txt")
        File.WriteAllText(Arq & ".tmp", "TipoComando=" & TipoComando & vbLf & "Comando=" & Comando & vbLf & "Parametros=" & vbLf & "Usuario=" & vbLf)
        File.Move(Arq & ".tmp", Arq)
        Dim Res As String = Path.Combine(Pasta, "resultados", Protocolo & ".res")
        Dim Limite As Date = Now.AddSeconds(60)
        While Not File.Exists(Res)
            If Now > Limite Then Throw New TimeoutException("sem resultado da tarefa " & Protocolo & " (" & TipoComando & ")")
            Threading.Thread.Sleep(200)
        End While
        Return File.ReadAllText(Res)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Servico.Kill()
            Servico.WaitForExit(5000)
        Catch
        End Try
        Try
            Directory.Delete(Pasta, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' DorreVex started as its users start it: its own process, its system folder from win.ini. Not in
''' the DorreVex collection, whose form, live on the UI thread, would take this program's tasks from
''' the same stand-in.
''' </summary>
Public Class DorreVexInicioTests
    Implements IClassFixture(Of NuvemLocal)

    Private ReadOnly Nuvem As NuvemLocal

    Public Sub New(ByVal Nuvem As NuvemLocal)
        Me.Nuvem = Nuvem
    End Sub

    ' The sample clinic (SampleClinic.exe, which also writes win.ini's [Doctors] DiretorioSistema),
    ' then DorreVex.exe /LOCALHOST from a copy of the program: it takes the serial from SERVIDOR.INF,
    ' logs in, runs a queued PING, updates itself from the stand-in's files and restarts.
    <Fact>
    Public Sub Inicio_ExecutaTarefasAtualizaSeEReinicia()
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "dorrevexinicio" & Guid.NewGuid().ToString("N"))
        Dim Programa As String = Path.Combine(Pasta, "programa"), Win As String = Path.Combine(Pasta, "windows")
        Directory.CreateDirectory(Programa)
        Directory.CreateDirectory(Win)
        For Each Arq As String In Directory.GetFiles(AppContext.BaseDirectory)
            If {".dll", ".exe", ".config", ".so"}.Contains(Path.GetExtension(Arq).ToLower) Then File.Copy(Arq, Path.Combine(Programa, Path.GetFileName(Arq)))
        Next
        Try
            Dim Exemplo As Process = NuvemLocal.Mono(Path.Combine(AppContext.BaseDirectory, "SampleClinic.exe"), """" & Path.Combine(Pasta, "clinica") & """", "WINDIR", Win)
            Assert.True(Exemplo.WaitForExit(60000) AndAlso Exemplo.ExitCode = 0)
            NuvemLocal.Mono(Path.Combine(Programa, "DorreVex.exe"), "/LOCALHOST", "WINDIR", Win, "MONO_REGISTRY_PATH", Path.Combine(Pasta, "registro"), "LANG", "pt_BR.UTF-8")

            Assert.Equal("PONG", Nuvem.Tarefa(1, "PING"))
            File.WriteAllText(Path.Combine(Nuvem.Pasta, "atualizacoes", "LEIAME.TXT"), "nova versão")
            Assert.EndsWith("Atualizar|Sim", Nuvem.Tarefa(2, "VERIFICAR_ATUALIZACOES"))
            Assert.Equal("nova versão", File.ReadAllText(Path.Combine(Programa, "LEIAME.TXT")))
            Assert.Contains("DorreVex atualizado e reiniciado com sucesso", Nuvem.Tarefa(3, "DIARIO"))
        Finally
            File.Delete(Path.Combine(Nuvem.Pasta, "atualizacoes", "LEIAME.TXT"))
            ' The copies of the program this test started (the first one and the one it restarted)
            For Each Proc As String In Directory.GetDirectories("/proc")
                Dim Id As Integer
                If Not Integer.TryParse(Path.GetFileName(Proc), Id) Then Continue For
                Try
                    If File.ReadAllText(Path.Combine(Proc, "cmdline")).Contains(Programa) Then Process.GetProcessById(Id).Kill()
                Catch
                End Try
            Next
            Try
                Directory.Delete(Pasta, True)
            Catch
            End Try
        End Try
    End Sub
End Class

''' <summary>
''' The form-level service commands and the window's buttons and tray menu, on the shared sample
''' clinic's main form, with the cloud service stand-in running.
''' </summary>
<Collection("DorreVex")>
Partial Public Class DorreVexServicoTests
    Implements IClassFixture(Of NuvemLocal)

    Private ReadOnly Clinica As DorreVexClinica
    Private ReadOnly Nuvem As NuvemLocal

    Public Sub New(ByVal Clinica As DorreVexClinica, ByVal Nuvem As NuvemLocal)
        Me.Clinica = Clinica
        Me.Nuvem = Nuvem
    End Sub

    Private Property Membro(ByVal Nome As String) As Object
        Get
            Dim Tipo As Type = GetType(DorreVex.frmUsuarioRemoteServer)
            Dim P As PropertyInfo = Tipo.GetProperty(Nome, BindingFlags.NonPublic Or BindingFlags.Instance)
            Return If(P IsNot Nothing, P.GetValue(Clinica.Form), Tipo.GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Clinica.Form))
        End Get
        Set(ByVal Valor As Object)
            GetType(DorreVex.frmUsuarioRemoteServer).GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Clinica.Form, Valor)
        End Set
    End Property

    Private Sub Clica(ByVal Botao As String)
        Tela.Executar(AddressOf CType(Membro(Botao), ToolStripItem).PerformClick)
    End Sub

    Private Function Visivel() As Boolean
        Return Tela.Na(Function() Clinica.Form.Visible)
    End Function

    ''' <summary>Clicks a button that opens a modal form, and closes that form once it shows.</summary>
    Private Sub ClicaEFecha(ByVal Botao As String, ByVal NomeForm As String)
        Dim Visto As Boolean = False
        Tela.Executar(Sub()
                          Using Relogio As New Timer With {.Interval = 100}
                              AddHandler Relogio.Tick, Sub()
                                                           For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                                               If F.Name = NomeForm AndAlso F.Visible Then Visto = True : F.Close()
                                                           Next
                                                       End Sub
                              Relogio.Start()
                              Clica(Botao)
                          End Using
                      End Sub)
        Assert.True(Visto, NomeForm & " não abriu")
    End Sub

    Private Function Diario() As String
        Return Clinica.ExecutarTexto("DIARIO", "")
    End Function

    ' LOGIN logs in at the stand-in (as the periodic relogin does); SERVIDOR points the service
    ' elsewhere (the login there fails), tells the address, and points it back.
    <Fact>
    Public Sub LoginEServidor_TrocamOServicoELogam()
        Membro("Logado") = False
        Assert.Null(Clinica.Executar("LOGIN", ""))
        Assert.True(CBool(Membro("Logado")))
        Assert.Null(Clinica.Executar("SERVIDOR", "http://localhost:1/servicos.asmx"))
        Assert.False(CBool(Membro("Logado")))
        Assert.Equal("URL Servidor,String" & vbLf & "http://localhost:1/servicos.asmx", Clinica.ExecutarTexto("SERVIDOR", ""))
        Assert.Null(Clinica.Executar("SERVIDOR", "http://localhost:23785/servicos.asmx"))
        Assert.True(CBool(Membro("Logado")))
    End Sub

    ' REINICIAR only asks for the restart, which the task thread makes after sending the result.
    <Fact>
    Public Sub Reiniciar_PedeReinicio()
        Assert.Null(Clinica.Executar("REINICIAR", ""))
        Assert.True(CBool(Membro("DeveReiniciar")))
        Membro("DeveReiniciar") = False
    End Sub

    ' ATUALIZACAO_AUTOMATICA writes its choice to DOCTORS.INI; another word only tells the state.
    <Fact>
    Public Sub AtualizacaoAutomatica_LigaDesligaEInforma()
        Dim Ini As String = Path.Combine(Clinica.Pasta, "DOCTORS.INI")
        Assert.Null(Clinica.Executar("ATUALIZACAO_AUTOMATICA", "NAO"))
        Assert.Equal("0", ZenleTro.UIni.INIRead(Ini, "Servidor", "DorreVexAtualizacaoAutomatica", ""))
        Assert.EndsWith("Atualizações automáticas|Não", Clinica.ExecutarTexto("ATUALIZACAO_AUTOMATICA", "talvez"))
        Assert.Null(Clinica.Executar("ATUALIZACAO_AUTOMATICA", "-1"))
        Assert.Equal("-1", ZenleTro.UIni.INIRead(Ini, "Servidor", "DorreVexAtualizacaoAutomatica", ""))
        Assert.EndsWith("Atualizações automáticas|Sim", Clinica.ExecutarTexto("ATUALIZACAO_AUTOMATICA", ""))
    End Sub

    ' DEBUG switches the debug mode (and its buttons) on and off; without a word it tells the mode.
    <Fact>
    Public Sub Debug_LigaDesligaEInforma()
        Try
            Assert.EndsWith("DEBUG|Ativado para 'Sim'", Clinica.ExecutarTexto("DEBUG", "sim"))
            Assert.True(DorreVex.Globals.IsModoDebug)
            Assert.EndsWith("DEBUG|Sim", Clinica.ExecutarTexto("DEBUG", ""))
            Assert.EndsWith("DEBUG|Ativado para 'Não'", Clinica.ExecutarTexto("DEBUG", "0"))
            Assert.False(DorreVex.Globals.IsModoDebug)
        Finally
            DorreVex.Globals.IsModoDebug = False
        End Try
    End Sub

    ' DIARIO gives the window's events, DIARIO LIMPAR empties them; the Limpar eventos button too.
    <Fact>
    Public Sub Diario_DaEApagaOsEventos()
        Clica("btReiniciar")
        Assert.Contains("DorreVex reiniciado!", Diario())
        Assert.Null(Clinica.Executar("DIARIO", "LIMPAR"))
        Assert.Equal("Diário,String,1000" & vbLf, Diario())
        Clica("btReiniciar")
        Clica("btLimparEventos")
        Assert.Equal("Diário,String,1000" & vbLf, Diario())
    End Sub

    ' Fechar hides the window; the tray icon's double click and its menu's Abrir console bring it
    ' back; Informações shows frmInformacoes.
    <Fact>
    Public Sub JanelaEBandeja_EscondemMostramEInformam()
        Tela.Executar(AddressOf Clinica.Form.Show)
        Clica("btFechar")
        Assert.False(Visivel())
        Clica("itemAbrir")
        Assert.True(Visivel())
        Clica("btFechar")
        Tela.Executar(Sub() GetType(DorreVex.frmUsuarioRemoteServer).GetMethod("NotifyIcon1_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Clinica.Form, {Nothing, EventArgs.Empty}))
        Assert.True(Visivel())
        ClicaEFecha("ItemInformacoes", "frmInformacoes")
        Clica("btFechar")
    End Sub

    ' Login (debug mode's button) logs in; Obter tarefa fetches a queued task and sends its result;
    ' Atualiza Agendas sends the online agendas to the stand-in; Atualizar finds no newer file there;
    ' SQL opens frmSQL and Debug frmDebugger.
    <Fact>
    Public Sub BotoesDoServico_LogamEnviamAgendasEAbremForms()
        Membro("Logado") = False
        Clica("btLogin")
        Assert.True(CBool(Membro("Logado")))
        File.WriteAllText(Path.Combine(Nuvem.Pasta, "tarefas", "901.txt"), "TipoComando=GET_VERSAO" & vbLf)
        Clica("btProximatarefa")
        Dim Res As String = Path.Combine(Nuvem.Pasta, "resultados", "901.res")
        Tela.Esperar(Function() File.Exists(Res), 30000)
        Assert.Equal("4.10", File.ReadAllText(Res))
        For Each Arq As String In Directory.GetFiles(Path.Combine(Nuvem.Pasta, "agendas"))
            File.Delete(Arq)
        Next
        Clica("btAtualizaAgendas")
        Dim Agendas() As String = Directory.GetFiles(Path.Combine(Nuvem.Pasta, "agendas"))
        Assert.Single(Agendas)
        Assert.Contains("""AgendaNome"":""DRSILVA""", File.ReadAllText(Agendas(0)))
        Clica("btAtualizarDorreVex")
        Assert.Contains("Seu DorreVex está atualizado", Diario())
        Clica("btSQL")
        Dim Sql As Form = Tela.Na(Function() Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmSQL"))
        ' It runs a SELECT and refuses any other statement (its message box closed here), however
        ' the statement's first word is written
        Dim Campo = Function(Nome As String) Sql.Controls.Find(Nome, True)(0)
        Dim RodaSql = Sub(Texto As String)
                          Tela.Executar(Sub()
                                            Campo("txtSQL").Text = Texto
                                            Using Relogio As New Timer With {.Interval = 100}
                                                AddHandler Relogio.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f IsNot Sql).ToList.ForEach(Sub(f) f.Close())
                                                Relogio.Start()
                                                CType(Campo("btExecutarSQL"), Button).PerformClick()
                                            End Using
                                        End Sub)
                      End Sub
        RodaSql("select Nome from PACIENTE where CodPaciente=1")
        Assert.StartsWith("1 linha(s)", Tela.Na(Function() Campo("lbStatus").Text))
        RodaSql("upd""ate"" PACIENTE set Profissao='select' where CodPaciente=2")
        Assert.Empty(Clinica.Linhas("select CodPaciente from PACIENTE where Profissao='select'").Rows)
        Tela.Executar(AddressOf Sql.Close)
        ClicaEFecha("btDebug", "frmDebugger")
    End Sub
End Class
