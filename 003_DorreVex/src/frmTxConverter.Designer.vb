<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTxConverter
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
    Public WithEvents TxTextControl1 As AxTx4oleLib.AxTXTextControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTxConverter))
        Me.TxTextControl1 = New AxTx4oleLib.AxTXTextControl()
        CType(Me.TxTextControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxTextControl1
        '
        Me.TxTextControl1.Location = New System.Drawing.Point(12, 24)
        Me.TxTextControl1.Name = "TxTextControl1"
        Me.TxTextControl1.OcxState = CType(resources.GetObject("TxTextControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TxTextControl1.Size = New System.Drawing.Size(260, 125)
        Me.TxTextControl1.TabIndex = 0
        '
        'frmTxConverter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 163)
        Me.Controls.Add(Me.TxTextControl1)
        Me.Name = "frmTxConverter"
        Me.Text = "frmTxConverter"
        CType(Me.TxTextControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
