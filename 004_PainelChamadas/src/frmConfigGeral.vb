' Edits the station settings of a call panel: the system folder, which panel this station is (read
' from paineis.ini), the HTML template, the background image, the logo and the videos folder. When
' the form is shown, stored values are copied into the cfg fields and then pushed into the
' controls. A validation pass then enables or locks controls in dependency order: the Doctors
' folder first, then the panel list and the templates folder, then the template, background and
' logo. The folder buttons rebuild the affected combos and rerun parts of that pass. Saving copies
' the controls back into the cfg fields and writes each one through CfgGlobal.SetConfigValue.
Imports System.ComponentModel
Imports System.IO

Imports System.Collections.ObjectModel

Imports CefSharp

Imports ZenleTro
Imports PribeVio
Imports PribeVio.PribeViosets.datasetGeralTableAdapters

Imports DoctorsOffice.Util.utilGeral
Public Class frmConfigGeral

    Dim ColorOrangeRed As Color = Color.OrangeRed
    Dim ColorRed As Color = Color.Red
    Dim ColorGreen As Color = Color.Green
    Dim ColorBlack As Color = Color.Black

    ''' <summary>
    ''' Preview browser that btRefreshConfig_Click stops and reloads.
    ''' </summary>
    Private WithEvents browserPreview As CefSharp.WinForms.ChromiumWebBrowser
    ''' <summary>
    ''' Holds the result of the validation pass run in the Shown handler; the later pass started
    ''' from btDiretorioDoctors_Click discards its return value, so this keeps the first result.
    ''' </summary>
    Private ConfiguracoesValidas As Boolean = False
    Private settings As CefSharp.CefSettings
    ''' <summary>
    ''' Default template name, the same name MontaComboTemplates selects when ForcarTemplatePadrao
    ''' is True.
    ''' </summary>
    Public TemplateAtual As String

    ''' <summary>
    ''' Full path of paineis.ini, rebuilt from txtDiretorioDoctors by MontaComboNomesPaineis and
    ''' read again by cbxNomePainel_SelectedIndexChanged, so it reflects the folder that was current
    ''' when the panel list was last built.
    ''' </summary>
    Private PaineisINI As String
    Private cfgCopia As New CfgGlobal
    'Variáveis de cfgNNNNNN
    Private cfgTipoPainel As CfgGlobal.EnumTipoPainel
    ''' <summary>
    ''' Staging copies of the stored settings: filled by MontaVariaveisFromConfig, shown by
    ''' MontaPainelFromConfig, refilled from the controls by MontaVariaveisFromTela and written by
    ''' UpdateConfigFromVariaveis.
    ''' </summary>
    Private cfgNomeEstacao As String
    Private cfgDiretorioDoctors As String
    Private cfgDiretorioTemplates As String
    Private cfgDiretorioVideos As String
    Private cfgTemplateEmUso As String
    Private cfgCaminhoLogo As String
    Private cfgBackgroundImagemPainel As String
    ''' <summary>
    ''' cfgResolucaoTV and cfgIntervaloAtualizacao have no control in this form and
    ''' MontaVariaveisFromTela does not touch them, so saving writes back the values loaded from the
    ''' configuration unchanged.
    ''' </summary>
    Private cfgResolucaoTV As String
    Private cfgIntervaloAtualizacao As Integer
    Private contador As Integer = 1
    Public Sub New()
        MyBase.New()

        ' Chamada necessária ao designer.
        InitializeComponent()

        ' Adicione quaisquer inicializações após a chamada InitializeComponent().
        Me.TemplateAtual = "Template01.html"
    End Sub

    ''' <summary>
    ''' Order matters: the fields must be loaded before MontaPainelFromConfig copies them into the
    ''' controls, and the validation pass reads those controls, so it has to run last.
    ''' </summary>
    Private Sub frmConfigGeral_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        MontaVariaveisFromConfig()
        MontaPainelFromConfig()
        ConfiguracoesValidas = AjustaControlesEValidaConfiguracoes()

    End Sub

    ''' <summary>
    ''' Returns True only when the Doctors folder is valid, at least one panel is listed, the
    ''' templates folder is valid and the selected template name contains "template" in any case;
    ''' for example "Template01.html" passes and "painel.html" fails. It first re-enables the
    ''' dependent controls and then locks those whose prerequisite failed, so a locked control comes
    ''' back once its prerequisite is fixed.
    ''' </summary>
    Private Function AjustaControlesEValidaConfiguracoes() As Boolean
        ' Confere se continua travado no local da pasta dos Doctors
        ' Depois, confere se pode habilitar a seleção do local onde estão os Templates, e só depois o que vem na sequência..  
        Dim res As Boolean = False
        txtDiretorioTemplates.Enabled = True
        cbxNomePainel.Enabled = True
        cbxTemplateEmUso.Enabled = True
        cbxImagemFundo.Enabled = True

        btDiretorioDoctors.Enabled = True
        btDiretorioTemplates.Enabled = True
        ' With an invalid Doctors folder the function stops here and returns False, leaving the
        ' panel combo empty and disabled; the templates controls are locked only if the templates
        ' folder is also invalid, so a valid templates folder stays usable.
        If Not ValidaDiretorioDoctors(txtDiretorioDoctors.Text) Then
            lbErroDirSistema.Text = "Caminho inválido"
            lbErroDirSistema.ForeColor = ColorRed
            If Not ValidaDiretorioTemplates(txtDiretorioTemplates.Text) Then
                txtDiretorioTemplates.Text = ""
                lbErroDirTemplates.Text = "Corrija primeiro o local da Pasta Doctors"
                lbErroDirTemplates.Visible = True
                txtDiretorioTemplates.Enabled = False
                btDiretorioTemplates.Enabled = False
                cbxTemplateEmUso.Enabled = False
                cbxImagemFundo.Enabled = False
            End If
            cbxNomePainel.Items.Clear()
            cbxNomePainel.Enabled = False
            lbErroNomePainel.Text = "Corrija primeiro o local da Pasta Doctors"
            Return False
        End If


        res = True
        ' Pasta Doctors validada, agora pode prosseguir na validação ... 
        MontaComboNomesPaineis()

        If cbxNomePainel.Items.Count >= 1 Then
            lbErroNomePainel.Text = "Selecione qual é este painel"
            lbErroNomePainel.ForeColor = Color.Black
            lbErroNomePainel.Visible = True
            cbxNomePainel.Enabled = True
        Else
            lbErroNomePainel.Text = "Painéis não cadastrados! Você deve primeiro cadastrá-los no utilitário de configurações de Painéis no próprio Doctors Office. Não é possível iniciar este Painel até que isso seja configurado."
            lbErroNomePainel.Visible = True
            res = False
        End If

        If Not ValidaDiretorioTemplates(txtDiretorioTemplates.Text) Then
            lbErroDirTemplates.Text = "Diretório inválido"
            lbErroDirTemplates.Visible = True
            res = False
            cbxTemplateEmUso.Enabled = False
            cbxImagemFundo.Enabled = False

        Else
            lbErroDirTemplates.Visible = False
            Dim templateSelecionado As String = cbxTemplateEmUso.SelectedItem

            If templateSelecionado Is Nothing OrElse
                Not templateSelecionado.ToLower.Contains("template") Then
                lbErroTemplateUsar.Text = "Selecione o Template a usar"
                lbErroTemplateUsar.ForeColor = Color.Red
                lbErroTemplateUsar.Visible = True
                res = False
            End If

            ' An empty logo path is filled with the default logo under the templates folder, e.g.
            ' "C:\T" gives "C:\T\assets\images\logodoctors.png"; a non-empty path is loaded only
            ' when the file exists, otherwise the previous picture stays.
            If txtCaminhoLogo.Text = "" Then
                ' Seta a logo padrão
                txtCaminhoLogo.Text = txtDiretorioTemplates.Text + "\assets\images\logodoctors.png"
                MontaLogo(txtCaminhoLogo.Text)
            ElseIf File.Exists(txtCaminhoLogo.Text) Then
                MontaLogo(txtCaminhoLogo.Text)
            End If
        End If


        Return res
    End Function


    Private Sub frmConfigGeral_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub btSairConfig_Click(sender As Object, e As EventArgs) Handles btSairConfig.Click
        Me.Close()
        Me.Dispose()

    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' procedimentos ligados a Diretórios, Arquivos, templates
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub btDiretorioTemplates_Click_1(sender As Object, e As EventArgs) Handles btDiretorioTemplates.Click
        fbd1.Description = "Indique o local da pasta com os Templates"
        fbd1.RootFolder = Environment.SpecialFolder.Desktop
        fbd1.SelectedPath = utilArquivos.getDiretorioAplicacao
        fbd1.ShowNewFolderButton = False

        If (fbd1.ShowDialog = Windows.Forms.DialogResult.OK) Then
            ' The chosen path goes into the text box even when it fails validation; on failure the
            ' template list is emptied and disabled, so no template from the old folder stays
            ' selected.
            txtDiretorioTemplates.Text = fbd1.SelectedPath

            If ValidaDiretorioTemplates(txtDiretorioTemplates.Text) Then
                lbErroDirTemplates.Visible = False
                ' Because AjustaCombosDeTemplates forces the default, picking a folder resets the
                ' template choice to "Template01.html" when that file is there, and to no
                ' selection when it is not.
                AjustaCombosDeTemplates(txtDiretorioTemplates.Text)
            Else
                ' indica erro
                lbErroDirTemplates.Text = "Caminho inválido!"
                lbErroDirTemplates.Visible = True
                cbxTemplateEmUso.Items.Clear()
                cbxTemplateEmUso.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty argument falls back to txtDiretorioTemplates; nothing is rebuilt when the folder
    ''' fails validation, so the combos keep their previous items.
    ''' </summary>
    Private Sub AjustaCombosDeTemplates(DirTemplates As String)
        If DirTemplates = "" Then
            DirTemplates = txtDiretorioTemplates.Text
        End If
        If ValidaDiretorioTemplates(DirTemplates) Then
            MontaComboTemplates(DirTemplates, True)
            MontaComboBackgrounds(DirTemplates)
            lbErroDirTemplates.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Returns Nothing, not an empty array, when the folder does not exist, so callers must test
    ''' the folder or the result before reading Length.
    ''' </summary>
    Private Function getHTMLsFromDir(DirTemplates As String) As FileInfo()
        Dim arquivos() As FileInfo = Nothing
        If System.IO.Directory.Exists(DirTemplates) Then
            ' Busca todos os arquivos com extensão .html
            Dim dir As DirectoryInfo = New System.IO.DirectoryInfo(DirTemplates)
            arquivos = dir.GetFiles("*.html")
        End If
        Return arquivos
    End Function


    ''' <summary>
    ''' Starts from an empty read-only collection so that a missing assets\bgs folder yields Count 0
    ''' instead of Nothing; the search also descends into subfolders of assets\bgs.
    ''' </summary>
    Private Function getBackgroundsFromDir(DirTemplates As String) As ReadOnlyCollection(Of String)
        Dim DirBGS As String = DirTemplates + "\assets\bgs"
        Dim imgs As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New String() {})
        If Directory.Exists(DirBGS) Then
            Dim fis() As FileInfo
            Dim Formatos() As String = {"*.jpg", "*.jpeg", "*.gif", "*.png"}
            imgs = My.Computer.FileSystem.GetFiles(DirBGS, FileIO.SearchOption.SearchAllSubDirectories, "*.jpg", "*.jpeg", "*.gif", "*.png")
        End If
        Return imgs
    End Function

    Private Sub MontaComboBackgrounds(DirTemplates As String)
        Try
            ' Carrega dados de template de background já selecionado anteriormente, se foi uma reedição de configuração
            cfgBackgroundImagemPainel = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eBackgroundImagemPainel)

            If DirTemplates = "" Then
                DirTemplates = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioTemplates)
            End If

            ' Pesquisa SOMENTE se a pasta estiver configurada corretamente
            If ValidaDiretorioTemplates(DirTemplates) Then
                cbxImagemFundo.Items.Clear()
                Dim imagens As ReadOnlyCollection(Of String) = getBackgroundsFromDir(DirTemplates)
                Dim arquivoBG As String = ""

                If imagens.Count > 0 Then
                    For Each img In imagens
                        ' Only the file name is kept, e.g. "C:\T\assets\bgs\dia\fundo.jpg" becomes
                        ' "fundo.jpg"; the subfolder is dropped, so equal names in different
                        ' subfolders show up as separate identical items.
                        Dim aux() As String = img.Split("\"c, Path.DirectorySeparatorChar)
                        arquivoBG = aux(UBound(aux))
                        cbxImagemFundo.Items.Add(arquivoBG)
                    Next
                End If
            End If
            ' Runs even when the folder is invalid; the saved name is selected when it is one of
            ' the listed items.
            cbxImagemFundo.SelectedItem = cfgBackgroundImagemPainel
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MontaComboNomesPaineis()

        cbxNomePainel.Items.Clear()
        ' Built from the text box, not from cfgDiretorioDoctors, so it follows the folder
        ' currently shown.
        PaineisINI = txtDiretorioDoctors.Text + "\DADOS\paineis.ini"
        Dim PainelCodigo As String = ""
        Dim PainelDescricao As String = ""
        Dim PainelTipo As String = ""

        ' A missing paineis.ini leaves the combo empty and shows the error label.
        If File.Exists(PaineisINI) Then

            Dim conteudoini As String = UIni.INIRead(PaineisINI).Trim

            If conteudoini.Length > 0 Then
                ' Varre todas as linhas do arquivo
                Dim linhas() As String = conteudoini.Split(Chr(0))

                For Each linha In linhas
                    If Not linha.ToLower.Contains("configuracoes") AndAlso linha.ToLower.Trim <> "" Then
                        PainelCodigo = linha
                        ' Semicolons in the description and type become commas because ";"
                        ' separates the fields of the combo item, and
                        ' cbxNomePainel_SelectedIndexChanged splits on it.
                        PainelDescricao = UIni.INIRead(PaineisINI, linha, "Descricao", "").Trim.Replace(";", ",")
                        PainelTipo = UIni.INIRead(PaineisINI, linha, "Tipo", "").Trim.Replace(";", ",")
                        If PainelDescricao = "" Then
                            PainelDescricao = "sem descricao"
                        End If
                        ' Item format is code ; [type] ; [description], e.g. section "P1" with
                        ' Tipo "paciente" and no Descricao gives "P1 ; [paciente] ; [sem
                        ' descricao]".
                        PainelCodigo = PainelCodigo & " ; [" & PainelTipo & "] ; [" & PainelDescricao & "]"

                        cbxNomePainel.Items.Add(PainelCodigo)
                    End If
                Next
            End If
            If cbxNomePainel.Items.Count = 0 Then
                ' Erro: Painéis não configurados!
                lbErroNomePainel.Visible = True
            Else
                lbErroNomePainel.Visible = False
            End If
        Else
            lbErroNomePainel.Visible = True
        End If

        ' Reselects the saved station; setting SelectedIndex raises
        ' cbxNomePainel_SelectedIndexChanged, which rewrites txtNomeEstacao and may change
        ' cbxTipoPainel from the INI type.
        If txtNomeEstacao.Text.Length > 0 Then
            Dim NomeProcurado As String = txtNomeEstacao.Text.Trim
            Dim nodecbx As Object

            For i = 0 To cbxNomePainel.Items.Count - 1
                nodecbx = cbxNomePainel.Items(i)

                ' The code field before the first ";" must equal the saved name, so a saved "P1"
                ' selects "P1 ; ..." and never "P10 ; ...".
                If CStr(nodecbx).Split(";"c)(0).Trim = NomeProcurado Then
                    cbxNomePainel.SelectedIndex = i
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub MontaComboTemplates(DirTemplates As String, Optional ForcarTemplatePadrao As Boolean = False)
        ' Carrega dados de template já selecionado anteriormente, se foi uma reedição de configuração
        cfgTemplateEmUso = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eTemplateHTMEmUso)
        Dim atual As String = cbxTemplateEmUso.SelectedItem

        If System.IO.Directory.Exists(DirTemplates) Then
            cbxTemplateEmUso.Items.Clear()
            Dim dir As DirectoryInfo = New System.IO.DirectoryInfo(DirTemplates)
            Dim arquivos() As FileInfo = getHTMLsFromDir(DirTemplates)

            Dim arquivo As String = ""

            ' Lista os arquivos .html encontrados no combo de templates ...
            If arquivos.Length > 0 Then
                For Each f As FileInfo In arquivos
                    arquivo = f.Name
                    cbxTemplateEmUso.Items.Add(arquivo)
                Next
            End If
        End If

        If cbxTemplateEmUso.Items.Count > 0 Then
            ' True forces "Template01.html" (after a folder pick) and False restores the saved
            ' name (at load). When the folder exists the list was just cleared, so nothing stays
            ' selected if that name is not among its files.
            cbxTemplateEmUso.SelectedItem = IIf(ForcarTemplatePadrao, "Template01.html", cfgTemplateEmUso)
        End If

    End Sub


    Private Sub btDiretorioDoctors_Click(sender As Object, e As EventArgs) Handles btDiretorioDoctors.Click
        fbd1.Description = "Indique o caminho até a pasta do Doctors Office"
        fbd1.RootFolder = Environment.SpecialFolder.Desktop
        fbd1.SelectedPath = utilArquivos.getDiretorioAplicacao
        fbd1.ShowNewFolderButton = False

        Dim dirTemplates As String = ""
        Dim dirDoctors As String = utilArquivos.getDiretorioAplicacao

        If fbd1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Aqui pode vir de um computador, ou pasta de rede mapeada
            If ValidaDiretorioDoctors(fbd1.SelectedPath) Then
                txtDiretorioDoctors.Text = fbd1.SelectedPath
                ' The derived folder Doctors\HTML\TemplatesPainel is used only when it validates
                ' and the templates folder already shown does not, so a templates folder chosen
                ' elsewhere is kept.
                dirTemplates = txtDiretorioDoctors.Text & "\HTML\TemplatesPainel"
                If ValidaDiretorioTemplates(dirTemplates) Then
                    ' Prepara caminho para apresentar no combo,e o próprio usuário vai poder corrigir ou alterar
                    If Not ValidaDiretorioTemplates(txtDiretorioTemplates.Text) Then
                        txtDiretorioTemplates.Text = dirTemplates
                        AjustaCombosDeTemplates(txtDiretorioTemplates.Text)
                    End If
                End If

                lbErroDirSistema.Visible = False
                ' Reruns the whole validation pass so the panel list is rebuilt from the new
                ' folder and the dependent controls are unlocked.
                AjustaControlesEValidaConfiguracoes()
            Else
                lbErroDirSistema.Text = "Caminho inválido"
                lbErroDirSistema.Visible = True
                cbxNomePainel.Enabled = False
            End If
        End If
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' procedimentos ligados à apresentação ghraficao de Logo
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub btCaminhoLogo_Click(sender As Object, e As EventArgs) Handles btCaminhoLogo.Click
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.Title = "Selecionar arquivo de Logomarca"

        If ValidaDiretorioTemplates(txtDiretorioTemplates.Text) Then
            ' Opens in the images subfolder of the templates folder when that folder validates,
            ' otherwise in the application folder.
            OpenFileDialog1.InitialDirectory = txtDiretorioTemplates.Text & "\images"
        Else
            OpenFileDialog1.InitialDirectory = utilArquivos.getDiretorioAplicacao()
        End If

        OpenFileDialog1.Filter = "Imagens (*.jpg;*.jpeg;*.gif;*.png)|*.jpg;*.jpeg;*.gif;*.png"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.ReadOnlyChecked = True

        Dim res As DialogResult = OpenFileDialog1.ShowDialog
        If res = Windows.Forms.DialogResult.OK Then
            Dim arquivo As String = OpenFileDialog1.FileNames(0)

            If arquivo.Length = 0 Then
                Exit Sub
            End If

            Dim extensao As String = System.IO.Path.GetExtension(arquivo)
            ' A file whose extension does not contain jpg, jpeg, gif or png, in any case, is
            ' ignored without a message and the current logo stays.
            If Not (extensao.ToLower.Contains("jpg") Or extensao.ToLower.Contains("jpeg") Or extensao.ToLower.Contains("gif") Or extensao.ToLower.Contains("png")) Then
                Exit Sub
            End If

            txtCaminhoLogo.Text = arquivo
            MontaLogo(arquivo)
        End If
    End Sub

    ''' <summary>
    ''' Loads the image into pictureLogo and disposes the image it replaces only after the swap, so
    ''' the PictureBox does not hold a disposed image. An empty path does nothing, and a load
    ''' failure only writes the exception message to lbErroLogo. The loaded image keeps its file
    ''' open until it is disposed.
    ''' </summary>
    Private Sub MontaLogo(arquivo As String)
        Dim Picture As Image

        Try
            If arquivo.Length > 0 Then
                Picture = Drawing.Bitmap.FromFile(arquivo)
                pictureLogo.Dock = DockStyle.Fill
                pictureLogo.SizeMode = PictureBoxSizeMode.Zoom
                Dim anterior As Image = pictureLogo.Image
                pictureLogo.Image = Picture
                If anterior IsNot Nothing Then
                    anterior.Dispose()
                End If
                pictureLogo.BackColor = Color.White

            End If


        Catch ex As Exception
            lbErroLogo.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Reads every setting this form uses into the cfg fields without touching any control, so
    ''' MontaPainelFromConfig must run after it.
    ''' </summary>
    Private Sub MontaVariaveisFromConfig()
        cfgTipoPainel = CInt(CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eTipoPainel))
        cfgTemplateEmUso = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eTemplateHTMEmUso)
        cfgNomeEstacao = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eNomeEstacao)
        cfgDiretorioDoctors = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioDoctors)
        cfgDiretorioVideos = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioVideos)
        cfgDiretorioTemplates = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioTemplates)
        cfgCaminhoLogo = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eCaminhoLogo)
        cfgBackgroundImagemPainel = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eBackgroundImagemPainel)
        cfgResolucaoTV = CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eResolucaoTV)
        cfgIntervaloAtualizacao = CInt(CfgGlobal.GetConfigValue(CfgGlobal.EnumConfigKeys.eIntervaloAtualizacaoDados))
    End Sub


    ''' <summary>
    ''' txtNomeEstacao and txtDiretorioDoctors are filled before MontaComboNomesPaineis, which reads
    ''' both to build the path of paineis.ini and reselect the saved panel. A stored type other than
    ''' the two known values leaves cbxTipoPainel unchanged.
    ''' </summary>
    Private Sub MontaPainelFromConfig()
        If cfgTipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente Then
            cbxTipoPainel.SelectedItem = "Painel Pacientes"
        ElseIf cfgTipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas Then
            cbxTipoPainel.SelectedItem = "Painel Senhas"
        End If
        txtDiretorioTemplates.Text = cfgDiretorioTemplates
        ' Filled with ForcarTemplatePadrao False so the saved template is restored rather than the
        ' default.
        MontaComboTemplates(txtDiretorioTemplates.Text)
        MontaComboBackgrounds(txtDiretorioTemplates.Text)
        txtNomeEstacao.Text = cfgNomeEstacao
        txtDiretorioDoctors.Text = cfgDiretorioDoctors
        ' Here the Doctors folder counts as valid when DOCTORS.INI exists inside it.
        If Not File.Exists(txtDiretorioDoctors.Text + "\DOCTORS.INI") Then
            lbErroDirSistema.Visible = True
        Else
            lbErroDirSistema.Visible = False
        End If

        txtCaminhoLogo.Text = cfgCaminhoLogo
        ' Loaded directly from the stored path; AjustaControlesEValidaConfiguracoes later
        ' substitutes the default logo if this path is empty.
        MontaLogo(cfgCaminhoLogo)
        MontaComboNomesPaineis()

    End Sub

    Private Sub btRefreshConfig_Click(sender As Object, e As EventArgs) Handles btRefreshConfig.Click
        contador += 1

        ' Stops any load in progress, then reloads while bypassing the cache so changed files on
        ' disk are read again.
        browserPreview.Stop()
        browserPreview.Reload(True)

    End Sub


    Private Sub tabsConfig_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabsConfig.SelectedIndexChanged

    End Sub

    Private Sub btDiretorioVideos_Click(sender As Object, e As EventArgs) Handles btDiretorioVideos.Click
        fbd1.Description = "Indique o local da pasta com os Vídeos"
        fbd1.RootFolder = Environment.SpecialFolder.Desktop
        fbd1.SelectedPath = utilArquivos.getDiretorioAplicacao
        fbd1.ShowNewFolderButton = False

        If fbd1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDiretorioVideos.Text = fbd1.SelectedPath
        End If
    End Sub

    Private Sub txtCaminhoLogo_MouseHover(sender As Object, e As EventArgs) Handles txtCaminhoLogo.MouseHover
        Tooltip1.Show(txtCaminhoLogo.Text, txtCaminhoLogo)
    End Sub

    Private Sub txtCaminhoLogo_MouseLeave(sender As Object, e As EventArgs) Handles txtCaminhoLogo.MouseLeave
        Tooltip1.Hide(txtCaminhoLogo)
    End Sub

    ''' <summary>
    ''' Copies the controls back into the cfg fields; an empty combo selection stores Nothing for
    ''' the template or the background.
    ''' </summary>
    Private Sub MontaVariaveisFromTela()
        cfgNomeEstacao = txtNomeEstacao.Text
        cfgTemplateEmUso = cbxTemplateEmUso.SelectedItem
        cfgDiretorioDoctors = txtDiretorioDoctors.Text
        cfgDiretorioVideos = txtDiretorioVideos.Text
        cfgDiretorioTemplates = txtDiretorioTemplates.Text
        cfgCaminhoLogo = txtCaminhoLogo.Text
        cfgBackgroundImagemPainel = cbxImagemFundo.SelectedItem

        Dim tipoPainel As String = cbxTipoPainel.SelectedItem
        ' The type comes from the item text. Any item containing "senha" gives ePainelSenhas, and
        ' every other item gives ePainelPaciente.
        ' With no item selected, the type loaded from the configuration is kept.
        If tipoPainel Is Nothing Then
        ElseIf tipoPainel.ToLower.Contains("senha") Then
            cfgTipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas
        Else
            cfgTipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente
        End If
    End Sub

    ''' <summary>
    ''' Writes all ten cfg fields through CfgGlobal.SetConfigValue, including the two that this form
    ''' only loads.
    ''' </summary>
    Private Sub UpdateConfigFromVariaveis()
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eTemplateHTMEmUso, cfgTemplateEmUso)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioTemplates, cfgDiretorioTemplates)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eNomeEstacao, cfgNomeEstacao)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioDoctors, cfgDiretorioDoctors)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eDiretorioVideos, cfgDiretorioVideos)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eCaminhoLogo, cfgCaminhoLogo)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eBackgroundImagemPainel, cfgBackgroundImagemPainel)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eResolucaoTV, cfgResolucaoTV)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eIntervaloAtualizacaoDados, cfgIntervaloAtualizacao)
        CfgGlobal.SetConfigValue(CfgGlobal.EnumConfigKeys.eTipoPainel, cfgTipoPainel)
    End Sub

    ''' <summary>
    ''' MontaVariaveisFromTela must run first; calling UpdateConfigFromVariaveis alone would write
    ''' the values loaded at Shown and lose the edits made on screen.
    ''' </summary>
    Private Sub btSalvar_Click(sender As Object, e As EventArgs) Handles btSalvar.Click
        MontaVariaveisFromTela()
        UpdateConfigFromVariaveis()

    End Sub

    Private Sub cbxNomePainel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxNomePainel.SelectedIndexChanged
        Dim PainelCodigo As String
        Dim PainelTipo As String
        Dim cbxString As String = cbxNomePainel.SelectedItem

        ' The code is the text before the first ";"; the type is read again from paineis.ini
        ' rather than from the bracketed part of the item.
        Dim pars() As String = cbxString.Split(";")
        PainelCodigo = pars(0).Trim
        PainelTipo = UIni.INIRead(PaineisINI, PainelCodigo, "Tipo", "").Trim
        Me.txtNomeEstacao.Text = PainelCodigo
        ' Only "paciente" or "senha" (any case, exact after trimming) switch cbxTipoPainel, and
        ' other types leave it as it was; MontaVariaveisFromTela, by contrast, matches "senha" as
        ' a substring of the item text.
        If PainelTipo.ToLower = "paciente" Then
            cbxTipoPainel.SelectedItem = "Painel Pacientes"
        ElseIf PainelTipo.ToLower = "senha" Then
            cbxTipoPainel.SelectedItem = "Painel Senhas"
        End If

    End Sub

    Private Sub cbxTemplateEmUso_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTemplateEmUso.SelectedIndexChanged

    End Sub
End Class
