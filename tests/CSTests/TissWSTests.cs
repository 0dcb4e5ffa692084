/*
 * Runs WebServices against a local HttpListener that answers one request with a fixed reply and
 * returns the body it received. WebServiceTISS takes the address as an argument.
 * VerificaMatriculaValidaDaldarenUberlancia reads its address from the TISSWS_URL_ELEGIBILIDADE
 * environment variable and fills the name or the error through its ref arguments.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using TissWS.TISS;
using Xunit;

public class TissWSTests
{
    // Answers each request of the eligibility check from this machine and keeps what it was sent.
    static string Atender(string resposta, Action<int> chamar)
    {
        // Binding to port 0 makes the system pick a free port; the listener is stopped so that
        // HttpListener can take the same port.
        var livre = new TcpListener(IPAddress.Loopback, 0);
        livre.Start();
        int porta = ((IPEndPoint)livre.LocalEndpoint).Port;
        livre.Stop();
        var listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + porta + "/");
        listener.Start();
        string recebido = null;
        // Serves exactly one request: the body is read as ISO-8859-1 and the reply is written as
        // UTF-8.
        var t = new Thread(() =>
        {
            var ctx = listener.GetContext();
            recebido = new StreamReader(ctx.Request.InputStream, Encoding.GetEncoding("ISO-8859-1")).ReadToEnd();
            var b = Encoding.UTF8.GetBytes(resposta);
            ctx.Response.OutputStream.Write(b, 0, b.Length);
            ctx.Response.Close();
        });
        t.Start();
        // The call runs on the test thread. The finally block waits at most five seconds for the
        // server thread and stops the listener even when the call throws; if no request arrived,
        // null is returned.
        try { chamar(porta); } finally { t.Join(5000); listener.Stop(); }
        return recebido;
    }

    /// <summary>
    /// Wraps the given elements in a SOAP envelope whose body holds ans:respostaElegibilidadeWS,
    /// the element the eligibility parser reads.
    /// </summary>
    static string Resposta(string corpo) =>
        "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:ans=\"http://www.ans.gov.br/padroes/tiss/schemas\"><soapenv:Body><ans:respostaElegibilidadeWS>" + corpo + "</ans:respostaElegibilidadeWS></soapenv:Body></soapenv:Envelope>";

    [Fact]
    public void WebServiceTISS_PostsTheEnvelopeAndReturnsTheReply()
    {
        string retorno = null;
        var recebido = Atender("<ok/>", porta => retorno = new WebServices().WebServiceTISS("http://127.0.0.1:" + porta + "/ws", "<pedido>1</pedido>"));
        Assert.Equal("<ok/>", retorno);
        Assert.Contains("<soapenv:Body><pedido>1</pedido></soapenv:Body>", recebido);
        // An address that answers nothing gives an empty reply.
        Assert.Equal("", new WebServices().WebServiceTISS("http://127.0.0.1:1/ws", "<x/>"));
    }

    [Fact]
    public void VerificaMatricula_SFillsTheNameAndNFillsTheError()
    {
        var ws = new WebServices();
        // The name starts non-ASCII, so the request shows whether É is sent as one ISO-8859-1
        // byte; the reply then replaces it.
        string nome = "JOSÉ", erro = "";
        bool ok = false;
        var recebido = Atender(Resposta("<ans:respostaSolicitacao>S</ans:respostaSolicitacao><ans:nomeBeneficiario>MARIA DA SILVA</ans:nomeBeneficiario>"), porta =>
        {
            Environment.SetEnvironmentVariable("TISSWS_URL_ELEGIBILIDADE", "http://127.0.0.1:" + porta + "/");
            ok = ws.VerificaMatriculaValidaDaldarenUberlancia("123456", ref nome, ref erro);
        });
        Assert.True(ok);
        Assert.Equal("MARIA DA SILVA", nome);
        Assert.Contains("<numeroCarteira>123456</numeroCarteira>", recebido);
        // The envelope says ISO-8859-1, and its bytes are that.
        Assert.Contains("<nomeBeneficiario>JOSÉ</nomeBeneficiario>", recebido);

        // Cleared so the check below shows that an N reply leaves the name unfilled.
        nome = "";
        Atender(Resposta("<ans:respostaSolicitacao>N</ans:respostaSolicitacao><ans:descricaoGlosa>Carteira invalida</ans:descricaoGlosa>"), porta =>
        {
            Environment.SetEnvironmentVariable("TISSWS_URL_ELEGIBILIDADE", "http://127.0.0.1:" + porta + "/");
            ok = ws.VerificaMatriculaValidaDaldarenUberlancia("999", ref nome, ref erro);
        });
        // Removed so later tests do not reach this finished listener's address.
        Environment.SetEnvironmentVariable("TISSWS_URL_ELEGIBILIDADE", null);
        Assert.False(ok);
        Assert.Equal("Carteira invalida", erro);
        Assert.Equal("", nome);
    }
}

