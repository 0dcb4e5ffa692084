/*
 * Signs PDF files with a certificate from the current user's personal store, for COM clients. A
 * caller sets inputPDF and outputPDF, calls ReloadCerts with a subject name to load the
 * certificate into static fields, then calls Assinar. Assinar opens the PDF, writes metadata to
 * both the Info dictionary and XMP, sets the appearance and makes a detached CMS signature through
 * MyExternalSignature2, whose Sign calls the static Sign here to search the store again and sign
 * with RSA and SHA-256. The certificate state is static and so shared by every instance, and
 * Assinar clears it, so ReloadCerts must come before each Assinar. Defining DEBUG keeps the
 * conditional Debug.Print calls compiled in.
 */
#define DEBUG
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using iTextSharp.text;
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.security;
using iTextSharp.text.xml.xmp;

namespace DoctorsUtil_46
{
    /// <summary>
    /// COM exposure uses a dual class interface with IAssinarPDFANS_46 as the default interface,
    /// and the fixed Guid keeps the class id stable across registrations.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComDefaultInterface(typeof(IAssinarPDFANS_46))]
    [Guid("22B0EEF7-0A28-4B97-BC57-D6F8733BB001")]
    public class AssinarPDFANS_46 : IAssinarPDFANS_46
    {
        /// <summary>
        /// Assinar receives the interface's copy of this enum and casts it here by numeric value,
        /// so both enums must keep the same numbers.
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

        /// <summary>
        /// Input path, read by Assinar through PdfReader, and also reachable through the explicit
        /// interface property below.
        /// </summary>
        [ComVisible(true)]
        public string inputPDF;
        [ComVisible(true)]
        public string outputPDF;

        /// <summary>
        /// First comma-separated part of the subject name matched by ReloadCerts; Sign uses it to
        /// find the same certificate again, and Assinar resets it to "".
        /// </summary>
        [ComVisible(true)]
        private static string nomeCertificado;

        /// <summary>
        /// One-element chain holding only the signer's certificate, passed unchanged to
        /// SignDetached.
        /// </summary>
        private static Org.BouncyCastle.X509.X509Certificate[] chain = null;

        /// <summary>
        /// Holds the latest signature bytes returned by Sign.
        /// </summary>
        private static byte[] key;

        private static RSACryptoServiceProvider rsaProvider = null;
        private static RSACng rsaCng = null;

        /// <summary>
        /// Set only when ReloadCerts finds a matching certificate with a private key; Sign and
        /// Assinar do nothing useful unless it is true.
        /// </summary>
        private static bool CeritificadoEncontrado = false;

        private static string Alg;

        /// <summary>
        /// Set by ReloadCerts to "SHA1" or "SHA256"; signing in Sign and MyExternalSignature2 uses
        /// SHA-256 whatever this holds.
        /// </summary>
        public static string Tp_Alg
        {
            get
            {
                return Alg;
            }
            set
            {
                Alg = value;
            }
        }

        [ComVisible(true)]
        string IAssinarPDFANS_46.inputPDF
        {
            get
            {
                return inputPDF;
            }
            set
            {
                inputPDF = value;
            }
        }

        [ComVisible(true)]
        string IAssinarPDFANS_46.outputPDF
        {
            get
            {
                return outputPDF;
            }
            set
            {
                outputPDF = value;
            }
        }

        /// <summary>
        /// Keeps only certificates that are time-valid with chain validation and allow digital
        /// signature, then compares the text before the first comma of each subject name. For
        /// example, "CN=Example, O=Org" is compared as "CN=Example", exactly and case-sensitively.
        /// Every match overwrites the static state, so the last match with a private key wins.
        /// </summary>
        [ComVisible(true)]
        public void ReloadCerts(string nameCert)
        {
            string[] aux;
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            // OpenExistingOnly makes Open throw if the store does not exist instead of creating
            // it.
            store.Open(OpenFlags.OpenExistingOnly);
            X509Certificate2Collection collection2 = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);

            X509Certificate2Enumerator ce = collection2.GetEnumerator();

            while (ce.MoveNext())
            {
                X509Certificate2 cert = ce.Current;
                aux = cert.SubjectName.Name.Split(new char[] { ',' });

                // nomeCertificado is set on any name match, but the found flag is set only when
                // that certificate has a private key.
                if (aux[0] == nameCert)
                {
                    // dados do certificado carregado
                    nomeCertificado = nameCert;

                    if (cert.HasPrivateKey)
                    {
                        X509Certificate2 cert_chain = null;

                        try
                        {
                            // If Export or Import throws, cert_chain still refers to the empty
                            // instance created here, not null.
                            cert_chain = new X509Certificate2();
                            cert_chain.Import(cert.Export(X509ContentType.Pfx));
                        }
                        catch (Exception ex)
                        {
                            Debug.Print(ex.Message);
                        }

                        try
                        {
                            // A PFX round trip that carries the private key selects "SHA1"; every
                            // other outcome, including an exception, selects "SHA256".
                            if (cert_chain != null)
                            {
                                if (cert_chain.HasPrivateKey)
                                {
                                    Tp_Alg = "SHA1";
                                }
                                else
                                {
                                    Tp_Alg = "SHA256";
                                }
                            }
                            else
                            {
                                Tp_Alg = "SHA256";
                            }
                        }
                        catch (Exception ex)
                        {
                            Tp_Alg = "SHA256";
                            Debug.Print(ex.Message);
                        }

                        // iTextSharp expects BouncyCastle certificates, so the DER bytes are
                        // parsed into one.
                        chain = new Org.BouncyCastle.X509.X509Certificate[] { new Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(cert.RawData) };
                        CeritificadoEncontrado = true;
                    }
                }
            }
        }

        /// <summary>
        /// Static because MyExternalSignature2 holds no reference to an instance. It repeats the
        /// store search with the same filters and signs with the first matching certificate that
        /// has a private key, trying RSACng and then RSACryptoServiceProvider, both with SHA-256
        /// and PKCS#1 v1.5. It returns null when no certificate is loaded and an empty array when
        /// no matching key could sign.
        /// </summary>
        public static byte[] Sign(byte[] Arquivo)
        {
            if (CeritificadoEncontrado)
            {
                string[] aux;
                X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
                store.Open(OpenFlags.OpenExistingOnly);
                X509Certificate2Collection collection = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);
                X509Certificate2Enumerator ce = collection.GetEnumerator();
                while (ce.MoveNext())
                {
                    X509Certificate2 cert = ce.Current;
                    aux = cert.SubjectName.Name.Split(new char[] { ',' });

                    if (aux[0] == nomeCertificado && cert.HasPrivateKey)
                    {
                        RSA rsa = cert.GetRSAPrivateKey();

                        try
                        {
                            rsaCng = new RSACng();
                            // A direct cast throws InvalidCastException when the key is not
                            // CNG-backed; the catch then lets the next block try the CSP type.
                            rsaCng = (RSACng)rsa;

                            if (rsaCng != null)
                            {
                                key = rsaCng.SignData(Arquivo, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);

                                return key;
                            }
                        }
                        catch (Exception ex)
                        {
                            Debug.Print(ex.Message);
                        }

                        try
                        {
                            // Passing a HashAlgorithm instance makes SignData hash the data with
                            // SHA-256 before the PKCS#1 v1.5 signature.
                            rsaProvider = (RSACryptoServiceProvider)rsa;
                            if (rsaProvider != null)
                            {
                                key = rsaProvider.SignData(Arquivo, SHA256.Create());

                                rsa = cert.GetRSAPublicKey();

                                return key;
                            }
                        }
                        catch (Exception ex)
                        {
                            Debug.Print(ex.Message);
                        }
                    }
                }
                // An empty array, like null, makes MyExternalSignature2.Sign throw.
                key = new byte[] { };
                return key;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Returns true only when SignDetached finishes. Any earlier exception, such as a wrong
        /// password or an unwritable output path, is caught by the outer catch and gives false.
        /// Either way, the certificate state is cleared at the end.
        /// </summary>
        [ComVisible(true)]
        public bool Assinar(string SigReason, string SigContact, string SigLocation, bool visible, string Reg_Profissional_Med, string UF_Reg_Prof, string Especialidade, IAssinarPDFANS_46.TipoImpresso TipoImpresso)
        {
            bool ret = false;
            string Parte = "";
            if (CeritificadoEncontrado)
            {
                try
                {
                    // A reason written as "text|secret" uses the part after the first '|' as the
                    // PDF open password, UTF-8 encoded. Only the text before the '|' is written
                    // as the visible reason.
                    if (SigReason != null && SigReason != "" && SigReason.Contains("|"))
                    {
                        // Index 1 is the text between the first and second '|': "Consulta|abc|x"
                        // gives password "abc". For "Consulta|", Parte is "", so the file opens
                        // without a password and the reason stays "Consulta|".
                        Parte = SigReason.Split(new char[] { '|' })[1];
                    }

                    PdfReader pdfReader;

                    if (Parte != null && Parte != "")
                    {
                        byte[] password = System.Text.Encoding.UTF8.GetBytes(Parte);
                        pdfReader = new PdfReader(inputPDF, password);
                    }
                    else
                    {
                        pdfReader = new PdfReader(inputPDF);
                    }

                    FileStream signedPdf = new FileStream(outputPDF, FileMode.Create, FileAccess.Write);
                    // The last argument, true, opens the stamper in append mode, so the signature
                    // is added as an incremental update and existing content and earlier
                    // signatures stay byte-identical.
                    PdfStamper stamper = PdfStamper.CreateSignature(pdfReader, signedPdf, '\\', null, true);

                    Dictionary<string, string> dict = GetMetaDados(Reg_Profissional_Med, UF_Reg_Prof, Especialidade, (AssinarPDFANS_46.TipoImpresso)TipoImpresso);

                    // The same dictionary feeds both the document Info entries and the XMP packet,
                    // so the two stay consistent.
                    stamper.MoreInfo = new System.util.NullValueDictionary<string, string>(dict);
                    stamper.XmpMetadata = getStreamedMetaDados(dict);

                    PdfSignatureAppearance appearance = stamper.SignatureAppearance;
                    // When SigReason is null, Parte stays "" and the reason is set to null.
                    appearance.Reason = Parte != "" ? SigReason.Split(new char[] { '|' })[0] : SigReason;
                    appearance.Contact = SigContact;
                    appearance.Location = SigLocation;
                    // Places a 150 by 50 point box at the bottom-left corner of the last page; a
                    // null field name lets iText name the field.
                    if (visible) appearance.SetVisibleSignature(new Rectangle(0.0F, 0.0F, 150.0F, 50.0F), pdfReader.NumberOfPages, null);
                    MyExternalSignature2 signature = new MyExternalSignature2("SHA256");

                    try
                    {
                        // Runs without CRLs, OCSP or a timestamp, and with size estimate 0 so
                        // iText picks its default reserved space.
                        MakeSignature.SignDetached(appearance, signature, chain, null, null, null, 0, CryptoStandard.Cms);
                        signedPdf.Close();
                        ret = true;
                    }
                    catch (Exception ex)
                    {
                        // Releases the reader, stamper and stream, then deletes the partial output
                        // so no half-signed file remains.
                        try
                        {
                            appearance = null;

                            stamper.Close();
                            stamper = null;
                            pdfReader.Close();

                            signedPdf.Close();

                            File.Delete(outputPDF);
                        }
                        catch (Exception ex2)
                        {
                        }

                        ret = false;
                    }
                }
                catch (Exception excep)
                {
                }
            }
            else
            {
                ret = false;
            }

            // Runs after both branches, forcing a fresh ReloadCerts before the next signing.
            nomeCertificado = "";
            CeritificadoEncontrado = false;

            return ret;
        }

        [ComVisible(true)]
        public Dictionary<string, string> GetMetaDados(string Reg_Profissional_Med, string UF_Reg_Prof, string Especialidade, TipoImpresso TipoImpresso)
        {
            Dictionary<string, string> info = new Dictionary<string, string>();
            info.Add("2.16.76.1.4.2.2.1", Reg_Profissional_Med);
            info.Add("2.16.76.1.4.2.2.2", UF_Reg_Prof);

            if (!string.IsNullOrEmpty(Especialidade))
            {
                info.Add("2.16.76.1.4.2.2.3", Especialidade);
            }

            switch (TipoImpresso)
            {
                case AssinarPDFANS_46.TipoImpresso.Prescrição_medicamento:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.1");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Atestado_medico:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.2");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Solicitacao_exame:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.3");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Laudo_laboratorial:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.4");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Sumaria_alta:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.5");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Registro_atendimento_clinico:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.6");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Dispensacao_medicamento:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.7");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Vacinacao:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.8");
                    break;
                case AssinarPDFANS_46.TipoImpresso.Relatorio_Medico:
                    info.Add("2.16.76.1.12.1", "2.16.76.1.12.1.11");
                    break;
            }

            return info;
        }

        [ComVisible(true)]
        public byte[] getStreamedMetaDados(Dictionary<string, string> info)
        {
            MemoryStream baos = new MemoryStream();
            XmpWriter xmp = new XmpWriter(baos, new System.util.NullValueDictionary<string, string>(info));
            xmp.Close();

            return baos.ToArray();
        }

        [ComRegisterFunction]
        public static void RegisterFunction(string key)
        {
            StringBuilder keyPath = new StringBuilder(key);
            keyPath.Replace("HKEY_CLASSES_ROOT\\", "");

            Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyPath.ToString(), true);
            Microsoft.Win32.RegistryKey rkSubKey = rk.CreateSubKey("Control");
            rkSubKey.Close();

            Microsoft.Win32.RegistryKey rkSubKey_a = rk.OpenSubKey("InprocServer32", true);
            rkSubKey_a.SetValue("CodeBase", System.Reflection.Assembly.GetExecutingAssembly().CodeBase);
            rkSubKey_a.Close();

            rk.Close();
        }

        [ComUnregisterFunction]
        public static void UnRegisterFunction(string key)
        {
            StringBuilder keyPath = new StringBuilder(key);
            keyPath.Replace("HKEY_CLASSES_ROOT\\", "");
            Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyPath.ToString(), true);
            rk.DeleteSubKey("Control", false);

            rk.OpenSubKey("InprocServer32", true);
            rk.DeleteSubKey("CodeBase", false);

            rk.Close();
        }
    }

    [ComVisible(true)]
    [Guid("9F0BB031-10E1-43A9-ABDE-DC86045852D3")]
    public class MyExternalSignature2 : IExternalSignature
    {
        private string hashAlgorithm;
        private string encryptionAlgorithm;

        public MyExternalSignature2(string hashAlg)
        {
            encryptionAlgorithm = "RSA";

            // Converts the name to its digest OID and back, so the stored name is iText's own
            // canonical spelling.
            hashAlgorithm = DigestAlgorithms.GetDigest(DigestAlgorithms.GetAllowedDigests(hashAlg));
        }

        [ComVisible(true)]
        public string GetHashAlgorithm()
        {
            return hashAlgorithm;
        }

        [ComVisible(true)]
        public string GetEncryptionAlgorithm()
        {
            return encryptionAlgorithm;
        }

        [ComVisible(true)]
        public byte[] Sign(byte[] message)
        {
            byte[] key;

            key = AssinarPDFANS_46.Sign(message);
            if (key == null || key.Length == 0)
            {
                throw new CryptographicException("Signature could not be produced with the selected certificate.");
            }
            return key;
        }
    }

    [ComVisible(true)]
    [Guid("01E8C6F2-CBDC-4ED0-81A9-03D539DD26AF")]
    public interface IAssinarPDFANS_46
    {
        string inputPDF { get; set; }
        string outputPDF { get; set; }

        void ReloadCerts(string nameCert);

        bool Assinar(string SigReason, string SigContact, string SigLocation, bool visible, string Reg_Profissional_Med, string UF_Reg_Prof, string Especialidade, IAssinarPDFANS_46.TipoImpresso TipoImpresso);

        /// <summary>
        /// Values must stay equal to AssinarPDFANS_46.TipoImpresso, because the two are converted
        /// by number.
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
