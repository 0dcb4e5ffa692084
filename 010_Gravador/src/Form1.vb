Imports NAudio.Wave
Imports NAudio.Lame
Imports System.IO

''' <summary>
''' Recorder window. Captured audio goes to a temporary WAV file while recording, and that file is
''' converted to MP3 only when the take is saved. Closing the form always deletes the temporary
''' file.
''' </summary>
Public Class Form1

    Private _waveIn As WaveInEvent
    Private _waveWriter As WaveFileWriter
    Private _tempWavPath As String
    Private _isRecording As Boolean = False
    Private _isPaused As Boolean = False
    ''' <summary>
    ''' When True, OnRecordingStopped converts the take to MP3 and closes the form. Every path that
    ''' stops the device without saving sets this to False first.
    ''' </summary>
    Private _DeveSalvar As Boolean = False
    Private _lastPeak As Single = 0
    Private volumeHistory As New List(Of Single)
    Private Const BAR_WIDTH As Integer = 2
    ''' <summary>
    ''' At 3 px per bar, 300 entries cover a panel up to 900 px wide. Older entries are dropped.
    ''' </summary>
    Private Const MAX_HISTORY As Integer = 300
    Private smoothedVolume As Single = 0
    ''' <summary>
    ''' Pairs with the hard-coded 0.8 in OnDataAvailable. The two weights must add up to 1 so the
    ''' smoothed value stays in 0..1.
    ''' </summary>
    Private Const SMOOTHING As Single = 0.2F
    ''' <summary>
    ''' Besides driving the clock, a value above zero is what makes closing ask whether to save.
    ''' </summary>
    Private totalSegundos As Int32
    Dim parentSet As Boolean = False
    Private Const SWP_NOSIZE As UInteger = &H1
    Private Const SWP_NOZORDER As UInteger = &H4
    Private Declare Function SetWindowPos Lib "user32.dll" (
                        ByVal hWnd As IntPtr,
                        ByVal hWndInsertAfter As IntPtr,
                        ByVal X As Integer,
                        ByVal Y As Integer,
                        ByVal cx As Integer,
                        ByVal cy As Integer,
                        ByVal uFlags As UInteger) As Boolean

    Public Sub New()
        InitializeComponent()
        Me.Text = "Gravador de Voz"
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' parentSet makes this branch run only for the first message with this code. Later ones go
        ' straight to the base handler.
        If m.Msg = &H47 AndAlso Not parentSet Then
            parentSet = True
            If janelaEmbutida Then
                Me.Show()
                ' BeginInvoke queues the move, so it runs after this message, including
                ' MyBase.WndProc, has been handled.
                BeginInvoke(New Action(Sub()
                                           Me.Location = New Point(0, 0)
                                       End Sub))


            End If

        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub FrmGravador_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Define onde os arquivos de áudio serão gravados temporariamente.
        ' Cada gravação terá um nome único para evitar conflitos.
        _tempWavPath = Path.Combine(Path.GetTempPath(), "gravacao_temp_" & Guid.NewGuid().ToString() & ".wav")

        Me.BackColor = CorFundo
        If janelaEmbutida Then
            ' Se estiver embutida, oculta a janela e o botão de sair.
            Me.Visible = False
            Me.btlSair.Visible = False
            ' Se estiver reduzida, a largura é menor.
            If janelaReduzida Then
                Me.Size = New Point(Me.Size.Width - 30, Me.Size.Height)
            End If
        Else
            ' Caso contrário, centraliza a janela na tela.
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Size = New Point(378, 162)
            ' Centers on the primary working area with integer division. For example, a working
            ' area 1920 px wide and a form 378 px wide gives x = 960 - 189 = 771.
            Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width \ 2 - Me.Size.Width \ 2, Screen.PrimaryScreen.WorkingArea.Height \ 2 - Me.Size.Height \ 2)
        End If

        ' Otimiza  desenho do histórico de áudio na tela para evitar travamentos.
        EnableDoubleBuffer(pnlHistorico)
        ' Until a take starts, only Start is usable. Pause, Save and New need a writer to exist.
        btnPausar.Enabled = False
        btnSalvar.Enabled = False
        btnNova.Enabled = False

    End Sub

    Private Sub btnIniciar_Click(sender As System.Object, e As System.EventArgs) Handles btnIniciar.Click
        '     Button btnIniciar_Click
        ' Descrição: Responsável por iniciar o processo de gravação de voz.
        '            Inicializa o microfone, configura o arquivo WAV temporário e 
        '            começa a captura de áudio.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: IniciarGravacao.
        ' Retorno: Nenhum
        IniciarGravacao()
    End Sub

    Private Sub btnPausar_Click(sender As Object, e As EventArgs) Handles btnPausar.Click
        '     Button btnPausar_Click
        ' Descrição: Responsável por pausar ou retomar a gravação de voz.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: PausarGravacao, RetomarGravacao.
        ' Retorno: Nenhum
        If _isRecording Then
            If Not _isPaused Then
                PausarGravacao()
            Else
                RetomarGravacao()
            End If
        End If
    End Sub

    Private Sub btnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        '     Button btnSalvar_Click
        ' Descrição: Responsável por salvar o áudio gravado em um arquivo MP3.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: SalvarGravacao.
        ' Retorno: Nenhum
        SalvarGravacao()
    End Sub

    Private Sub btnNova_Click(sender As Object, e As EventArgs) Handles btnNova.Click

        '     Button btnNova_Click
        ' Descrição: Responsável por descartar a ultima gravação de voz e permitir
        '            o usuário começar uma nova
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: NovaGravacao.
        ' Retorno: Nenhum
        NovaGravacao()

    End Sub

    Private Sub IniciarGravacao()
        '     Método IniciarGravacao
        ' Descrição: Inicializa o microfone, configura o arquivo WAV temporário e 
        '            começa a captura de áudio.
        ' Parâmetros: Nenhum
        ' Chamadas: _waveIn.StartRecording.
        ' Retorno: Nenhum
        If _isRecording Then Return

        ' Apaga o arquivo temporário de gravação, se existir
        If File.Exists(_tempWavPath) Then
            Try
                File.Delete(_tempWavPath)
            Catch
            End Try
        End If

        ' Cria uma nova instância de WaveInEvent para captura de áudio
        _waveIn = New WaveInEvent()

        ' Define o formato de áudio: 44.1 kHz, 1 canal (mono)
        _waveIn.WaveFormat = New WaveFormat(44100, 1)

        ' Cria o arquivo WAV temporário para gravação
        _waveWriter = New WaveFileWriter(_tempWavPath, _waveIn.WaveFormat)

        ' Configura os eventos de gravação
        AddHandler _waveIn.DataAvailable, AddressOf OnDataAvailable           ' Evento disparado quando áudio é capturado
        ' Handlers are attached before StartRecording so the first buffer is not missed.
        AddHandler _waveIn.RecordingStopped, AddressOf OnRecordingStopped     ' Evento disparado quando a gravação é parada

        ' Inicia a gravação
        _waveIn.StartRecording()

        ' Define o estado da gravação e dos botões
        _isRecording = True
        _isPaused = False
        btnIniciar.Enabled = False
        btnPausar.Enabled = True
        btnSalvar.Enabled = True
        btnNova.Enabled = True

        ' Inicializa o tempo total e inicia o timer da gravação
        totalSegundos = 0
        tmrTempo.Enabled = True
    End Sub

    Private Sub PausarGravacao()
        '     Método PausarGravacao   
        ' Descrição: Pausa a gravação atual, desabilita os timers e a captura.
        ' Parâmetros: Nenhum
        ' Chamadas: _waveIn.StopRecording.
        ' Retorno: Nenhum
        If _waveIn Is Nothing OrElse Not _isRecording OrElse _isPaused Then Return

        ' Sinaliza que não deve salvar o arquivo após a pausa
        _DeveSalvar = False

        ' Para a gravação
        _waveIn.StopRecording()

        ' Marca como pausado
        _isPaused = True

        ' Para o tempo e timer
        tmrTempo.Enabled = False
        tmrVu.Enabled = False

        ' Remove os eventos de captura de áudio e libera recursos
        If _waveIn IsNot Nothing Then
            ' Only the device is released. _waveWriter stays open so that resuming appends to the
            ' same WAV file.
            RemoveHandler _waveIn.DataAvailable, AddressOf OnDataAvailable
            RemoveHandler _waveIn.RecordingStopped, AddressOf OnRecordingStopped
            _waveIn.Dispose()
            _waveIn = Nothing
        End If
    End Sub

    Private Sub RetomarGravacao()
        '     Método RetomarGravacao   
        ' Descrição: Retoma a gravação pausada, cria um novo objeto _waveIn (não abre novo arquivo) 
        '            e continua a captura de áudio.
        ' Parâmetros: Nenhum
        ' Chamadas: _waveIn.StartRecording.
        ' Retorno: Nenhum

        If _isRecording AndAlso _isPaused Then

            ' Cria um novo objeto para captura de áudio, mas NÃO cria o WaveFileWriter novamente
            _waveIn = New WaveInEvent()
            ' This must match the format the writer was opened with in IniciarGravacao, because
            ' resumed audio goes into the same file under the same header.
            _waveIn.WaveFormat = New WaveFormat(44100, 1)

            ' Reanexa os eventos
            AddHandler _waveIn.DataAvailable, AddressOf OnDataAvailable
            AddHandler _waveIn.RecordingStopped, AddressOf OnRecordingStopped

            _waveIn.StartRecording()

            ' totalSegundos is not reset here, so the clock continues from where the pause left
            ' it.
            _isPaused = False

            tmrTempo.Enabled = True
            tmrVu.Enabled = True
        End If
    End Sub

    Private Sub SalvarGravacao()
        '     Método SalvarGravacao   
        ' Descrição: Método principal para salvar o audio gravado, inicializa variáveis,
        '            verifica se esta gravando, finaliza o arquivo temporário,
        '            converte para MP3 e limpa o arquivo temporário.
        ' Parâmetros: Nenhum
        ' Chamadas: ConverterParaMp3, Finalizar.
        ' Retorno: Nenhum
        tmrTempo.Enabled = False
        tmrVu.Enabled = False
        btnIniciar.Enabled = False
        btnPausar.Enabled = False
        _isRecording = False
        ' This is set before StopRecording so that the resulting RecordingStopped performs the
        ' conversion.
        _DeveSalvar = True
        ' This is zeroed so the FormClosing raised by Close does not ask to save a second time.
        totalSegundos = 0
        ' With no device, as after a pause, no RecordingStopped will come. The writer is closed
        ' and the conversion runs here instead.
        If _waveIn IsNot Nothing Then
            ' O evento RecordingStopped será disparado depois de StopRecording.
            _waveIn.StopRecording()
        Else
            If _waveWriter IsNot Nothing Then
                _waveWriter.Dispose()
                _waveWriter = Nothing
            End If
            ConverterParaMp3()
            Finalizar()
            Me.Invoke(New Action(Sub()
                                     Me.Close()
                                 End Sub))
        End If

    End Sub

    ''' <summary>
    ''' Each step first checks for Nothing or for the file's existence, so this can run several
    ''' times. It runs after a conversion and again on FormClosing.
    ''' </summary>
    Private Sub Finalizar()
        '     Função Finalizar   
        ' Descrição: Método para finalizar o processo de gravação, para a 
        '            gravação atual, remove todos os eventos que captura de
        '            áudio e libera recursos, apaga o arquivo temporário
        '            de gravação.
        ' Parâmetros: Nenhum
        ' Chamadas: _waveIn.StopRecording.
        ' Retorno: Nenhum
        tmrTempo.Enabled = False
        ' This is cleared before StopRecording so the stop event cannot start another save.
        _DeveSalvar = False

        If _waveIn IsNot Nothing Then
            _waveIn.StopRecording()
            RemoveHandler _waveIn.DataAvailable, AddressOf OnDataAvailable
            RemoveHandler _waveIn.RecordingStopped, AddressOf OnRecordingStopped
            _waveIn.Dispose()
            _waveIn = Nothing
        End If

        If _waveWriter IsNot Nothing Then
            _waveWriter.Dispose()
            _waveWriter = Nothing
        End If

        If File.Exists(_tempWavPath) Then
            Try : File.Delete(_tempWavPath) : Catch : End Try
        End If
    End Sub

    Private Sub NovaGravacao()
        '     Método NovaGravacao   
        ' Descrição: Método para parar a gravação atual caso esteja sendo gerada,
        '            libera o arquivo WAV, apaga o arquivo temporário
        '            caso existir e define _isRecording e _isPaused como False
        '            em seguida, atualiza a interface para começar uma nova gravação.
        ' Parâmetros: Nenhum
        ' Chamadas: _waveIn.StopRecording.
        ' Retorno: Nenhum
        ' Para a gravação atual (sem salvar).
        _DeveSalvar = False

        Try
            If _waveIn IsNot Nothing Then
                _waveIn.StopRecording()
            End If
        Catch
        End Try

        _isRecording = False
        _isPaused = False

        If _waveWriter IsNot Nothing Then
            _waveWriter.Dispose()
            _waveWriter = Nothing
        End If

        ' Remove arquivo temporário.
        If File.Exists(_tempWavPath) Then
            Try : File.Delete(_tempWavPath) : Catch : End Try
        End If

        ' Configura um novo caminho temporário único para a próxima gravação
        _tempWavPath = Path.Combine(Path.GetTempPath(), "gravacao_temp_" & Guid.NewGuid().ToString() & ".wav")

        ' Atualiza interface.
        btnIniciar.Enabled = True
        btnPausar.Enabled = False
        btnSalvar.Enabled = False
        btnNova.Enabled = False
        tmrTempo.Enabled = False
        Me.lbTempo.Text = "00:00"
        totalSegundos = 0

        ' Redefine o histórico do VU meter.
        _lastPeak = 0
        volumeHistory.Clear()
        pnlHistorico.Invalidate()
    End Sub

    Private Sub OnDataAvailable(sender As Object, e As WaveInEventArgs)
        '     Método OnDataAvailable   
        ' Descrição: Evento disparado quando novos dados de áudio são capturados
        '            grava os dados binários no arquivo temporário, calcula o
        '            volume máximo do bloco capturado, suaviza o volume, armazena o
        '            valor no histórico para animação
        ' Parâmetros:
        '     sender (object): objeto que disparou o evento (normalmente o WaveIn).
        '     e (WaveInEventArgs): contém os bytes capturados e o total gravado.
        ' Chamadas: _waveWriter.Write, _waveWriter.Flush.
        ' Retorno: Nenhum
        ' Grava dados binários.
        If _waveWriter IsNot Nothing Then
            _waveWriter.Write(e.Buffer, 0, e.BytesRecorded)
            ' Flushing after every buffer keeps the file on disk current while recording goes on.
            _waveWriter.Flush()
        End If

        ' Calcula volume.
        Dim peak As Single = 0
        ' The loop steps one 16-bit sample at a time, and its upper bound ensures each read has
        ' both bytes. An empty buffer leaves peak at 0, and an odd trailing byte is ignored.
        For index As Integer = 0 To e.BytesRecorded - 2 Step 2
            ' Dividing by 32768 maps samples to 0..1. For example, -16384 gives 0.5 and -32768
            ' gives exactly 1.
            Dim sample As Single = Math.Abs(BitConverter.ToInt16(e.Buffer, index) / 32768.0F)
            If sample > peak Then peak = sample
        Next
        _lastPeak = peak

        ' Suaviza o movimento das barras deixando mais lento.
        smoothedVolume = smoothedVolume * 0.8F + (_lastPeak * SMOOTHING)

        ' DataAvailable of WaveInEvent is raised on a background thread while Paint runs on the UI
        ' thread. Both lock volumeHistory for that reason.
        SyncLock volumeHistory
            volumeHistory.Add(smoothedVolume)
            If volumeHistory.Count > MAX_HISTORY Then
                volumeHistory.RemoveAt(0)
            End If
        End SyncLock
    End Sub

    Private Sub OnRecordingStopped(sender As Object, e As StoppedEventArgs)
        '     Método OnRecordingStopped   
        ' Descrição: é disparado automaticamente pelo NAudio quando a grevação
        '            é parada, podendo ser ativado pelo usuário, após ser disparado,
        '            se o arquivo de áudio deve ser salvo, finaliza o writter,
        '            converte o arquivo temporário em um MP3 final usando o LAME, 
        '            libera recursos, e fecha o formulário.
        ' Parâmetros:
        '     sender (object): objeto que disparou o evento (normalmente o WaveIn).
        '     e (StoppedEventArgs): parâmetro padrão do evento, mesmo 
        '                           que não seja usado, necessário para 
        '                           garantir que o método tenha essa 
        '                           assinatura
        ' Chamadas: _waveWriter.Dispose, ConverterParaMp3, Finalizar.
        ' Retorno: Nenhum
        If _DeveSalvar Then

            ' Finaliza o writter.
            If _waveWriter IsNot Nothing Then
                ' The writer is disposed before conversion so the WAV header is final and the file
                ' is no longer held open for AudioFileReader.
                _waveWriter.Dispose()
                _waveWriter = Nothing
            End If

            ConverterParaMp3()
            Finalizar()

            ' Invoke makes Close execute on the form's thread. Close raises FormClosing, which
            ' calls Finalizar again.
            Me.Invoke(New Action(Sub()
                                     Me.Close()
                                 End Sub))
        End If

    End Sub

    Private Sub ConverterParaMp3()
        '     Método ConverterParaMp3   
        ' Descrição: exibe uma janela para o usuário escolher o local onde salvar
        '            o MP3, caso não esteja definido, converte o arquivo temporário
        '            WAV para MP3 usando a biblioteca LAME e apaga o arquivo
        '            temporário para liberar espaço em disco.
        ' Parâmetros: Nenhum
        ' Chamadas: AudioFileReader, LameMP3FileWriter.
        ' Retorno: Nenhum
        If String.IsNullOrEmpty(_mp3FinalPath) Then
            ' Pergunta ao usuário onde salvar o MP3
            Using sfd As New SaveFileDialog()
                sfd.Filter = "Arquivo MP3|*.mp3"
                sfd.FileName = "gravacao.mp3"
                If sfd.ShowDialog() = DialogResult.OK Then
                    _mp3FinalPath = sfd.FileName
                Else
                    ' Se o usuário cancelar, não salva nada
                    Return
                End If
            End Using
        End If

        If File.Exists(_tempWavPath) Then
            Try
                Using reader As New AudioFileReader(_tempWavPath)
                    ' The 128 is the MP3 bit rate in kbps.
                    Using writer As New LameMP3FileWriter(_mp3FinalPath, reader.WaveFormat, 128, Nothing)
                        reader.CopyTo(writer)
                    End Using
                End Using
            Catch ex As Exception
                ' The error is reported and not rethrown, so the caller still finalizes and closes
                ' the form.
                MessageBox.Show("Erro ao converter para MP3: " & ex.Message)
            Finally
                ' Limpa o arquivo temporário
                Try : File.Delete(_tempWavPath) : Catch : End Try
            End Try
        End If
    End Sub

    Private Sub tmrVu_Tick(sender As System.Object, e As System.EventArgs) Handles tmrVu.Tick
        '     Método TmrVu_Tick   
        ' Descrição: atualiza a animação do histórico de volume 
        '            estilo equalizador a cada 50ms (definido no TIMER)
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: pnlHistorico.Invalidate.
        ' Retorno: Nenhum
        pnlHistorico.Invalidate() ' Força redesenho do painel
    End Sub

    Private Sub pnlHistorico_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlHistorico.Paint
        '     Método pnlHistorico_Paint  
        ' Descrição: desenha a animação VU meter estilo equalizador
        '            com base no histórico de volume registrado, cada barra com
        '            cor conforme o nível e transparência conforme a idade.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.Windows.Forms.PaintEventArgs) - Dados do evento.
        ' Chamadas: Graphics.Clear, DrawLine, FillRectangle.
        ' Retorno: Nenhum

        Dim g As Graphics = e.Graphics
        g.Clear(Color.Black)

        Dim centerY As Integer = pnlHistorico.Height \ 2

        ' LInha central fina semitransparente.
        Using penCenter As New Pen(Color.FromArgb(80, 200, 200, 200), 1)
            g.DrawLine(penCenter, 0, centerY, pnlHistorico.Width, centerY)
        End Using

        SyncLock volumeHistory
            ' The newest entry is drawn at the right edge, and each older entry moves 3 px left (a
            ' 2 px bar plus a 1 px gap). At the designer width of 230, bars sit at x = 228 down to
            ' 0, so 77 entries are visible.
            Dim nx As Integer = pnlHistorico.Width - BAR_WIDTH
            For i As Integer = volumeHistory.Count - 1 To 0 Step -1

                Dim vol As Single = volumeHistory(i)
                If vol < 0 Then
                    vol = 0
                End If
                If (vol > 1) Then
                    vol = 1
                End If
                ' A gain of 10 makes any smoothed level of 0.1 or more fill half the panel. With a
                ' height of 49, a level of 0.05 gives normalized 0.5 and a bar height of
                ' CInt(12.25) = 12.
                Dim normalized As Single = vol * 10.0F
                If (normalized > 1) Then
                    normalized = 1
                End If
                Dim height As Integer = CInt(normalized * (pnlHistorico.Height / 2))
                ' verde → amarelo → vermelho
                Dim barColor As Color
                ' The colour follows normalized, not the raw level. Green means a smoothed level
                ' below 0.033.
                If normalized < 0.33F Then
                    barColor = Color.Lime
                ElseIf normalized < 0.66F Then
                    barColor = Color.Yellow
                Else
                    barColor = Color.Red
                End If

                ' Escurece barras antigas (fade)
                Dim age As Integer = volumeHistory.Count - 1 - i
                ' The newest bar has alpha 255 and each older one loses 3. The floor of 40 is
                ' reached at age 72.
                Dim alpha As Integer = Math.Max(40, 255 - age * 3)
                If alpha < 20 Then
                    alpha = 20
                End If
                barColor = Color.FromArgb(alpha, barColor)

                ' Sombra suave
                Using shadow As New SolidBrush(Color.FromArgb(alpha \ 3, 0, 0, 0))
                    ' The shadow is offset 1 px right and 2 px down and covers both halves, at a
                    ' third of the bar's alpha.
                    g.FillRectangle(shadow, nx + 1, centerY - height + 2, BAR_WIDTH, height * 2)
                End Using

                ' Barras superior e inferior
                Using brush As New SolidBrush(barColor)
                    ' The upper half grows up from centerY and the lower half grows down, so a bar
                    ' spans 2 × height around the centre line.
                    g.FillRectangle(brush, nx, centerY - height, BAR_WIDTH, height) ' Superior
                    g.FillRectangle(brush, nx, centerY, BAR_WIDTH, height) ' Inferior
                End Using

                nx -= 3
                If nx < 0 Then
                    Exit For
                End If
            Next
        End SyncLock

    End Sub

    Private Sub EnableDoubleBuffer(ctrl As Control)
        '     EnableDoubleBuffer   
        ' Descrição: Controles que tem herança da classe Control (como Button, TextBox, Panel, etc)
        '            possuem uma propriedade interna do .NET chamada DoubleBuffered, 
        '            dessa forma, o desenho é feito primeiro em um buffer oculto 
        '            em memória e depois exibido de uma vez.
        ' Parâmetros:
        '     ctrl (Control) - Controle da interface do usuário.
        ' Chamadas: Nenhum.
        ' Retorno: Nenhum
        ctrl.GetType().GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(ctrl, True, Nothing)
    End Sub

    Private Sub tmrTempo_Tick(sender As Object, e As EventArgs) Handles tmrTempo.Tick
        '     Método tmrTempo_Tick   
        ' Descrição: Evento disparado a cada segundo para atualizar o tempo de gravação
        '            e atualiza o total de segundos e exibe no formato MM:SS.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: Nenhuma
        ' Retorno: Nenhum
        totalSegundos += 1
        ' The "mm" format shows only the minutes part, so 3661 seconds displays as "01:01". The
        ' colon must be escaped in a TimeSpan custom format.
        lbTempo.Text = TimeSpan.FromSeconds(totalSegundos).ToString("mm\:ss")
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '     Método Form1_FormClosing   
        ' Descrição: Tratar o evento quando o forma esta sendo fechado, verifica se 
        '            o áudio deve ser salvo ou não em disco, chamando o método salvar,
        '            em seguida chama o método finalizar para apagar o
        '            arquivo temporário de gravação.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.Windows.Forms.FormClosingEventArgs) - Dados do evento (motivo do fechamento, etc.)
        ' Chamadas: SalvarGravacao, Finalizar, MessageBoxButtons, MessageBoxIcon
        ' Retorno: Nenhum
        tmrTempo.Enabled = False
        tmrVu.Enabled = False

        ' Só pergunta se estiver gravando de fato
        If e.CloseReason = CloseReason.UserClosing And totalSegundos > 0 Then
            Dim resposta = MessageBox.Show("Deseja salvar o áudio capturado?", "Salvar", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If resposta = DialogResult.Yes Then
                SalvarGravacao()
                ' While the device is still stopping, the save is yet to come (RecordingStopped converts the take
                ' and closes the form): this close waits for it instead of deleting the temporary WAV.
                If _DeveSalvar Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        totalSegundos = 0
        ' This always runs, so the temporary WAV never outlives the form.
        Finalizar()
    End Sub

    Private Sub btlSair_Click(sender As Object, e As EventArgs) Handles btlSair.Click
        '     Método btlSair_Click   
        ' Descrição: Responsável por tratar a saída do formulário e da aplicação,
        '            me.Invoke é para sincronizar e garantir o evento FormClosing 
        '            na thread da interface, chama Close() que dispara o evento 
        '            FormClosing para fechar o forumlário de forma controlada.
        ' Parâmetros:
        '     sender (System.Object) - Objeto que disparou o evento.
        '     e (System.EventArgs) - Dados do evento.
        ' Chamadas: SalvarGravacao, Finalizar, me.Invoke, MessageBoxButtons, MessageBoxIcon
        ' Retorno: Nenhum
        tmrTempo.Enabled = False
        tmrVu.Enabled = False

        ' Só pergunta se estiver gravando de fato
        If totalSegundos > 0 Then
            Dim resposta = MessageBox.Show("Deseja salvar o áudio capturado?", "Salvar", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If resposta = DialogResult.Yes Then
                SalvarGravacao()
                ' The save (now, or when the stopped device reports) converts the take and closes the form itself;
                ' going on here would delete the temporary WAV before that.
                Exit Sub
            End If
        End If
        ' This is zeroed before Close so that FormClosing does not ask the same question again.
        totalSegundos = 0
        Finalizar()
        Me.Invoke(New Action(Sub()
                                 Me.Close()
                             End Sub))
    End Sub
End Class
