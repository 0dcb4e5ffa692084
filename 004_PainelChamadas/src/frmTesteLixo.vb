' A test form that shows an HTML template in an embedded Chromium browser and plays a DirectX
' video inside a panel placed over it. When the form is shown, the page is loaded first and the
' video second. Four text boxes hold the video's height, width, top and left. Typing in them, or
' pressing the adjust button, moves and resizes the panel and the video together. A button or
' Ctrl+Alt+F switches between a borderless, topmost, maximized window and a normal one.
Imports CefSharp
Imports CefSharp.WinForms
Imports PainelChamadas.utilArquivos

Public Class frmTesteLixo

    Private WithEvents browser1 As ChromiumWebBrowser
    Private WithEvents browser2 As ChromiumWebBrowser

    ''' <summary>
    ''' Declared WithEvents so the Ending and Starting handlers attach whenever a new Video is
    ''' assigned.
    ''' </summary>
    Private WithEvents videoFile1 As Microsoft.DirectX.AudioVideoPlayback.Video
    Private currentVid As Integer = 0

    Dim pathVideo1 As String = "C:\Projetos\DotNET\DoctorsOffice\Windows\PainelChamadas\PainelChamadas\videos\panasonic.avi"
    Dim pathVideo2 As String = "C:\Projetos\DotNET\DoctorsOffice\Windows\PainelChamadas\PainelChamadas\videos\panasonic.avi"

    Public CaminhoTemplates As String = "C:\Projetos\DotNET\DoctorsOffice\Windows\PainelChamadas\PainelChamadas\Templates"
    Public Template01 As String = "Template01Video.html"
    Public Template02 As String = "Template01.html"

    ''' <summary>
    ''' Starting panel geometry in pixels. Load copies it into the panel and the text boxes.
    ''' AtualizaPosicaoJanelaVideo then replaces it with the values read from the boxes.
    ''' </summary>
    Dim posLeft As Integer = 42
    Dim posTop As Integer = 312
    Dim tamLarg As Integer = 852
    Dim tamAlt As Integer = 480

    ''' <summary>
    ''' Owner makes the video render inside pnVideo rather than its own window. If the constructor
    ''' throws, videoFile1 stays Nothing, so the resize code skips the video.
    ''' </summary>
    Private Sub PreparaVideo1()
        Try
            videoFile1 = New Microsoft.DirectX.AudioVideoPlayback.Video(pathVideo1)
            videoFile1.Owner = Me.pnVideo

            videoFile1.Size = New Size(tamLarg, tamAlt)

            AtualizaPosicaoJanelaVideo()
            PlayVideo1()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub PlayVideo1()
        Try
            videoFile1.Play()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewinds to the start when playback reaches the end.
    ''' </summary>
    Private Sub videoFile1_Ending(sender As Object, e As EventArgs) Handles videoFile1.Ending
        videoFile1.CurrentPosition = 0
    End Sub

    ''' <summary>
    ''' The text boxes are filled here so that the first AtualizaPosicaoJanelaVideo call, made from
    ''' Shown, reads back the same numbers.
    ''' </summary>
    Private Sub frmTesteLixo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pnVideo.Height = tamAlt
        pnVideo.Width = tamLarg
        pnVideo.Top = posTop
        pnVideo.Left = posLeft

        txtTamVideoAltura.Text = tamAlt.ToString
        txtTamVideoLargura.Text = tamLarg.ToString
        txtPosVideoTop.Text = posTop.ToString
        txtPosVideoLeft.Text = posLeft.ToString

        currentVid = 0

    End Sub

    ''' <summary>
    ''' Runs after the form is visible, so the panels already exist on screen when the browser and
    ''' the video are attached to them.
    ''' </summary>
    Private Sub frmTesteLixo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call setPaginaFromTemplate()
        Call PreparaVideo1()
    End Sub

    ''' <summary>
    ''' Cef may be initialized only once per process, hence the guard. The file base URL passed to
    ''' LoadHtml lets relative links in the template resolve against the Templates folder. Each call
    ''' adds another browser to pn01.
    ''' </summary>
    Private Sub setPaginaFromTemplate()

        Try
            Dim templateHtml As String = utilArquivos.getHtmlFromTemplate(Template01, CaminhoTemplates)

            If Not (Cef.IsInitialized) Then
                Cef.Initialize(New CefSettings())
            End If

            browser1 = New ChromiumWebBrowser("http://myfakeurl.com") With {.Dock = DockStyle.Fill}
            Call browser1.LoadHtml(templateHtml, "file:///C:/Projetos/DotNET/DoctorsOffice/Windows/PainelChamadas/PainelChamadas/Templates/Template01.html")
            pn01.Controls.Add(browser1)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Before Shown creates the browser there is nothing to reload. Reload(True) skips the cache.
    ''' </summary>
    Private Sub btRefresh_Click(sender As Object, e As EventArgs) Handles btRefresh.Click
        If browser1 Is Nothing Then Return
        browser1.Stop()
        browser1.Reload(True)
    End Sub

    Private Sub btAjustarPosicaoVideo_Click(sender As Object, e As EventArgs) Handles btAjustarPosicaoVideo.Click
        Call AtualizaPosicaoJanelaVideo()
    End Sub

    ''' <summary>
    ''' A non-zero argument overrides its text box, and zero means "use the box". For example, with
    ''' the boxes at 480, 852, 312 and 42, a call with Altura 600 gives a height of 600 and takes
    ''' the rest from the boxes. The panel is always moved, but the video is resized only if it was
    ''' created.
    ''' </summary>
    Private Sub AtualizaPosicaoJanelaVideo(Optional ByVal Altura As Integer = 0, Optional ByVal Largura As Integer = 0, Optional ByVal Top As Integer = 0, Optional ByVal Left As Integer = 0)

        ' IIf evaluates both branches, so each text box is always parsed, even when an argument is
        ' passed. Empty or non-numeric text in any box leaves the position and size unchanged.
        Dim valor As Integer
        If Not (Integer.TryParse(Me.txtTamVideoAltura.Text, valor) AndAlso Integer.TryParse(Me.txtTamVideoLargura.Text, valor) AndAlso Integer.TryParse(Me.txtPosVideoTop.Text, valor) AndAlso Integer.TryParse(Me.txtPosVideoLeft.Text, valor)) Then
            Exit Sub
        End If
        tamAlt = IIf(Altura = 0, Convert.ToInt32(Me.txtTamVideoAltura.Text), Altura)
        tamLarg = IIf(Largura = 0, Convert.ToInt32(Me.txtTamVideoLargura.Text), Largura)
        posTop = IIf(Top = 0, Convert.ToInt32(Me.txtPosVideoTop.Text), Top)
        posLeft = IIf(Left = 0, Convert.ToInt32(Me.txtPosVideoLeft.Text), Left)

        pnVideo.Top = posTop
        pnVideo.Left = posLeft
        pnVideo.Width = tamLarg
        pnVideo.Height = tamAlt
        If videoFile1 IsNot Nothing Then
            videoFile1.Size = New Size(tamLarg, tamAlt)
        End If
    End Sub
    ''' <summary>
    ''' Waiting for two characters avoids applying a one-digit value partway through typing. Typing
    ''' "312" applies 31, then 312. The other three boxes follow the same rule.
    ''' </summary>
    Private Sub txtPosVideoTop_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosVideoTop.KeyUp
        If txtPosVideoTop.Text.Trim.Length >= 2 Then
            Call AtualizaPosicaoJanelaVideo()
        End If
    End Sub

    Private Sub txtPosVideoLeft_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPosVideoLeft.KeyUp
        If txtPosVideoLeft.Text.Trim.Length >= 2 Then
            Call AtualizaPosicaoJanelaVideo()
        End If
    End Sub

    Private Sub txtTamVideoLargura_KeyUp(sender As Object, e As KeyEventArgs) Handles txtTamVideoLargura.KeyUp
        If txtTamVideoLargura.Text.Trim.Length >= 2 Then
            Call AtualizaPosicaoJanelaVideo()
        End If
    End Sub

    Private Sub txtTamVideoAltura_KeyUp(sender As Object, e As KeyEventArgs) Handles txtTamVideoAltura.KeyUp
        If txtTamVideoAltura.Text.Trim.Length >= 2 Then
            Call AtualizaPosicaoJanelaVideo()
        End If
    End Sub

    ''' <summary>
    ''' A minimized window matches neither branch and is left unchanged. The border is removed
    ''' before maximizing, so the maximized window has no frame.
    ''' </summary>
    Private Sub SetWindowFullScreen()

        If Me.WindowState = FormWindowState.Normal Then
            Me.menuSuperior.Visible = False
            Me.TopMost = True
            Me.FormBorderStyle = FormBorderStyle.None
            Me.WindowState = FormWindowState.Maximized
        ElseIf Me.WindowState = FormWindowState.Maximized Then
            Me.menuSuperior.Visible = True
            Me.TopMost = False
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.WindowState = FormWindowState.Normal
        End If

    End Sub
    Private Sub btFullScreen_Click(sender As Object, e As EventArgs) Handles btFullScreen.Click
        Call SetWindowFullScreen()
    End Sub


    Private Sub frmTesteLixo_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        If e.Control AndAlso e.Alt AndAlso e.KeyCode = Keys.F Then
            Call SetWindowFullScreen()
        End If

    End Sub

    Private Sub btOpenFrmVideo_Click(sender As Object, e As EventArgs) Handles btOpenFrmVideo.Click
        ' Uses the default instance of frmVideo, so repeated clicks show the same form.
        frmVideo.Show()
    End Sub

    Private Sub videoFile1_Starting(sender As Object, e As EventArgs) Handles videoFile1.Starting

    End Sub
End Class
