/*
 * Builds a short-lived self-signed RSA certificate, installs it for the current user on Mono, and
 * signs PDFs with it through AssinarPDFANS_46 and DoctorsUtil.AssinarPDF_ANS. Each test writes a
 * small PDF into the fixture's folder and sets the signer's inputPDF and outputPDF. It picks the
 * certificate with ReloadCerts(Name), calls Assinar, and reads the output back with iTextSharp to
 * check the signature, reason, location and Info entries. xUnit builds the fixture once for each
 * test class through IClassFixture and disposes it after that class's tests. ForaDoArmazem takes
 * the certificate out of the store between ReloadCerts and Assinar, to show that a signer then
 * writes nothing.
 */
using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Xunit;
using DoctorsUtil_46;

namespace CSTests
{
    /// <summary>
    /// A self-signed RSA certificate with DigitalSignature usage, put into the current user's
    /// personal store for the tests and removed afterwards.
    /// </summary>
    public sealed class PdfSigningCertificate : IDisposable
    {
        /// <summary>
        /// Eight hex digits of a new GUID make the subject unique, so ReloadCerts(Name) finds this
        /// certificate and no other one left in the store.
        /// </summary>
        public readonly string Name = "CN=Teste PDF " + Guid.NewGuid().ToString("N").Substring(0, 8);
        /// <summary>
        /// A temporary folder of its own holds every PDF the tests write; Dispose deletes it with
        /// everything in it.
        /// </summary>
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "pdfsign-" + Guid.NewGuid().ToString("N"));
        private readonly X509Certificate2 cert;
        private readonly CspParameters keyContainer;
        /// <summary>
        /// Held as object because the Mono.Security types are reached only by reflection; kept so
        /// Dispose can remove the same certificate from the trusted roots.
        /// </summary>
        private readonly object monoTrust, monoCert;

        /// <summary>
        /// Order matters: the key pair and certificate come first, then the store entry, then the
        /// key container named by the certificate's hash, then the trusted root that the chain
        /// check needs.
        /// </summary>
        public PdfSigningCertificate()
        {
            Directory.CreateDirectory(Folder);
            var random = new SecureRandom();
            var keys = new RsaKeyPairGenerator();
            // 2048-bit modulus, so the private exponent has 256 bytes and each CRT part has 128.
            keys.Init(new KeyGenerationParameters(random, 2048));
            // Mono's store loses a private key whose parts are shorter than their full size (a
            // leading zero byte), so such keys are drawn again.
            AsymmetricCipherKeyPair pair;
            RsaPrivateCrtKeyParameters k;
            // Example: a private exponent of 2040 bits or fewer has a zero top byte in its
            // 256-byte form, and a DP, DQ or QInv of 1016 bits or fewer has one in its 128-byte
            // form; either case draws the pair again.
            do k = (RsaPrivateCrtKeyParameters)(pair = keys.GenerateKeyPair()).Private;
            while (k.Exponent.BitLength <= 2040 || k.DP.BitLength <= 1016 || k.DQ.BitLength <= 1016 || k.QInv.BitLength <= 1016);
            // The same name is used as issuer and subject, so the certificate is self-signed. The
            // extra O= part still leaves cert.Name inside the subject string, which the test
            // checks with Contains.
            var dn = new X509Name("O=Clinica," + Name);
            var gen = new Org.BouncyCastle.X509.X509V3CertificateGenerator();
            // Ticks of the current UTC time give a serial number that differs from run to run.
            gen.SetSerialNumber(Org.BouncyCastle.Math.BigInteger.ValueOf(DateTime.UtcNow.Ticks));
            gen.SetIssuerDN(dn);
            gen.SetSubjectDN(dn);
            // Valid from one day before now to one day after, so every check made during the run
            // falls inside that window.
            gen.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            gen.SetNotAfter(DateTime.UtcNow.AddDays(1));
            gen.SetPublicKey(pair.Public);
            // Both extensions are critical: DigitalSignature allows signing PDFs, and KeyCertSign
            // with CA basic constraints fits a certificate that is also imported as a trusted root
            // below.
            gen.AddExtension(X509Extensions.KeyUsage, true, new KeyUsage(KeyUsage.DigitalSignature | KeyUsage.KeyCertSign));
            gen.AddExtension(X509Extensions.BasicConstraints, true, new BasicConstraints(true));
            // Signed with its own private key using SHA-256 with RSA.
            Org.BouncyCastle.X509.X509Certificate bc = gen.Generate(new Asn1SignatureFactory("SHA256WithRSA", pair.Private, random));

            // A PKCS#12 round trip gives an X509Certificate2 that carries the private key; the
            // password passed to Save must match the one given to the constructor.
            Pkcs12Store p12 = new Pkcs12StoreBuilder().Build();
            p12.SetKeyEntry("k", new AsymmetricKeyEntry(pair.Private), new[] { new X509CertificateEntry(bc) });
            var pfx = new MemoryStream();
            p12.Save(pfx, "senha".ToCharArray(), random);
            // PersistKeySet keeps the imported key once this object is gone, and Exportable lets
            // it be read back out.
            cert = new X509Certificate2(pfx.ToArray(), "senha", X509KeyStorageFlags.PersistKeySet | X509KeyStorageFlags.Exportable);

            // The current user's personal store, where ReloadCerts looks for the name.
            var my = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            my.Open(OpenFlags.ReadWrite);
            my.Add(cert);
            my.Close();

            // Mono's store writes only the certificate file; it loads the private key from the key
            // pair container named by the certificate's hash (the SHA-256 of its TBS part here).
            keyContainer = new CspParameters { KeyContainerName = BitConverter.ToString(SHA256.Create().ComputeHash(bc.GetTbsCertificate())).Replace("-", "") };
            // The key is written to the container that Mono's store will read; PersistKeyInCsp
            // keeps it there after the provider is disposed.
            using (var rsa = new RSACryptoServiceProvider(keyContainer))
            {
                // Converts the Bouncy Castle CRT key to RSAParameters; the redraw loop above
                // ensures no part of it loses a leading byte here.
                rsa.ImportParameters(DotNetUtilities.ToRSAParameters(k));
                rsa.PersistKeyInCsp = true;
            }

            // Find(..., validOnly: true) verifies the chain, which Mono checks against the user's
            // trusted roots in the new store format.
            const string ms = ", Mono.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756";
            // Type.GetType returns null when Mono.Security is not loadable, so this fixture works
            // only on Mono.
            object stores = Type.GetType("Mono.Security.X509.X509StoreManager" + ms).GetProperty("NewCurrentUser").GetValue(null);
            monoTrust = stores.GetType().GetProperty("TrustedRoot").GetValue(stores);
            // Mono's own certificate type, built from the same DER bytes, is what the trusted-root
            // collection accepts.
            monoCert = Activator.CreateInstance(Type.GetType("Mono.Security.X509.X509Certificate" + ms), cert.RawData);
            monoTrust.GetType().GetMethod("Import", new[] { monoCert.GetType() }).Invoke(monoTrust, new[] { monoCert });
        }

        /// <summary>
        /// Undoes the constructor: the store entry, the persisted key, the trusted root and the
        /// folder.
        /// </summary>
        public void Dispose()
        {
            var my = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            my.Open(OpenFlags.ReadWrite);
            my.Remove(cert);
            my.Close();
            // Clearing a provider whose PersistKeyInCsp is false deletes the key container it
            // opened.
            using (var rsa = new RSACryptoServiceProvider(keyContainer) { PersistKeyInCsp = false })
                rsa.Clear();
            monoTrust.GetType().GetMethod("Remove", new[] { monoCert.GetType() }).Invoke(monoTrust, new[] { monoCert });
            Directory.Delete(Folder, true);
        }

        // Runs the action while the certificate is out of the store, then puts it back.
        public void ForaDoArmazem(Action acao)
        {
            // The finally block puts the certificate back even when the action's assertion throws,
            // so later tests still find it.
            var my = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            my.Open(OpenFlags.ReadWrite);
            my.Remove(cert);
            try { acao(); }
            finally { my.Add(cert); my.Close(); }
        }
    }

    public class PdfSigningTests : IClassFixture<PdfSigningCertificate>
    {
        private readonly PdfSigningCertificate cert;

        public PdfSigningTests(PdfSigningCertificate cert)
        {
            this.cert = cert;
        }

        /// <summary>
        /// Writes a one-page A4 PDF containing one paragraph. With an owner password, it is
        /// encrypted at 128 bits with a fixed user password and printing allowed.
        /// </summary>
        private string MakePdf(string name, string ownerPassword)
        {
            string path = Path.Combine(cert.Folder, name);
            using (var fs = new FileStream(path, FileMode.Create))
            {
                var doc = new Document(PageSize.A4);
                PdfWriter writer = PdfWriter.GetInstance(doc, fs);
                if (ownerPassword != null)
                    writer.SetEncryption(Encoding.UTF8.GetBytes("paciente"), Encoding.UTF8.GetBytes(ownerPassword), PdfWriter.AllowPrinting, PdfWriter.STRENGTH128BITS);
                doc.Open();
                doc.Add(new Paragraph("Atestado"));
                doc.Close();
            }
            return path;
        }

        /// <summary>
        /// Private static field of AssinarPDFANS_46, read and reset through reflection to see which
        /// RSA provider a signature used.
        /// </summary>
        private static readonly FieldInfo rsaProvider = typeof(AssinarPDFANS_46).GetField("rsaProvider", BindingFlags.NonPublic | BindingFlags.Static);

        [Fact]
        public void Assinar_SignsWithTheStoreCertificate_WritesReasonAndMetadata()
        {
            IAssinarPDFANS_46 com = new AssinarPDFANS_46();
            com.inputPDF = MakePdf("atestado.pdf", null);
            com.outputPDF = Path.Combine(cert.Folder, "atestado-assinado.pdf");
            com.ReloadCerts(cert.Name);
            // The field is static, so it is cleared first; the value read after Assinar then comes
            // from this call, not from an earlier test.
            rsaProvider.SetValue(null, null);

            Assert.True(com.Assinar("Atestado medico", "crm@clinica.test", "Sao Paulo", true, "123456", "SP", "Cardiologia", IAssinarPDFANS_46.TipoImpresso.Atestado_medico));

            var reader = new PdfReader(com.outputPDF);
            // Assert.Single fails unless the output holds exactly one signature.
            string name = Assert.Single(reader.AcroFields.GetSignatureNames());
            PdfPkcs7 pkcs7 = reader.AcroFields.VerifySignature(name);
            Assert.True(pkcs7.Verify());
            Assert.Contains(cert.Name, pkcs7.SigningCertificate.SubjectDN.ToString());
            Assert.Equal("Atestado medico", pkcs7.Reason);
            Assert.Equal("Sao Paulo", pkcs7.Location);
            // The contact goes only into the signature dictionary, read here as a Unicode string.
            Assert.Equal("crm@clinica.test", ((PdfString)reader.AcroFields.GetSignatureDictionary(name).Get(PdfName.Contactinfo)).ToUnicodeString());
            Assert.Equal("123456", reader.Info["2.16.76.1.4.2.2.1"]);
            Assert.Equal("Cardiologia", reader.Info["2.16.76.1.4.2.2.3"]);
            // This value is fixed by the TipoImpresso; with Solicitacao_exame in the last test,
            // the same key ends in .3 instead of .2.
            Assert.Equal("2.16.76.1.12.1.2", reader.Info["2.16.76.1.12.1"]);
            // The health entries go to the Info dictionary; the XMP packet made from them is written too.
            Assert.Contains("x:xmpmeta", Encoding.UTF8.GetString(reader.Metadata));
            // Mono has no RSACng: the key was used through the RSACryptoServiceProvider fallback.
            Assert.Throws<NotImplementedException>(() => new RSACng());
            Assert.IsType<RSACryptoServiceProvider>(rsaProvider.GetValue(null));
            reader.Close();

            // A certificate that leaves the store between the choice and the signature signs nothing.
            com.outputPDF = Path.Combine(cert.Folder, "atestado-sem-certificado.pdf");
            // The certificate is chosen while it is still in the store; only the Assinar call runs
            // without it.
            com.ReloadCerts(cert.Name);
            cert.ForaDoArmazem(() => Assert.False(com.Assinar("Atestado medico", "", "", false, "123456", "SP", "", IAssinarPDFANS_46.TipoImpresso.Atestado_medico)));
            // The failed signature also leaves no partial output file.
            Assert.False(File.Exists(com.outputPDF));
        }

        [Fact]
        public void ReloadCerts_WithoutTheCnPrefix_MatchesNothingAndAssinarWritesNoFile()
        {
            IAssinarPDFANS_46 com = new AssinarPDFANS_46();
            com.inputPDF = MakePdf("receita.pdf", null);
            com.outputPDF = Path.Combine(cert.Folder, "receita-assinada.pdf");
            // Example: "CN=Teste PDF ab12cd34" becomes "Teste PDF ab12cd34". Without the prefix,
            // the name matches no subject, so Assinar has no certificate.
            com.ReloadCerts(cert.Name.Substring("CN=".Length));

            Assert.False(com.Assinar("Receita", "", "", false, "123456", "SP", "", IAssinarPDFANS_46.TipoImpresso.Prescrição_medicamento));
            Assert.False(File.Exists(com.outputPDF));
        }

        [Fact]
        public void Assinar_OpensAProtectedPdfWithThePasswordAfterTheBar()
        {
            IAssinarPDFANS_46 com = new AssinarPDFANS_46();
            // Encrypted with owner password "dono", so the signer cannot open it without that
            // password.
            com.inputPDF = MakePdf("laudo.pdf", "dono");
            com.outputPDF = Path.Combine(cert.Folder, "laudo-assinado.pdf");
            com.ReloadCerts(cert.Name);

            // The reason "Laudo|dono" is split at the bar: "Laudo" becomes the signature reason
            // and "dono" opens the input.
            Assert.True(com.Assinar("Laudo|dono", "", "Campinas", false, "123456", "SP", "", IAssinarPDFANS_46.TipoImpresso.Laudo_laboratorial));

            // The output stays encrypted, so it is read with the same owner password.
            var reader = new PdfReader(com.outputPDF, Encoding.UTF8.GetBytes("dono"));
            PdfPkcs7 pkcs7 = reader.AcroFields.VerifySignature(Assert.Single(reader.AcroFields.GetSignatureNames()));
            Assert.True(pkcs7.Verify());
            Assert.Equal("Laudo", pkcs7.Reason);
            reader.Close();

            // The DoctorsUtil signer is given the same encrypted input and the same reason form,
            // and must also store only "Laudo" as the reason.
            DoctorsUtil.IAssinarPDF_ANS com013 = new DoctorsUtil.AssinarPDF_ANS();
            com013.inputPDF = com.inputPDF;
            com013.outputPDF = Path.Combine(cert.Folder, "laudo-assinado-013.pdf");
            com013.ReloadCerts(cert.Name);
            Assert.True(com013.Assinar("Laudo|dono", "", "Campinas", false, "123456", "SP", "", DoctorsUtil.IAssinarPDF_ANS.TipoImpresso.Laudo_laboratorial));
            reader = new PdfReader(com013.outputPDF, Encoding.UTF8.GetBytes("dono"));
            Assert.Equal("Laudo", reader.AcroFields.VerifySignature(Assert.Single(reader.AcroFields.GetSignatureNames())).Reason);
            reader.Close();
        }

        [Fact]
        public void Assinar013_SignsThroughThePrivateKeyProvider()
        {
            DoctorsUtil.IAssinarPDF_ANS com = new DoctorsUtil.AssinarPDF_ANS();
            com.inputPDF = MakePdf("solicitacao.pdf", null);
            com.outputPDF = Path.Combine(cert.Folder, "solicitacao-assinada.pdf");
            com.ReloadCerts(cert.Name);

            Assert.True(com.Assinar("Solicitacao", "", "Santos", true, "654321", "SP", "", DoctorsUtil.IAssinarPDF_ANS.TipoImpresso.Solicitacao_exame));

            var reader = new PdfReader(com.outputPDF);
            PdfPkcs7 pkcs7 = reader.AcroFields.VerifySignature(Assert.Single(reader.AcroFields.GetSignatureNames()));
            Assert.True(pkcs7.Verify());
            // Replace strips a hyphen, so both "SHA-256" and "SHA256" pass.
            Assert.Equal("SHA256", pkcs7.GetHashAlgorithm().Replace("-", ""));
            Assert.Equal("2.16.76.1.12.1.3", reader.Info["2.16.76.1.12.1"]);
            reader.Close();

            // Without the certificate, the signature of the document before is not used again.
            com.outputPDF = Path.Combine(cert.Folder, "solicitacao-sem-certificado.pdf");
            // The certificate is chosen again after the earlier successful signature, then removed
            // from the store before Assinar, so that earlier signature cannot be reused.
            com.ReloadCerts(cert.Name);
            cert.ForaDoArmazem(() => Assert.False(com.Assinar("Solicitacao", "", "Santos", false, "654321", "SP", "", DoctorsUtil.IAssinarPDF_ANS.TipoImpresso.Solicitacao_exame)));
            Assert.False(File.Exists(com.outputPDF));
        }
    }
}
