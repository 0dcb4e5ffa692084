/*
 * Exposes a COM-visible class that checks a member's eligibility with a TISS health-insurance web
 * service and can also post arbitrary TISS XML. The eligibility check builds a request with
 * montaXMLVerificarElegibilidade, which signs its fields with an MD5 value from CreateMD5. It then
 * sends the request through WebServiceTISS inside a SOAP envelope and reads answer tags from the
 * reply. WebServiceTISS reports any exception during the request as an empty string, which the
 * caller treats as a server failure. The static register and unregister functions add and remove
 * the extra registry entries COM clients use.
 */
using System;
using System.Linq;
using System.Text;
using System.Runtime.InteropServices;
using System.Net;
using Microsoft.VisualBasic;
using Microsoft.Win32;
using System.Security.Cryptography;
using System.Xml;
using System.Reflection;
using Microsoft.VisualBasic.CompilerServices;
using System.IO;

namespace TissWS.TISS
{
    /// <summary>
    /// The fixed GUID keeps the CLSID the same on every build, so registered COM clients keep
    /// finding the class, while TissWSInterface is the interface they get by default.
    /// </summary>
    [Guid("886D1D54-2F8A-449E-A2B7-FBE56C63B744")]
    [ComDefaultInterface(typeof(TissWSInterface))]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]

    public class WebServices : TissWSInterface
    {
        #region - Constantes

        const string cURL_WS_VerificaElegibilidade = "http://203.0.113.10:8050/services/tiss_V3_03/verificaElegibilidade.ijs";
        const string cRegistroANS = "000000";
        /// <summary>
        /// Written into the Padrao element and also part of the hash input.
        /// </summary>
        const string cPadraoTiss = "3.03.02";
        /// <summary>
        /// Passed as CnpjOperadora and written into the request's origem CNPJ element, while
        /// cCNPJDaldarenFisioterapia becomes cnpjContratado; both enter the hash.
        /// </summary>
        const string cCNPJDaldarenUberlandia = "00000000000100";
        const string cCNPJDaldarenFisioterapia = "00000000000200";
        const string cMatriculaInvalida = "00000000000000000";
        // The eligibility address can be pointed elsewhere (e.g. this machine) by the TISSWS_URL_ELEGIBILIDADE setting.
        static string URL_WS_VerificaElegibilidade => Environment.GetEnvironmentVariable("TISSWS_URL_ELEGIBILIDADE") ?? cURL_WS_VerificaElegibilidade;
        #endregion
        public WebServices()
        {
        }

        [ComVisible(true)]
        public string Teste(string Valor)
        {
            return Valor;
        }

        /// <summary>
        /// NomePaciente is both input and output: its incoming value is sent and hashed as
        /// nomeBeneficiario, and on an "S" reply it is replaced by the returned name. erro is only
        /// written on an empty reply, an "N" reply carrying descricaoGlosa, or an exception; any
        /// other answer returns false and leaves erro as it was.
        /// </summary>
        [ComVisible(true)]
        public bool VerificaMatriculaValidaDaldarenUberlancia(string Matricula, ref string NomePaciente, ref string erro)
        {
            try
            {
                string RetornoWS = "";
                string xml_Elegibilidade = "";
                // The sequence number is always "1" and the contractor name is the literal
                // "NomeContratado"; both travel in the request and in its hash.
                xml_Elegibilidade = montaXMLVerificarElegibilidade("1", Matricula, NomePaciente, "NomeContratado", cCNPJDaldarenFisioterapia, cRegistroANS, cCNPJDaldarenUberlandia);

                RetornoWS = WebServiceTISS(URL_WS_VerificaElegibilidade, xml_Elegibilidade);
                // An empty string is how WebServiceTISS reports a failed request.
                if (RetornoWS.Length > 0)
                {

                    // Carrega retorno do webservice em um objeto XML
                    XmlDocument xmldoc = new XmlDocument();
                    // With no resolver, LoadXml does not fetch DTDs or external entities
                    // referenced by the reply.
                    xmldoc.XmlResolver = null;
                    xmldoc.LoadXml(RetornoWS);

                    // GetElementsByTagName matches the qualified name, so these lookups only find
                    // elements written with the ans prefix. If a tag is absent, Item(0) yields
                    // null and reading InnerXml throws into the outer catch, which returns false
                    // with the exception message in erro.
                    XmlNode no;
                    // Carrega tag referente a resposta da solicitaÁ„o da Matricula
                    no = xmldoc.GetElementsByTagName("ans:respostaSolicitacao").Item(0);

                    // Se for S, su·rio v·lido
                    if (no.InnerXml.Trim().ToUpper() == "S")
                    {
                        // Carrega tag referente ao Nome do beneficiario
                        no = xmldoc.GetElementsByTagName("ans:nomeBeneficiario").Item(0);
                        // InnerXml keeps entity escapes, so a name containing & comes back as
                        // &amp;.
                        NomePaciente = no.InnerXml;
                        return true;
                    }
                    else if (no.InnerXml.Trim().ToUpper() == "N")
                    {
                        // A missing descricaoGlosa is caught here so the method still returns
                        // false, with erro keeping its incoming value.
                        try
                        {
                            // Caso contr·rio carrega a mensagem de erro retornada pelo ws
                            no = xmldoc.GetElementsByTagName("ans:descricaoGlosa").Item(0);
                            erro = no.InnerXml;
                        }
                        catch (Exception ex)
                        {
                        }
                        return false;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    erro = "Ocorreu um erro ao acessar os servidores.";
                    return false;
                }
            }
            catch (Exception ex)
            {
                erro = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Wraps Xml unchanged inside a SOAP 1.1 envelope, POSTs it to Url and returns the raw
        /// response text. Xml must be a body fragment without its own XML declaration, since the
        /// envelope already starts with one.
        /// </summary>
        [ComVisible(true)]
        public string WebServiceTISS(string Url, string Xml)
        {
            StringBuilder xml_envelope = new StringBuilder();
            
            // Monta o cabeÁalho correto para a requisicao, sendo obrigatoria a chamada no padr„o utilizado pela DALDAREN
            xml_envelope.Append("<?xml version=\"1.0\" encoding=\"iso-8859-1\" ?>");
            xml_envelope.Append("<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\">");
            xml_envelope.Append("<soapenv:Header/>");
            xml_envelope.Append("<soapenv:Body>");
            xml_envelope.Append(Xml);
            xml_envelope.Append("</soapenv:Body>");
            xml_envelope.Append("</soapenv:Envelope>");

            string XMLSoap = xml_envelope.ToString();

            try
            {
                // Encoding as ISO-8859-1 matches the declaration written above; characters outside
                // that set become '?'.
                byte[] Buffer = System.Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(XMLSoap);

                WebRequest Req = WebRequest.Create(Url);
                // The SOAPAction header carries the endpoint URL itself.
                Req.Headers.Add("SOAPAction", Url);
                // ContentLength is the byte count of the encoded envelope, where each ISO-8859-1
                // character, é included, takes one byte.
                Req.ContentLength = Buffer.Length;
                Req.Method = "POST";

                Stream requestStream = Req.GetRequestStream();
                requestStream.Write(Buffer, 0, Buffer.Length);
                requestStream.Close();

                WebResponse Rsp = Req.GetResponse();
                Stream responseStream = Rsp.GetResponseStream();

                // StreamReader decodes as UTF-8 unless the reply starts with a byte order mark;
                // the response's declared charset is not consulted.
                StreamReader streamReader = new StreamReader(responseStream);
                string soapResponse = streamReader.ReadToEnd();

                responseStream.Close();
                streamReader.Close();
                Rsp.Close();

                return soapResponse;
            }
            catch (Exception ex)
            {
                // Any failure, including HTTP error statuses that GetResponse raises as
                // WebException, becomes an empty string and the exception is discarded.
                return "";
            }
        }

        /// <summary>
        /// Builds a pedidoElegibilidadeWS document with a cabecalho header, a pedidoElegibilidade
        /// body and a hash element. incluirHeader adds an XML declaration, which stays off by
        /// default because WebServiceTISS writes its own.
        /// </summary>
        private string montaXMLVerificarElegibilidade(string SequencialTransacao, String Matricula, String NomePaciente, String NomeContratado, String CnpjContratado, String RegistroANSOperadora, String CnpjOperadora = "00000000000100", bool incluirHeader = false)
        {
            StringBuilder dadosHash = new StringBuilder();
            StringBuilder xml = new StringBuilder();

            // VariaveisUsadas Para O HASH
            string tipoTransacao = "VERIFICA_ELEGIBILIDADE";
            string sequenciaTransacao = SequencialTransacao;
            // Date and time are read once into locals so the hash and the XML carry identical
            // values.
            string dataRegistroTransacao = DateAndTime.Now.ToString("yyyy-MM-dd");
            string horaRegistroTransacao = DateAndTime.Now.ToString("HH:mm:ss");
            string cnpjOperadora = CnpjOperadora;
            string registroANSOperadora = RegistroANSOperadora;
            string Padrao = cPadraoTiss;
            string cnpjContratado = CnpjContratado;
            string nomeContratado = NomeContratado;
            string usuario = Matricula;
            string nomeBeneficiario = NomePaciente;

            // The hash input is the field values joined with no separators in this fixed order,
            // using the raw unescaped text; e.g. the transaction type followed by sequence "1"
            // starts as "VERIFICA_ELEGIBILIDADE1". Any field added to or reordered here changes
            // the hash.
            dadosHash.Append(tipoTransacao + sequenciaTransacao + dataRegistroTransacao + horaRegistroTransacao + cnpjOperadora + registroANSOperadora + Padrao + cnpjContratado + nomeContratado + usuario + nomeBeneficiario);

            if (incluirHeader)
            {
                xml.Append("<?xml version=\"1.0\" encoding=\"iso-8859-1\" ?>");    
            }
            xml.Append("<pedidoElegibilidadeWS xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">");
            xml.Append("<cabecalho xmlns=\"http://www.ans.gov.br/padroes/tiss/schemas\">");
            xml.Append("<identificacaoTransacao>");
            xml.Append("<tipoTransacao>" + tipoTransacao + "</tipoTransacao>");
            xml.Append("<sequenciaTransacao>" + sequenciaTransacao + "</sequenciaTransacao>");
            xml.Append("<dataRegistroTransacao>" + dataRegistroTransacao + "</dataRegistroTransacao>");
            xml.Append("<horaRegistroTransacao>" + horaRegistroTransacao + "</horaRegistroTransacao>");
            xml.Append("</identificacaoTransacao>");
            xml.Append("<origem>");
            xml.Append("<identificacaoPrestador>");
            xml.Append("<CNPJ>" + cnpjOperadora + "</CNPJ>");
            xml.Append("</identificacaoPrestador>");
            xml.Append("</origem>");
            xml.Append("<destino>");
            xml.Append("<registroANS>" + registroANSOperadora + "</registroANS>");
            xml.Append("</destino>");
            xml.Append("<Padrao>" + Padrao + "</Padrao>");
            xml.Append("</cabecalho>");
            xml.Append("<pedidoElegibilidade xmlns=\"http://www.ans.gov.br/padroes/tiss/schemas\">");
            xml.Append("<dadosPrestador>");
            // Only the four body fields go through SecurityElement.Escape; header values are
            // written as given.
            xml.Append("<cnpjContratado>" + System.Security.SecurityElement.Escape(cnpjContratado) + "</cnpjContratado>");
            xml.Append("<nomeContratado>" + System.Security.SecurityElement.Escape(nomeContratado) + "</nomeContratado>");
            xml.Append("</dadosPrestador>");
            xml.Append("<numeroCarteira>" + System.Security.SecurityElement.Escape(usuario) + "</numeroCarteira>");
            xml.Append("<nomeBeneficiario>" + System.Security.SecurityElement.Escape(nomeBeneficiario) + "</nomeBeneficiario>");
            xml.Append("</pedidoElegibilidade>");
            // The MD5 covers the values gathered in dadosHash, not the XML text.
            xml.Append("<hash xmlns=\"http://www.ans.gov.br/padroes/tiss/schemas\">" + CreateMD5(dadosHash.ToString()) + "</hash>");
            xml.Append("</pedidoElegibilidadeWS>");

            return xml.ToString();
        }

        /// <summary>
        /// Returns the MD5 of the ISO-8859-1 bytes of input as 32 uppercase hex digits, two per
        /// each of the 16 hash bytes; a byte 0x0A becomes "0A".
        /// </summary>
        private static string CreateMD5(string input)
        {
            // Use input string to calculate MD5 hash
            System.Text.Encoding objEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1");

            using (System.Security.Cryptography.MD5 md5 = System.Security.Cryptography.MD5.Create())
            {
                byte[] inputBytes = objEncoding.GetBytes(input);
                byte[] hashBytes = md5.ComputeHash(inputBytes);

                // Convert the byte array to hexadecimal string
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < (hashBytes.Length); i++)
                {
                    sb.Append(hashBytes[i].ToString("X2"));
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// Runs when the assembly is registered for COM, with key holding the class's CLSID path
        /// under HKEY_CLASSES_ROOT.
        /// </summary>
        [ComRegisterFunction]
        public static void RegisterFunction(string key)
        {
            // Remove the HKEY_CLASSES_ROOT\ from the passed key as I need it to
            // open the parent key.
            StringBuilder builder = new StringBuilder(key);
            builder.Replace(@"HKEY_CLASSES_ROOT\", "");
            // Open the CLSID\{guid} key for write access
            RegistryKey regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(builder.ToString(), true);
            // And create the 'Control' key - this allows it to show up in 
            // the ActiveX control container 
            RegistryKey ctrl = regKey.CreateSubKey("Control");
            ctrl.Close();
            // Next create the CodeBase entry - needed if not string named and GACced.
            RegistryKey inprocServer32 = regKey.OpenSubKey("InprocServer32", true);
            // Assembly.CodeBase is a file URI rather than a plain path.
            inprocServer32.SetValue("CodeBase",
        Assembly.GetExecutingAssembly().CodeBase);
            inprocServer32.Close();
            // Finally close the main key
            regKey.Close();
        }

        /// <summary>
        /// Runs on COM unregistration with the same CLSID path as RegisterFunction and removes the
        /// Control key that RegisterFunction created.
        /// </summary>
        [ComUnregisterFunction]
        public static void UnRegisterFunction(string key)
        {
            // Remove the HKEY_CLASSES_ROOT\ from the passed key as I need it to
            // open the parent key.
            StringBuilder builder = new StringBuilder(key);
            builder.Replace(@"HKEY_CLASSES_ROOT\", "");

            // Open HKCR\CLSID\{guid} for write access
            RegistryKey regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(
            builder.ToString(), true);
            // Delete the 'Control' key, but don't throw an exception if it does not exist
            regKey.DeleteSubKey("Control", false);
            // Next open up InprocServer32
            RegistryKey key32 = regKey.OpenSubKey("InprocServer32", true);
            // And delete the CodeBase key, again not throwing if missing
            regKey.DeleteSubKey("CodeBase", false);
            // Finally close the main key
            regKey.Close();
        }
    }
}
