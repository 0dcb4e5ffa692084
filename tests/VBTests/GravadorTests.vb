Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports NAudio.Wave
Imports Xunit

' 010_Gravador: the recorder (Form1) and the player (frmPlay) run on one UI thread, as under Module1.Main,
' over the stand-in sound device (stubs/winmm: a 440 Hz tone in, real-time output) and
' MP3 codec (stubs/NAudio.Lame, stubs/msacm32). Needs a display (xvfb-run).
Public Class GravadorTests
    Implements IDisposable
    Private Shared ReadOnly Modulo As Type = GetType(Gravador.Form1).Assembly.GetType("Gravador.Module1")
    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "gravador_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Pasta)
        ' Mono's file dialogs fall back to the Desktop folder when the last folder used is gone (each
        ' test's own folder is deleted): a user's home has one.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Definir("_mp3FinalPath", "")
        Definir("janelaEmbutida", False)
        Definir("janelaReduzida", False)
        Definir("CorFundo", SystemColors.Control)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Pasta, True)
    End Sub

    Private Shared Sub Definir(nome As String, valor As Object)
        Modulo.GetField(nome).SetValue(Nothing, valor)
    End Sub

    Private Shared Function Membro(o As Object, nome As String) As Object
        Dim p = o.GetType().GetProperty(nome, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(nome, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function

    ''' <summary>Shows a new form on the UI thread, by default until its Load is over; fechado is set when it closes.</summary>
    Private Shared Function Abrir(criar As Func(Of Form), ByRef fechado As ManualResetEventSlim, Optional carregar As Boolean = True) As Form
        Dim f As Form = Nothing
        Dim fim As New ManualResetEventSlim()
        Dim carregado As New ManualResetEventSlim()
        Tela.Postar(Sub()
                        f = criar()
                        AddHandler f.Load, Sub() carregado.Set()
                        AddHandler f.FormClosed, Sub() fim.Set()
                        f.Show()
                    End Sub)
        Esperar(Function() f IsNot Nothing AndAlso (carregado.IsSet OrElse Not carregar))
        fechado = fim
        Return f
    End Function

    Private Shared Function Botao(f As Form, nome As String) As Button
        Return DirectCast(Membro(f, nome), Button)
    End Function

    Private Shared Sub Clicar(f As Form, nome As String, Optional espera As Boolean = True)
        Dim a As Action = Sub() Botao(f, nome).PerformClick()
        If espera Then f.Invoke(a) Else f.BeginInvoke(a)
    End Sub

    Private Shared Function Na(Of T)(f As Form, v As Func(Of T)) As T
        Return DirectCast(f.Invoke(v), T)
    End Function

    ''' <summary>Waits for a modal window (message box or file dialog) and answers it on its own thread.</summary>
    Private Shared Sub Responder(tipo As String, resposta As Action(Of Form))
        Dim m As Form = Nothing
        Esperar(Function()
                    m = Tela.Na(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType().FullName.EndsWith(tipo) AndAlso x.Visible))
                    Return m IsNot Nothing
                End Function)
        m.Invoke(Sub() resposta(m))
    End Sub

    Private Shared Function Filho(c As Control, texto As String) As Control
        For Each k As Control In c.Controls
            If k.Text = texto Then Return k
            Dim achado = Filho(k, texto)
            If achado IsNot Nothing Then Return achado
        Next
        Return Nothing
    End Function

    ''' <summary>Fills the file dialog's name box (it shows gravacao.mp3) and presses its button.</summary>
    Private Shared Sub EscolherArquivo(caminho As String, botaoTexto As String)
        Responder("DialogForm", Sub(d)
                                    Filho(d, "gravacao.mp3").Text = caminho
                                    DirectCast(Filho(d, botaoTexto), Button).PerformClick()
                                End Sub)
    End Sub

    Private Shared Function TamanhoWav(f As Form) As Long
        Dim p = CStr(Membro(f, "_tempWavPath"))
        Return If(File.Exists(p), New FileInfo(p).Length, 0)
    End Function

    Private Shared Function Duracao(mp3 As String) As Double
        Using r As New AudioFileReader(mp3)
            Return r.TotalTime.TotalSeconds
        End Using
    End Function

    <Fact>
    Public Sub GravaPausaRetomaESalvaNoNomeDaLinhaDeComando()
        Dim mp3 = Path.Combine(Pasta, "consulta.mp3")
        Definir("_mp3FinalPath", mp3)
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.Form1(), fechado)
        Clicar(f, "btnIniciar")
        Esperar(Function() TamanhoWav(f) > 44100)
        Dim wav = CStr(Membro(f, "_tempWavPath"))
        Clicar(f, "btnPausar")
        Thread.Sleep(200) ' a buffer already on its way may still land
        Dim pausado = TamanhoWav(f)
        Thread.Sleep(500)
        Assert.Equal(pausado, TamanhoWav(f))
        Clicar(f, "btnPausar")
        Esperar(Function() TamanhoWav(f) > pausado + 44100)
        Clicar(f, "btnSalvar")
        Assert.True(fechado.Wait(15000))
        Assert.False(File.Exists(wav))
        Assert.InRange(Duracao(mp3), 0.8, 5)
    End Sub

    <Fact>
    Public Sub SalvaPausadoNoNomeEscolhido()
        Dim mp3 = Path.Combine(Pasta, "escolhido.mp3")
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.Form1(), fechado)
        Clicar(f, "btnIniciar")
        Esperar(Function() TamanhoWav(f) > 22050)
        Clicar(f, "btnPausar")
        Clicar(f, "btnSalvar", False)
        EscolherArquivo(mp3, "Save")
        Assert.True(fechado.Wait(15000))
        Assert.InRange(Duracao(mp3), 0.2, 5)
    End Sub

    <Fact>
    Public Sub NovaDescartaAGravacao()
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.Form1(), fechado)
        Clicar(f, "btnIniciar")
        Esperar(Function() TamanhoWav(f) > 22050)
        Dim wav = CStr(Membro(f, "_tempWavPath"))
        Clicar(f, "btnNova")
        Assert.False(File.Exists(wav))
        Assert.NotEqual(wav, CStr(Membro(f, "_tempWavPath")))
        Assert.True(Na(f, Function() Botao(f, "btnIniciar").Enabled AndAlso Not Botao(f, "btnSalvar").Enabled))
        ' Leaving now asks nothing: the take was discarded.
        Clicar(f, "btlSair")
        Assert.True(fechado.Wait(15000))
        Assert.Empty(Directory.GetFiles(Pasta))
    End Sub

    <Theory>
    <InlineData(True, True)>
    <InlineData(False, True)>
    <InlineData(True, False)>
    <InlineData(False, False)>
    Public Sub SairPerguntaSeSalva(salvar As Boolean, peloBotao As Boolean)
        Dim mp3 = Path.Combine(Pasta, "saida.mp3")
        Definir("_mp3FinalPath", mp3)
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.Form1(), fechado)
        Clicar(f, "btnIniciar")
        Esperar(Function() Na(f, Function() CStr(Membro(f, "lbTempo").Text)) <> "00:00")
        Dim wav = CStr(Membro(f, "_tempWavPath"))
        ' Sair, or the window's own close (FormClosing)
        If peloBotao Then Clicar(f, "btlSair", False) Else f.BeginInvoke(New Action(AddressOf f.Close))
        Responder("MessageBoxForm", Sub(m) m.DialogResult = If(salvar, DialogResult.Yes, DialogResult.No))
        Assert.True(fechado.Wait(15000))
        Assert.False(File.Exists(wav))
        Assert.Equal(salvar, File.Exists(mp3))
    End Sub

    ''' <summary>A 1.5 s tone written as MP3 through the same LameMP3FileWriter the recorder uses.</summary>
    Private Function FazerMp3() As String
        Dim mp3 = Path.Combine(Pasta, "tom.mp3")
        Dim tom = New NAudio.Wave.SampleProviders.SignalGenerator(44100, 1) With {.Frequency = 440, .Gain = 0.5}
        Dim pcm = New NAudio.Wave.SampleProviders.SampleToWaveProvider(tom.Take(TimeSpan.FromSeconds(1.5)))
        Using w As New NAudio.Lame.LameMP3FileWriter(mp3, pcm.WaveFormat, 128, Nothing)
            Dim buf(17639) As Byte, n As Integer
            Do
                n = pcm.Read(buf, 0, buf.Length)
                w.Write(buf, 0, n)
            Loop While n > 0
        End Using
        Return mp3
    End Function

    Private Shared Function Posicao(f As Form) As Double
        Return DirectCast(Membro(f, "reader"), AudioFileReader).CurrentTime.TotalSeconds
    End Function

    Private Shared Function Texto(f As Form, nome As String) As String
        Return Na(f, Function() DirectCast(Membro(f, nome), Control).Text)
    End Function

    <Fact>
    Public Sub TocaAteOFimPausaEReinicia()
        Definir("_mp3FinalPath", FazerMp3())
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.frmPlay(), fechado)
        Assert.Equal("00:01", Texto(f, "lblDuracao"))
        Clicar(f, "btnIniciar")
        Esperar(Function() Posicao(f) > 0.3)
        Clicar(f, "btnPausar")
        Thread.Sleep(200)
        Dim pausado = Posicao(f)
        Thread.Sleep(500)
        Assert.Equal(pausado, Posicao(f))
        Clicar(f, "btnIniciar")
        ' PlaybackStopped at the end leaves only restart enabled and the position at the length.
        Esperar(Function() Na(f, Function() Botao(f, "btnNova").Enabled AndAlso Not Botao(f, "btnPausar").Enabled))
        Assert.Equal("00:01", Texto(f, "lblPosicao"))
        Assert.InRange(Posicao(f), 1.4, 1.6)
        Clicar(f, "btnNova")
        Assert.InRange(Posicao(f), 0, 1)
        Esperar(Function() Posicao(f) > 0.3)
        f.Invoke(Sub() f.Close())
        Assert.True(fechado.Wait(15000))
    End Sub

    <Fact>
    Public Sub PlayerSemArquivoPergunta()
        Dim mp3 = FazerMp3()
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.frmPlay(), fechado, False)
        EscolherArquivo(mp3, "Open")
        Esperar(Function() Texto(f, "lblDuracao") = "00:01")
        Assert.Equal(mp3, CStr(Modulo.GetField("_mp3FinalPath").GetValue(Nothing)))
        f.Invoke(Sub() f.Close())
        Assert.True(fechado.Wait(15000))
    End Sub

    ''' <summary>Module1.Main as started from a command line, in its own process (its temporary folder the
    ''' test's), used by usar while it runs.</summary>
    Private Function Executar(usar As Action, ParamArray args As String()) As Integer?
        Dim exe = GetType(Gravador.Form1).Assembly.Location
        Dim inicio = New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardError = True}
        inicio.EnvironmentVariables("TMPDIR") = Pasta
        Using p = Process.Start(inicio)
            Try
                usar?.Invoke()
                If p.WaitForExit(20000) Then Return p.ExitCode
                Return Nothing
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub OpcoesDaLinhaDeComando()
        ' /PLAY after the file: the player, which closes by itself when the file is not there.
        Assert.Equal(0, Executar(Nothing, Path.Combine(Pasta, "nao_existe.mp3"), "/PLAY"))
        ' A colour that is no number stops the program before any window opens.
        Assert.NotEqual(0, Executar(Nothing, Path.Combine(Pasta, "x.mp3"), "/COR:azul"))
        ' /EMBUTIR /REDUZIR /COR:255 as Main sets them: hidden exit button, 30 px narrower, red background.
        Definir("janelaEmbutida", True)
        Definir("janelaReduzida", True)
        Definir("CorFundo", ColorTranslator.FromOle(255))
        Dim fechado As ManualResetEventSlim = Nothing
        Dim f = Abrir(Function() New Gravador.Form1(), fechado)
        Esperar(Function() Na(f, Function() f.Visible))
        Assert.False(Na(f, Function() Botao(f, "btlSair").Visible))
        Assert.Equal(240 - 30, Na(f, Function() f.Width))
        Assert.Equal(Color.Red.ToArgb(), Na(f, Function() f.BackColor.ToArgb()))
        f.Invoke(Sub() f.Close())
        Assert.True(fechado.Wait(15000))
    End Sub

    ''' <summary>Bytes in the temporary WAV files of the recorder running in its own process.</summary>
    Private Function Gravado() As Long
        Try
            Return Directory.GetFiles(Pasta, "gravacao_temp_*.wav").Sum(Function(w) New FileInfo(w).Length)
        Catch ex As FileNotFoundException ' deleted (Nova) while looked at
            Return -1
        End Try
    End Function

    ''' <summary>Clicks, with xdotool, the button at x px in the button row of the recorder's window.</summary>
    Private Shared Sub ClicarNaJanela(x As Integer)
        Process.Start("xdotool", "search --onlyvisible --name ""^Gravador de Voz$"" windowraise %1 mousemove --window %1 " & x & " 119 click 1").WaitForExit()
    End Sub

    ''' <summary>Clicks Iniciar until a take is being written (a click before the window takes input is lost).</summary>
    Private Sub IniciarNaJanela()
        Esperar(Function()
                    If Gravado() = 0 Then ClicarNaJanela(16) : Thread.Sleep(300)
                    Return Gravado() > 0
                End Function)
    End Sub

    <Fact>
    Public Sub NovaTomadaESalvarEncerramOPrograma()
        ' Nova leaves its take's device open; Salvar of the next take still ends the program.
        Dim mp3 = Path.Combine(Pasta, "nova.mp3")
        Assert.Equal(0, Executar(Sub()
                                     IniciarNaJanela()
                                     Esperar(Function() Gravado() > 176400) ' 2 s
                                     ClicarNaJanela(101) ' Nova
                                     Esperar(Function() Gravado() = 0)
                                     IniciarNaJanela()
                                     Esperar(Function() Gravado() > 44100)
                                     ClicarNaJanela(66) ' Salvar
                                 End Sub, mp3))
        Assert.InRange(Duracao(mp3), 0.4, 1.9)
    End Sub
End Class
