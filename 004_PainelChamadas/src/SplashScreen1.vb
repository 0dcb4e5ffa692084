''' <summary>
''' Shown by Main while the panel starts; the main form's constructor closes it.
''' </summary>
Public NotInheritable Class SplashScreen1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(420, 160)
        Me.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                        .Font = New Font("Microsoft Sans Serif", 14.0!, FontStyle.Bold),
                        .Text = "Painel de Chamadas" & vbNewLine & ClasseVersao.getVersaoPainelChamadas()})
    End Sub

End Class
