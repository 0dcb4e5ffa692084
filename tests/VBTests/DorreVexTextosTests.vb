Imports Xunit
Imports System.Text.Encoding

' The jobs that go through the text converter frmTxConverter: its conversions, and the handlers
' LAUDO, OBSGERAL, HISTORICO, RECEITA, ANEXOS, IMPRESSOSGERAIS and ESTOQUE through the form's dispatch.
<Collection("DorreVex")>
Public Class DorreVexTextosTests
    Private ReadOnly Clinica As DorreVexClinica

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    <Fact>
    Public Sub TxConverter_ConverteRtfEmTextoHtmlERtf()
        Dim conversor As New DorreVex.frmTxConverter
        conversor.SetValorRTF("{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Laudo \b normal\b0  do paciente\par}")
        Assert.Contains("Laudo normal do paciente", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eAnsiText)))
        Assert.Contains("<b>normal", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eHTML)))
        Assert.StartsWith("{\rtf1", UTF8.GetString(conversor.GetValorFromTX(DorreVex.frmTxConverter.EnumTipoTexto.eRTF)))
        conversor.Close()
    End Sub

    ' OBSGERAL GET_OBSGERAL_BYID: the note 501 (RTF) comes back in JSON as text (2), or as RTF (1);
    ' without the format parameter the exception text comes back and the task is marked as failed.
    <Fact>
    Public Sub ObsGeral_ObtemNotaComoTexto()
        Dim Nota = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501;2"))
        Assert.Equal("Retorno em trinta dias", Nota("Obs").ToString().Trim())
        Assert.StartsWith("{\rtf1", Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501;1"))("Obs").ToString())
        Assert.Contains("IndexOutOfRange", Clinica.ExecutarTexto("OBSGERAL", "GET_OBSGERAL_BYID", "501"))
        Assert.True(DorreVex.cmdHandlers.cmdObsLembrete.LastEventHadError)
        Assert.Null(Clinica.Executar("OBSGERAL", "GET_OBS"))
    End Sub

    ' LAUDO: the report 701 of patient 1 as text (its RTF through frmTxConverter), the patient's
    ' report headers, the reports shown to the patient and one of them by header; a bad exam code.
    <Fact>
    Public Sub Laudos_ObtemLaudoCabecalhosEExibicao()
        Dim Laudo = Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_BY_CODEXAMPACI", "701;1"))
        Assert.Contains("Hemograma sem alteracoes", Laudo("LaudoTexto").ToString())
        Assert.Equal("HEMOGRAMA COMPLETO", Laudo("ProcedimentoNome").ToString().Trim())
        Assert.Contains("""CodExamePaciente"":701", Clinica.ExecutarTexto("LAUDO", "GET_LAUDOHEADERS_BY_CODPACIENTE", "1"))
        Assert.Contains("""CodCabLaudo"":700", Clinica.ExecutarTexto("LAUDO", "GET_LAUDOS_EXIBICAO", "1"))
        Assert.Contains("""ExamesPaciCodExamePaciente"":""701""", Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_EXIBICAO_BY_ID", "700;1"))
        Assert.Equal("erro;Codigo de exame invalido", Clinica.ExecutarTexto("LAUDO", "GET_LAUDO_BY_CODEXAMPACI", "x"))
        Assert.Null(Clinica.Executar("LAUDO", "GET_LAUDO"))
    End Sub
End Class
