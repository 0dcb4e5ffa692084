using System;
using Xunit;

namespace CSTests
{
    // Signs through the certificate that PdfSigningCertificate puts into the current user's store.
    public class AssinarHistoricoTests : IClassFixture<PdfSigningCertificate>
    {
        private readonly PdfSigningCertificate cert;

        public AssinarHistoricoTests(PdfSigningCertificate cert)
        {
            this.cert = cert;
        }

        [Fact]
        public void AssinarTexto_IsVerifiedAndAChangedTextFails()
        {
            var assinatura = new AssinarHistoricoDoctors.Assinar().AssinarTexto(cert.Name, "Paciente refere dor lombar.");
            Assert.Equal(3, assinatura.Split(new[] { "@@@" }, StringSplitOptions.None).Length);
            Assert.True(new AssinarHistoricoDoctors.Assinar().VerificarAssinaturaPosterior("Paciente refere dor lombar.", assinatura));
            Assert.False(new AssinarHistoricoDoctors.Assinar().VerificarAssinaturaPosterior("Paciente refere dor cervical.", assinatura));
            // Checked against the store's certificate, the signature as AssinarTexto gave it.
            Assert.True(new AssinarHistoricoDoctors.Assinar().VerificarAssinaturaPosterior("Paciente refere dor lombar.", assinatura, cert.Name, true));
            // A signature without its public key parts, or a name that matches no certificate, gives nothing.
            Assert.False(new AssinarHistoricoDoctors.Assinar().VerificarAssinaturaPosterior("Paciente refere dor lombar.", assinatura.Split('@')[0]));
            Assert.Equal("", new AssinarHistoricoDoctors.Assinar().AssinarTexto("CN=Ninguem", "x"));
        }
    }
}
