<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigGeral
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigGeral))
        Me.MenuSuperior = New System.Windows.Forms.ToolStrip()
        Me.tabsConfig = New System.Windows.Forms.TabControl()
        Me.tabConfiguracao = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtCaminhoLogo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnLogo = New System.Windows.Forms.Panel()
        Me.btCaminhoLogo = New System.Windows.Forms.Button()
        Me.lbErroLogo = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtDiretorioDoctors = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxNomePainel = New System.Windows.Forms.ComboBox()
        Me.btDiretorioDoctors = New System.Windows.Forms.Button()
        Me.cbxTipoPainel = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbErroNomePainel = New System.Windows.Forms.Label()
        Me.lbErroDirSistema = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbErroTemplateUsar = New System.Windows.Forms.Label()
        Me.cbxTemplateEmUso = New System.Windows.Forms.ComboBox()
        Me.cbxImagemFundo = New System.Windows.Forms.ComboBox()
        Me.lbErroDirTemplates = New System.Windows.Forms.Label()
        Me.lbErroDirVideos = New System.Windows.Forms.Label()
        Me.btDiretorioVideos = New System.Windows.Forms.Button()
        Me.txtDiretorioVideos = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btDiretorioTemplates = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDiretorioTemplates = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtNomeEstacao = New System.Windows.Forms.TextBox()
        Me.fbd1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Tooltip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pictureLogo = New System.Windows.Forms.PictureBox()
        Me.btSalvar = New System.Windows.Forms.ToolStripButton()
        Me.btSairConfig = New System.Windows.Forms.ToolStripButton()
        Me.btRefreshConfig = New System.Windows.Forms.ToolStripButton()
        Me.MenuSuperior.SuspendLayout()
        Me.tabsConfig.SuspendLayout()
        Me.tabConfiguracao.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnLogo.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pictureLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuSuperior
        '
        Me.MenuSuperior.BackColor = System.Drawing.SystemColors.Control
        Me.MenuSuperior.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btSalvar, Me.btSairConfig, Me.btRefreshConfig})
        Me.MenuSuperior.Location = New System.Drawing.Point(0, 0)
        Me.MenuSuperior.Name = "MenuSuperior"
        Me.MenuSuperior.Size = New System.Drawing.Size(740, 25)
        Me.MenuSuperior.TabIndex = 2
        Me.MenuSuperior.Text = "ToolStrip1"
        '
        'tabsConfig
        '
        Me.tabsConfig.Controls.Add(Me.tabConfiguracao)
        Me.tabsConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsConfig.Location = New System.Drawing.Point(0, 25)
        Me.tabsConfig.Name = "tabsConfig"
        Me.tabsConfig.SelectedIndex = 0
        Me.tabsConfig.Size = New System.Drawing.Size(740, 644)
        Me.tabsConfig.TabIndex = 3
        '
        'tabConfiguracao
        '
        Me.tabConfiguracao.Controls.Add(Me.GroupBox1)
        Me.tabConfiguracao.Location = New System.Drawing.Point(4, 22)
        Me.tabConfiguracao.Name = "tabConfiguracao"
        Me.tabConfiguracao.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConfiguracao.Size = New System.Drawing.Size(732, 618)
        Me.tabConfiguracao.TabIndex = 0
        Me.tabConfiguracao.Text = "Configuração"
        Me.tabConfiguracao.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.txtNomeEstacao)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(718, 604)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Estação e Arquivos"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.txtCaminhoLogo)
        Me.GroupBox4.Controls.Add(Me.pnLogo)
        Me.GroupBox4.Controls.Add(Me.btCaminhoLogo)
        Me.GroupBox4.Controls.Add(Me.lbErroLogo)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 273)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(695, 314)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        '
        'txtCaminhoLogo
        '
        Me.txtCaminhoLogo.Location = New System.Drawing.Point(233, 14)
        Me.txtCaminhoLogo.Name = "txtCaminhoLogo"
        Me.txtCaminhoLogo.Size = New System.Drawing.Size(400, 22)
        Me.txtCaminhoLogo.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(11, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(199, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Arquivo com logo da empresa (opcional):"
        '
        'pnLogo
        '
        Me.pnLogo.BackColor = System.Drawing.Color.White
        Me.pnLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnLogo.Controls.Add(Me.pictureLogo)
        Me.pnLogo.Location = New System.Drawing.Point(23, 52)
        Me.pnLogo.Name = "pnLogo"
        Me.pnLogo.Size = New System.Drawing.Size(651, 251)
        Me.pnLogo.TabIndex = 18
        '
        'btCaminhoLogo
        '
        Me.btCaminhoLogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCaminhoLogo.Location = New System.Drawing.Point(637, 14)
        Me.btCaminhoLogo.Name = "btCaminhoLogo"
        Me.btCaminhoLogo.Size = New System.Drawing.Size(36, 22)
        Me.btCaminhoLogo.TabIndex = 17
        Me.btCaminhoLogo.Text = "..."
        Me.btCaminhoLogo.UseVisualStyleBackColor = True
        '
        'lbErroLogo
        '
        Me.lbErroLogo.AutoSize = True
        Me.lbErroLogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroLogo.ForeColor = System.Drawing.Color.Red
        Me.lbErroLogo.Location = New System.Drawing.Point(224, 36)
        Me.lbErroLogo.Name = "lbErroLogo"
        Me.lbErroLogo.Size = New System.Drawing.Size(394, 13)
        Me.lbErroLogo.TabIndex = 21
        Me.lbErroLogo.Text = "De preferência, coloque sua logo na pasta ""images"" dentro da pasta de Templates"
        Me.lbErroLogo.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbxNomePainel)
        Me.GroupBox3.Controls.Add(Me.txtDiretorioDoctors)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.btDiretorioDoctors)
        Me.GroupBox3.Controls.Add(Me.cbxTipoPainel)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.lbErroDirSistema)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 21)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(353, 246)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        '
        'txtDiretorioDoctors
        '
        Me.txtDiretorioDoctors.Location = New System.Drawing.Point(10, 44)
        Me.txtDiretorioDoctors.Name = "txtDiretorioDoctors"
        Me.txtDiretorioDoctors.Size = New System.Drawing.Size(287, 22)
        Me.txtDiretorioDoctors.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Local pasta Doctors:"
        '
        'cbxNomePainel
        '
        Me.cbxNomePainel.BackColor = System.Drawing.Color.White
        Me.cbxNomePainel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNomePainel.FormattingEnabled = True
        Me.cbxNomePainel.Location = New System.Drawing.Point(10, 123)
        Me.cbxNomePainel.Name = "cbxNomePainel"
        Me.cbxNomePainel.Size = New System.Drawing.Size(324, 24)
        Me.cbxNomePainel.TabIndex = 25
        '
        'btDiretorioDoctors
        '
        Me.btDiretorioDoctors.Location = New System.Drawing.Point(299, 44)
        Me.btDiretorioDoctors.Name = "btDiretorioDoctors"
        Me.btDiretorioDoctors.Size = New System.Drawing.Size(35, 22)
        Me.btDiretorioDoctors.TabIndex = 2
        Me.btDiretorioDoctors.Text = "..."
        Me.btDiretorioDoctors.UseVisualStyleBackColor = True
        '
        'cbxTipoPainel
        '
        Me.cbxTipoPainel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbxTipoPainel.Enabled = False
        Me.cbxTipoPainel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxTipoPainel.FormattingEnabled = True
        Me.cbxTipoPainel.ItemHeight = 13
        Me.cbxTipoPainel.Items.AddRange(New Object() {"Painel Pacientes", "Painel Senhas"})
        Me.cbxTipoPainel.Location = New System.Drawing.Point(174, 101)
        Me.cbxTipoPainel.Name = "cbxTipoPainel"
        Me.cbxTipoPainel.Size = New System.Drawing.Size(160, 24)
        Me.cbxTipoPainel.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Nome deste Painel:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbErroNomePainel)
        Me.Panel1.Location = New System.Drawing.Point(9, 149)
        Me.Panel1.MaximumSize = New System.Drawing.Size(325, 60)
        Me.Panel1.MinimumSize = New System.Drawing.Size(300, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(325, 60)
        Me.Panel1.TabIndex = 27
        '
        'lbErroNomePainel
        '
        Me.lbErroNomePainel.AutoSize = True
        Me.lbErroNomePainel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroNomePainel.ForeColor = System.Drawing.Color.Red
        Me.lbErroNomePainel.Location = New System.Drawing.Point(3, -1)
        Me.lbErroNomePainel.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lbErroNomePainel.Name = "lbErroNomePainel"
        Me.lbErroNomePainel.Size = New System.Drawing.Size(288, 26)
        Me.lbErroNomePainel.TabIndex = 27
        Me.lbErroNomePainel.Text = "Nomes de painéis não configurados. Devem ser criados no utilitário de configuraç" &
    "ões de Painéis."
        Me.lbErroNomePainel.Visible = False
        '
        'lbErroDirSistema
        '
        Me.lbErroDirSistema.AutoSize = True
        Me.lbErroDirSistema.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroDirSistema.ForeColor = System.Drawing.Color.Red
        Me.lbErroDirSistema.Location = New System.Drawing.Point(12, 69)
        Me.lbErroDirSistema.Name = "lbErroDirSistema"
        Me.lbErroDirSistema.Size = New System.Drawing.Size(87, 13)
        Me.lbErroDirSistema.TabIndex = 22
        Me.lbErroDirSistema.Text = "Caminho inválido"
        Me.lbErroDirSistema.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbErroTemplateUsar)
        Me.GroupBox2.Controls.Add(Me.cbxTemplateEmUso)
        Me.GroupBox2.Controls.Add(Me.cbxImagemFundo)
        Me.GroupBox2.Controls.Add(Me.lbErroDirTemplates)
        Me.GroupBox2.Controls.Add(Me.lbErroDirVideos)
        Me.GroupBox2.Controls.Add(Me.btDiretorioVideos)
        Me.GroupBox2.Controls.Add(Me.txtDiretorioVideos)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.btDiretorioTemplates)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtDiretorioTemplates)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(373, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(336, 246)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        '
        'lbErroTemplateUsar
        '
        Me.lbErroTemplateUsar.AutoSize = True
        Me.lbErroTemplateUsar.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroTemplateUsar.ForeColor = System.Drawing.Color.Red
        Me.lbErroTemplateUsar.Location = New System.Drawing.Point(19, 147)
        Me.lbErroTemplateUsar.Name = "lbErroTemplateUsar"
        Me.lbErroTemplateUsar.Size = New System.Drawing.Size(87, 13)
        Me.lbErroTemplateUsar.TabIndex = 29
        Me.lbErroTemplateUsar.Text = "Caminho inválido"
        Me.lbErroTemplateUsar.Visible = False
        '
        'cbxTemplateEmUso
        '
        Me.cbxTemplateEmUso.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTemplateEmUso.FormattingEnabled = True
        Me.cbxTemplateEmUso.Location = New System.Drawing.Point(18, 123)
        Me.cbxTemplateEmUso.Name = "cbxTemplateEmUso"
        Me.cbxTemplateEmUso.Size = New System.Drawing.Size(157, 24)
        Me.cbxTemplateEmUso.TabIndex = 15
        '
        'cbxImagemFundo
        '
        Me.cbxImagemFundo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxImagemFundo.FormattingEnabled = True
        Me.cbxImagemFundo.Items.AddRange(New Object() {"Template01", "Template01Video"})
        Me.cbxImagemFundo.Location = New System.Drawing.Point(181, 123)
        Me.cbxImagemFundo.Name = "cbxImagemFundo"
        Me.cbxImagemFundo.Size = New System.Drawing.Size(146, 24)
        Me.cbxImagemFundo.TabIndex = 17
        '
        'lbErroDirTemplates
        '
        Me.lbErroDirTemplates.AutoSize = True
        Me.lbErroDirTemplates.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroDirTemplates.ForeColor = System.Drawing.Color.Red
        Me.lbErroDirTemplates.Location = New System.Drawing.Point(19, 69)
        Me.lbErroDirTemplates.Name = "lbErroDirTemplates"
        Me.lbErroDirTemplates.Size = New System.Drawing.Size(87, 13)
        Me.lbErroDirTemplates.TabIndex = 23
        Me.lbErroDirTemplates.Text = "Caminho inválido"
        Me.lbErroDirTemplates.Visible = False
        '
        'lbErroDirVideos
        '
        Me.lbErroDirVideos.AutoSize = True
        Me.lbErroDirVideos.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbErroDirVideos.ForeColor = System.Drawing.Color.Red
        Me.lbErroDirVideos.Location = New System.Drawing.Point(16, 227)
        Me.lbErroDirVideos.Name = "lbErroDirVideos"
        Me.lbErroDirVideos.Size = New System.Drawing.Size(87, 13)
        Me.lbErroDirVideos.TabIndex = 28
        Me.lbErroDirVideos.Text = "Caminho inválido"
        Me.lbErroDirVideos.Visible = False
        '
        'btDiretorioVideos
        '
        Me.btDiretorioVideos.Enabled = False
        Me.btDiretorioVideos.Location = New System.Drawing.Point(280, 205)
        Me.btDiretorioVideos.Name = "btDiretorioVideos"
        Me.btDiretorioVideos.Size = New System.Drawing.Size(35, 22)
        Me.btDiretorioVideos.TabIndex = 26
        Me.btDiretorioVideos.Text = "..."
        Me.btDiretorioVideos.UseVisualStyleBackColor = True
        Me.btDiretorioVideos.Visible = False
        '
        'txtDiretorioVideos
        '
        Me.txtDiretorioVideos.Enabled = False
        Me.txtDiretorioVideos.Location = New System.Drawing.Point(15, 205)
        Me.txtDiretorioVideos.Name = "txtDiretorioVideos"
        Me.txtDiretorioVideos.Size = New System.Drawing.Size(259, 22)
        Me.txtDiretorioVideos.TabIndex = 25
        Me.txtDiretorioVideos.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 189)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(102, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Local pasta Vídeos:"
        Me.Label10.Visible = False
        '
        'btDiretorioTemplates
        '
        Me.btDiretorioTemplates.Location = New System.Drawing.Point(292, 44)
        Me.btDiretorioTemplates.Name = "btDiretorioTemplates"
        Me.btDiretorioTemplates.Size = New System.Drawing.Size(35, 22)
        Me.btDiretorioTemplates.TabIndex = 7
        Me.btDiretorioTemplates.Text = "..."
        Me.btDiretorioTemplates.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(185, 107)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Imagem de fundo:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtDiretorioTemplates
        '
        Me.txtDiretorioTemplates.Location = New System.Drawing.Point(18, 44)
        Me.txtDiretorioTemplates.Name = "txtDiretorioTemplates"
        Me.txtDiretorioTemplates.Size = New System.Drawing.Size(268, 22)
        Me.txtDiretorioTemplates.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Local pasta Templates:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Template a usar:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNomeEstacao
        '
        Me.txtNomeEstacao.Location = New System.Drawing.Point(144, 0)
        Me.txtNomeEstacao.Name = "txtNomeEstacao"
        Me.txtNomeEstacao.Size = New System.Drawing.Size(135, 22)
        Me.txtNomeEstacao.TabIndex = 4
        Me.txtNomeEstacao.Visible = False
        '
        'fbd1
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'pictureLogo
        '
        Me.pictureLogo.Location = New System.Drawing.Point(14, 5)
        Me.pictureLogo.Name = "pictureLogo"
        Me.pictureLogo.Size = New System.Drawing.Size(617, 238)
        Me.pictureLogo.TabIndex = 0
        Me.pictureLogo.TabStop = False
        '
        'btSalvar
        '
        Me.btSalvar.Image = CType(resources.GetObject("btSalvar.Image"), System.Drawing.Image)
        Me.btSalvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btSalvar.Name = "btSalvar"
        Me.btSalvar.Size = New System.Drawing.Size(58, 22)
        Me.btSalvar.Text = "Salvar"
        '
        'btSairConfig
        '
        Me.btSairConfig.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btSairConfig.Image = CType(resources.GetObject("btSairConfig.Image"), System.Drawing.Image)
        Me.btSairConfig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btSairConfig.Name = "btSairConfig"
        Me.btSairConfig.Size = New System.Drawing.Size(46, 22)
        Me.btSairConfig.Text = "Sair"
        '
        'btRefreshConfig
        '
        Me.btRefreshConfig.Enabled = False
        Me.btRefreshConfig.Image = CType(resources.GetObject("btRefreshConfig.Image"), System.Drawing.Image)
        Me.btRefreshConfig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btRefreshConfig.Name = "btRefreshConfig"
        Me.btRefreshConfig.Size = New System.Drawing.Size(66, 22)
        Me.btRefreshConfig.Text = "Refresh"
        Me.btRefreshConfig.Visible = False
        '
        'frmConfigGeral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 669)
        Me.Controls.Add(Me.tabsConfig)
        Me.Controls.Add(Me.MenuSuperior)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfigGeral"
        Me.Text = "Configuração Geral"
        Me.MenuSuperior.ResumeLayout(False)
        Me.MenuSuperior.PerformLayout()
        Me.tabsConfig.ResumeLayout(False)
        Me.tabConfiguracao.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnLogo.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.pictureLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuSuperior As ToolStrip
    Friend WithEvents btRefreshConfig As ToolStripButton
    Friend WithEvents btSairConfig As ToolStripButton
    Friend WithEvents btSalvar As ToolStripButton
    Friend WithEvents tabsConfig As TabControl
    Friend WithEvents tabConfiguracao As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btDiretorioTemplates As Button
    Friend WithEvents txtDiretorioTemplates As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtNomeEstacao As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btDiretorioDoctors As Button
    Friend WithEvents txtDiretorioDoctors As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents fbd1 As FolderBrowserDialog
    Friend WithEvents btCaminhoLogo As Button
    Friend WithEvents txtCaminhoLogo As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents pnLogo As Panel
    Friend WithEvents pictureLogo As PictureBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cbxImagemFundo As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cbxTemplateEmUso As ComboBox
    Friend WithEvents btDiretorioVideos As Button
    Friend WithEvents txtDiretorioVideos As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents lbErroDirTemplates As Label
    Friend WithEvents lbErroDirSistema As Label
    Friend WithEvents lbErroLogo As Label
    Friend WithEvents lbErroDirVideos As Label
    Friend WithEvents Tooltip1 As ToolTip
    Friend WithEvents cbxNomePainel As ComboBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lbErroNomePainel As Label
    Friend WithEvents cbxTipoPainel As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lbErroTemplateUsar As Label
End Class
