Imports CefSharp

Public Class utilNews

    ''' <summary>
    ''' Key handed to the NewsAPI client in NAOFUNCIONA_getGoogleNewsApi_NAOFUNCIONA;
    ''' getLastNewsFromAPI builds its own query string and does not read this constant.
    ''' </summary>
    Private Const cNewsApiKey As String = "YOUR_NEWSAPI_KEY"

    Private Const cDefaultNews1 As String = "<div class='col-xs-12 col-sm-6'>" & "<div class='NewsLimitadorInterno NewsBlock1'>" & "<img class='img img-responsive NewsImage' src='[@LinkImage01]' />" & "<div class='NewsOverlay NewsBlocoEsquerda'>" & "<div class='NewsSource'>[@Fonte01]</div>" & "<h2 class='NewsTitulo'>[@TituloNews01]</h2>" & "<h3 class='NewsDescription'>[@DescricaoNews01]</h3>" & "</div>" & "</div>" & "</div>"

    Private Const cDefaultNews2 As String = "<div class='col-xs-12 col-sm-6'>" & "<div class='NewsLimitadorInterno NewsBlock2'>" & "<img class='img img-responsive NewsImage' src='[@LinkImage02]' />" & "<div class='NewsOverlay NewsBlocoEsquerda'>" & "<div class='NewsSource'>[@Fonte02]</div>" & "<h2 class='NewsTitulo'>[@TituloNews02]</h2>" & "<h3 class='NewsDescription'>[@DescricaoNews02]</h3>" & "</div>" & "</div>" & "</div>"

    ''' <summary>
    ''' Image path substituted whenever a news item has no image or only whitespace in its image
    ''' field.
    ''' </summary>
    Private Shared blankImage As String = CfgGlobal.ParamsOficial.DiretorioTemplates & "\assets\images\blank.png"
    ''' <summary>
    ''' INI file with one section per clinic news ID, read for the keys Paineis, Ativada,
    ''' DtEncerrar, Titulo, Texto, DtCriacao, Fixar, OrigemImagem and Imagem.
    ''' </summary>
    Private Shared PathPaineisNewsINI As String = CfgGlobal.ParamsOficial.DiretorioDoctors & "\DADOS\PaineisNoticias.INI"

    Private Shared listaNews As NewsAPI.Models.ArticlesResult
    ''' <summary>
    ''' Restored into listaNoticias when an API refresh yields fewer than two usable articles or
    ''' throws during filtering.
    ''' </summary>
    Private Shared listaNoticiasBackup As New List(Of ClasseNoticiasClinica)
    ''' <summary>
    ''' Rotating list of items to display, replaced wholesale by FiltrarNews or setNewsErrorConexao;
    ''' non-fixed clinic items are inserted into it at index 1.
    ''' </summary>
    Public Shared listaNoticias As New List(Of ClasseNoticiasClinica)
    ''' <summary>
    ''' Clinic items marked Fixar, rebuilt on every getNewsClinicaFromINI call and preferred for
    ''' slot 1.
    ''' </summary>
    Public Shared listaNoticiasFixas As New List(Of ClasseNoticiasClinica)

    ''' <summary>
    ''' Rebuilt on each FiltrarNews call; its values, in insertion order, become the new rotating
    ''' list.
    ''' </summary>
    Private Shared dicNews As Dictionary(Of String, ClasseNoticiasClinica)

    ''' <summary>
    ''' Cursors are incremented before reading, so on a fresh list the first item served is index 1
    ''' and index 0 comes last in the first cycle; they are not reset when a list is replaced, and
    ''' the wrap check below copes with a shorter list.
    ''' </summary>
    Private Shared LastIndexShowed As Integer
    Private Shared LastIndexFixedShowed As Integer

    Public Shared blocoHTMLNewsAtual1 As String
    Public Shared blocoHTMLNewsAtual2 As String

    ''' <summary>
    ''' The two most recently served items: after each fetch PenultimaNewsGerada holds the newest
    ''' and UltimaNewsGerada the one served before it, which lets a redraw without rotation put the
    ''' same pair back in slots 1 and 2.
    ''' </summary>
    Public Shared UltimaNewsGerada As ClasseNoticiasClinica
    Public Shared PenultimaNewsGerada As ClasseNoticiasClinica

    ''' <summary>
    ''' With ObterFixa True it rotates through the fixed list, falling back to the rotating list
    ''' when there are no fixed items; it returns Nothing only when the rotating list is empty too.
    ''' </summary>
    Private Shared Function getProximaNoticia(Optional ObterFixa As Boolean = False) As ClasseNoticiasClinica
        If ObterFixa = False Then
            If listaNoticias IsNot Nothing AndAlso listaNoticias.Count > 0 Then
                ' Wrap example with 3 items: cursor 0 gives index 1, then 2, then 3 exceeds the
                ' last index 2 and resets to 0.
                LastIndexShowed = LastIndexShowed + 1
                If listaNoticias.Count - 1 < LastIndexShowed Then
                    LastIndexShowed = 0
                End If
                Dim Retorno As ClasseNoticiasClinica = listaNoticias(LastIndexShowed)
                ' Shift the pair of last-served items so a later non-rotating redraw can repeat
                ' them in order.
                If PenultimaNewsGerada IsNot Nothing Then
                    UltimaNewsGerada = PenultimaNewsGerada
                    PenultimaNewsGerada = Retorno
                Else
                    PenultimaNewsGerada = Retorno
                End If

                Return Retorno
            Else
                Return Nothing
            End If
        Else

            If listaNoticiasFixas IsNot Nothing AndAlso listaNoticiasFixas.Count > 0 Then
                LastIndexFixedShowed = LastIndexFixedShowed + 1
                If listaNoticiasFixas.Count - 1 < LastIndexFixedShowed Then
                    LastIndexFixedShowed = 0
                End If
                Dim Retorno As ClasseNoticiasClinica = listaNoticiasFixas(LastIndexFixedShowed)
                If PenultimaNewsGerada IsNot Nothing Then
                    UltimaNewsGerada = PenultimaNewsGerada
                    PenultimaNewsGerada = Retorno
                Else
                    PenultimaNewsGerada = Retorno
                End If

                Return Retorno
            Else
                ' No fixed items, so serve the next rotating item instead; this still updates the
                ' last-served pair.
                Return getProximaNoticia()
            End If

        End If
    End Function

    ''' <summary>
    ''' Fills slots 1 to qtMontar of textoHtml in one pass, advancing the cursors once per slot when
    ''' TrocarNoticia is True.
    ''' </summary>
    Public Shared Sub setNoticiaReplaceHTMLEx(ByRef textoHtml As String, qtMontar As Integer, Optional TrocarNoticia As Boolean = True)

        Dim slot As Integer = 1
        Dim minhaNoticia As ClasseNoticiasClinica = Nothing

        For i As Integer = slot To qtMontar
            If TrocarNoticia Then
                ' Slots after the first draw from the fixed list only when it has more than one
                ' item, so a single fixed item is not repeated. For example, with one fixed item F
                ' and qtMontar 2, slot 1 shows F and slot 2 shows the next rotating item.
                If i > 1 Then
                    If listaNoticiasFixas.Count > 1 Then
                        minhaNoticia = getProximaNoticia(True)
                    Else
                        minhaNoticia = getProximaNoticia(False)
                    End If
                Else
                    minhaNoticia = getProximaNoticia(True)
                End If
            Else
                ' Without rotation, slots 1 and 2 reuse the last-served pair, while higher slots
                ' still advance the fixed cursor.
                If i = 1 Then
                    minhaNoticia = UltimaNewsGerada
                ElseIf i = 2 Then
                    minhaNoticia = PenultimaNewsGerada
                Else
                    minhaNoticia = getProximaNoticia(True)
                End If
            End If

            ' When no item is available, the placeholders for that slot are left in the HTML
            ' unchanged.
            If minhaNoticia IsNot Nothing Then
                Dim linkImagem As String = If(minhaNoticia.Imagem IsNot Nothing AndAlso minhaNoticia.Imagem.Trim.Length > 0, minhaNoticia.Imagem, blankImage)

                Dim fonteTexto As String = If(minhaNoticia.Fonte IsNot Nothing, minhaNoticia.Fonte, "")
                Dim tituloTexto As String = If(minhaNoticia.Titulo IsNot Nothing, minhaNoticia.Titulo, "")
                Dim descricaoTexto As String = If(minhaNoticia.Texto IsNot Nothing, minhaNoticia.Texto, "")

                ' The image path is HTML-encoded for the attribute, while the text fields go
                ' through utilArquivos.getInternationalCharsEncoded before replacing their
                ' placeholders.
                textoHtml = textoHtml.Replace("[@LinkImage0" & i.ToString() & "]", System.Net.WebUtility.HtmlEncode(linkImagem))
                textoHtml = textoHtml.Replace("[@Fonte0" & i.ToString() & "]", utilArquivos.getInternationalCharsEncoded(fonteTexto))
                textoHtml = textoHtml.Replace("[@TituloNews0" & i.ToString() & "]", utilArquivos.getInternationalCharsEncoded(tituloTexto))
                textoHtml = textoHtml.Replace("[@DescricaoNews0" & i.ToString() & "]", utilArquivos.getInternationalCharsEncoded(descricaoTexto))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Single-slot version of setNoticiaReplaceHTMLEx with the same choice rule: slot 1, or any
    ''' slot when more than one fixed item exists, asks for a fixed item.
    ''' </summary>
    Public Shared Sub setNoticiaReplaceHTML(ByRef textoHtml As String, slot As Integer, Optional TrocarNoticia As Boolean = True)

        Dim minhaNoticia As ClasseNoticiasClinica = Nothing
        If TrocarNoticia Then
            minhaNoticia = getProximaNoticia(slot = 1 OrElse listaNoticiasFixas.Count > 1)
        Else
            ' Without rotation only slots 1 and 2 have a remembered item; any other slot gets
            ' Nothing and stays unfilled.
            If slot = 1 Then
                minhaNoticia = UltimaNewsGerada
            ElseIf slot = 2 Then
                minhaNoticia = PenultimaNewsGerada
            End If
        End If

        If minhaNoticia IsNot Nothing Then
            Dim linkImagem As String = If(minhaNoticia.Imagem IsNot Nothing AndAlso minhaNoticia.Imagem.Trim.Length > 0, minhaNoticia.Imagem, blankImage)

            Dim fonteTexto As String = If(minhaNoticia.Fonte IsNot Nothing, minhaNoticia.Fonte, "")
            Dim tituloTexto As String = If(minhaNoticia.Titulo IsNot Nothing, minhaNoticia.Titulo, "")
            Dim descricaoTexto As String = If(minhaNoticia.Texto IsNot Nothing, minhaNoticia.Texto, "")

            textoHtml = textoHtml.Replace("[@LinkImage0" & slot.ToString() & "]", System.Net.WebUtility.HtmlEncode(linkImagem))
            textoHtml = textoHtml.Replace("[@Fonte0" & slot.ToString() & "]", utilArquivos.getInternationalCharsEncoded(fonteTexto))
            textoHtml = textoHtml.Replace("[@TituloNews0" & slot.ToString() & "]", utilArquivos.getInternationalCharsEncoded(tituloTexto))
            textoHtml = textoHtml.Replace("[@DescricaoNews0" & slot.ToString() & "]", utilArquivos.getInternationalCharsEncoded(descricaoTexto))
        End If

    End Sub

    ''' <summary>
    ''' The two-argument If uses the configured service address unless it is Nothing, then appends
    ''' the Brazil top-headlines path and key.
    ''' </summary>
    Public Shared Function getLastNewsFromAPI() As Boolean
        Dim Uri As String = If(CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eEnderecoServicoNoticias), "https://newsapi.org") & "/v2/top-headlines?country=br&apiKey=YOUR_NEWSAPI_KEY"

        Try

            Dim json As String
            Dim wc As New ClasseNewsDownloader()
            wc.Encoding = System.Text.Encoding.UTF8
            ' The body is decoded as UTF-8 and deserialized into the NewsAPI result model before
            ' any filtering.
            json = wc.DownloadString(Uri)
            listaNews = Newtonsoft.Json.JsonConvert.DeserializeObject(Of NewsAPI.Models.ArticlesResult)(json)
            ' Only a response with at least one article reaches filtering; an empty one replaces
            ' the display list with two placeholder messages and returns False.
            If listaNews IsNot Nothing AndAlso listaNews.Articles IsNot Nothing AndAlso listaNews.Articles.Count > 0 Then
                Return FiltrarNews(listaNews)
            Else
                setNewsErrorConexao("Aguardando por notícias", "Tentando novamente em instantes.")
                setNewsErrorConexao("Aguardando por notícias", "Tentando novamente em instantes.")
            End If

        Catch ex As Exception
            ' Any download or parse failure shows its message as the placeholder description and
            ' reports False.
            setNewsErrorConexao("Tentando obter as últimas notícias", ex.Message)
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Keeps only articles that have an image URL, a title and a description and whose source is
    ''' not excluded by FonteNaListaNegra, trims each description, and publishes the result as
    ''' listaNoticias.
    ''' </summary>
    Private Shared Function FiltrarNews(lista As NewsAPI.Models.ArticlesResult) As Boolean

        Try

            dicNews = New Dictionary(Of String, ClasseNoticiasClinica)

            ' Default source label; it is overwritten by each non-blank source name and carried
            ' forward to later articles that have neither source name nor author.
            Dim Fonte As String = "Última Hora"
            Dim index As Integer = 1

            If lista IsNot Nothing AndAlso lista.Articles IsNot Nothing Then
                For Each obj As NewsAPI.Models.Article In lista.Articles
                    If obj.UrlToImage IsNot Nothing AndAlso obj.UrlToImage.Trim.Length > 0 Then
                        If obj.Title IsNot Nothing AndAlso obj.Title.Trim.Length > 0 AndAlso obj.Description IsNot Nothing AndAlso obj.Description.Trim.Length > 0 Then

                            If obj.Source IsNot Nothing Then
                                If obj.Source.Name IsNot Nothing Then
                                    If obj.Source.Name.Trim.Length > 0 Then
                                        ' A non-blank source name takes precedence over the
                                        ' article's own author field.
                                        obj.Author = obj.Source.Name
                                        Fonte = obj.Source.Name.Trim
                                    End If
                                End If
                            End If

                            If obj.Author Is Nothing OrElse obj.Author.Trim.Length = 0 Then
                                obj.Author = Fonte
                            End If

                            ' Author is never Nothing here because of the fallback just above,
                            ' which FonteNaListaNegra relies on when it calls Trim.
                            If Not FonteNaListaNegra(obj.Author) Then
                                ' Key combines the running index with the image URL, with
                                ' underscores turned into hyphens.
                                Dim KeyDic As String = index.ToString & "_" & obj.UrlToImage.Replace("_", "-")
                                If Not dicNews.ContainsKey(KeyDic) Then
                                    ' Shortens the description to at most two sentences split on
                                    ' ". ". For example, "A. B. C" becomes "A. B." and "A. B"
                                    ' stays "A. B".
                                    Dim newDesc() As String = obj.Description.Split(New String() {". "}, StringSplitOptions.None)

                                    obj.Description = newDesc(0)
                                    If newDesc.Count > 1 Then obj.Description &= ". " & newDesc(1) & If(newDesc.Count > 2, ".", "")

                                    dicNews.Add(KeyDic, ConverteArticleToClasseNoticiaClinica(obj))
                                    index += 1
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' At least two items are required, matching the two-slot layout; otherwise the backup
            ' list is used, or placeholders when there is none. True is returned in every
            ' non-exception case.
            If dicNews IsNot Nothing AndAlso dicNews.Count >= 2 Then
                listaNoticias = dicNews.Values.ToList
            Else
                If listaNoticiasBackup IsNot Nothing AndAlso listaNoticiasBackup.Count > 0 Then
                    listaNoticias = listaNoticiasBackup
                Else
                    setNewsErrorConexao("Tentando obter as últimas notícias")
                End If
            End If

            Return True

        Catch ex As Exception
            If listaNoticiasBackup IsNot Nothing AndAlso listaNoticiasBackup.Count > 0 Then
                listaNoticias = listaNoticiasBackup
            Else
                setNewsErrorConexao("Tentando obter as últimas notícias", ex.Message)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Maps an API article to the display model as a non-fixed, non-clinic item that is active for
    ''' one year from now; a Nothing article yields an item with default fields.
    ''' </summary>
    Private Shared Function ConverteArticleToClasseNoticiaClinica(artigo As NewsAPI.Models.Article) As ClasseNoticiasClinica
        Dim Noticia As New ClasseNoticiasClinica

        If artigo IsNot Nothing Then

            With Noticia
                .Ativada = True
                .DtCriacao = Now.ToString("yyyyMMdd")

                .DtEncerrar = Now.AddYears(1)

                .Fixar = "false"
                .IsFromClinica = False
                .IDNoticia = ""
                .OrigemImagem = 2
                .Fonte = artigo.Author
                .Imagem = artigo.UrlToImage
                .Titulo = artigo.Title
                .Texto = artigo.Description

            End With

        End If

        Return Noticia

    End Function

    ''' <summary>
    ''' Normalizes the name to lowercase with no spaces and matches substrings, so spacing or case
    ''' variants of an excluded source are caught; a True result drops the article.
    ''' </summary>
    Private Shared Function FonteNaListaNegra(nomefonte As String) As Boolean
        Dim fonteTrim As String = nomefonte.Trim.ToLower.Replace(" ", "")

        If fonteTrim.Contains("pernambuco") _
            OrElse fonteTrim.Contains("estadodeminas") _
            OrElse fonteTrim.Contains("paraibaonline") _
            OrElse fonteTrim.Contains("cartacapital") _
            OrElse fonteTrim.Contains("redebrasilatual") _
            OrElse fonteTrim.Contains("agenciapublica") _
            OrElse fonteTrim.Contains("viomundo") _
            OrElse fonteTrim.Contains("catracalivre") _
            OrElse fonteTrim.Contains("brasil247") Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds a display item from the given title, text and source only.
    ''' </summary>
    Public Shared Function CreateNews(Optional Titulo As String = "", Optional Descricao As String = "", Optional Autor As String = "", Optional CaminhoImagem As String = "") As ClasseNoticiasClinica

        Dim tNew As New ClasseNoticiasClinica With {.Titulo = Titulo, .Texto = Descricao, .Fonte = Autor}
        If CaminhoImagem = "" Then
            CaminhoImagem = "\assets\images\blank.png"
        End If

        Return tNew

    End Function

    ''' <summary>
    ''' Replaces the rotating list with two identical message items and sets both last-served
    ''' references to them, so either render mode shows the message in both slots.
    ''' </summary>
    Public Shared Sub setNewsErrorConexao(Optional TituloErro As String = "", Optional Descricao As String = "")
        listaNoticias = New List(Of ClasseNoticiasClinica)
        If TituloErro = "" Then TituloErro = "Sem conexao com internet"
        If Descricao = "" Then Descricao = " "

        Dim first As ClasseNoticiasClinica = CreateNews(TituloErro, Descricao)
        listaNoticias.Add(first)

        Dim second As ClasseNoticiasClinica = CreateNews(TituloErro, Descricao)
        listaNoticias.Add(second)

        UltimaNewsGerada = first
        PenultimaNewsGerada = second

    End Sub

    ''' <summary>
    ''' Must run after the API list is loaded, because FiltrarNews replaces listaNoticias and would
    ''' discard clinic items inserted here. The method returns False and leaves the fixed list empty
    ''' when this station has no active items.
    ''' </summary>
    Public Shared Function getNewsClinicaFromINI() As Boolean

        listaNoticiasFixas = New List(Of ClasseNoticiasClinica)
        Dim listaID As List(Of String) = getNewsIDPorPainel(CfgGlobal.ParamsOficial.NomeEstacao)
        Dim listaNovasNews As List(Of ClasseNoticiasClinica) = FiltraNoticiasClinicaValidas(listaID)
        If listaNovasNews Is Nothing OrElse listaNovasNews.Count = 0 Then Return False

        If listaNovasNews IsNot Nothing AndAlso listaNovasNews.Count > 0 Then
            For Each obj As ClasseNoticiasClinica In listaNovasNews
                ' Each item goes either to the fixed list or into the rotating list at position 1.
                ' Because FiltraNoticiasClinicaValidas reverses the ID order, INI order A, B, C
                ' ends up as X, A, B, C after the existing first item X.
                If obj.Fixar = True Then
                    listaNoticiasFixas.Add(obj)
                Else
                    If listaNoticias IsNot Nothing Then
                        If listaNoticias.Count >= 1 Then
                            listaNoticias.Insert(1, obj)
                        Else
                            listaNoticias.Add(obj)
                        End If
                    End If
                End If
            Next
        End If

        Return True

    End Function

#Region "Noticia da Clínica"

    ''' <summary>
    ''' Treats any line containing both brackets as a section header. With an IDPainel, a section is
    ''' kept only when its Paineis value contains that ID as a whole word, so "P1" matches "P1,P2"
    ''' but not "P10". An empty IDPainel keeps every section.
    ''' </summary>
    Private Shared Function getNewsIDPorPainel(Optional IDPainel As String = "") As List(Of String)
        Try

            Dim novaLista As New List(Of String)

            Dim textoIniFim As String = ""
            Dim textoPaineisLista As String = ""
            Dim bFiltrarPorPainel As Boolean = If(IDPainel = "", False, True)

            ' A missing file yields an empty list rather than an error.
            If Not IO.File.Exists(PathPaineisNewsINI) Then Return novaLista

            For Each s In IO.File.ReadLines(PathPaineisNewsINI)
                If s.Contains("[") AndAlso s.Contains("]") Then

                    textoIniFim = s.Replace("[", "").Replace("]", "")
                    If bFiltrarPorPainel = False Then
                        novaLista.Add(textoIniFim)
                    Else
                        textoPaineisLista = ZenleTro.UIni.INIRead(PathPaineisNewsINI, textoIniFim, "Paineis")

                        If System.Text.RegularExpressions.Regex.IsMatch(textoPaineisLista, "(?<!\w)" & System.Text.RegularExpressions.Regex.Escape(IDPainel) & "(?!\w)") Then
                            novaLista.Add(textoIniFim)
                        End If

                    End If
                End If
            Next

            Return novaLista

        Catch ex As Exception
            ' Read or parse failures are printed to debug output and treated as no sections.
            Debug.Print(ex.ToString)
            Return New List(Of String)
        End Try

    End Function

    ''' <summary>
    ''' Walks the IDs from last to first and keeps only items that are active and not past their end
    ''' date; an exception returns whatever was collected so far.
    ''' </summary>
    Private Shared Function FiltraNoticiasClinicaValidas(ListIDs As List(Of String)) As List(Of ClasseNoticiasClinica)
        Dim novaLista As New List(Of ClasseNoticiasClinica)
        Try
            For index As Integer = ListIDs.Count - 1 To 0 Step -1
                Dim nNewsClinica As ClasseNoticiasClinica = getObjNoticiaClinicaByID(ListIDs(index))
                If nNewsClinica IsNot Nothing AndAlso nNewsClinica.Ativada Then
                    novaLista.Add(nNewsClinica)
                End If
            Next
            Return novaLista
        Catch ex As Exception
            Return novaLista
        End Try

    End Function

    Public Shared Function getObjNoticiaClinicaByID(id As String) As ClasseNoticiasClinica

        ' Any value other than "false", in any case, including a missing key, counts as active.
        Dim sAtivo As String = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "Ativada"))
        Dim bAtivo As Boolean = If(sAtivo.ToLower = "false", False, True)
        Dim sDataLimite As String = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "DtEncerrar"))
        Dim dtDataLimite As Date

        ' Without an end date the item is treated as valid for one more year.
        If sDataLimite = "" Then
            sDataLimite = Now.AddYears(1).ToString("yyyyMMdd")
            dtDataLimite = Now.AddYears(1)
        Else
            ' Appending " 23:59" keeps the item active through the whole end day. If parsing
            ' fails, the active flag is left as read and the date keeps its default value.
            If utilGeral.getDateTimeParseFromString(sDataLimite & " 23:59", dtDataLimite) Then
                If Now > dtDataLimite Then
                    bAtivo = False
                End If
            End If
        End If

        Dim novaClasseNews As New ClasseNoticiasClinica
        With novaClasseNews

            .IsFromClinica = True
            .IDNoticia = id
            .Ativada = bAtivo
            .DtEncerrar = dtDataLimite
            .Fonte = "Clínica"
            .Titulo = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "Titulo")) '$
            .Texto = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "Texto")) '$
            .DtCriacao = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "DtCriacao")) '$
            Dim sFixar As String = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "Fixar")) '#
            ' Only "true", in any case, marks the item as fixed; anything else, including a
            ' missing key, is False.
            .Fixar = If(sFixar.ToLower = "true", True, False)
            Dim sOrigemImagem As String = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "OrigemImagem")) '#
            Dim sImagem As String = Trim(ZenleTro.UIni.INIRead(PathPaineisNewsINI, id, "Imagem")) '$

            ' OrigemImagem "0" uses the clinic logo, "1" uses the Imagem value as a full path, and
            ' "2" uses a file under the templates images folder; any other value leaves Imagem
            ' unset, so the renderers show blankImage.
            Select Case sOrigemImagem
                Case "0"
                    .Imagem = CfgGlobal.ParamsOficial.CaminhoLogo
                Case "1"
                    .Imagem = sImagem
                Case "2"
                    .Imagem = CfgGlobal.ParamsOficial.DiretorioTemplates & "\assets\images\" & sImagem
            End Select

        End With

        Return novaClasseNews

    End Function

    ''' <summary>
    ''' An empty date counts as valid; otherwise the date is converted by
    ''' utilGeral.getDataStringFromInvertida and compared at 23:59 of that day, and a parse failure
    ''' counts as expired.
    ''' </summary>
    Private Shared Function DataLimiteValida(sData As String) As Boolean

        If sData = "" Then Return True
        Dim sDataFinal As String = utilGeral.getDataStringFromInvertida(sData)
        sDataFinal &= " 23:59"

        Dim dtData As Date

        If utilGeral.getDateTimeParseFromString(sDataFinal, dtData) Then
            If Now <= dtData Then
                Return True
            End If
        End If

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Calls NewsAPI through its client library with cNewsApiKey and prints each top headline's
    ''' title, description, image, link and publish date to debug output; it returns nothing to the
    ''' display lists.
    ''' </summary>
    Private Shared Sub NAOFUNCIONA_getGoogleNewsApi_NAOFUNCIONA()
        Dim lNews As New List(Of ClasseNoticiasClinica)
        Dim newsApiClient As New NewsAPI.NewsApiClient(cNewsApiKey)

        Dim articlesResponse As New NewsAPI.Models.ArticlesResult()
        Try

            Dim request As NewsAPI.Models.EverythingRequest = New NewsAPI.Models.EverythingRequest()
            request.Q = "Lula"
            request.SortBy = NewsAPI.Constants.SortBys.Popularity
            request.Language = NewsAPI.Constants.Languages.PT
            request.From = Now

            Dim request2 As NewsAPI.Models.TopHeadlinesRequest = New NewsAPI.Models.TopHeadlinesRequest()
            request2.Country = NewsAPI.Constants.Countries.BR
            request2.Language = NewsAPI.Constants.Languages.PT
            request2.PageSize = 10

            ' Only the top-headlines request is sent; the Everything request built above is not
            ' passed to the client.
            articlesResponse = newsApiClient.GetTopHeadlines(request2)

            If articlesResponse.Status = NewsAPI.Constants.Statuses.Ok Then
                Dim total As Integer = articlesResponse.TotalResults
                For Each item As NewsAPI.Models.Article In articlesResponse.Articles
                    Debug.Print(item.Title)
                    Debug.Print(item.Description)
                    Debug.Print(item.UrlToImage)
                    Debug.Print(item.Url)
                    Debug.Print(If(item.PublishedAt.HasValue, item.PublishedAt.Value.ToString("dd/MM/yyyy"), ""))

                Next
            End If

        Catch ex As Exception
            ' Rethrows as a new Exception whose message is the full text of the original,
            ' including its stack trace.
            Throw New Exception(ex.ToString)
        End Try


    End Sub

End Class
