''' <summary>
''' Shows in full one line of the main window's event list (double-click, debug mode only).
''' </summary>
Public Class frmDetalhar

    Public Sub New(ByVal NS As String, ByVal Linha As String, ByVal URL As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Detalhar - " & NS & " - " & URL
        txtDetalhe.Text = Linha
    End Sub

End Class
