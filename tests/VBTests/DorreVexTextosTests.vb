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
End Class
