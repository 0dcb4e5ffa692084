''' <summary>
''' The tray menu's "Informações": the version, the serial number and the system folder.
''' </summary>
Public Class frmInformacoes

    Private Sub frmInformacoes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        lbInformacoes.Text = "DorreVex " & gVersao & vbNewLine & _
                             "Número de série: " & NumeroSerieSistema & vbNewLine & _
                             "Pasta do sistema: " & Principal.DiretorioSistema
    End Sub

End Class
