Partial Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUsuarioRemoteServer))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TimerProcessaTarefas = New System.Windows.Forms.Timer(Me.components)
        Me.chkProcessarTarefas = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbPastaSistema = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbNS = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btFechar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btReiniciar = New System.Windows.Forms.ToolStripButton()
        Me.btLogin = New System.Windows.Forms.ToolStripButton()
        Me.btProximatarefa = New System.Windows.Forms.ToolStripButton()
        Me.btLimparEventos = New System.Windows.Forms.ToolStripButton()
        Me.btAtualizarDorreVex = New System.Windows.Forms.ToolStripButton()
        Me.btSQL = New System.Windows.Forms.ToolStripButton()
        Me.btAtualizaAgendas = New System.Windows.Forms.ToolStripButton()
        Me.btDebug = New System.Windows.Forms.ToolStripButton()
        Me.lstEventos = New System.Windows.Forms.ListBox()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.lbTempoOnline = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbNTarefas = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbIntervalo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BarraProgresso = New System.Windows.Forms.ToolStripProgressBar()
        Me.lbStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.picChecarAtualizacoes = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbVersao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TimerOcioso = New System.Windows.Forms.Timer(Me.components)
        Me.TheadObterTarefas = New System.ComponentModel.BackgroundWorker()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MenuTrayIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemInformacoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.itemAbrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.itemFechar = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkIniciarAutomatico = New System.Windows.Forms.CheckBox()
        Me.ThreadExecutarTarefa = New System.ComponentModel.BackgroundWorker()
        Me.lbServer = New System.Windows.Forms.Label()
        Me.TimerAtualizaAgendasOnline = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAgOnlineChecaReservasOrfas = New System.Windows.Forms.Timer(Me.components)
        Me.ThreadEnvioSMS = New System.ComponentModel.BackgroundWorker()
        Me.btTestesDebug = New System.Windows.Forms.Button()
        Me.ThreadSMSConfirmacaoAgendamento = New System.ComponentModel.BackgroundWorker()
        Me.lbVersaoDoctors = New System.Windows.Forms.Label()
        Me.ThreadSMSAniversarios = New System.ComponentModel.BackgroundWorker()
        Me.ThreadUpdateGlobalVariables = New System.ComponentModel.BackgroundWorker()
        Me.ThreadChecaUpdatesDoctors = New System.ComponentModel.BackgroundWorker()
        Me.lbFormatoDataHora = New System.Windows.Forms.Label()
        Me.ThreadEnvioWPPs = New System.ComponentModel.BackgroundWorker()
        Me.ThreadWPPConfirmacaoAgendamento = New System.ComponentModel.BackgroundWorker()
        Me.ThreadEnviaBKP_Nuvem = New System.ComponentModel.BackgroundWorker()
        Me.ThreadEnvioPesquisa = New System.ComponentModel.BackgroundWorker()
        Me.ThreadPesquisaAgendamento = New System.ComponentModel.BackgroundWorker()
        Me.ToolStrip1.SuspendLayout()
        Me.Status.SuspendLayout()
        Me.MenuTrayIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(368, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, cTempoMaximoReservaAgendamento)
        Me.Label2.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(368, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, cTempoMaximoReservaAgendamento)
        Me.Label3.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(368, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, cTempoMaximoReservaAgendamento)
        Me.Label4.TabIndex = 5
        '
        'TimerProcessaTarefas
        '
        Me.TimerProcessaTarefas.Interval = 1000
        '
        'chkProcessarTarefas
        '
        Me.chkProcessarTarefas.AutoSize = True
        Me.chkProcessarTarefas.Checked = True
        Me.chkProcessarTarefas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProcessarTarefas.Location = New System.Drawing.Point(652, 24)
        Me.chkProcessarTarefas.Name = "chkProcessarTarefas"
        Me.chkProcessarTarefas.Size = New System.Drawing.Size(108, 17)
        Me.chkProcessarTarefas.TabIndex = 7
        Me.chkProcessarTarefas.Text = "Processar tarefas"
        Me.chkProcessarTarefas.UseVisualStyleBackColor = True
        Me.chkProcessarTarefas.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, cTempoMaximoReservaAgendamento)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Servindo"
        '
        'lbPastaSistema
        '
        Me.lbPastaSistema.BackColor = System.Drawing.SystemColors.Control
        Me.lbPastaSistema.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbPastaSistema.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPastaSistema.Location = New System.Drawing.Point(190, 27)
        Me.lbPastaSistema.Name = "lbPastaSistema"
        Me.lbPastaSistema.ReadOnly = True
        Me.lbPastaSistema.Size = New System.Drawing.Size(171, cTempoMaximoReservaAgendamento)
        Me.lbPastaSistema.TabIndex = 10
        Me.lbPastaSistema.Text = "C:\DOC"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(166, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, cTempoMaximoReservaAgendamento)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "em"
        '
        'lbNS
        '
        Me.lbNS.BackColor = System.Drawing.SystemColors.Control
        Me.lbNS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbNS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNS.Location = New System.Drawing.Point(54, 27)
        Me.lbNS.Name = "lbNS"
        Me.lbNS.ReadOnly = True
        Me.lbNS.Size = New System.Drawing.Size(117, cTempoMaximoReservaAgendamento)
        Me.lbNS.TabIndex = 10
        Me.lbNS.Text = "Do1234567-1234/1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btFechar, Me.ToolStripSeparator2, Me.btReiniciar, Me.btLogin, Me.btProximatarefa, Me.btLimparEventos, Me.btAtualizarDorreVex, Me.btSQL, Me.btAtualizaAgendas, Me.btDebug})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(802, 25)
        Me.ToolStrip1.TabIndex = 15
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btFechar
        '
        Me.btFechar.Image = CType(resources.GetObject("btFechar.Image"), System.Drawing.Image)
        Me.btFechar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btFechar.Name = "btFechar"
        Me.btFechar.Size = New System.Drawing.Size(62, 22)
        Me.btFechar.Text = "Fechar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btReiniciar
        '
        Me.btReiniciar.Image = CType(resources.GetObject("btReiniciar.Image"), System.Drawing.Image)
        Me.btReiniciar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btReiniciar.Name = "btReiniciar"
        Me.btReiniciar.Size = New System.Drawing.Size(72, 22)
        Me.btReiniciar.Text = "Reiniciar"
        '
        'btLogin
        '
        Me.btLogin.Image = CType(resources.GetObject("btLogin.Image"), System.Drawing.Image)
        Me.btLogin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btLogin.Name = "btLogin"
        Me.btLogin.Size = New System.Drawing.Size(57, 22)
        Me.btLogin.Text = "Login"
        '
        'btProximatarefa
        '
        Me.btProximatarefa.Image = CType(resources.GetObject("btProximatarefa.Image"), System.Drawing.Image)
        Me.btProximatarefa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btProximatarefa.Name = "btProximatarefa"
        Me.btProximatarefa.Size = New System.Drawing.Size(90, 22)
        Me.btProximatarefa.Text = "Obter tarefa"
        Me.btProximatarefa.Visible = False
        '
        'btLimparEventos
        '
        Me.btLimparEventos.Image = CType(resources.GetObject("btLimparEventos.Image"), System.Drawing.Image)
        Me.btLimparEventos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btLimparEventos.Name = "btLimparEventos"
        Me.btLimparEventos.Size = New System.Drawing.Size(108, 22)
        Me.btLimparEventos.Text = "Limpar eventos"
        '
        'btAtualizarDorreVex
        '
        Me.btAtualizarDorreVex.Image = CType(resources.GetObject("btAtualizarDorreVex.Image"), System.Drawing.Image)
        Me.btAtualizarDorreVex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAtualizarDorreVex.Name = "btAtualizarDorreVex"
        Me.btAtualizarDorreVex.Size = New System.Drawing.Size(73, 22)
        Me.btAtualizarDorreVex.Text = "Atualizar"
        '
        'btSQL
        '
        Me.btSQL.Image = CType(resources.GetObject("btSQL.Image"), System.Drawing.Image)
        Me.btSQL.ImageTransparentColor = System.Drawing.Color.Silver
        Me.btSQL.Name = "btSQL"
        Me.btSQL.Size = New System.Drawing.Size(48, 22)
        Me.btSQL.Text = "SQL"
        '
        'btAtualizaAgendas
        '
        Me.btAtualizaAgendas.Image = CType(resources.GetObject("btAtualizaAgendas.Image"), System.Drawing.Image)
        Me.btAtualizaAgendas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAtualizaAgendas.Name = "btAtualizaAgendas"
        Me.btAtualizaAgendas.Size = New System.Drawing.Size(118, 22)
        Me.btAtualizaAgendas.Text = "Atualiza Agendas"
        '
        'btDebug
        '
        Me.btDebug.Image = CType(resources.GetObject("btDebug.Image"), System.Drawing.Image)
        Me.btDebug.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btDebug.Name = "btDebug"
        Me.btDebug.Size = New System.Drawing.Size(62, 22)
        Me.btDebug.Text = "Debug"
        Me.btDebug.ToolTipText = "Debugger"
        '
        'lstEventos
        '
        Me.lstEventos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstEventos.FormattingEnabled = True
        Me.lstEventos.IntegralHeight = False
        Me.lstEventos.Location = New System.Drawing.Point(3, cIntervaloPingDoctorsINI)
        Me.lstEventos.Name = "lstEventos"
        Me.lstEventos.ScrollAlwaysVisible = True
        Me.lstEventos.Size = New System.Drawing.Size(787, 138)
        Me.lstEventos.TabIndex = 0
        '
        'Status
        '
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbTempoOnline, Me.lbNTarefas, Me.lbIntervalo, Me.BarraProgresso, Me.lbStatus, Me.ToolStripStatusLabel1, Me.picChecarAtualizacoes, Me.ToolStripStatusLabel2, Me.lbVersao})
        Me.Status.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.Status.Location = New System.Drawing.Point(0, 201)
        Me.Status.Name = "Status"
        Me.Status.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.Status.Size = New System.Drawing.Size(802, 24)
        Me.Status.TabIndex = 17
        Me.Status.Text = "1seg"
        '
        'lbTempoOnline
        '
        Me.lbTempoOnline.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbTempoOnline.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lbTempoOnline.Name = "lbTempoOnline"
        Me.lbTempoOnline.Size = New System.Drawing.Size(94, 19)
        Me.lbTempoOnline.Text = "Online: 00:00:00"
        '
        'lbNTarefas
        '
        Me.lbNTarefas.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbNTarefas.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lbNTarefas.Name = "lbNTarefas"
        Me.lbNTarefas.Size = New System.Drawing.Size(cTempoIntervaloPesquisaAgendamentos, 19)
        Me.lbNTarefas.Text = "0 tarefas"
        '
        'lbIntervalo
        '
        Me.lbIntervalo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbIntervalo.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lbIntervalo.Name = "lbIntervalo"
        Me.lbIntervalo.Size = New System.Drawing.Size(35, 19)
        Me.lbIntervalo.Text = "1seg"
        '
        'BarraProgresso
        '
        Me.BarraProgresso.Name = "BarraProgresso"
        Me.BarraProgresso.Size = New System.Drawing.Size(100, 18)
        Me.BarraProgresso.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'lbStatus
        '
        Me.lbStatus.AutoSize = False
        Me.lbStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbStatus.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(250, 17)
        Me.lbStatus.Text = "Aguardando tarefas ..."
        Me.lbStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(cTempoMaximoReservaAgendamento, 19)
        Me.ToolStripStatusLabel1.Text = "  "
        '
        'picChecarAtualizacoes
        '
        Me.picChecarAtualizacoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.picChecarAtualizacoes.Image = CType(resources.GetObject("picChecarAtualizacoes.Image"), System.Drawing.Image)
        Me.picChecarAtualizacoes.Name = "picChecarAtualizacoes"
        Me.picChecarAtualizacoes.Size = New System.Drawing.Size(16, 19)
        Me.picChecarAtualizacoes.Text = "ToolStripStatusLabel1"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(10, 19)
        Me.ToolStripStatusLabel2.Text = " "
        '
        'lbVersao
        '
        Me.lbVersao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lbVersao.Name = "lbVersao"
        Me.lbVersao.Size = New System.Drawing.Size(31, 19)
        Me.lbVersao.Text = "1.0.1"
        '
        'TimerOcioso
        '
        Me.TimerOcioso.Interval = 180000
        '
        'TheadObterTarefas
        '
        '
        'TrayIcon
        '
        Me.TrayIcon.BalloonTipText = "Doctor's Office: Remote Server"
        Me.TrayIcon.ContextMenuStrip = Me.MenuTrayIcon
        Me.TrayIcon.Icon = CType(resources.GetObject("TrayIcon.Icon"), System.Drawing.Icon)
        Me.TrayIcon.Text = "Doctor's Office: Remote Server"
        Me.TrayIcon.Visible = True
        '
        'MenuTrayIcon
        '
        Me.MenuTrayIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemInformacoes, Me.itemAbrir, Me.ToolStripSeparator1, Me.itemFechar})
        Me.MenuTrayIcon.Name = "MenuTrayIcon"
        Me.MenuTrayIcon.Size = New System.Drawing.Size(195, 76)
        '
        'ItemInformacoes
        '
        Me.ItemInformacoes.Name = "ItemInformacoes"
        Me.ItemInformacoes.Size = New System.Drawing.Size(194, 22)
        Me.ItemInformacoes.Text = "Informações ..."
        '
        'itemAbrir
        '
        Me.itemAbrir.Name = "itemAbrir"
        Me.itemAbrir.Size = New System.Drawing.Size(194, 22)
        Me.itemAbrir.Text = "Abrir console DorreVex"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(191, 6)
        '
        'itemFechar
        '
        Me.itemFechar.Name = "itemFechar"
        Me.itemFechar.Size = New System.Drawing.Size(194, 22)
        Me.itemFechar.Text = "Fechar DorreVex"
        '
        'chkIniciarAutomatico
        '
        Me.chkIniciarAutomatico.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIniciarAutomatico.AutoSize = True
        Me.chkIniciarAutomatico.Checked = True
        Me.chkIniciarAutomatico.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIniciarAutomatico.Location = New System.Drawing.Point(652, 43)
        Me.chkIniciarAutomatico.Name = "chkIniciarAutomatico"
        Me.chkIniciarAutomatico.Size = New System.Drawing.Size(138, 17)
        Me.chkIniciarAutomatico.TabIndex = 19
        Me.chkIniciarAutomatico.Text = "Iniciar automaticamente"
        Me.chkIniciarAutomatico.UseVisualStyleBackColor = True
        Me.chkIniciarAutomatico.Visible = False
        '
        'ThreadExecutarTarefa
        '
        '
        'lbServer
        '
        Me.lbServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbServer.AutoSize = True
        Me.lbServer.BackColor = System.Drawing.SystemColors.Control
        Me.lbServer.Location = New System.Drawing.Point(154, 43)
        Me.lbServer.Name = "lbServer"
        Me.lbServer.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lbServer.Size = New System.Drawing.Size(133, cTempoMaximoReservaAgendamento)
        Me.lbServer.TabIndex = 20
        Me.lbServer.Text = "Servidor: não especificado"
        Me.lbServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerAtualizaAgendasOnline
        '
        Me.TimerAtualizaAgendasOnline.Interval = 900000
        '
        'TimerAgOnlineChecaReservasOrfas
        '
        Me.TimerAgOnlineChecaReservasOrfas.Interval = 45000
        '
        'ThreadEnvioSMS
        '
        '
        'btTestesDebug
        '
        Me.btTestesDebug.Location = New System.Drawing.Point(590, 34)
        Me.btTestesDebug.Name = "btTestesDebug"
        Me.btTestesDebug.Size = New System.Drawing.Size(56, 26)
        Me.btTestesDebug.TabIndex = 21
        Me.btTestesDebug.Text = "btTests"
        Me.btTestesDebug.UseVisualStyleBackColor = True
        Me.btTestesDebug.Visible = False
        '
        'ThreadSMSConfirmacaoAgendamento
        '
        '
        'lbVersaoDoctors
        '
        Me.lbVersaoDoctors.AutoSize = True
        Me.lbVersaoDoctors.BackColor = System.Drawing.SystemColors.Control
        Me.lbVersaoDoctors.Location = New System.Drawing.Point(3, 43)
        Me.lbVersaoDoctors.Name = "lbVersaoDoctors"
        Me.lbVersaoDoctors.Size = New System.Drawing.Size(110, cTempoMaximoReservaAgendamento)
        Me.lbVersaoDoctors.TabIndex = 22
        Me.lbVersaoDoctors.Text = "Versao Doctors: 0.0.0"
        '
        'ThreadSMSAniversarios
        '
        '
        'ThreadUpdateGlobalVariables
        '
        '
        'ThreadChecaUpdatesDoctors
        '
        '
        'lbFormatoDataHora
        '
        Me.lbFormatoDataHora.AutoSize = True
        Me.lbFormatoDataHora.Location = New System.Drawing.Point(447, 42)
        Me.lbFormatoDataHora.Name = "lbFormatoDataHora"
        Me.lbFormatoDataHora.Size = New System.Drawing.Size(39, cTempoMaximoReservaAgendamento)
        Me.lbFormatoDataHora.TabIndex = 23
        Me.lbFormatoDataHora.Text = "Label6"
        '
        'ThreadEnvioWPPs
        '
        '
        'ThreadWPPConfirmacaoAgendamento
        '
        '
        'ThreadEnviaBKP_Nuvem
        '
        '
        'ThreadEnvioPesquisa
        '
        '
        'ThreadPesquisaAgendamento
        '
        '
        'frmUsuarioRemoteServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 225)
        Me.Controls.Add(Me.lbFormatoDataHora)
        Me.Controls.Add(Me.lbVersaoDoctors)
        Me.Controls.Add(Me.btTestesDebug)
        Me.Controls.Add(Me.lstEventos)
        Me.Controls.Add(Me.lbServer)
        Me.Controls.Add(Me.chkIniciarAutomatico)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbNS)
        Me.Controls.Add(Me.lbPastaSistema)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkProcessarTarefas)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(818, 264)
        Me.Name = "frmUsuarioRemoteServer"
        Me.Text = "DorreVex - Doctors Remote Server"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.MenuTrayIcon.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TimerProcessaTarefas As System.Windows.Forms.Timer
    Friend WithEvents chkProcessarTarefas As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbPastaSistema As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbNS As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lstEventos As System.Windows.Forms.ListBox
    Friend WithEvents btLogin As System.Windows.Forms.ToolStripButton
    Friend WithEvents btProximatarefa As System.Windows.Forms.ToolStripButton
    Friend WithEvents btLimparEventos As System.Windows.Forms.ToolStripButton
    Friend WithEvents Status As System.Windows.Forms.StatusStrip
    Friend WithEvents lbTempoOnline As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbNTarefas As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BarraProgresso As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lbStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
