Imports Xunit

<Collection("DorreVex")>
Public Class DorreVexTests
    Private ReadOnly Clinica As DorreVexClinica

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    ' A remote task goes through the main form's own dispatch (ExecutarComandos), as the task thread
    ' hands it over: PING answers PONG.
    <Fact>
    Public Sub Ping_RespondePong()
        Assert.Equal("PONG", Clinica.ExecutarTexto("PING", ""))
    End Sub
End Class
