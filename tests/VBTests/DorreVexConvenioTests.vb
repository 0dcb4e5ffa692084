Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>DorreVex's CONVENIO task (cmdConvenio) through the main form's dispatch, on the shared sample clinic.</summary>
<Collection("DorreVex")>
Public Class DorreVexConvenioTests
    Private ReadOnly Clinica As DorreVexClinica

    ''' <summary>
    ''' xUnit passes in the one clinic shared by the whole "DorreVex" collection, so data written by
    ''' the collection's other tests is seen here too.
    ''' </summary>
    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    <Fact>
    Public Sub Convenio_GetAllListaTodos()
        ' ToDictionary throws on a repeated CodConvenio, so a code listed twice also fails the
        ' test.
        Dim Nomes = JArray.Parse(Clinica.ExecutarTexto("CONVENIO", "GET_ALL")).ToDictionary(Function(c) CInt(c("CodConvenio")), Function(c) CStr(c("NomeConvenio")))
        Assert.False(DorreVex.cmdHandlers.cmdConvenio.LastEventHadError)
        Assert.Equal("UNIMED", Nomes(2))
        Assert.Equal("SAUDE BALCAO", Nomes(32))   ' not shown online, listed all the same
    End Sub

    <Fact>
    Public Sub Convenio_AgendaOnlineSoAtivosMostrados()
        Dim Lista = JArray.Parse(Clinica.ExecutarTexto("CONVENIO", "GET_CONVS_AGONLINE", DorreVexClinica.NS))
        ' Equal on the array needs exactly one entry, 31; code 32, which GET_ALL lists, must be
        ' left out here.
        Assert.Equal({31}, Lista.Select(Function(c) CInt(c("CodConvenio"))).ToArray())
    End Sub

    <Fact>
    Public Sub Convenio_ComandoDesconhecido()
        ' An unknown CONVENIO subcommand returns Nothing, and the handler's error flag must still
        ' be false afterwards.
        Assert.Null(Clinica.Executar("CONVENIO", "GET_UM"))
        Assert.False(DorreVex.cmdHandlers.cmdConvenio.LastEventHadError)
    End Sub
End Class
