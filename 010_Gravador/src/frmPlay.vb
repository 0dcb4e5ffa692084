' Plays an MP3 file and draws a scrolling volume history while it plays. On load, the form takes
' the path from _mp3FinalPath, or asks for one. It then chains the file reader into a metering
' provider and on into the output device. The meter's volume events feed a smoothed, capped
' history list. A 100 ms timer repaints that list and the position label. The buttons start, pause
' or restart playback, and the stopped event resets them.
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders
Imports System.Drawing

Public Class frmPlay

    Private waveOut As WaveOutEvent
    Private reader As AudioFileReader
    Private meter As MeteringSampleProvider

    ''' <summary>
    ''' Shared between the meter's volume events, raised on the thread that reads samples for
    ''' playback, and the UI paint, so every access is locked.
    ''' </summary>
    Private volumeHistory As New List(Of Single)
    Private Const BAR_WIDTH = 2
    Private Const MAX_HISTORY = 300
    Private smoothedVolume As Single = 0
    ''' <summary>
    ''' Weight of the newest peak in the moving average.
    ''' </summary>
    Private Const SMOOTHING As Single = 0.2

    Private Sub FrmPlayer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Show() ' Exibe o form antes de fazer qualquer coisa
        ' A cancelled dialog or a missing file closes the form before any reader or device exists,
        ' which is why the closing handler checks for Nothing.
        If String.IsNullOrEmpty(_mp3FinalPath) Then
            Using dlg As New OpenFileDialog()
                dlg.Filter = "Arquivo MP3|*.mp3"
                dlg.FileName = "gravacao.mp3"

                If dlg.ShowDialog() = DialogResult.OK Then
                    ' The chosen path is stored back into _mp3FinalPath.
                    _mp3FinalPath = dlg.FileName
                Else
                    Me.Invoke(Sub() Me.Close())
                    Exit Sub
                End If
            End Using
        End If

        If Not IO.File.Exists(_mp3FinalPath) Then
            ' Verifica se o arquivo realmente existe, senão fecha o form
            Me.Invoke(Sub() Me.Close())
            Exit Sub
        End If


        ' The device pulls samples through the meter, which reads the file, so each block played
        ' raises StreamVolume.
        reader = New AudioFileReader(_mp3FinalPath)
        meter = New MeteringSampleProvider(reader)
        AddHandler meter.StreamVolume, AddressOf OnStreamVolume

        waveOut = New WaveOutEvent()
        AddHandler waveOut.PlaybackStopped, AddressOf OnPlaybackStopped
        waveOut.Init(meter)

        ' The backslash escapes the colon in the TimeSpan format.
        lblDuracao.Text = reader.TotalTime.ToString("mm\:ss")

        tmrPosicao.Interval = 100

        EnableDoubleBuffer(pnlHistorico)

        ' Pause and restart stay disabled until playback first starts.
        btnPausar.Enabled = False
        btnNova.Enabled = False
    End Sub

    Private Sub tmrPosicao_Tick(sender As Object, e As EventArgs) Handles tmrPosicao.Tick
        lblPosicao.Text = reader.CurrentTime.ToString("mm\:ss")
        pnlHistorico.Invalidate()
    End Sub

    Private Sub OnPlaybackStopped(sender As Object, e As StoppedEventArgs)
        ' Restart stops and immediately replays, so a stopped notification can arrive while the
        ' state is already Playing; this guard keeps the buttons in playing mode then.
        If waveOut.PlaybackState = PlaybackState.Playing Then Exit Sub
        tmrPosicao.Enabled = False
        btnIniciar.Enabled = False
        btnPausar.Enabled = False
        btnNova.Enabled = True
        lblPosicao.Text = reader.TotalTime.ToString("mm\:ss")
    End Sub

    Private Sub OnStreamVolume(sender As Object, e As StreamVolumeEventArgs)
        ' Takes the loudest channel peak of the block, then smooths it; for example, a previous
        ' value of 0.5 and a peak of 1.0 give 0.5*0.8 + 1.0*0.2 = 0.6.
        Dim curr = e.MaxSampleValues.Max()
        smoothedVolume = smoothedVolume * (1 - SMOOTHING) + curr * SMOOTHING
        SyncLock volumeHistory
            volumeHistory.Add(smoothedVolume)
            ' Keeps only the newest 300 values by dropping the oldest.
            If volumeHistory.Count > MAX_HISTORY Then
                volumeHistory.RemoveAt(0)
            End If
        End SyncLock
    End Sub

    Private Sub FrmPlayer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The timer and device are stopped before the reader is disposed, so neither reads from a
        ' closed file.
        If tmrPosicao IsNot Nothing Then tmrPosicao.Stop()
        If waveOut IsNot Nothing Then waveOut.Stop()
        If waveOut IsNot Nothing Then waveOut.Dispose()
        If reader IsNot Nothing Then reader.Dispose()
    End Sub

    Private Sub pnlHistorico_Paint(sender As Object, e As PaintEventArgs) Handles pnlHistorico.Paint
        Dim g = e.Graphics
        g.Clear(Color.Black)

        ' Linha de meio
        Dim midY As Integer = pnlHistorico.Height \ 2
        Using pen As New Pen(Color.FromArgb(80, 200, 200, 200), 1)
            g.DrawLine(pen, 0, midY, pnlHistorico.Width, midY)
        End Using

        SyncLock volumeHistory
            ' Drawing starts with the newest value at the right edge and steps 3 pixels left per
            ' bar until it leaves the panel.
            Dim x As Integer = pnlHistorico.Width - BAR_WIDTH

            For i As Integer = volumeHistory.Count - 1 To 0 Step -1
                Dim vol As Single = volumeHistory(i)
                If vol < 0 Then vol = 0
                If vol > 1 Then vol = 1
                ' Amplifies quiet levels: a volume of 0.05 gives boost 0.5, which is yellow, and
                ' on a 200-pixel panel it gives barH 50 above and below the middle line.
                Dim boost = vol * 10
                If boost > 1 Then boost = 1
                Dim barH As Integer = CInt(boost * (pnlHistorico.Height / 2))

                ' Cor baseada no pico do boost
                Dim col As Color
                If boost < 0.33F Then
                    col = Color.Lime
                ElseIf boost < 0.66F Then
                    col = Color.Yellow
                Else
                    col = Color.Red
                End If

                Dim age = volumeHistory.Count - 1 - i
                ' Only the shadow fades with age: the newest shadow alpha is 255\3 = 85, and from
                ' age 72 it stays at 40\3 = 13.
                Dim alpha As Integer = Math.Max(40, 255 - age * 3)
                If alpha < 20 Then alpha = 20

                ' Sombra
                Using shadow As New SolidBrush(Color.FromArgb(alpha \ 3, 0, 0, 0))
                    g.FillRectangle(shadow, x + 1, midY - barH + 2, BAR_WIDTH, barH * 2)
                End Using

                ' Barra dupla (topo e base)
                Using brush As New SolidBrush(col)
                    g.FillRectangle(brush, x, midY - barH, BAR_WIDTH, barH)
                    g.FillRectangle(brush, x, midY, BAR_WIDTH, barH)
                End Using

                x -= BAR_WIDTH + 1
                If x < 0 Then Exit For
            Next
        End SyncLock
    End Sub
    Private Sub btnIniciar_Click(sender As Object, e As EventArgs) Handles btnIniciar.Click

        ' Also resumes from the paused position, because Pause keeps the reader where it was.
        waveOut.Play()
        tmrPosicao.Start()
        tmrPosicao.Enabled = True
        btnIniciar.Enabled = False
        btnPausar.Enabled = True
        btnNova.Enabled = True
    End Sub
    Private Sub btnPausar_Click(sender As Object, e As EventArgs) Handles btnPausar.Click
        waveOut.Pause()
        tmrPosicao.Enabled = False
        btnIniciar.Enabled = True
        btnPausar.Enabled = False
        btnNova.Enabled = True
    End Sub
    Private Sub EnableDoubleBuffer(ctrl As Control)
        ' DoubleBuffered is protected, so it is set through reflection to stop flicker from the
        ' frequent repaints.
        ctrl.GetType().GetProperty("DoubleBuffered",
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
        SetValue(ctrl, True, Nothing)

    End Sub

    Private Sub btnNova_Click(sender As Object, e As EventArgs) Handles btnNova.Click

        waveOut.Stop()           ' Para o áudio se estiver tocando
        tmrPosicao.Enabled = False
        SyncLock volumeHistory
            volumeHistory.Clear()    ' Limpa o histórico gráfico
        End SyncLock
        pnlHistorico.Invalidate()
        lblPosicao.Text = "00:00"
        ' Rewinds the file so the replay starts from the beginning.
        reader.Position = 0      ' Volta para o início
        waveOut.Play()           ' Reinicia o áudio
        tmrPosicao.Enabled = True
        tmrPosicao.Start()       '  Atualiza contador/linha do tempo

        btnIniciar.Enabled = False
        btnPausar.Enabled = True
        btnNova.Enabled = True

    End Sub

End Class
