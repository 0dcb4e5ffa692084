<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTesteLixo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTesteLixo))
        Me.pn01 = New System.Windows.Forms.Panel()
        Me.pnVideo = New System.Windows.Forms.Panel()
        Me.menuSuperior = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtPosVideoTop = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.txtPosVideoLeft = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtTamVideoLargura = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtTamVideoAltura = New System.Windows.Forms.ToolStripTextBox()
        Me.btAjustarPosicaoVideo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btFullScreen = New System.Windows.Forms.ToolStripButton()
        Me.btOpenFrmVideo = New System.Windows.Forms.ToolStripButton()
        Me.pn01.SuspendLayout()
        Me.menuSuperior.SuspendLayout()
        Me.SuspendLayout()
        '
        'pn01
        '
        Me.pn01.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pn01.Controls.Add(Me.pnVideo)
        Me.pn01.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pn01.Location = New System.Drawing.Point(0, 0)
        Me.pn01.Name = "pn01"
        Me.pn01.Size = New System.Drawing.Size(1312, 827)
        Me.pn01.TabIndex = 0
        '
        'pnVideo
        '
        Me.pnVideo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnVideo.BackColor = System.Drawing.Color.Black
        Me.pnVideo.BackgroundImage = My.Resources.Resources.PlayImage
        Me.pnVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnVideo.Location = New System.Drawing.Point(25, 280)
        Me.pnVideo.Name = "pnVideo"
        Me.pnVideo.Size = New System.Drawing.Size(852, 480)
        Me.pnVideo.TabIndex = 2
        '
        'menuSuperior
        '
        Me.menuSuperior.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtPosVideoTop, Me.ToolStripLabel3, Me.txtPosVideoLeft, Me.ToolStripSeparator4, Me.ToolStripSeparator2, Me.ToolStripLabel2, Me.txtTamVideoLargura, Me.ToolStripLabel4, Me.txtTamVideoAltura, Me.btAjustarPosicaoVideo, Me.ToolStripSeparator3, Me.ToolStripSeparator1, Me.btRefresh, Me.ToolStripSeparator5, Me.btFullScreen, Me.btOpenFrmVideo})
        Me.menuSuperior.Location = New System.Drawing.Point(0, 0)
        Me.menuSuperior.Name = "menuSuperior"
        Me.menuSuperior.Size = New System.Drawing.Size(1312, 25)
        Me.menuSuperior.TabIndex = 3
        Me.menuSuperior.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripLabel1.Text = "Posicao Video (Topo;Esquerda):"
        '
        'txtPosVideoTop
        '
        Me.txtPosVideoTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPosVideoTop.MaxLength = 5
        Me.txtPosVideoTop.Name = "txtPosVideoTop"
        Me.txtPosVideoTop.Size = New System.Drawing.Size(50, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(12, 22)
        Me.ToolStripLabel3.Text = "x"
        '
        'txtPosVideoLeft
        '
        Me.txtPosVideoLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPosVideoLeft.MaxLength = 5
        Me.txtPosVideoLeft.Name = "txtPosVideoLeft"
        Me.txtPosVideoLeft.Size = New System.Drawing.Size(50, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(145, 22)
        Me.ToolStripLabel2.Text = "Tamanho Video (Larg;Alt):"
        '
        'txtTamVideoLargura
        '
        Me.txtTamVideoLargura.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTamVideoLargura.MaxLength = 5
        Me.txtTamVideoLargura.Name = "txtTamVideoLargura"
        Me.txtTamVideoLargura.Size = New System.Drawing.Size(50, 25)
        Me.txtTamVideoLargura.Text = "852"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(12, 22)
        Me.ToolStripLabel4.Text = "x"
        '
        'txtTamVideoAltura
        '
        Me.txtTamVideoAltura.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTamVideoAltura.MaxLength = 5
        Me.txtTamVideoAltura.Name = "txtTamVideoAltura"
        Me.txtTamVideoAltura.Size = New System.Drawing.Size(50, 25)
        Me.txtTamVideoAltura.Text = "480"
        '
        'btAjustarPosicaoVideo
        '
        Me.btAjustarPosicaoVideo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btAjustarPosicaoVideo.Image = CType(resources.GetObject("btAjustarPosicaoVideo.Image"), System.Drawing.Image)
        Me.btAjustarPosicaoVideo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAjustarPosicaoVideo.Name = "btAjustarPosicaoVideo"
        Me.btAjustarPosicaoVideo.Size = New System.Drawing.Size(48, 22)
        Me.btAjustarPosicaoVideo.Text = "Ajustar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btRefresh
        '
        Me.btRefresh.Image = My.Resources.Resources.refresh
        Me.btRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.Size = New System.Drawing.Size(66, 22)
        Me.btRefresh.Text = "Refresh"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btFullScreen
        '
        Me.btFullScreen.Image = My.Resources.Resources.fullscreen
        Me.btFullScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btFullScreen.Name = "btFullScreen"
        Me.btFullScreen.Size = New System.Drawing.Size(81, 22)
        Me.btFullScreen.Text = "FullScreen"
        '
        'btOpenFrmVideo
        '
        Me.btOpenFrmVideo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btOpenFrmVideo.Image = CType(resources.GetObject("btOpenFrmVideo.Image"), System.Drawing.Image)
        Me.btOpenFrmVideo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btOpenFrmVideo.Name = "btOpenFrmVideo"
        Me.btOpenFrmVideo.Size = New System.Drawing.Size(100, 22)
        Me.btOpenFrmVideo.Text = "Abre Form Video"
        '
        'frmTesteLixo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.abstract10
        Me.ClientSize = New System.Drawing.Size(1312, 827)
        Me.Controls.Add(Me.menuSuperior)
        Me.Controls.Add(Me.pn01)
        Me.KeyPreview = True
        Me.Name = "frmTesteLixo"
        Me.Text = "frmTesteLixo"
        Me.pn01.ResumeLayout(False)
        Me.menuSuperior.ResumeLayout(False)
        Me.menuSuperior.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pn01 As Panel
    Friend WithEvents pnVideo As Panel
    Friend WithEvents menuSuperior As ToolStrip
    Friend WithEvents txtPosVideoTop As ToolStripTextBox
    Friend WithEvents btAjustarPosicaoVideo As ToolStripButton
    Friend WithEvents btRefresh As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents txtTamVideoLargura As ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents txtPosVideoLeft As ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripLabel4 As ToolStripLabel
    Friend WithEvents txtTamVideoAltura As ToolStripTextBox
    Friend WithEvents btFullScreen As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents btOpenFrmVideo As ToolStripButton
End Class
