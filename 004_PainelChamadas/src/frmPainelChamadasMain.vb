' Runs a call panel that shows the latest patient or ticket calls, plus an optional news block, as
' an HTML template rendered in an embedded Chromium browser. Main keeps reopening the
' configuration dialog until the minimum settings validate, then shows a splash and starts the
' form; the constructor builds the template strings, loads the saved calls and news, creates the
' browser and starts the polling timer. On each timer tick the form asks cmdChamadas for unread
' calls, rebuilds the page from the cached template text, reloads the browser and saves the call
' list to the log. When no call arrives, the same tick rotates the news, re-downloads it, or
' switches the window to borderless full screen after a stretch with no menu use. The shared
' ListaChamadas and the two cached template strings tie these steps together, and the template
' strings must be built before any page is rendered.
Imports CefSharp

Public Class frmPainelChamadasMain
    ''' <summary>
    ''' Holds the page built by setPaginaFromTemplate; the other render methods declare a local of
    ''' the same name and leave this field alone.
    ''' </summary>
    Private textoFinal As String

    Public Shared Sub Main()

        Application.EnableVisualStyles()

        Try

            ' Cleared before validation so only a Cancel in the loop below can make the startup
            ' end the process.
            EncerrarAplicacao = False

            'Struct parameters init
            CfgGlobal.AtualizaVariaveisGlobaisDeConfiguracao()

            ' Filled by ValidaConfiguracoesMinimas with the full list of missing settings, or with
            ' an exception message, and shown as the dialog text on each failed pass.
            Dim MsgValidacao As String = ""

            'Inicia rotina de configuração
            Do While Not ValidaConfiguracoesMinimas(MsgValidacao)

                'Exibe msg das configurações necessárias
                If MsgBox(MsgValidacao, MsgBoxStyle.Information + vbOKCancel, "Iniciar configurações básicas!") = vbCancel Then
                    EncerrarAplicacao = True
                    ' Jumps out of the loop straight to the exit check, so the configuration
                    ' dialog is not shown after Cancel.
                    GoTo SaltaAbertura
                End If

                'Exibe tela de Configuração Geral
                frmConfigGeral.ShowDialog()

            Loop

SaltaAbertura:

            If EncerrarAplicacao Then
                ' End stops the process at once, so nothing after this block runs when the user
                ' cancelled.
                Application.Exit()
                End
            End If

            ' The splash stays open while the constructor loads data and creates the browser; the
            ' constructor closes it as its last step.
            Splash = New SplashScreen1
            Splash.Show()

            ' Reloaded because the configuration dialog may have changed settings during the
            ' validation loop.
            CfgGlobal.AtualizaVariaveisGlobaisDeConfiguracao()

            Application.Run(New frmPainelChamadasMain)

        Catch ex As Exception
            ' Any startup failure, including one thrown from the form constructor, ends here, and
            ' Main then returns without a running form.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.ToString)
        End Try


    End Sub

    Public lstChamadas As List(Of ClasseChamada)
    Const NomeArquivoLog As String = "lastpacientcalls.inf"

    Private Shared DisableAnimations As Boolean = False
    Private Shared DisableSounds As Boolean = False

    ''' <summary>
    ''' Compared against tick count times the timer interval: at a 3000 ms interval the news changes
    ''' on the 24th tick, since 23 × 3000 = 69000 is below 70000 and 24 × 3000 = 72000 is not.
    ''' </summary>
    Private Shared TimeToChangeNews As Integer = 70000  'milisegundos
    ''' <summary>
    ''' Unlike TimeToChangeNews, this is compared with the raw tick count, so at 3000 ms per tick
    ''' the news is re-downloaded every 2700 × 3 s = 8100 s.
    ''' </summary>
    Private Shared TimeToReloadNews As Integer = 2700
    Private Shared TimeToTest As Integer = 60

    Private Shared TextoHtmlOriginal As String
    Private Shared TextoHtmlComVariaveis As String

    Public Shared TrocarNoticia As Boolean = False

    Public Shared EncerrarAplicacao As Boolean
    Public Shared TempoObterNovasNoticias As Integer
    Public Shared TempoRefrescarNoticiaMostrada As Integer
    ''' <summary>
    ''' Counts ticks since the last menu interaction; the menu handlers reset it to zero, and it
    ''' reaching 30 triggers the full-screen switch in the timer.
    ''' </summary>
    Public Shared CounterToTest As Integer

    Public Shared ListaChamadas As List(Of ClasseChamada)
    ''' <summary>
    ''' Number of calls currently held, passed to cmdChamadas together with ListaChamadas on every
    ''' poll.
    ''' </summary>
    Public Shared ContadorChamadas As Integer = 0

    Public Shared Splash As SplashScreen1

    Private settings As CefSharp.CefSettings

    Private WithEvents browser As CefSharp.WinForms.ChromiumWebBrowser

    Public Sub New()
        InitializeComponent()

        ContadorChamadas = 0
        CounterToTest = 0


        ' The station name is read again from the configuration here, after Main has validated
        ' that it is registered.
        menuNomeEstacao.Text = "Painel: '" & CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eNomeEstacao) & "'"
        menuNomeEstacao.Visible = True

        ' The initial window is 90% of the primary working area, e.g. 1920 × 1040 gives 1728 ×
        ' 936; the Resize handler later enforces an 80% minimum.
        ScreenH = CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.9)
        ScreenW = CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.9)

        Me.ClientSize = New Size(ScreenW, ScreenH)
        pnBrowser.Visible = True

        'Monta strings do HTML com os parâmetros
        AtualizaTextosHtmlGlobais()

        'Inicia BD
        PainelChamadas.DAL.dalGenerics.AbreConexao(CfgGlobal.ParamsOficial.DiretorioDoctors)


        'Carrega chamadas a partir da hora que o ultimo painel fechou
        If CBool(CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eCarregarLogDeChamadasAoIniciar)) Then
            ' Passing False loads every call from the log; the Else branch passes True so only the
            ' last call is restored.
            ListaChamadas = utilArquivos.getLastPacientCallsFromLog(CfgGlobal.getTipoPainel(), False)
        Else
            'Carrega somenta a última chamada realizada
            ListaChamadas = utilArquivos.getLastPacientCallsFromLog(CfgGlobal.getTipoPainel(), True)
        End If


        ' The log reader may return Nothing, in which case the counter keeps the zero set above.
        If ListaChamadas Is Nothing = False Then
            ContadorChamadas = ListaChamadas.Count
        End If

        'Verifica se o painel permite lançar notícias da ClinicaAPI
        If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
            ' If() with two arguments falls back to the fixed address only when the configured
            ' value is Nothing; an empty string is passed through unchanged.
            If utilGeral.ValidaInternet(If(CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eEnderecoTesteInternet), "https://www.google.com.br/")) Then
                utilNews.getLastNewsFromAPI()
            Else
                ' Without a connection the news block is given the connection-error state instead
                ' of downloaded items; the clinic's own news from the INI file is loaded in either
                ' case.
                utilNews.setNewsErrorConexao("", "")
            End If
            utilNews.getNewsClinicaFromINI()
        End If

        ' Creates the browser control; the timer is enabled only afterwards because every tick
        ' path calls methods on Me.browser.
        setPaginaFromTemplate(CfgGlobal.ParamsOficial.TemplateAtual)

        timerCheckChamadas.Enabled = True

        Splash.Close()

    End Sub

    ''' <summary>
    ''' Reads the template file into TextoHtmlOriginal and caches a copy with the path and sound
    ''' placeholders filled, built from the saved settings; both strings are reused by every later
    ''' render.
    ''' </summary>
    Private Sub AtualizaTextosHtmlGlobais()
        TextoHtmlOriginal = utilArquivos.getHtmlFromTemplate(CfgGlobal.ParamsOficial.TemplateAtual, CfgGlobal.ParamsOficial.DiretorioTemplates)
        ' Without the news block its slots are left empty, as a call slot is cleared (FillPanelSlot).
        If Not CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then TextoHtmlOriginal = System.Text.RegularExpressions.Regex.Replace(TextoHtmlOriginal, "\[@(LinkImage|Fonte|TituloNews|DescricaoNews)0\d\]", "")
        ' The default arguments leave [@pAnimarPainel] and [@pEmitirSom] in place, so each render
        ' method fills them with its own values.
        TextoHtmlComVariaveis = setHtmlHiddenParameters(TextoHtmlOriginal)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole page from the raw template with animation and sound enabled, then reloads
    ''' the browser; the configuration handler also calls this after rebuilding the cached strings.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem.Click

        CounterToTest = 0

        'Reinicia página atual
        Dim textoFinal As String = TextoHtmlOriginal
        textoFinal = setHtmlHiddenParameters(textoFinal)
        textoFinal = textoFinal.Replace("[@pAnimarPainel]", True.ToString.ToLower)
        textoFinal = textoFinal.Replace("[@pEmitirSom]", True.ToString.ToLower)
        textoFinal = FillPanelPaciente(ListaChamadas, textoFinal)

        'Verifica se o painel permite lançar notícias da ClinicaAPI
        If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
            ' With the news block enabled, utilNews works on the built page before it is loaded;
            ' the same call appears in every render path.
            utilNews.setNoticiaReplaceHTMLEx(textoFinal, 2, False)
        End If

        ' Stops any load in progress before the new HTML is loaded and the page is reloaded
        ' bypassing the cache.
        Me.browser.Stop()
        ' The template's own file path is given as the page address so that relative asset paths
        ' such as assets/bgs/... resolve against the templates folder.
        Dim UrlCompleta = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual
        Me.browser.LoadHtml(textoFinal, UrlCompleta)
        Me.browser.Reload(True)

    End Sub

#Region " Rotina de Verificação e Chamada "

    ''' <summary>
    ''' Polls for unread calls and renders the matching page; returns True only for a normal call.
    ''' It leaves timerCheckChamadas disabled, so the caller must turn it back on, directly or via
    ''' timerPause.
    ''' </summary>
    Public Function ChecarPorNovasChamadas() As Boolean
        timerCheckChamadas.Enabled = False

        'Checa por novas chamadas
        Dim NovasChamadas As Boolean = cmdChamadas.getMensagensNaoLidas(CfgGlobal.ParamsOficial.NomeEstacao, ListaChamadas, ContadorChamadas)

        If NovasChamadas Then

            ' A normal call renders with animation and sound; a call flagged as clinic news only
            ' refreshes the news; any other call re-renders quietly with the flags that call
            ' carried.
            If cmdChamadas.UltimaChamadaFoiConfiguracao = False Then
                'Atualiza painel
                Dim textoFinal As String = TextoHtmlComVariaveis
                textoFinal = textoFinal.Replace("[@pAnimarPainel]", True.ToString.ToLower)
                textoFinal = textoFinal.Replace("[@pEmitirSom]", True.ToString.ToLower)
                textoFinal = FillPanelPaciente(ListaChamadas, textoFinal)

                'Verifica se o painel permite lançar notícias da ClinicaAPI
                If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
                    utilNews.setNoticiaReplaceHTMLEx(textoFinal, 2, False)
                End If

                Me.browser.Stop()
                Dim UrlCompleta = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual

                Me.browser.LoadHtml(textoFinal, UrlCompleta)
                Me.browser.Reload(True)

                Try
                    ' Persists the updated list so a restart can restore it; a failure to write
                    ' the log is ignored and the panel keeps running.
                    utilArquivos.setLogLastPacientCalls(CfgGlobal.getTipoPainel(), ListaChamadas)
                Catch ex As Exception
                End Try

                Return True

            ElseIf cmdChamadas.UltimaChamadaGerouNoticiaClinica Then
                'Atualizar noticias
                utilNews.getNewsClinicaFromINI()
                ' Both flags are cleared after handling so the next poll is not treated as another
                ' news or configuration message.
                AtualizarNoticiasPaginaPrincipal(False, False)
                cmdChamadas.UltimaChamadaGerouNoticiaClinica = False
                cmdChamadas.UltimaChamadaFoiConfiguracao = False

            Else
                'Se a chamada atual é uma chamada de protocolação ou alteração de senha
                'Atualiza painel sem animação ou som
                Dim textoFinal As String = TextoHtmlOriginal
                ' The preview flag makes this render use the preview parameters and the customcss
                ' style block, and it is the only path that fills the animation and sound
                ' placeholders from the last call's own settings.
                textoFinal = setHtmlHiddenParameters(textoFinal, _
                    cmdChamadas.AnimarPainelUltimaChamada, cmdChamadas.EmitirSomUltimaChamada, True)
                textoFinal = FillPanelPaciente(ListaChamadas, textoFinal)

                'Verifica se o painel permite lançar notícias da ClinicaAPI
                If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
                    utilNews.setNoticiaReplaceHTMLEx(textoFinal, 2, False)
                End If

                Me.browser.Stop()
                Dim UrlCompleta = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual
                Me.browser.LoadHtml(textoFinal, UrlCompleta)
                Me.browser.Reload(True)
            End If

        End If

        ' The news and quiet paths fall through to False, so the caller re-enables polling
        ' immediately instead of starting the pause timer.
        Return False

    End Function

    ''' <summary>
    ''' Renders the first page and creates the browser control; the nomeTemplate argument is not
    ''' read, as the path comes from CfgGlobal.ParamsOficial.TemplateAtual.
    ''' </summary>
    Private Sub setPaginaFromTemplate(nomeTemplate As String)
        Try
            Dim URI As String

            'Atualiza painel
            textoFinal = TextoHtmlComVariaveis
            textoFinal = textoFinal.Replace("[@pAnimarPainel]", True.ToString.ToLower)
            ' The first page animates but stays silent, so opening the panel with restored calls
            ' does not play the call sound.
            textoFinal = textoFinal.Replace("[@pEmitirSom]", False.ToString.ToLower)

            textoFinal = FillPanelPaciente(ListaChamadas, textoFinal)

            'Verifica se o painel permite lançar notícias da ClinicaAPI
            If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
                utilNews.setNoticiaReplaceHTMLEx(textoFinal, 2, True)
            End If

            'Start Chrome Browser
            Me.settings = New CefSharp.CefSettings()
            ' Cef can be initialized only once per process, so the check keeps a second call of
            ' this method from initializing it again.
            If Not CefSharp.Cef.IsInitialized Then
                CefSharp.Cef.Initialize(settings)
            End If

            URI = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual
            ' The address given here is only a placeholder; the real page is supplied by LoadHtml
            ' right after, using the template path as its base.
            Me.browser = New CefSharp.WinForms.ChromiumWebBrowser("http://myfakeurl.com", Nothing) With {
                .Dock = DockStyle.Fill}

            Me.browser.LoadHtml(textoFinal, URI)

            ' The control fills pnBrowser because of DockStyle.Fill.
            pnBrowser.Controls.Add(Me.browser)

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Shared ScreenH As Integer
    Private Shared ScreenW As Integer
    ''' <summary>
    ''' Sorts the list in place by IDSeqChamada, highest first, and fills up to five slots: slot 0
    ''' is the current call and slots 1 to 4 the previous ones. With seven calls, the five highest
    ''' sequence numbers are shown and the rest are skipped.
    ''' </summary>
    Private Function FillPanelPaciente(lista As List(Of ClasseChamada), textoHTML As String) As String

        Dim i As Integer = 0

        If lista Is Nothing = False AndAlso lista.Count > 0 Then

            ' The sort changes the shared list itself, so the order later written to the log is
            ' also newest first.
            lista.Sort(Function(x, y) y.IDSeqChamada.CompareTo(x.IDSeqChamada))

            For Each chamada As ClasseChamada In ListaChamadas

                ' Slots only go from 0 to 4, so the loop stops after the fifth call.
                If i > 4 Then Exit For
                FillPanelSlot(i, chamada, textoHTML)
                i += 1

            Next

        End If

        Return textoHTML
    End Function

    ''' <summary>
    ''' Replaces one slot's name, room and time placeholders; when Limpar is set the placeholders
    ''' become empty strings, leaving the slot blank on the page.
    ''' </summary>
    Private Sub FillPanelSlot(slotNumber As Integer, chamada As ClasseChamada, ByRef textoHTML As String, Optional Limpar As Boolean = False)
        Dim NomeCompleto As String = ""
        Dim guiche As String = ""
        Dim hora As String = ""

        ' Any name containing the word in any letter case, e.g. "Aguardando", is treated as an
        ' empty slot and cleared.
        If chamada.NomePaciente.ToLower.Contains("aguardando") Then
            Limpar = True
        End If

        If CfgGlobal.ParamsOficial.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente Then

            ' Only the patient panel abbreviates names, and only when AbreviarNomes is on; for a
            ' panel type matching neither branch all three values stay empty.
            NomeCompleto = IIf(CfgGlobal.ParamsOficial.AbreviarNomes,
                               utilGeral.getNomePacienteAbreviado(chamada.NomePaciente), chamada.NomePaciente)
            guiche = chamada.NomeConsultorio
            ' A call at 14:05 shows as "14:05h".
            hora = chamada.DataHoraAnunciada.ToString("HH:mm") & "h"

        ElseIf CfgGlobal.ParamsOficial.TipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas Then

            NomeCompleto = chamada.NomePaciente
            guiche = chamada.NomeConsultorio
            hora = chamada.DataHoraAnunciada.ToString("HH:mm") & "h"

        End If

        ' Encoding keeps names with characters such as & or < from breaking the markup, e.g. "Ana
        ' & Bia" becomes "Ana &amp; Bia".
        NomeCompleto = System.Net.WebUtility.HtmlEncode(NomeCompleto)
        guiche = System.Net.WebUtility.HtmlEncode(guiche)
        hora = System.Net.WebUtility.HtmlEncode(hora)

        Select Case slotNumber
            Case 0

                ' String.Replace changes every occurrence, so a placeholder used several times in
                ' the template is filled everywhere.
                textoHTML = textoHTML.Replace("[@NOME COMPLETO DO PACIENTE ATUAL]", IIf(Limpar = False, NomeCompleto, ""))
                textoHTML = textoHTML.Replace("[@CONSULTORIO ATUAL]", IIf(Limpar = False, guiche, ""))
                textoHTML = textoHTML.Replace("[@HORA CHAMADA ATUAL]", IIf(Limpar = False, hora, ""))

            Case 1

                textoHTML = textoHTML.Replace("[@NOME PACIENTE RECENTE 01]", IIf(Limpar = False, NomeCompleto, ""))
                textoHTML = textoHTML.Replace("[@CONSULTORIO RECENTE 01]", IIf(Limpar = False, guiche, ""))
                textoHTML = textoHTML.Replace("[@HORA CHAMADA 01]", IIf(Limpar = False, hora, ""))

            Case 2

                textoHTML = textoHTML.Replace("[@NOME PACIENTE RECENTE 02]", IIf(Limpar = False, NomeCompleto, ""))
                textoHTML = textoHTML.Replace("[@CONSULTORIO RECENTE 02]", IIf(Limpar = False, guiche, ""))
                textoHTML = textoHTML.Replace("[@HORA CHAMADA 02]", IIf(Limpar = False, hora, ""))

            Case 3

                textoHTML = textoHTML.Replace("[@NOME PACIENTE RECENTE 03]", IIf(Limpar = False, NomeCompleto, ""))
                textoHTML = textoHTML.Replace("[@CONSULTORIO RECENTE 03]", IIf(Limpar = False, guiche, ""))
                textoHTML = textoHTML.Replace("[@HORA CHAMADA 03]", IIf(Limpar = False, hora, ""))

            Case 4

                textoHTML = textoHTML.Replace("[@NOME PACIENTE RECENTE 04]", IIf(Limpar = False, NomeCompleto, ""))
                textoHTML = textoHTML.Replace("[@CONSULTORIO RECENTE 04]", IIf(Limpar = False, guiche, ""))
                textoHTML = textoHTML.Replace("[@HORA CHAMADA 04]", IIf(Limpar = False, hora, ""))

        End Select

    End Sub

    ''' <summary>
    ''' Fills the placeholders that depend on settings rather than on calls: asset paths, logo,
    ''' sound repetition and, in preview mode, the animation, sound and colour values.
    ''' </summary>
    Private Shared Function setHtmlHiddenParameters(TextoHtml As String,
                         Optional AnimarPainel As Boolean = True,
                         Optional EmitirSom As Boolean = True,
                         Optional ObterFromPreviewConfig As Boolean = False) As String

        Dim chHtmlFinal As String
        Dim CaminhoBackgroundOficial, CaminhoBackgroundWeb As String
        Dim CaminhoAudioOficial, CaminhoAudioWeb As String
        ' While a previewed page is built, the preview settings stand in for the saved ones.
        Dim Params As ParametrosConfig = If(ObterFromPreviewConfig, CfgGlobal.ParamsPreview, CfgGlobal.ParamsOficial)

        chHtmlFinal = TextoHtml

        If ObterFromPreviewConfig Then
            'Atualiza o bloco <customcss /> do código original com 
            'os valores setados no Preview

            Dim BlocoHTMLOriginal, BlocoHTMLPreview As String

            BlocoHTMLOriginal = "<customcss />"
            BlocoHTMLPreview = "<style type=""text/css"">" &
                ".body{background-image:url('[@pCaminhoBackground]');}" &
                ".quadroLimitadorPacAtual{background-color:[@pFundoColorCallAtual];}" &
                ".TextoSenhaAtual{color:[@pFontColorCallAtual];}" &
                ".TextoGuicheAtual{color:[@pFontColorGuicheAtual];}" &
                ".quadroPacAnteriorInterno{background-color:[@pFundoColorCallAnterior];}" &
                ".TextoSenhaAnterior{color:[@pFontColorCallAnterior];}" &
                ".TextoGuicheAnterior{color:[@pFontColorGuicheAnterior];}" &
                ".TextoHoraAnterior{color:[@pFontColorHoraAnterior];}" &
                ".NewsTitulo{color:[@pFontColorTituloNews];}" &
                ".NewsDescription{color:[@pFontColorTextoNews];}" &
                "</style>"

            ' The style block must be inserted before the replacements below, because its
            ' own placeholders are filled by them.
            chHtmlFinal = chHtmlFinal.Replace(BlocoHTMLOriginal, BlocoHTMLPreview)
        End If

        ' Each asset gets two paths: a relative web path for the page, resolved against the base
        ' address passed to LoadHtml, and a full Windows path built from the templates folder.
        ' With a sound file named bip.mp3 they are "assets/sounds/bip.mp3" and DiretorioTemplates
        ' & "\assets\sounds\bip.mp3".
        CaminhoBackgroundWeb = "assets/bgs/" & Params.BackgroundImagemPainel
        CaminhoBackgroundOficial = Params.DiretorioTemplates & "\assets\bgs\" & Params.BackgroundImagemPainel
        CaminhoAudioOficial = Params.DiretorioTemplates & "\assets\sounds\" & Params.SomEmUso
        CaminhoAudioWeb = "assets/sounds/" & Params.SomEmUso

        chHtmlFinal = chHtmlFinal.Replace("[@pCaminhoBackground]", CaminhoBackgroundWeb)
        chHtmlFinal = chHtmlFinal.Replace("[@CaminhoLogo]", Params.CaminhoLogo)
        chHtmlFinal = chHtmlFinal.Replace("[@CaminhoAudio]", CaminhoAudioWeb)

        chHtmlFinal = chHtmlFinal.Replace("[@pDiretorioTemplates]", Params.DiretorioTemplates)
        chHtmlFinal = chHtmlFinal.Replace("[@pCaminhoLogo]", Params.CaminhoLogo)
        chHtmlFinal = chHtmlFinal.Replace("[@pCaminhoSomAtual]", CaminhoAudioOficial)
        chHtmlFinal = chHtmlFinal.Replace("[@pSomQtdeToquesPorChamada]", Params.SomQtdeToquesPorChamada)
        chHtmlFinal = chHtmlFinal.Replace("[@pSomIntervaloEntreRepeticao]", Params.SomIntervaloEntreRepeticao)

        ' Outside preview mode the animation and sound placeholders survive, which is what lets
        ' the cached TextoHtmlComVariaveis be reused with different flags.
        If ObterFromPreviewConfig Then
            chHtmlFinal = chHtmlFinal.Replace("[@pAnimarPainel]", AnimarPainel.ToString.ToLower)
            chHtmlFinal = chHtmlFinal.Replace("[@pEmitirSom]", EmitirSom.ToString.ToLower)
            chHtmlFinal = chHtmlFinal.Replace("[@pFundoColorCallAtual]", CfgGlobal.ParamsPreview.FundoColorChamadaAtual)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorCallAtual]", CfgGlobal.ParamsPreview.FontColorChamadaAtual)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorGuicheAtual]", CfgGlobal.ParamsPreview.FontColorGuicheAtual)
            chHtmlFinal = chHtmlFinal.Replace("[@pFundoColorCallAnterior]", CfgGlobal.ParamsPreview.FundoColorChamadaAnterior)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorCallAnterior]", CfgGlobal.ParamsPreview.FontColorChamadaAnterior)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorGuicheAnterior]", CfgGlobal.ParamsPreview.FontColorGuicheAnterior)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorHoraAnterior]", CfgGlobal.ParamsPreview.FontColorHoraChamadaAnterior)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorTituloNews]", CfgGlobal.ParamsPreview.FontColorTituloNews)
            chHtmlFinal = chHtmlFinal.Replace("[@pFontColorTextoNews]", CfgGlobal.ParamsPreview.FontColorTextoNews)
        End If

        Return chHtmlFinal

    End Function

    ''' <summary>
    ''' Runs every check rather than stopping at the first failure, so the message lists all missing
    ''' items; returns True only when none failed.
    ''' </summary>
    Private Shared Function ValidaConfiguracoesMinimas(ByRef MsgValidacao As String) As Boolean

        Dim strPrimaryMsg As String = "Algumas configurações mínimas são necessárias antes de utilizar o Painel. É preciso ajustar:" & vbNewLine
        Dim strFinalMsg As String = vbNewLine & vbNewLine & "Pressione 'OK' para configurar, ou 'Cancelar' para encerrar o programa."

        MsgValidacao = ""

        Dim incompleto As Boolean = False

        Try

            ' Loads the four settings into ParamsOficial before checking them; if a value comes
            ' back as Nothing, .Trim throws and the Catch returns False with the exception text.
            CfgGlobal.ParamsOficial.DiretorioDoctors = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioDoctors)
            CfgGlobal.ParamsOficial.DiretorioTemplates = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioTemplates)
            CfgGlobal.ParamsOficial.TemplateAtual = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eTemplateHTMEmUso)
            CfgGlobal.ParamsOficial.NomeEstacao = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eNomeEstacao)

            'Checa as configurações curinga
            If CfgGlobal.ParamsOficial.DiretorioDoctors.Trim.Length = 0 Or Not IO.Directory.Exists(CfgGlobal.ParamsOficial.DiretorioDoctors) Then
                ' Or evaluates both sides, which is harmless here because Directory.Exists returns
                ' False for an empty path instead of throwing.
                MsgValidacao &= vbNewLine & "- Pasta do sistema Doctors Office"
                incompleto = True
            End If

            If CfgGlobal.ParamsOficial.DiretorioTemplates.Trim.Length = 0 Or Not IO.Directory.Exists(CfgGlobal.ParamsOficial.DiretorioTemplates) Then
                MsgValidacao &= vbNewLine & "- Pasta com os Templates"
                incompleto = True
            End If

            ' The template file is checked inside the templates folder, so a wrong folder also
            ' makes this check fail.
            Dim ArquivoPaginaAtual As String = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual

            If CfgGlobal.ParamsOficial.TemplateAtual.Trim.Length = 0 Or Not IO.File.Exists(ArquivoPaginaAtual) Then
                MsgValidacao &= vbNewLine & "- Arquivo de Template a usar"
                incompleto = True
            End If

            'Checa Nome do Painel
            Dim NomeEstacao As String = CfgGlobal.ParamsOficial.NomeEstacao.Trim
            ' A blank name and an unregistered name add the same line, and the Else makes sure it
            ' is added only once.
            If NomeEstacao.Length = 0 Then
                MsgValidacao &= vbNewLine & "- Nome deste Painel"
                incompleto = True

            Else

                'Verifica se está registrado na lista de painéis
                'disponíveis, para evitar que o usuário tente manipluar
                'um arquivo paineis.ini e invente um nome novo

                Dim NomeEstacaoOK As Boolean = False

                Dim NomeArquivo As String = CfgGlobal.ParamsOficial.DiretorioDoctors.Trim & "\dados\paineis.ini"

                ' The section names come back as one string separated by null characters, which is
                ' why the result is split on vbNullChar below.
                Dim SecoesPaineis = ZenleTro.UIni.INIRead(NomeArquivo).Trim

                Dim TemPaineis As Boolean = SecoesPaineis.Length > 0

                If TemPaineis Then

                    ' Entries are trimmed before comparing, but the comparison is case-sensitive.
                    Dim ArrayPaineis() As String = SecoesPaineis.Split("" & vbNullChar)

                    For Each painel In ArrayPaineis
                        ' A name counts as registered when it matches an entry exactly.
                        If painel.Trim = NomeEstacao Then
                            NomeEstacaoOK = True
                            Exit For
                        End If
                    Next
                End If

                If Not NomeEstacaoOK Then
                    MsgValidacao &= vbNewLine & "- Nome deste Painel"
                    incompleto = True
                End If

            End If

            If incompleto Then
                MsgValidacao = strPrimaryMsg & MsgValidacao & strFinalMsg
                ' Assigning the function name sets the return value, and Exit Try skips the True
                ' assignment below.
                ValidaConfiguracoesMinimas = False
                Exit Try
            End If

            ValidaConfiguracoesMinimas = True

        Catch ex As Exception
            ' On an exception the message holds only the exception text, without the heading and
            ' the OK/Cancel hint.
            MsgValidacao = ex.Message
            Return False
        End Try

    End Function

#End Region

#Region " Controle de Formulário "

    ''' <summary>
    ''' Maximized mode hides the menu and status bar for a clean display; returning to Normal
    ''' restores them and enforces a minimum of 80% of the working area.
    ''' </summary>
    Private Sub frmPainelChamadasMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Maximized Then
            menuPrincipal.Visible = False
            statusBar.Visible = False

        ElseIf Me.WindowState = FormWindowState.Normal Then
            Dim DefaultWidth As Integer = CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.8)
            Dim DefaultHeight As Integer = CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.8)

            If Me.Width < DefaultWidth Then Me.Width = DefaultWidth
            If Me.Height < DefaultHeight Then Me.Height = DefaultHeight

            menuPrincipal.Visible = True
            statusBar.Visible = True

        End If
    End Sub

#End Region


#Region " Menu Superior "

    ''' <summary>
    ''' Opening any menu resets the idle counter, postponing the automatic full-screen switch by
    ''' another 30 ticks.
    ''' </summary>
    Private Sub menuAjuda_Click(sender As Object, e As EventArgs) Handles menuAjuda.Click
        CounterToTest = 0
    End Sub

    Private Sub menuAjudaSobre_Click(sender As Object, e As EventArgs) Handles menuAjudaSobre.Click
        CounterToTest = 0
        frmAboutPC.ShowDialog()
    End Sub

    Private Sub frmPainelChamadasMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CenterToScreen()
    End Sub

    Private Sub frmPainelChamadasMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Shuts down Cef when the form closes; the Cef.IsInitialized check in
        ' setPaginaFromTemplate only stops a second initialization within the same run.
        CefSharp.Cef.Shutdown()
    End Sub

    Private Sub ConfiguraçãoGeralToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Configuracoes.Click
        CounterToTest = 0

        'Exibe tela de Configuração Geral
        frmConfigGeral.ShowDialog()

        'Atualiza variáveis de configuração geral
        CfgGlobal.AtualizaVariaveisGlobaisDeConfiguracao()

        ' Some settings only take effect after a restart; choosing No rebuilds the cached
        ' templates and re-renders with the current settings instead.
        Dim MsgAlerta As MsgBoxResult = MsgBox("É necessário reiniciar o painel para que todas as alterações tenham efeito!" &
               vbNewLine & "Deseja reiniciar agora?", vbInformation + vbYesNo, "Reiniciar aplicação?")
        If MsgAlerta = vbYes Then
            Application.Restart()
        Else
            ' Must come before the refresh call, which renders from TextoHtmlOriginal.
            AtualizaTextosHtmlGlobais()
            RefreshToolStripMenuItem_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub AbrirLixoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbrirLixoToolStripMenuItem.Click
        frmTesteLixo.Show()
    End Sub


#End Region


#Region " Timers "

    ''' <summary>
    ''' Each tick polls for calls; when none is processed it does at most one housekeeping task, in
    ''' the order news rotation, news download, full-screen switch, and then re-enables itself.
    ''' </summary>
    Private Sub timerCheckChamadas_Tick(sender As Object, e As EventArgs) Handles timerCheckChamadas.Tick
        'Timer interval = 3000
        'Becomps tick a cada 3 segundos

        CounterToTest += 1
        ' These counters grow on every tick even when the news block is disabled, so the branches
        ' below still fire on schedule.
        TempoObterNovasNoticias += 1
        TempoRefrescarNoticiaMostrada += 1

        'Checa por novas chamadas e retorna TRUE caso tenha sido processado uma nova chamada
        If ChecarPorNovasChamadas() Then

            'Habilita o timer para pausar a rotina de verificação de novas chamadas por alguns segundos
            timerPause.Enabled = True
        Else

            'Verifica se deve trocar a notícia atual e atualizar todo o Painel
            If TempoRefrescarNoticiaMostrada * timerCheckChamadas.Interval >= TimeToChangeNews Then

                timerCheckChamadas.Enabled = False
                TempoRefrescarNoticiaMostrada = 0

                'Atualiza sem Animar e sem emitir som, apenas para
                'atualizar o novo bloco de notícias
                AtualizarNoticiasPaginaPrincipal(False, False)

            ElseIf TempoObterNovasNoticias >= TimeToReloadNews Then
                'Verifica se deve baixar novamente as últimas notícias
                'e atualizar o painel novamente para refrescar as noticias

                timerCheckChamadas.Enabled = False

                Try
                    ' The download runs on the UI thread, so the panel is not updated during the
                    ' request; an error is only written to the debug output.
                    Debug.Print("- Atualizando notícias do WebService às: " & Now().ToString("dd/MM/yyyy HH:mm:ss"))
                    utilNews.getLastNewsFromAPI()
                    utilNews.getNewsClinicaFromINI()
                    Debug.Print("---- Sucesso: " & Now().ToString("dd/MM/yyyy HH:mm:ss"))
                Catch ex As Exception
                    Debug.Print("---- Erro: " & Now().ToString("dd/MM/yyyy HH:mm:ss") & " - " & ex.ToString)

                Finally
                    ' Reset in Finally so a failed download waits the full period before the next
                    ' attempt instead of retrying on every tick.
                    TempoObterNovasNoticias = 0
                End Try

            ElseIf CounterToTest >= 30 Then

                'Para evitar a geração do aviso "A browser IPC channel failed to process a posted task. This could be due to positing a task during shutdown."
                'Foi necessário suspender a checagem no sistema de chamadas.

                Try
                    CounterToTest = 0
                    ' The window leaves Maximized first so the borderless style and full-screen
                    ' bounds take effect before it is maximized again.
                    If Me.WindowState = FormWindowState.Maximized Then Me.WindowState = FormWindowState.Normal
                    Me.FormBorderStyle = FormBorderStyle.None

                    ' Uses the full screen bounds rather than the working area, so the window also
                    ' covers the taskbar.
                    Me.Bounds = Screen.PrimaryScreen.Bounds
                    Me.WindowState = FormWindowState.Maximized

                    menuPrincipal.Visible = False
                    statusBar.Visible = False

                    ' Moves the pointer to the bottom-right corner of the working area, out of
                    ' sight of viewers.
                    Cursor.Position = New Point(Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)

                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try

            End If

            ' Reached on every path that did not handle a normal call, including those that
            ' disabled the timer above.
            timerCheckChamadas.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' One-shot pause after a normal call: it stops itself and resumes polling, giving the call's
    ''' animation and sound time to finish before the next check.
    ''' </summary>
    Private Sub timerPause_Tick(sender As Object, e As EventArgs) Handles timerPause.Tick
        timerPause.Enabled = False
        timerCheckChamadas.Enabled = True
    End Sub

#End Region

    ''' <summary>
    ''' Re-renders the whole page with the given animation and sound flags, mainly to show the next
    ''' news item; any error is swallowed so the timer keeps running.
    ''' </summary>
    Private Function AtualizarNoticiasPaginaPrincipal(Optional AnimarPainel As Boolean = True, Optional TocarSom As Boolean = True) As Boolean

        Try

            'Atualiza painel
            Dim textoFinal As String = TextoHtmlComVariaveis

            textoFinal = textoFinal.Replace("[@pAnimarPainel]", AnimarPainel.ToString.ToLower)
            textoFinal = textoFinal.Replace("[@pEmitirSom]", TocarSom.ToString.ToLower)

            textoFinal = FillPanelPaciente(ListaChamadas, textoFinal)

            'Verifica se o painel permite lançar notícias da ClinicaAPI
            If CfgGlobal.ParamsOficial.UtilizaBlocoDeNoticias Then
                ' Passes True to utilNews, unlike the call-handling paths, which pass False.
                utilNews.setNoticiaReplaceHTMLEx(textoFinal, 2, True)
            End If

            Dim UrlCompleta As String = CfgGlobal.ParamsOficial.DiretorioTemplates & "\" & CfgGlobal.ParamsOficial.TemplateAtual
            Me.browser.Stop()
            Me.browser.LoadHtml(textoFinal, UrlCompleta)
            Me.browser.Reload(True)

        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Starts the Windows on-screen keyboard from the system folder; this also resets the idle
    ''' counter.
    ''' </summary>
    Private Sub TecladoVirtualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TecladoVirtualToolStripMenuItem.Click
        'lançar teclado virtual

        CounterToTest = 0

        'Run Windows On Screen Keyboard
        Dim Osk As New ProcessStartInfo(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\osk.exe")

        'Start
        Dim Launch1 As Process = Process.Start(Osk)

    End Sub

    ''' <summary>
    ''' Resets the idle counter when the options menu opens, like the other menu handlers.
    ''' </summary>
    Private Sub menuOpcoes_Click(sender As Object, e As EventArgs) Handles menuOpcoes.Click
        CounterToTest = 0
    End Sub
End Class
