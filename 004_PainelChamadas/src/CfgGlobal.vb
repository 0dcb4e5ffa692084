' Maps the panel's settings to appSettings entries in the executable's configuration file, reads
' and writes them, and loads them into shared ParametrosConfig objects.
' AtualizaVariaveisGlobaisDeConfiguracao builds ParamsOficial by reading each setting through
' GetConfigValue, which turns an enum member into a key name with getKeyNameString. Font-size
' members resolve to a patient-panel or ticket-panel key depending on ParamsOficial.TipoPainel, so
' the panel type must be loaded before any font size is read. SetConfigPreview copies
' ParamsOficial into ParamsPreview and overlays Name=Value strings on it. SetConfigValue writes a
' value back to the file, and every read opens the file again, so a saved value is seen by the
' next read.
Imports System.Configuration


Public Class CfgGlobal

    ''' <summary>
    ''' Logical setting identifiers. getKeyNameString turns each one into the appSettings key name,
    ''' and those names do not always match the member name: eQtdeNoticias reads
    ''' "QtdeBlocosDeNoticias", eIntervaloMinimoEntreChamadas reads "IntervaloEntreChamadas" and
    ''' eUtilizaBlocoNoticias reads "UtilizaBlocoDeNoticias".
    ''' </summary>
    Public Enum EnumConfigKeys
        eNomeEstacao
        eDiretorioDoctors
        eDiretorioTemplates
        eTemplateHTMEmUso
        eTemplateMaxSlots
        eCaminhoLogo
        eBackgroundImagemPainel
        eResolucaoTV
        'Tela de preview
        eFontSizeDataHora
        eFontColorDataHora

        ''' <summary>
        ''' Each font-size member in this group maps to one of two keys, ending in "Pac" or "Senha",
        ''' chosen by the panel type. The colour members map to a single key shared by both panel
        ''' types.
        ''' </summary>
        eFontSizeChamadaAtual
        eFontColorChamadaAtual
        eFontSizeGuicheAtual
        eFontColorGuicheAtual

        eFontSizeHoraChamadaAtual
        eFontColorHoraChamadaAtual

        eFontSizeChamadaAnterior
        eFontColorChamadaAnterior
        eFontSizeGuicheAnterior
        eFontColorGuicheAnterior
        eFontSizeHoraChamadaAnterior
        eFontColorHoraChamadaAnterior

        eFontSizeTituloNews
        eFontColorTituloNews
        eFontSizeTextoNews
        eFontColorTextoNews

        eBackgroundColorChamadaAtual
        eBackgroundColorChamadaAnterior
        eBackgroundColorPainel
        eMargemColorChamadaAtual
        eMargemColorChamadaAnterior

        eIntervaloAtualizacaoDados
        eDiretorioVideos
        'Opções da Janela dos vídeos
        eVideoWindowPosTop
        eVideoWindowPosLeft
        eVideoWindowSizeWidth
        eVideoWindowSizeHeight
        'Outras Opções
        eCarregarLogDeChamadasAoIniciar
        eTipoPainel
        eDiretorioSons
        eSomEmUso
        eSomIntervaloEntreRepeticao
        eSomQtdeToquesPorChamada
        eAbreviarNomePaciente
        eUtilizaBlocoNoticias
        eQtdeNoticias
        eIntervaloMinimoEntreChamadas
        eNewsCategoria
        eEnderecoTesteInternet
        eEnderecoServicoNoticias
    End Enum


    ''' <summary>
    ''' Chosen by getTipoPainel from the stored TipoPainel value. Only the text "1" gives
    ''' ePainelSenhas; any other value gives ePainelPaciente.
    ''' </summary>
    Public Enum EnumTipoPainel
        ePainelPaciente
        ePainelSenhas
    End Enum

    'Objeto com os parâmetros de configuração para uso ao longo da aplicação
    Public Shared ParamsOficial As ParametrosConfig
    ''' <summary>
    ''' Rebuilt by each SetConfigPreview call as a copy of ParamsOficial with the preview overrides
    ''' applied on top. ParamsOficial itself is left unchanged, so the preview values are not
    ''' written to the configuration file.
    ''' </summary>
    Public Shared ParamsPreview As ParametrosConfig

    ''' <summary>
    ''' Default template name, given both without and with the .html extension.
    ''' </summary>
    Public Const NomeTemplatePadrao As String = "Template01"
    Public Const NomeTemplatePadraoExt As String = "Template01.html"

    ''' <summary>
    ''' Key names as they appear in the appSettings section. A Pac/Senha pair holds the same font
    ''' size separately for the patient panel and the ticket panel.
    ''' </summary>
    Const cNOME_ESTACAO As String = "NomeEstacao"
    Const cDIRETORIO_DOCTORS As String = "DiretorioDoctors"
    Const cDIRETORIO_TEMPLATES As String = "DiretorioTemplates"
    Const cTEMPLATE_HTML_EM_USO As String = "TemplateHTMLEmUso"
    Const cTEMPLATE_MAX_SLOTS As String = "TemplateMaxSlots"
    Const cCAMINHO_LOGO As String = "CaminhoLogo"
    Const cBACKGROUND_IMAGEM_PAINEL As String = "BackgroundImagemPainel"
    Const cRESOLUCAOTV As String = "ResolucaoTV"

    'Tamanho e cor dos textos
    Const cFONT_SIZE_DATA_HORA As String = "FontSizeDataHora"
    Const cFONT_COLOR_DATA_HORA As String = "FontColorDataHora"
    Const cFONT_SIZE_CHAMADA_ATUAL_PAC As String = "FontSizeChamadaAtualPac"
    Const cFONT_SIZE_CHAMADA_ATUAL_SENHA As String = "FontSizeChamadaAtualSenha"
    Const cFONT_COLOR_CHAMADA_ATUAL As String = "FontColorChamadaAtual"
    Const cFONT_SIZE_GUICHE_ATUAL_PAC As String = "FontSizeGuicheAtualPac"
    Const cFONT_SIZE_GUICHE_ATUAL_SENHA As String = "FontSizeGuicheAtualSenha"
    Const cFONT_COLOR_GUICHE_ATUAL As String = "FontColorGuicheAtual"
    Const cFONT_SIZE_HORA_CHAMADA_ATUAL_PAC As String = "FontSizeHoraChamadaAtualPac"
    Const cFONT_SIZE_HORA_CHAMADA_ATUAL_SENHA As String = "FontSizeHoraChamadaAtualSenha"
    Const cFONT_COLOR_HORA_CHAMADA_ATUAL As String = "FontColorHoraChamadaAtual"

    Const cFONT_SIZE_CHAMADA_ANTERIOR_PAC As String = "FontSizeChamadaAnteriorPac"
    Const cFONT_SIZE_CHAMADA_ANTERIOR_SENHA As String = "FontSizeChamadaAnteriorSenha"
    Const cFONT_COLOR_CHAMADA_ANTERIOR As String = "FontColorChamadaAnterior"
    Const cFONT_SIZE_CONSULTORIO_ANTERIOR_PAC As String = "FontSizeGuicheAnteriorPac"
    Const cFONT_SIZE_CONSULTORIO_ANTERIOR_SENHA As String = "FontSizeGuicheAnteriorSenha"
    Const cFONT_COLOR_CONSULTORIO_ANTERIOR As String = "FontColorGuicheAnterior"
    Const cFONT_SIZE_HORA_CHAMADA_ANTERIOR_PAC As String = "FontSizeHoraChamadaAnteriorPac"
    Const cFONT_SIZE_HORA_CHAMADA_ANTERIOR_SENHA As String = "FontSizeHoraChamadaAnteriorSenha"
    Const cFONT_COLOR_HORA_CHAMADA_ANTERIOR As String = "FontColorHoraChamadaAnterior"
    Const cFONT_SIZE_TITULO_NEWS_PAC As String = "FontSizeTituloNewsPac"
    Const cFONT_SIZE_TITULO_NEWS_SENHA As String = "FontSizeTituloNewsSenha"
    Const cFONT_COLOR_TITULO_NEWS As String = "FontColorTituloNews"
    Const cFONT_SIZE_TEXTO_NEWS_PAC As String = "FontSizeTextoNewsPac"
    Const cFONT_SIZE_TEXTO_NEWS_SENHA As String = "FontSizeTextoNewsSenha"
    Const cFONT_COLOR_TEXTO_NEWS As String = "FontColorTextoNews"

    Const cBACKGROUND_COLOR_CHAMADA_ATUAL As String = "BackgroundColorChamadaAtual"
    Const cBACKGROUND_COLOR_CHAMADA_ANTERIOR As String = "BackgroundColorChamadaAnterior"
    Const cBACKGROUND_COLOR_PAINEL As String = "BackgroundColorPainel"
    Const cMARGEM_COLOR_CHAMADA_ATUAL As String = "MargemColorChamadaAtual"
    Const cMARGEM_COLOR_CHAMADA_ANTERIOR As String = "MargemColorChamadaAnterior"

    Const cINTERVALO_ATUALIZACAO_DADOS As String = "IntervaloAtualizacaoDados"
    Const cDIRETORIO_VIDEOS As String = "DiretorioVideos"
    'Opções da Janela dos vídeos
    Const cVIDEO_WINDOW_POS_TOP As String = "VideoWindowPosTop"
    Const cVIDEO_WINDOW_POS_LEFT As String = "VideoWindowPosLeft"
    Const cVIDEO_WINDOW_SIZE_WIDTH As String = "VideoWindowSizeWidth"
    Const cVIDEO_WINDOW_SIZE_HEIGHT As String = "VideoWindowSizeHeight"
    'Outras opções
    Const cCARREGAR_LOG_DE_CHAMADAS_AO_INICIAR As String = "CarregarLogDeChamadasAoIniciar"
    Const cTIPO_PAINEL As String = "TipoPainel"
    Const cDIRETORIO_SONS As String = "DiretorioSons"
    Const cSOM_EM_USO As String = "SomEmUso"
    Const cSOM_INTERVALO_ENTRE_REPETICAO As String = "SomIntervaloEntreRepeticao"
    Const cSOM_QTDE_TOQUES_POR_CHAMADA As String = "SomQtdeToquesPorChamada"
    Const cABREVIAR_NOMES_PACIENTES As String = "AbreviarNomePaciente"
    Const cUTILIZA_BLOCO_NOTICIAS As String = "UtilizaBlocoDeNoticias"
    Const cQTDE_NOTICIAS As String = "QtdeBlocosDeNoticias"
    Const cINTERVALO_ENTRE_CHAMADAS As String = "IntervaloEntreChamadas"
    Const cNEWS_CATEGORIA As String = "NewsCategoria"
    Const cENDERECO_TESTE_INTERNET As String = "EnderecoTesteInternet"
    Const cENDERECO_SERVICO_NOTICIAS As String = "EnderecoServicoNoticias"
    ''' <summary>
    ''' Cleared by SetConfigValue at the start of every write and tested after UpdateConfigValue
    ''' returns.
    ''' </summary>
    Private Shared RecriarCSS As Boolean


    ''' <summary>
    ''' Replaces ParamsOficial with a fresh object on each call and fills it from the configuration
    ''' file. Code that still holds the previous object keeps the old values. If any read throws,
    ''' the error is shown in a message box, and the fields after the failing line keep their
    ''' defaults in a partly filled object. Only the keys assigned below are loaded here; the
    ''' background colours, margins, video window, date/time and address keys are not copied into
    ''' ParamsOficial by this method.
    ''' </summary>
    Public Shared Sub AtualizaVariaveisGlobaisDeConfiguracao()
        ParamsOficial = New ParametrosConfig
        Try
            ' Must run before the font-size reads further down, because getKeyNameString looks at
            ' ParamsOficial.TipoPainel to pick the Pac or Senha key.
            ParamsOficial.TipoPainel = getTipoPainel()
            ParamsOficial.DiretorioAplicacao = utilArquivos.getDiretorioAplicacao
            ParamsOficial.NomeEstacao = CfgGlobal.GetConfigValue(EnumConfigKeys.eNomeEstacao)
            ParamsOficial.DiretorioDoctors = CfgGlobal.GetConfigValue(EnumConfigKeys.eDiretorioDoctors)
            ParamsOficial.DiretorioTemplates = CfgGlobal.GetConfigValue(EnumConfigKeys.eDiretorioTemplates)
            ParamsOficial.DiretorioVideos = CfgGlobal.GetConfigValue(EnumConfigKeys.eDiretorioVideos)

            ParamsOficial.TemplateAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eTemplateHTMEmUso)
            ' A missing or non-numeric value leaves TemplateMaxSlots at 0 and loading continues.
            Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eTemplateMaxSlots), ParamsOficial.TemplateMaxSlots)
            ParamsOficial.CaminhoLogo = CfgGlobal.GetConfigValue(EnumConfigKeys.eCaminhoLogo)
            ParamsOficial.BackgroundImagemPainel = CfgGlobal.GetConfigValue(EnumConfigKeys.eBackgroundImagemPainel)
            ParamsOficial.ResolucaoTV = CfgGlobal.GetConfigValue(EnumConfigKeys.eResolucaoTV)

            ' TryParse writes 0 when it fails, so a missing or non-numeric interval becomes 0
            ' instead of raising an error.
            Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eIntervaloAtualizacaoDados), ParamsOficial.IntervaloAtualizacao)
            ' Boolean.TryParse accepts "True" or "False" in any letter case, but not "1" or "0".
            ' Any other text leaves AbreviarNomes at False.
            Boolean.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eAbreviarNomePaciente), ParamsOficial.AbreviarNomes)

            ParamsOficial.DiretorioSons = CfgGlobal.GetConfigValue(EnumConfigKeys.eDiretorioSons)
            ParamsOficial.SomEmUso = CfgGlobal.GetConfigValue(EnumConfigKeys.eSomEmUso)
            Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eSomIntervaloEntreRepeticao), ParamsOficial.SomIntervaloEntreRepeticao)
            Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eSomQtdeToquesPorChamada), ParamsOficial.SomQtdeToquesPorChamada)

            ' A news block count is kept only when the news block is switched on. For example,
            ' UtilizaBlocoDeNoticias "false" with QtdeBlocosDeNoticias "3" gives a count of 0.
            Boolean.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eUtilizaBlocoNoticias), ParamsOficial.UtilizaBlocoDeNoticias)
            If ParamsOficial.UtilizaBlocoDeNoticias Then
                Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eQtdeNoticias), ParamsOficial.QtdeBlocosDeNoticias)
            Else
                ParamsOficial.QtdeBlocosDeNoticias = 0
            End If
            Integer.TryParse(CfgGlobal.GetConfigValue(EnumConfigKeys.eIntervaloMinimoEntreChamadas), ParamsOficial.IntervaloEntreChamadas)
            ParamsOficial.NoticiasCategoria = CfgGlobal.GetConfigValue(EnumConfigKeys.eNewsCategoria)

            ' Sizes and colours are stored as raw strings with no parsing. Each size comes from
            ' the key that matches the panel type already loaded, so with TipoPainel "1" the
            ' current-call size is read from "FontSizeChamadaAtualPac"'s counterpart
            ' "FontSizeChamadaAtualSenha".
            ParamsOficial.FontSizeChamadaAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeChamadaAtual)
            ParamsOficial.FontColorChamadaAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorChamadaAtual)
            ParamsOficial.FontSizeGuicheAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeGuicheAtual)
            ParamsOficial.FontColorGuicheAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorGuicheAtual)

            ParamsOficial.FontSizeHoraChamadaAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeHoraChamadaAtual)
            ParamsOficial.FontColorHoraChamadaAtual = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorHoraChamadaAtual)

            ParamsOficial.FontSizeChamadaAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeChamadaAnterior)
            ParamsOficial.FontColorChamadaAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorChamadaAnterior)
            ParamsOficial.FontSizeGuicheAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeGuicheAnterior)
            ParamsOficial.FontColorGuicheAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorGuicheAnterior)

            ParamsOficial.FontSizeHoraChamadaAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeHoraChamadaAnterior)
            ParamsOficial.FontColorHoraChamadaAnterior = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorHoraChamadaAnterior)

            ParamsOficial.FontSizeTituloNews = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeTituloNews)
            ParamsOficial.FontColorTituloNews = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorTituloNews)
            ParamsOficial.FontSizeTextoNews = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontSizeTextoNews)
            ParamsOficial.FontColorTextoNews = CfgGlobal.GetConfigValue(EnumConfigKeys.eFontColorTextoNews)
        Catch ex As Exception
            MsgBox("Erro ao iniciar as variáveis globais de configuração:" & vbNewLine & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Turns an enum member into its appSettings key name. A value outside the enum matches no Case
    ''' and the function returns Nothing. The font-size cases read ParamsOficial.TipoPainel, so
    ''' ParamsOficial must already exist when any of them is asked for.
    ''' </summary>
    Private Shared Function getKeyNameString(key As EnumConfigKeys) As String
        Select Case key
            Case EnumConfigKeys.eNomeEstacao
                Return cNOME_ESTACAO
            Case EnumConfigKeys.eDiretorioDoctors
                Return cDIRETORIO_DOCTORS
            Case EnumConfigKeys.eDiretorioTemplates
                Return cDIRETORIO_TEMPLATES
            Case EnumConfigKeys.eTemplateHTMEmUso
                Return cTEMPLATE_HTML_EM_USO
            Case EnumConfigKeys.eTemplateMaxSlots
                Return cTEMPLATE_MAX_SLOTS
            Case EnumConfigKeys.eCaminhoLogo
                Return cCAMINHO_LOGO
            Case EnumConfigKeys.eBackgroundImagemPainel
                Return cBACKGROUND_IMAGEM_PAINEL
            Case EnumConfigKeys.eResolucaoTV
                Return cRESOLUCAOTV
            Case EnumConfigKeys.eFontSizeDataHora 'data/hora do preview
                Return cFONT_SIZE_DATA_HORA
            Case EnumConfigKeys.eFontColorDataHora 'data/hora do preview
                Return cFONT_COLOR_DATA_HORA
            Case EnumConfigKeys.eFontSizeChamadaAtual
                'Verifica qual tipo de painel está sendo criado e define com que tamanho o nome do paciente/senha será exibido
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_CHAMADA_ATUAL_PAC, cFONT_SIZE_CHAMADA_ATUAL_SENHA)
            Case EnumConfigKeys.eFontColorChamadaAtual
                Return cFONT_COLOR_CHAMADA_ATUAL
            Case EnumConfigKeys.eFontSizeGuicheAtual
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_GUICHE_ATUAL_PAC, cFONT_SIZE_GUICHE_ATUAL_SENHA)
            Case EnumConfigKeys.eFontColorGuicheAtual
                Return cFONT_COLOR_GUICHE_ATUAL
            Case EnumConfigKeys.eFontSizeHoraChamadaAtual
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_HORA_CHAMADA_ATUAL_PAC, cFONT_SIZE_HORA_CHAMADA_ATUAL_SENHA)
            Case EnumConfigKeys.eFontColorHoraChamadaAtual
                Return cFONT_COLOR_HORA_CHAMADA_ATUAL
            Case EnumConfigKeys.eFontSizeChamadaAnterior
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_CHAMADA_ANTERIOR_PAC, cFONT_SIZE_CHAMADA_ANTERIOR_SENHA)
            Case EnumConfigKeys.eFontColorChamadaAnterior
                Return cFONT_COLOR_CHAMADA_ANTERIOR
            Case EnumConfigKeys.eFontSizeGuicheAnterior
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_CONSULTORIO_ANTERIOR_PAC, cFONT_SIZE_CONSULTORIO_ANTERIOR_SENHA)
            Case EnumConfigKeys.eFontColorGuicheAnterior
                Return cFONT_COLOR_CONSULTORIO_ANTERIOR
            Case EnumConfigKeys.eFontSizeHoraChamadaAnterior
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_HORA_CHAMADA_ANTERIOR_PAC, cFONT_SIZE_HORA_CHAMADA_ANTERIOR_SENHA)
            Case EnumConfigKeys.eFontColorHoraChamadaAnterior
                Return cFONT_COLOR_HORA_CHAMADA_ANTERIOR
            Case EnumConfigKeys.eFontSizeTituloNews
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_TITULO_NEWS_PAC, cFONT_SIZE_TITULO_NEWS_SENHA)
            Case EnumConfigKeys.eFontColorTituloNews
                Return cFONT_COLOR_TITULO_NEWS
            Case EnumConfigKeys.eFontSizeTextoNews
                Return IIf(ParamsOficial.TipoPainel = EnumTipoPainel.ePainelPaciente, cFONT_SIZE_TEXTO_NEWS_PAC, cFONT_SIZE_TEXTO_NEWS_SENHA)
            Case EnumConfigKeys.eFontColorTextoNews
                Return cFONT_COLOR_TEXTO_NEWS
            Case EnumConfigKeys.eBackgroundColorChamadaAtual
                Return cBACKGROUND_COLOR_CHAMADA_ATUAL
            Case EnumConfigKeys.eBackgroundColorChamadaAnterior
                Return cBACKGROUND_COLOR_CHAMADA_ANTERIOR
            Case EnumConfigKeys.eBackgroundColorPainel
                Return cBACKGROUND_COLOR_PAINEL
            Case EnumConfigKeys.eMargemColorChamadaAtual
                Return cMARGEM_COLOR_CHAMADA_ATUAL
            Case EnumConfigKeys.eMargemColorChamadaAnterior
                Return cMARGEM_COLOR_CHAMADA_ANTERIOR
            Case EnumConfigKeys.eIntervaloAtualizacaoDados
                Return cINTERVALO_ATUALIZACAO_DADOS
            Case EnumConfigKeys.eDiretorioVideos
                Return cDIRETORIO_VIDEOS
            Case EnumConfigKeys.eVideoWindowPosTop
                Return cVIDEO_WINDOW_POS_TOP
            Case EnumConfigKeys.eVideoWindowPosLeft
                Return cVIDEO_WINDOW_POS_LEFT
            Case EnumConfigKeys.eVideoWindowSizeWidth
                Return cVIDEO_WINDOW_SIZE_WIDTH
            Case EnumConfigKeys.eVideoWindowSizeHeight
                Return cVIDEO_WINDOW_SIZE_HEIGHT
            Case EnumConfigKeys.eCarregarLogDeChamadasAoIniciar
                Return cCARREGAR_LOG_DE_CHAMADAS_AO_INICIAR
            Case EnumConfigKeys.eTipoPainel
                Return cTIPO_PAINEL
            Case EnumConfigKeys.eDiretorioSons
                Return cDIRETORIO_SONS
            Case EnumConfigKeys.eSomEmUso
                Return cSOM_EM_USO
            Case EnumConfigKeys.eSomIntervaloEntreRepeticao
                Return cSOM_INTERVALO_ENTRE_REPETICAO
            Case EnumConfigKeys.eSomQtdeToquesPorChamada
                Return cSOM_QTDE_TOQUES_POR_CHAMADA
            Case EnumConfigKeys.eAbreviarNomePaciente
                Return cABREVIAR_NOMES_PACIENTES
            Case EnumConfigKeys.eUtilizaBlocoNoticias
                Return cUTILIZA_BLOCO_NOTICIAS
            Case EnumConfigKeys.eQtdeNoticias
                Return cQTDE_NOTICIAS
            Case EnumConfigKeys.eIntervaloMinimoEntreChamadas
                Return cINTERVALO_ENTRE_CHAMADAS
            Case EnumConfigKeys.eNewsCategoria
                Return cNEWS_CATEGORIA
            Case EnumConfigKeys.eEnderecoTesteInternet
                Return cENDERECO_TESTE_INTERNET
            Case EnumConfigKeys.eEnderecoServicoNoticias
                Return cENDERECO_SERVICO_NOTICIAS
        End Select

    End Function
    ''' <summary>
    ''' Resolves the enum member to its key name and saves the value to the configuration file
    ''' through UpdateConfigValue. The flag is reset first so that the check after the write only
    ''' sees a value set during this call.
    ''' </summary>
    Public Shared Sub SetConfigValue(chave As EnumConfigKeys, valor As String)
        RecriarCSS = False
        UpdateConfigValue(getKeyNameString(chave), valor)
        If RecriarCSS Then
        End If
    End Sub


    ''' <summary>
    ''' Reads TipoPainel as text and compares it exactly. For example, "1" gives ePainelSenhas,
    ''' while "2", " 1", an empty string or a missing key (Nothing) all fall to Case Else and give
    ''' ePainelPaciente.
    ''' </summary>
    Public Shared Function getTipoPainel() As EnumTipoPainel
        Dim valor As String = GetConfigValue(EnumConfigKeys.eTipoPainel)
        Select Case valor
            Case "1"
                Return EnumTipoPainel.ePainelSenhas
            Case Else
                Return EnumTipoPainel.ePainelPaciente
        End Select
    End Function
    ''' <summary>
    ''' Public entry point for reads. It passes the resolved key name to the private String
    ''' overload, which opens the file on every call.
    ''' </summary>
    Public Shared Function GetConfigValue(chave As EnumConfigKeys) As String
        Return GetConfigValue(getKeyNameString(chave))
    End Function

    ''' <summary>
    ''' Builds a preview parameter set from ParamsOficial plus overrides, where each entry in params
    ''' has the form Name=Value. ParamsOficial must have been loaded first, because its fields are
    ''' the source of the copy. Any exception is rethrown wrapped, with the original text as its
    ''' message, and on success the result is always True.
    ''' </summary>
    Public Shared Function SetConfigPreview(params() As String, Optional SalvarConfig As Boolean = False, Optional AnimarPainel As Boolean = False, Optional EmitirSom As Boolean = False) As Boolean
        Try
            Dim config() As String
            CfgGlobal.ParamsPreview = New ParametrosConfig
            ' Copies every instance field, public or not, from ParamsOficial, so values stored
            ' behind properties come across too. The copy is shallow, so any reference-type field
            ' refers to the same object in both ParamsOficial and ParamsPreview.
            For Each campo As Reflection.FieldInfo In GetType(ParametrosConfig).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                campo.SetValue(CfgGlobal.ParamsPreview, campo.GetValue(CfgGlobal.ParamsOficial))
            Next
            'Preenche o objeto de parâmetros com os respectivos valores presentes no array de configuração
            Dim propriedades() As Reflection.PropertyInfo = GetType(ParametrosConfig).GetProperties
            For Each parametro As String In params
                ' Splitting on every '=' means only the text between the first and second '=' is
                ' used as the value. For example, "FontSizeChamadaAtual=48" gives the name
                ' "FontSizeChamadaAtual" and the value "48". An entry with no '=' has no
                ' config(1), and the resulting exception is rethrown by the Catch.
                config = parametro.Split("="c)
                For Each propriedade As Reflection.PropertyInfo In propriedades
                    ' Property names are matched without regard to letter case. An entry whose
                    ' name matches no property is ignored.
                    If propriedade.Name.ToLower = config(0).ToLower Then
                        ' A blank or whitespace-only value keeps the copied ParamsOficial value. A
                        ' non-blank value is assigned as the untrimmed string.
                        If config(1).Trim.Length <> 0 Then
                            propriedade.SetValue(CfgGlobal.ParamsPreview, config(1))
                        End If
                        ' Stops at the first property whose name matches, since a name can match
                        ' only one property.
                        Exit For
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Changes only a key that already exists in the in-memory appSettings section; an unknown key
    ''' is silently ignored, although the file is still saved. Errors are shown in a message box and
    ''' are not passed on, so callers cannot tell whether the write succeeded.
    ''' </summary>
    Private Shared Sub UpdateConfigValue(ByVal theKey As String, ByVal theValue As String)
        Try
            Dim configurationFile As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            If ConfigurationManager.AppSettings.AllKeys.Contains(theKey) Then
                configurationFile.AppSettings.Settings(theKey).Value = theValue
            End If
            ' Modified writes back only the changed settings. GetConfigValue reads them from the
            ' file as saved (RefreshSection does not reload the section under Mono).
            configurationFile.Save(ConfigurationSaveMode.Modified)
            ' Clears the cached appSettings section so that later reads through
            ' ConfigurationManager.AppSettings, such as the key check above, load it from the
            ' saved file.
            ConfigurationManager.RefreshSection("appSettings")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the executable's configuration file on every call instead of using the cached section,
    ''' so values saved by UpdateConfigValue are visible at once. The null-conditional operator
    ''' returns Nothing when the key is absent, instead of throwing.
    ''' </summary>
    Private Shared Function GetConfigValue(ByVal theKey As String) As String
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(theKey)?.Value

    End Function

    ''' <summary>
    ''' Normalises the template identifier before comparing it, so " Template01.HTML " matches
    ''' "template01.html".
    ''' </summary>
    Public Shared Function ResetDefaultValuesByTemplate(idTemplate As String)
        Dim templateMinusc As String = idTemplate.Trim.ToLower
        Select Case templateMinusc
            Case "template01.html"

        End Select
    End Function

    ''' <summary>
    ''' Builds the data folder by appending "\dados" to the DiretorioDoctors setting. For example,
    ''' "C:\App" gives "C:\App\dados", while a value that already ends with a backslash produces a
    ''' double backslash. When the key is missing, VB concatenation treats Nothing as an empty
    ''' string, so the result is just "\dados".
    ''' </summary>
    Public Shared Function GetDiretorioDados() As String
        Dim DirDados As String
        DirDados = GetConfigValue(EnumConfigKeys.eDiretorioDoctors)
        DirDados = DirDados & "\dados"
        Return DirDados
    End Function

End Class
