<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPainelChamadasMain
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPainelChamadasMain))
        Me.menuPrincipal = New System.Windows.Forms.MenuStrip()
        Me.menuOpcoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Configuracoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuAjuda = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuAjudaManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuAjudaSobre = New System.Windows.Forms.ToolStripMenuItem()
        Me.TecladoVirtualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbrirLixoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuNomeEstacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.statusBar = New System.Windows.Forms.StatusStrip()
        Me.pnBrowser = New System.Windows.Forms.Panel()
        Me.timerCheckChamadas = New System.Windows.Forms.Timer(Me.components)
        Me.timerPause = New System.Windows.Forms.Timer(Me.components)
        Me.menuPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuPrincipal
        '
        Me.menuPrincipal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuOpcoes, Me.menuAjuda, Me.menuNomeEstacao})
        Me.menuPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.menuPrincipal.Name = "menuPrincipal"
        Me.menuPrincipal.Size = New System.Drawing.Size(1280, 24)
        Me.menuPrincipal.TabIndex = 0
        Me.menuPrincipal.Text = "Menu principal"
        '
        'menuOpcoes
        '
        Me.menuOpcoes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Configuracoes, Me.RefreshToolStripMenuItem})
        Me.menuOpcoes.Image = My.Resources.Resources.settings2
        Me.menuOpcoes.Name = "menuOpcoes"
        Me.menuOpcoes.Size = New System.Drawing.Size(75, 20)
        Me.menuOpcoes.Text = "Opções"
        '
        'Configuracoes
        '
        Me.Configuracoes.Image = CType(resources.GetObject("Configuracoes.Image"), System.Drawing.Image)
        Me.Configuracoes.Name = "Configuracoes"
        Me.Configuracoes.Size = New System.Drawing.Size(152, 22)
        Me.Configuracoes.Text = "Configurações"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Image = CType(resources.GetObject("RefreshToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'menuAjuda
        '
        Me.menuAjuda.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuAjudaManual, Me.menuAjudaSobre, Me.TecladoVirtualToolStripMenuItem, Me.AbrirLixoToolStripMenuItem})
        Me.menuAjuda.Image = My.Resources.Resources.help
        Me.menuAjuda.Name = "menuAjuda"
        Me.menuAjuda.Size = New System.Drawing.Size(66, 20)
        Me.menuAjuda.Text = "Ajuda"
        '
        'menuAjudaManual
        '
        Me.menuAjudaManual.Enabled = False
        Me.menuAjudaManual.Image = CType(resources.GetObject("menuAjudaManual.Image"), System.Drawing.Image)
        Me.menuAjudaManual.Name = "menuAjudaManual"
        Me.menuAjudaManual.Size = New System.Drawing.Size(152, 22)
        Me.menuAjudaManual.Text = "Manual Online"
        '
        'menuAjudaSobre
        '
        Me.menuAjudaSobre.Image = CType(resources.GetObject("menuAjudaSobre.Image"), System.Drawing.Image)
        Me.menuAjudaSobre.Name = "menuAjudaSobre"
        Me.menuAjudaSobre.Size = New System.Drawing.Size(152, 22)
        Me.menuAjudaSobre.Text = "Sobre"
        '
        'TecladoVirtualToolStripMenuItem
        '
        Me.TecladoVirtualToolStripMenuItem.Name = "TecladoVirtualToolStripMenuItem"
        Me.TecladoVirtualToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TecladoVirtualToolStripMenuItem.Text = "Teclado Virtual"
        '
        'AbrirLixoToolStripMenuItem
        '
        Me.AbrirLixoToolStripMenuItem.Enabled = False
        Me.AbrirLixoToolStripMenuItem.Name = "AbrirLixoToolStripMenuItem"
        Me.AbrirLixoToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AbrirLixoToolStripMenuItem.Text = "DebugPanel"
        '
        'menuNomeEstacao
        '
        Me.menuNomeEstacao.Name = "menuNomeEstacao"
        Me.menuNomeEstacao.Size = New System.Drawing.Size(148, 20)
        Me.menuNomeEstacao.Text = "dd/MM/yyyy HH:mm:ss"
        Me.menuNomeEstacao.Visible = False
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 707)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(1280, 22)
        Me.statusBar.TabIndex = 1
        Me.statusBar.Text = "StatusStrip1"
        '
        'pnBrowser
        '
        Me.pnBrowser.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnBrowser.Location = New System.Drawing.Point(0, 24)
        Me.pnBrowser.Name = "pnBrowser"
        Me.pnBrowser.Size = New System.Drawing.Size(1280, 683)
        Me.pnBrowser.TabIndex = 2
        '
        'timerCheckChamadas
        '
        Me.timerCheckChamadas.Interval = 3000
        '
        'timerPause
        '
        Me.timerPause.Interval = 10000
        '
        'frmPainelChamadasMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1280, 729)
        Me.Controls.Add(Me.pnBrowser)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.menuPrincipal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1280, 720)
        Me.Name = "frmPainelChamadasMain"
        Me.TransparencyKey = System.Drawing.Color.Purple
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.menuPrincipal.ResumeLayout(False)
        Me.menuPrincipal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents menuPrincipal As System.Windows.Forms.MenuStrip
    Friend WithEvents menuOpcoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuAjuda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents pnBrowser As System.Windows.Forms.Panel
    Friend WithEvents menuAjudaManual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuAjudaSobre As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Configuracoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbrirLixoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timerCheckChamadas As System.Windows.Forms.Timer
    Friend WithEvents menuNomeEstacao As ToolStripMenuItem
    Friend WithEvents timerPause As Timer
    Friend WithEvents TecladoVirtualToolStripMenuItem As ToolStripMenuItem
End Class
