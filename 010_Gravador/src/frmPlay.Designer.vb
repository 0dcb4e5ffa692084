<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlay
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlay))
        Me.tmrPosicao = New System.Windows.Forms.Timer(Me.components)
        Me.pnlHistorico = New System.Windows.Forms.Panel()
        Me.btnIniciar = New System.Windows.Forms.Button()
        Me.btnNova = New System.Windows.Forms.Button()
        Me.btnPausar = New System.Windows.Forms.Button()
        Me.lblDuracao = New System.Windows.Forms.Label()
        Me.lblPosicao = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tmrPosicao
        '
        Me.tmrPosicao.Interval = 200
        '
        'pnlHistorico
        '
        Me.pnlHistorico.Location = New System.Drawing.Point(9, 10)
        Me.pnlHistorico.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlHistorico.Name = "pnlHistorico"
        Me.pnlHistorico.Size = New System.Drawing.Size(257, 40)
        Me.pnlHistorico.TabIndex = 4
        '
        'btnIniciar
        '
        Me.btnIniciar.Image = CType(resources.GetObject("btnIniciar.Image"), System.Drawing.Image)
        Me.btnIniciar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnIniciar.Location = New System.Drawing.Point(9, 54)
        Me.btnIniciar.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnIniciar.Name = "btnIniciar"
        Me.btnIniciar.Size = New System.Drawing.Size(25, 23)
        Me.btnIniciar.TabIndex = 7
        Me.btnIniciar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnIniciar.UseVisualStyleBackColor = True
        '
        'btnNova
        '
        Me.btnNova.Image = CType(resources.GetObject("btnNova.Image"), System.Drawing.Image)
        Me.btnNova.Location = New System.Drawing.Point(67, 54)
        Me.btnNova.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnNova.Name = "btnNova"
        Me.btnNova.Size = New System.Drawing.Size(28, 23)
        Me.btnNova.TabIndex = 6
        Me.btnNova.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNova.UseVisualStyleBackColor = True
        '
        'btnPausar
        '
        Me.btnPausar.Image = CType(resources.GetObject("btnPausar.Image"), System.Drawing.Image)
        Me.btnPausar.Location = New System.Drawing.Point(33, 54)
        Me.btnPausar.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnPausar.Name = "btnPausar"
        Me.btnPausar.Size = New System.Drawing.Size(26, 23)
        Me.btnPausar.TabIndex = 5
        Me.btnPausar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPausar.UseVisualStyleBackColor = True
        '
        'lblDuracao
        '
        Me.lblDuracao.AutoSize = True
        Me.lblDuracao.Location = New System.Drawing.Point(236, 59)
        Me.lblDuracao.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDuracao.Name = "lblDuracao"
        Me.lblDuracao.Size = New System.Drawing.Size(34, 13)
        Me.lblDuracao.TabIndex = 8
        Me.lblDuracao.Text = "00:00"
        '
        'lblPosicao
        '
        Me.lblPosicao.AutoSize = True
        Me.lblPosicao.Location = New System.Drawing.Point(193, 59)
        Me.lblPosicao.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPosicao.Name = "lblPosicao"
        Me.lblPosicao.Size = New System.Drawing.Size(34, 13)
        Me.lblPosicao.TabIndex = 9
        Me.lblPosicao.Text = "00:00"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(227, 57)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "/"
        '
        'frmPlay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 80)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblPosicao)
        Me.Controls.Add(Me.lblDuracao)
        Me.Controls.Add(Me.pnlHistorico)
        Me.Controls.Add(Me.btnIniciar)
        Me.Controls.Add(Me.btnNova)
        Me.Controls.Add(Me.btnPausar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPlay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Escutar Áudio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tmrPosicao As Timer
    Friend WithEvents pnlHistorico As Panel
    Friend WithEvents btnIniciar As Button
    Friend WithEvents btnNova As Button
    Friend WithEvents btnPausar As Button
    Friend WithEvents lblDuracao As Label
    Friend WithEvents lblPosicao As Label
    Friend WithEvents Label1 As Label
End Class
