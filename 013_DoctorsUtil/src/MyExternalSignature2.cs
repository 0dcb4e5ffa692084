/*
 * Adapts the static signer of AssinarPDF_ANS to iText's IExternalSignature by reporting RSA with
 * the requested digest and forwarding each Sign call, so it only produces signatures after
 * ReloadCerts has selected a certificate.
 */
using System;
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
using Microsoft.VisualBasic.CompilerServices;

namespace DoctorsUtil
{
    [ComVisible(true),
    Guid("B805AC4D-64C1-41D1-90CD-F042E79BD5A1")]
    public class MyExternalSignature2 : IExternalSignature
    {
        private string hashAlgorithm;
        private string encryptionAlgorithm;

        public MyExternalSignature2(string hashAlg)
        {
            encryptionAlgorithm = "RSA";
            // Round-trips through the digest identifier, turning "SHA256" into iText's canonical
            // name "SHA-256".
            hashAlgorithm = iTextSharp.text.pdf.security.DigestAlgorithms.GetDigest(iTextSharp.text.pdf.security.DigestAlgorithms.GetAllowedDigests(hashAlg));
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
            // Returns null when no certificate is selected or signing fails.
            return AssinarPDF_ANS.Sign(message);
        }
    }
}
