<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnPausar = New System.Windows.Forms.Button()
        Me.btnSalvar = New System.Windows.Forms.Button()
        Me.btnNova = New System.Windows.Forms.Button()
        Me.btnIniciar = New System.Windows.Forms.Button()
        Me.tmrVu = New System.Windows.Forms.Timer(Me.components)
        Me.pnlHistorico = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btlSair = New System.Windows.Forms.Button()
        Me.lbTempo = New System.Windows.Forms.Label()
        Me.tmrTempo = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'btnPausar
        '
        Me.btnPausar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPausar.Image = CType(resources.GetObject("btnPausar.Image"), System.Drawing.Image)
        Me.btnPausar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPausar.Location = New System.Drawing.Point(29, 56)
        Me.btnPausar.Name = "btnPausar"
        Me.btnPausar.Size = New System.Drawing.Size(25, 26)
        Me.btnPausar.TabIndex = 0
        Me.btnPausar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnPausar, "Pausa a gravação de voz")
        Me.btnPausar.UseVisualStyleBackColor = True
        '
        'btnSalvar
        '
        Me.btnSalvar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSalvar.Image = CType(resources.GetObject("btnSalvar.Image"), System.Drawing.Image)
        Me.btnSalvar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalvar.Location = New System.Drawing.Point(54, 56)
        Me.btnSalvar.Name = "btnSalvar"
        Me.btnSalvar.Size = New System.Drawing.Size(25, 26)
        Me.btnSalvar.TabIndex = 1
        Me.btnSalvar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnSalvar, "Salva a gravação feita e termina a captura de áudiio")
        Me.btnSalvar.UseVisualStyleBackColor = True
        '
        'btnNova
        '
        Me.btnNova.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNova.Image = CType(resources.GetObject("btnNova.Image"), System.Drawing.Image)
        Me.btnNova.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNova.Location = New System.Drawing.Point(89, 56)
        Me.btnNova.Name = "btnNova"
        Me.btnNova.Size = New System.Drawing.Size(25, 26)
        Me.btnNova.TabIndex = 2
        Me.btnNova.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnNova, "Descarta a gravação anterior e inicia outra")
        Me.btnNova.UseVisualStyleBackColor = True
        '
        'btnIniciar
        '
        Me.btnIniciar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnIniciar.Image = CType(resources.GetObject("btnIniciar.Image"), System.Drawing.Image)
        Me.btnIniciar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnIniciar.Location = New System.Drawing.Point(4, 56)
        Me.btnIniciar.Name = "btnIniciar"
        Me.btnIniciar.Size = New System.Drawing.Size(25, 26)
        Me.btnIniciar.TabIndex = 3
        Me.btnIniciar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnIniciar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnIniciar, "Inicia a gravação de voz. Clique no botão de salvar para finalizar a gravação e f" &
        "echar")
        Me.btnIniciar.UseVisualStyleBackColor = True
        '
        'tmrVu
        '
        Me.tmrVu.Enabled = True
        Me.tmrVu.Interval = 50
        '
        'pnlHistorico
        '
        Me.pnlHistorico.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHistorico.Location = New System.Drawing.Point(5, 5)
        Me.pnlHistorico.Name = "pnlHistorico"
        Me.pnlHistorico.Size = New System.Drawing.Size(230, 49)
        Me.pnlHistorico.TabIndex = 0
        '
        'btlSair
        '
        Me.btlSair.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btlSair.Image = CType(resources.GetObject("btlSair.Image"), System.Drawing.Image)
        Me.btlSair.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btlSair.Location = New System.Drawing.Point(210, 56)
        Me.btlSair.Name = "btlSair"
        Me.btlSair.Size = New System.Drawing.Size(25, 26)
        Me.btlSair.TabIndex = 5
        Me.btlSair.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btlSair, "Sair e terminar a captura de áudio")
        Me.btlSair.UseVisualStyleBackColor = True
        '
        'lbTempo
        '
        Me.lbTempo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTempo.AutoSize = True
        Me.lbTempo.Location = New System.Drawing.Point(166, 61)
        Me.lbTempo.Name = "lbTempo"
        Me.lbTempo.Size = New System.Drawing.Size(34, 13)
        Me.lbTempo.TabIndex = 4
        Me.lbTempo.Text = "00:00"
        '
        'tmrTempo
        '
        Me.tmrTempo.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(240, 85)
        Me.Controls.Add(Me.btlSair)
        Me.Controls.Add(Me.lbTempo)
        Me.Controls.Add(Me.pnlHistorico)
        Me.Controls.Add(Me.btnIniciar)
        Me.Controls.Add(Me.btnNova)
        Me.Controls.Add(Me.btnSalvar)
        Me.Controls.Add(Me.btnPausar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnPausar As Button
    Friend WithEvents btnSalvar As Button
    Friend WithEvents btnNova As Button
    Friend WithEvents btnIniciar As Button
    Friend WithEvents tmrVu As Timer
    Friend WithEvents pnlHistorico As Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents lbTempo As Label
    Friend WithEvents tmrTempo As Timer
    Friend WithEvents btlSair As Button
End Class
