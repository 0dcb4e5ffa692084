<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebugger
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
        Me.cbxOpcoes = New System.Windows.Forms.ComboBox()
        Me.txtDebugger = New System.Windows.Forms.TextBox()
        Me.btDebugRun = New System.Windows.Forms.Button()
        Me.btClipboardCopiar = New System.Windows.Forms.Button()
        Me.lbErroRetorno = New System.Windows.Forms.Label()
        Me.btLimpar = New System.Windows.Forms.Button()
        Me.btEnviarDebugPorEmail = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbxOpcoes
        '
        Me.cbxOpcoes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOpcoes.FormattingEnabled = True
        Me.cbxOpcoes.Location = New System.Drawing.Point(12, 23)
        Me.cbxOpcoes.Name = "cbxOpcoes"
        Me.cbxOpcoes.Size = New System.Drawing.Size(417, 21)
        Me.cbxOpcoes.TabIndex = 0
        '
        'txtDebugger
        '
        Me.txtDebugger.Location = New System.Drawing.Point(12, 98)
        Me.txtDebugger.Multiline = True
        Me.txtDebugger.Name = "txtDebugger"
        Me.txtDebugger.ReadOnly = True
        Me.txtDebugger.Size = New System.Drawing.Size(760, 401)
        Me.txtDebugger.TabIndex = 1
        '
        'btDebugRun
        '
        Me.btDebugRun.Location = New System.Drawing.Point(463, 23)
        Me.btDebugRun.Name = "btDebugRun"
        Me.btDebugRun.Size = New System.Drawing.Size(103, 33)
        Me.btDebugRun.TabIndex = 2
        Me.btDebugRun.Text = "Executar"
        Me.btDebugRun.UseVisualStyleBackColor = True
        '
        'btClipboardCopiar
        '
        Me.btClipboardCopiar.Location = New System.Drawing.Point(603, 516)
        Me.btClipboardCopiar.Name = "btClipboardCopiar"
        Me.btClipboardCopiar.Size = New System.Drawing.Size(173, 33)
        Me.btClipboardCopiar.TabIndex = 3
        Me.btClipboardCopiar.Text = "Copiar para clipboard"
        Me.btClipboardCopiar.UseVisualStyleBackColor = True
        '
        'lbErroRetorno
        '
        Me.lbErroRetorno.AutoSize = True
        Me.lbErroRetorno.Location = New System.Drawing.Point(12, 71)
        Me.lbErroRetorno.Name = "lbErroRetorno"
        Me.lbErroRetorno.Size = New System.Drawing.Size(55, 13)
        Me.lbErroRetorno.TabIndex = 4
        Me.lbErroRetorno.Text = "Resposta:"
        '
        'btLimpar
        '
        Me.btLimpar.Location = New System.Drawing.Point(424, 516)
        Me.btLimpar.Name = "btLimpar"
        Me.btLimpar.Size = New System.Drawing.Size(173, 33)
        Me.btLimpar.TabIndex = 5
        Me.btLimpar.Text = "Limpar"
        Me.btLimpar.UseVisualStyleBackColor = True
        '
        'btEnviarDebugPorEmail
        '
        Me.btEnviarDebugPorEmail.Location = New System.Drawing.Point(15, 516)
        Me.btEnviarDebugPorEmail.Name = "btEnviarDebugPorEmail"
        Me.btEnviarDebugPorEmail.Size = New System.Drawing.Size(217, 33)
        Me.btEnviarDebugPorEmail.TabIndex = 6
        Me.btEnviarDebugPorEmail.Text = "Enviar Dados ao Suporte Técnico"
        Me.btEnviarDebugPorEmail.UseVisualStyleBackColor = True
        '
        'frmDebugger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.btEnviarDebugPorEmail)
        Me.Controls.Add(Me.btLimpar)
        Me.Controls.Add(Me.lbErroRetorno)
        Me.Controls.Add(Me.btClipboardCopiar)
        Me.Controls.Add(Me.btDebugRun)
        Me.Controls.Add(Me.txtDebugger)
        Me.Controls.Add(Me.cbxOpcoes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDebugger"
        Me.Text = "frmDebugger"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbxOpcoes As System.Windows.Forms.ComboBox
    Friend WithEvents txtDebugger As System.Windows.Forms.TextBox
    Friend WithEvents btDebugRun As System.Windows.Forms.Button
    Friend WithEvents btClipboardCopiar As System.Windows.Forms.Button
    Friend WithEvents lbErroRetorno As System.Windows.Forms.Label
    Friend WithEvents btLimpar As System.Windows.Forms.Button
    Friend WithEvents btEnviarDebugPorEmail As System.Windows.Forms.Button
End Class
