/*
 * Exposes RSA text signing and verification to COM clients, using certificates from the current
 * user's personal store. AssinarTexto finds a valid signing certificate by the first component of
 * its subject name. It signs the UTF-16 bytes of the text with SHA-256 and PKCS#1 v1.5, and
 * returns the signature joined by "@@@" with the base64 public exponent and modulus.
 * VerificarAssinaturaPosterior checks such a string against either the key carried inside it or
 * the public key of a named certificate. Both routes fill the exponent and modulus fields before
 * calling VerificaAssinatura, which rebuilds the key from them.
 */
using System;
using System.Diagnostics;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;

namespace AssinarHistoricoDoctors
{
    /// <summary>
    /// Interface that COM clients bind to; the class below names it as its default interface.
    /// </summary>
    [ComVisible(true)]
    [Guid("4E84BE5F-363F-4484-98AC-2D6CC6731629")]
    public interface Assinatura
    {
        /// <summary>
        /// Returns an empty string when no matching certificate with a private key is found or no
        /// signing path produced a signature.
        /// </summary>
        string AssinarTexto(string certName, string Texto);
        /// <summary>
        /// Hash is the string produced by AssinarTexto. When UsarCertificado is true, only its
        /// first segment is used and the key comes from the certificate named by certName.
        /// </summary>
        bool VerificarAssinaturaPosterior(string Texto, string Hash, string certName = "", bool UsarCertificado = false);
    }
    /// <summary>
    /// AutoDual also exposes the class members through a dual class interface, alongside
    /// Assinatura.
    /// </summary>
    [Guid("0C4DA937-D44F-4E6C-8DE4-1956B0B506A1")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true)]
    [ComDefaultInterface(typeof(Assinatura))]
    public class Assinar : Assinatura
    {
        private RSACryptoServiceProvider rsaProvider;
        private byte[] key;
        private byte[] Arquivo;
        private RSAParameters param;
        private RSACng rsaCng;
        private string tipo;
        /// <summary>
        /// exponent and modules hold the public key loaded by the last signing or verification call
        /// on this instance, and VerificaAssinatura reads them.
        /// </summary>
        private Byte[] exponent;
        private Byte[] modules;
        [global::System.Runtime.InteropServices.ComVisibleAttribute(true)]
        public string AssinarTexto(string certName, string Texto)
        {
            // UnicodeEncoding.Unicode is UTF-16 little-endian, so the verifier must encode the
            // text the same way, as VerificaAssinatura does.
            Arquivo = UnicodeEncoding.Unicode.GetBytes(Texto);
            key = null;
            string retornar;
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.OpenExistingOnly);
            // Keeps only certificates that are valid now and carry DigitalSignature key usage;
            // validOnly=true also drops certificates whose chain fails validation.
            X509Certificate2Collection certColl = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);
            foreach (var certificado in certColl)
            {
                // A subject "CN=Ana, O=Clinic" splits into "CN=Ana" and " O=Clinic", so certName
                // must be exactly "CN=Ana", compared in binary mode with case included.
                var certNome = Strings.Split(certificado.SubjectName.Name, ",");
                if (Operators.CompareString(certNome[0], certName, false) == 0)
                {
                    if (certificado.HasPrivateKey)
                    {
                        RSA rsa = certificado.GetRSAPrivateKey();
                        try
                        {
                            // A direct cast throws InvalidCastException when the key is not CNG;
                            // the catch logs the message and control falls through to the CSP
                            // attempt.
                            rsaCng = (RSACng)rsa;
                            if (rsaCng != null)
                            {
                                tipo = "rsaCng";
                                key = rsaCng.SignData(Arquivo, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                            }
                        }
                        catch (Exception e)
                        {
                            Debug.Print(e.Message);
                        }
                        // This also runs after CNG signing succeeded; the cast then throws and key
                        // keeps the CNG signature.
                        try
                        {
                            rsaProvider = (RSACryptoServiceProvider)rsa;
                            if (rsaProvider != null)
                            {
                                tipo = "rsaProvider";
                                // Passing a SHA256 object yields a SHA-256 PKCS#1 v1.5 signature,
                                // the same scheme as the CNG path, so one VerifyData call checks
                                // either.
                                key = rsaProvider.SignData(Arquivo, SHA256.Create());
                                rsa = certificado.GetRSAPublicKey();
                            }

                        }
                        catch (Exception e)
                        {
                            Debug.Print(e.Message);
                        }
                        // Only the public half is exported (false excludes private parameters) and
                        // embedded in the result, so a verifier needs no certificate.
                        rsa = certificado.GetRSAPublicKey();
                        param = rsa.ExportParameters(false);
                        exponent = param.Exponent;
                        modules = param.Modulus;
                        // Only the first matching certificate with a private key is tried; if
                        // neither cast worked, "" is returned without looking at later
                        // certificates.
                        if (key == null) return "";
                        retornar = Convert.ToBase64String(key);
                        // A signature S, exponent E and modulus M, each in base64, come out as
                        // "S@@@E@@@M".
                        retornar = retornar + "@@@" + Convert.ToBase64String(exponent) + "@@@" + Convert.ToBase64String(modules);
                        return retornar;
                    }
                }

            }
          // Reached when no certificate passes both the filters and the name check, or the matches
          // have no private key.
          return "";
        }
        /// <summary>
        /// Needs exponent and modules already set by the caller; importing only the public
        /// parameters gives a key that can verify but not sign.
        /// </summary>
        [global::System.Runtime.InteropServices.ComVisibleAttribute(true)]
private bool VerificaAssinatura(string Texto, string Hash)
        {
            byte[] arquivo = UnicodeEncoding.Unicode.GetBytes(Texto);
            byte[] key = Convert.FromBase64String(Hash);
            RSA rsa = RSA.Create();
            RSAParameters param = new RSAParameters();
            param.Exponent = exponent;
            param.Modulus = modules;
            rsa.ImportParameters(param);
            // Returns false for a mismatched signature; invalid base64 in Hash throws
            // FormatException at the conversion above.
            return rsa.VerifyData(arquivo, key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
        }


        [global::System.Runtime.InteropServices.ComVisibleAttribute(true)]
        public bool VerificarAssinaturaPosterior(string Texto, string Hash,string certName = "", bool UsarCertificado = false)
        {
            bool retornar;
            // Embedded-key path: the public key travels inside Hash, as produced by AssinarTexto.
            if (!UsarCertificado)
            {

                string[] retornarpubkeys;
                try
                {
                    retornarpubkeys = Strings.Split(Hash, "@@@");
                }
                catch (Exception e)
                {
                    Debug.Print(e.Message);
                    return false;
                }
                // UBound of 2 means exactly three segments. A bare signature without "@@@" gives
                // one segment, so the result is false.
                if (Information.UBound(retornarpubkeys) == 2)
                {
                    string key;
                    if (Operators.CompareString(retornarpubkeys[0], "", false) != 0) key = retornarpubkeys[0];
                    else return false;
                    // Overwrites the shared key fields that VerificaAssinatura reads on the next
                    // step.
                    if (Operators.CompareString(retornarpubkeys[1], "", false) != 0) exponent = Convert.FromBase64String(retornarpubkeys[1]);
                    else return false;
                    if (Operators.CompareString(retornarpubkeys[2], "", false) != 0) modules = Convert.FromBase64String(retornarpubkeys[2]);
                    else return false;
                    retornar = VerificaAssinatura(Texto,key);

                }
                else
                {
                    retornar = false;
                }
            }
            else
            {
                // UsarCertificado is already true in this branch, so only an empty certName leads
                // to false.
                if (UsarCertificado & Operators.CompareString(certName, "", false) != 0)
                {
                    X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
                    store.Open(OpenFlags.OpenExistingOnly);
                    X509Certificate2Collection certColl = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, true).Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, true);

                    foreach (X509Certificate2 certificado in certColl)
                    {
                       var certNome = Strings.Split(certificado.SubjectName.Name, ",");
                        // Same exact first-component match as in AssinarTexto.
                        if (Operators.CompareString(certNome[0], certName, false) == 0)
                        {
                            RSA publicKey = certificado.GetRSAPublicKey();
                            try
                            {
                                rsaCng = (RSACng)publicKey;
                                if (rsaCng != null)
                                {
                                    tipo = "rsaCng";
                                    param = rsaCng.ExportParameters(false);
                                    exponent = param.Exponent;
                                    modules = param.Modulus;
                                    // Only the signature segment of Hash is used, and any key
                                    // embedded after it is ignored in favour of the certificate's
                                    // key.
                                    retornar = VerificaAssinatura(Texto, Strings.Split(Hash, "@@@")[0]);
                                    return retornar;

                                }
                            }
                            catch (Exception e)
                            {
                                Debug.Print(e.Message);
                            }
                            try
                            {
                                // Reached when the public key is not CNG, or after the CNG branch
                                // threw.
                                rsaProvider = (RSACryptoServiceProvider)publicKey;
                                if (rsaProvider != null)
                                {
                                    publicKey = certificado.GetRSAPublicKey();
                                    tipo = "rsaProvider";

                                    param = publicKey.ExportParameters(false);
                                    exponent = param.Exponent;
                                    modules = param.Modulus;
                                    retornar= VerificaAssinatura(Texto, Strings.Split(Hash, "@@@")[0]);
                                    return retornar;
                                }
                            }
                            catch (Exception e)
                            {
                                Debug.Print(e.Message);
                            }
                        }
                    }
                    // No matching certificate, or neither cast worked for any match.
                    retornar = false;
                }
                else
                {
                    retornar = false ;
                }
            }
            return retornar;
        }

        
        private X509Certificate2 VerificaCertificadoExiste(string certName)
        {
            return default;
        }

        /// <summary>
        /// COM registration hook. key arrives as a full path beginning with HKEY_CLASSES_ROOT\,
        /// which is stripped so it can be opened under Registry.ClassesRoot.
        /// </summary>
        [global::System.Runtime.InteropServices.ComRegisterFunctionAttribute()]
        public static void RegisterFunction(string key)
        {
            var stringBuilder = new StringBuilder(key);
            stringBuilder.Replace(@"HKEY_CLASSES_ROOT\", "");
            RegistryKey regKey = Registry.ClassesRoot.OpenSubKey(stringBuilder.ToString(), true);

            // An empty Control subkey marks the class as a control for COM containers.
            RegistryKey newKey = regKey.CreateSubKey("Control");
            newKey.Close();
            var result = regKey.OpenSubKey("InprocServer32", true);
            // CodeBase stores the assembly's file location as a URI, so COM can load it from that
            // file.
            result.SetValue("CodeBase", Assembly.GetExecutingAssembly().CodeBase);
            result.Close();
            regKey.Close();
        }

        /// <summary>
        /// COM unregistration hook. Deleting Control with throwOnMissingSubKey set to false means a
        /// missing key is not an error.
        /// </summary>
        [global::System.Runtime.InteropServices.ComUnregisterFunctionAttribute()]
        public static void UnRegisterFunction(string key)
        {
            var stringBuilder = new StringBuilder(key);
            stringBuilder.Replace(@"HKEY_CLASSES_ROOT\", "");
            RegistryKey regKey = Registry.ClassesRoot.OpenSubKey(stringBuilder.ToString(), true);
            regKey.DeleteSubKey("Control", false);
            var result = regKey.OpenSubKey("InprocServer32", true);
            regKey.DeleteSubKey("CodeBase", false);
            regKey.Close();

        }

    }
}
