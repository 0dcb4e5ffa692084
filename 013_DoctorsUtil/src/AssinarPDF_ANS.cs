/*
 * Signs PDF files with a certificate from the current Windows user's personal store and embeds
 * professional and document-type metadata, all exposed to COM clients. A caller sets inputPDF and
 * outputPDF, calls ReloadCerts to pick a certificate by the first segment of its subject name,
 * then calls Assinar. Assinar writes the metadata, sets up the signature appearance and hands
 * iText a MyExternalSignature2. That object's Sign calls back into the static Sign here, which
 * reopens the store, finds the same certificate by the saved name and returns an RSA SHA-256
 * signature. The chosen certificate lives in static fields shared by every instance and is cleared
 * at the end of each Assinar, so ReloadCerts must precede every Assinar call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using iTextSharp.text;
using iTextSharp.text.pdf;
using System.Security.Cryptography.X509Certificates;
using iTextSharp.text.pdf.security;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using System.Security.Cryptography;
using Org.BouncyCastle.Cms;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using iTextSharp.text.xml.xmp;
using Org.BouncyCastle.Asn1.X509;
using Microsoft.VisualBasic.CompilerServices;

namespace DoctorsUtil
{
    [ComVisible(true),
    Guid("C7447509-5382-43F8-8C9E-ED3E5BBEFEE9")]
    public interface IAssinarPDF_ANS
    {
        /// <summary>
        /// Mirrors the class's own TipoImpresso member for member and number for number; Assinar
        /// converts one to the other by numeric value, so both lists must stay identical.
        /// </summary>
        enum TipoImpresso
        {
            Prescrição_medicamento = 1,
            Atestado_medico = 2,
            Solicitacao_exame = 3,
            Laudo_laboratorial = 4,
            Sumaria_alta = 5,
            Registro_atendimento_clinico = 6,
            Dispensacao_medicamento = 7,
            Vacinacao = 8,
            Relatorio_Medico = 9
        }
        string inputPDF
        {
            get;
            set;
        }
        string outputPDF
        {
            get;
            set;
        }
        void ReloadCerts(string nameCert);
        bool Assinar(string SigReason, string SigContact, string SigLocation, 
            bool visible, string Reg_Profissional_Med, string UF_Reg_Prof, 
            string Especialidade, TipoImpresso TipoImpresso);
    }
    [ComVisible(true),
    Guid("E2151913-A668-4842-BA67-5D8E43B5A976"),
    ComDefaultInterface(typeof(IAssinarPDF_ANS)),
    ClassInterface(ClassInterfaceType.AutoDual)]
    public class AssinarPDF_ANS : IAssinarPDF_ANS
    {
        // Creating our variables
        [ComVisible(true)]
        public string inputPDF;
        [ComVisible(true)]
        public string outputPDF;
        /// <summary>
        /// Name matched by ReloadCerts; Sign uses it to find the certificate again, because only
        /// the parsed public certificate is kept, not the private key.
        /// </summary>
        [ComVisible(true)]
        private static string nomeCertificado;
        /// <summary>
        /// One-element chain holding only the signer's certificate in BouncyCastle form; no
        /// intermediate or root certificates are added, and it is passed as-is to SignDetached.
        /// </summary>
        private static Org.BouncyCastle.X509.X509Certificate[] chain;
        private static byte[] key;
        private static RSACryptoServiceProvider rsaProvider;
        /// <summary>
        /// Set only when a matching certificate with a private key is found; Sign and Assinar do
        /// nothing without it, and Assinar clears it after every attempt.
        /// </summary>
        private static bool CeritificadoEncontrado = false;
        private static string Alg;

        public AssinarPDF_ANS()
        {
        }

        [ComVisible(true)]
        string IAssinarPDF_ANS.inputPDF
        {
            get { return inputPDF; }
            set { inputPDF = value; }
        }
        [ComVisible(true)]
        string IAssinarPDF_ANS.outputPDF
        {
            get { return outputPDF; }
            set { outputPDF = value; }
        }
        /// <summary>
        /// Digest name handed to MyExternalSignature2; ReloadCerts and Sign both set it to SHA256,
        /// matching the digest AssinarComSha256 actually uses.
        /// </summary>
        public static string Tp_Alg
        {
            get { return Alg; }
            set { Alg = value; }
        }

        /// <summary>
        /// Compares the first comma-separated segment of each subject name, case-sensitively, with
        /// nameCert. That segment includes its attribute prefix, so nameCert must be given in the
        /// same form, for example "CN=Some Name". Every match with a private key overwrites chain,
        /// so the last such certificate wins. With no match, the previous state is left as it was.
        /// </summary>
        [ComVisible(true)]
        public void ReloadCerts(string nameCert)
        {
            string[] partesDoNomeDoCertificado;

            X509Store certStore = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            certStore.Open(OpenFlags.MaxAllowed | OpenFlags.OpenExistingOnly);
            // The true arguments keep only certificates that pass the validity checks, so expired
            // or invalid certificates are never considered.
            X509Certificate2Collection certCollection = certStore.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);
            
            foreach (X509Certificate2 cetificado in certCollection)
            {
                partesDoNomeDoCertificado = cetificado.SubjectName.Name.Split(',');
                //Parte 0 é o nome do cetificado
                if (string.Compare(partesDoNomeDoCertificado[0], nameCert, false) == 0)
                {
                    nomeCertificado = nameCert;
                    //Verifica se o certificado possui a chave privada.
                    if (cetificado.HasPrivateKey)
                    {
                        Tp_Alg = "SHA256";
                        Org.BouncyCastle.X509.X509CertificateParser cp = new Org.BouncyCastle.X509.X509CertificateParser();
                        // Only the public certificate's raw bytes are parsed here; the private key
                        // is read again on each Sign call.
                        chain = new Org.BouncyCastle.X509.X509Certificate[] { cp.ReadCertificate(cetificado.RawData) };
                        CeritificadoEncontrado = true;
                    }
                }
            }
        }
        /// <summary>
        /// Called through MyExternalSignature2 with the bytes iText wants signed. It repeats the
        /// ReloadCerts search using the saved nomeCertificado and returns the raw RSA signature
        /// from the first matching certificate whose key can sign. Key access and signing errors
        /// are only printed to the debug output, and the loop moves on to the next match.
        /// </summary>
        public static byte[] Sign(byte[] Arquivo)
        {
            if (CeritificadoEncontrado)
            {
                RSA key_certi = default(RSA);
                string[] partesDoNomeDoCertificado;
                X509Store certStore = new X509Store(StoreName.My, StoreLocation.CurrentUser);
                certStore.Open(OpenFlags.OpenExistingOnly);
                X509Certificate2Collection certCollection = certStore.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);
                foreach (X509Certificate2 cetificado in certCollection)
                {
                    partesDoNomeDoCertificado = cetificado.SubjectName.Name.Split(',');
                    //Parte 0 é o nome do cetificado
                    if (string.Compare(partesDoNomeDoCertificado[0], nomeCertificado, false) == 0)
                    {
                        //Verifica se o certificado possui a chave privada.
                        if (cetificado.HasPrivateKey)
                        {
                            try
                            {
                                // If reading the key fails, key_certi stays null and the signing
                                // call below throws; that is caught and printed, so the next
                                // certificate can be tried.
                                key_certi = (RSA)cetificado.PrivateKey;
                            }
                            catch (Exception e)
                            {
                                Debug.Print("Nao consigo acessar chave privada: " + e.Message);
                            }
                            try
                            {
                                // Keys that are not backed by a CryptoAPI provider fail this cast
                                // and land in the outer catch, so such certificates are skipped.
                                rsaProvider = (RSACryptoServiceProvider)key_certi;
                                try
                                {
                                    key = AssinarComSha256(rsaProvider, Arquivo);
                                    Tp_Alg = "SHA256";
                                    return key;
                                }
                                catch (Exception e)
                                {
                                    Debug.Print("Nao consigo assinar com SHA256: " + e.Message);
                                }
                            }
                            catch (Exception ex)
                            { Debug.Print("Tentativa de assinar e receber o HASH " + ex.Message); }
                        }
                    }
                }
                // Reached when no certificate matched or signing failed, so this returns null.
                return null;
            }
            else return null;
        }

        /// <summary>
        /// Signs with SHA-256 using the given key. Keys held under the basic RSA provider (type 1)
        /// can reject SHA-256. On a CryptographicException the same key container is therefore
        /// reopened under provider type 24, which supports SHA-256, and the data is signed again.
        /// Any other provider type rethrows.
        /// </summary>
        private static byte[] AssinarComSha256(RSACryptoServiceProvider provedor, byte[] dados)
        {
            try
            {
                return provedor.SignData(dados, System.Security.Cryptography.SHA256.Create());
            }
            catch (CryptographicException)
            {
                CspKeyContainerInfo info = provedor.CspKeyContainerInfo;
                if (info.ProviderType != 1)
                    throw;
                // Copies the container name, key number and machine-store flag so the new provider
                // opens the existing key instead of creating one; UseExistingKey makes it fail if
                // the container is missing.
                CspParameters parametros = new CspParameters(24, null, info.KeyContainerName);
                parametros.KeyNumber = (int)info.KeyNumber;
                parametros.Flags = CspProviderFlags.UseExistingKey;
                if (info.MachineKeyStore)
                    parametros.Flags |= CspProviderFlags.UseMachineKeyStore;
                using (RSACryptoServiceProvider provedorAes = new RSACryptoServiceProvider(parametros))
                {
                    return provedorAes.SignData(dados, System.Security.Cryptography.SHA256.Create());
                }
            }
        }

        /// <summary>
        /// Signs inputPDF into outputPDF with the certificate chosen by ReloadCerts and returns
        /// true only when SignDetached completes. Every exception, including unreadable input or a
        /// signing failure, is swallowed and reported as false. Whatever the outcome, the selected
        /// certificate is forgotten at the end.
        /// </summary>
        [ComVisible(true)]
        public bool Assinar(string SigReason, string SigContact, string SigLocation, bool visible, string Reg_Profissional_Med, string UF_Reg_Prof, string Especialidade, IAssinarPDF_ANS.TipoImpresso TipoImpresso)
        {
            bool execultada = false;
            if (CeritificadoEncontrado)
            {
                try
                {
                    string SigPassword = "";
                    // SigReason may carry a PDF owner password after a '|', e.g. "Reason|secret"
                    // gives "secret". Only the part before the '|' is written as the visible
                    // reason.
                    if (SigReason != null && string.Compare(SigReason, "", false) != 0 && SigReason.Contains("|"))
                    {
                        // Only the second part is used: "Reason|" leaves an empty password, so the
                        // file is opened without one, and anything after a second '|' is dropped.
                        SigPassword = SigReason.Split('|')[1];
                        SigReason = SigReason.Split('|')[0];
                    }
                     
                    PdfReader reader;
                    //le a senha se existir e não for nula!
                    if (SigPassword != null && string.Compare(SigPassword, "", false)!= 0)
                    {
                        var ownerPassword = System.Text.Encoding.UTF8.GetBytes(SigPassword);
                        reader = new PdfReader(inputPDF, ownerPassword);
                    }else
                        reader = new PdfReader(inputPDF);

                    // FileMode.Create overwrites any existing file at outputPDF.
                    FileStream fs = new FileStream(outputPDF, FileMode.Create, FileAccess.Write);
                    // The final true opens the stamper in append mode, so the signature is added
                    // as an incremental update and existing content and earlier signatures stay
                    // intact.
                    PdfStamper stamper = PdfStamper.CreateSignature(reader, fs, '\\', null, true);
                    // The cast converts the interface's enum to the class's enum by numeric value,
                    // which works because both declare the same members with the same numbers.
                    Dictionary<string, string> info = GetMetaDados( Reg_Profissional_Med,  UF_Reg_Prof,  Especialidade,  (TipoImpresso)TipoImpresso);
                    // The same dictionary goes into the document info entries here and into an XMP
                    // packet on the next line.
                    stamper.MoreInfo = new System.util.NullValueDictionary<string, string>(info);
                    stamper.XmpMetadata = getStreamedMetaDados(info);
                    PdfSignatureAppearance appearance = stamper.SignatureAppearance;
                    appearance.Reason = SigReason;
                    appearance.Contact = SigContact;
                    appearance.Location = SigLocation;
                    if (visible)
                    {
                        // Places a 150 by 50 box at the user-space origin of the last page;
                        // without visible, the signature has no on-page appearance.
                        appearance.SetVisibleSignature(new Rectangle(0, 0, 150, 50), reader.NumberOfPages, null);
                    }
                    // iText asks this object for the digest name and calls its Sign, which reaches
                    // the static Sign above; that returns null when no usable key is found.
                    MyExternalSignature2 signature = new MyExternalSignature2(Tp_Alg);
                    try
                    {
                        // An estimated size of 0 lets iText choose how much space to reserve for
                        // the CMS signature, and no CRL, OCSP or timestamp is added. SignDetached
                        // finishes the stamper itself, so only the output stream is closed
                        // afterwards.
                        MakeSignature.SignDetached(appearance, signature, chain, null, null, null, 0, CryptoStandard.Cms);
                        fs.Close();
                        execultada = true;
                    }
                    catch (Exception e)
                    {
                        //apaga arquivo
                        try
                        {
                            // Closing the stamper, reader and stream releases the output file so
                            // the partial result can be deleted; errors during this cleanup are
                            // ignored.
                            appearance = null;
                            stamper.Close();
                            stamper = null;
                            reader.Close();
                            fs.Close();
                            File.Delete(outputPDF);
                        }
                        catch (Exception ex){ }
                        execultada = false;
                    }
                }
                catch (Exception ex) { }
            }
            else execultada = false;
            // Clearing the selection here forces a new ReloadCerts before the next signing,
            // whether this attempt succeeded or not.
            nomeCertificado = "";
            CeritificadoEncontrado = false;
            return execultada;
        }

        //Usado para retornar os dados para o objeto Xmp
         [ComVisible(true)]
        public Dictionary<string,string> GetMetaDados(string Reg_Profissional_Med, string UF_Reg_Prof, string Especialidade, TipoImpresso TipoImpresso)
        {
            // Keys are dotted identifiers written unchanged as metadata names; Dictionary.Add
            // would throw on a repeated key, but each key here is added at most once.
            Dictionary <string,string> Informacoes = new Dictionary<string,string>();
            Informacoes.Add("2.16.76.1.4.2.2.1", Reg_Profissional_Med);
            Informacoes.Add("2.16.76.1.4.2.2.2", UF_Reg_Prof);
            // A null or empty specialty leaves its entry out, while registration number and state
            // are always added, even when null.
            if (!string.IsNullOrEmpty(Especialidade))
                Informacoes.Add("2.16.76.1.4.2.2.3", Especialidade);
            // Each document type adds one entry under the same key. A value outside 1 to 9 adds
            // none, and Relatorio_Medico maps to the identifier ending in .11, not .9.
            switch (TipoImpresso)
            {
                case AssinarPDF_ANS.TipoImpresso.Prescrição_medicamento:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.1");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Atestado_medico:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.2");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Solicitacao_exame:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.3");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Laudo_laboratorial:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.4");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Sumaria_alta:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.5");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Registro_atendimento_clinico:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.6");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Dispensacao_medicamento:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.7");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Vacinacao:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.8");
                    break;
                case AssinarPDF_ANS.TipoImpresso.Relatorio_Medico:
                    Informacoes.Add("2.16.76.1.12.1", "2.16.76.1.12.1.11");
                    break;
            }
            return Informacoes;
        }

        /// <summary>
        /// Serialises the dictionary into an XMP packet in memory for stamper.XmpMetadata; Close
        /// must run before ToArray so the packet is complete.
        /// </summary>
        [ComVisible(true)]
        public byte[] getStreamedMetaDados(Dictionary<string, string> info)
        {
            MemoryStream baos = new MemoryStream();
            XmpWriter writer = new XmpWriter(baos, new System.util.NullValueDictionary<string, string>(info));
            writer.Close();
            return baos.ToArray();
        }

        /// <summary>
        /// Runs during COM registration with the class's registry path. The prefix is stripped
        /// because OpenSubKey on ClassesRoot expects a path relative to it. The CodeBase value lets
        /// COM load the assembly from its current location.
        /// </summary>
        [ComRegisterFunction]
        public static void RegisterFunction(string key)
        {
            // Para o método Register, começamos editando a chave do registro
            // Para registrar uma classe .Net To Com, cada classe Cria uma subchave no registro
            // hKey : nome do assembly.typename
            StringBuilder keyname = new StringBuilder(key);

            // Remove a string no inicio da chave 'HKEY_CLASSES_ROOT'
            keyname.Replace(@"HKEY_CLASSES_ROOT\", "");

            // Abre a chave e envia true para informar que queremos edita-la
            RegistryKey Register = Registry.ClassesRoot.OpenSubKey(keyname.ToString(), true);

            // Cria uma sub chave chamada Control
            RegistryKey ctrl = Register.CreateSubKey("Control");

            // Fecha a sub chave 'Control'
            ctrl.Close();

            // Aponta para a chave padrão do InprocServer32
            RegistryKey inprocServer32 = Register.OpenSubKey("InprocServer32", true);

            // Cria a variável que aponta para a pasta atual do Assembly
            inprocServer32.SetValue("CodeBase", Assembly.GetExecutingAssembly().CodeBase);

            // Fecha a chave
            inprocServer32.Close();

            // Fecha a segunda chave onde a chave atual estava sendo editada
            Register.Close();
        }

        [ComUnregisterFunction]
        public static void UnRegisterFunction(string key)
        {
            // Para o método Register, começamos editando a chave do registro
            // Para registrar uma classe .Net To Com, cada classe Cria uma subchave no registro
            // hKey : nome do assembly.typename
            StringBuilder keyname = new StringBuilder(key);

            // Remove a string no inicio da chave 'HKEY_CLASSES_ROOT'
            keyname.Replace(@"HKEY_CLASSES_ROOT\", "");

            // Abre a chave e envia true para informar que queremos edita-la
            RegistryKey Register = Registry.ClassesRoot.OpenSubKey(keyname.ToString(), true);
            // Passing false makes a missing subkey a no-op instead of an exception, so
            // unregistering twice does not fail.
            Register.DeleteSubKey("Control", false);
            RegistryKey inprocServer32 = Register.OpenSubKey("InprocServer32", true);
            Register.DeleteSubKey("CodeBase", false);
            Register.Close();
        }

        /// <summary>
        /// The values GetMetaDados switches on; the numbers must match the interface's enum because
        /// Assinar converts between the two by value.
        /// </summary>
        public enum TipoImpresso
        {
            Prescrição_medicamento = 1,
            Atestado_medico = 2,
            Solicitacao_exame = 3,
            Laudo_laboratorial = 4,
            Sumaria_alta = 5,
            Registro_atendimento_clinico = 6,
            Dispensacao_medicamento = 7,
            Vacinacao = 8,
            Relatorio_Medico = 9
        }
    }
}
