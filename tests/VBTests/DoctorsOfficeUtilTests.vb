Imports Xunit
Imports DoctorsOffice.Util.Utils

Public Class DoctorsOfficeUtilTests
    <Fact>
    Public Sub DigitosVerificadores()
        ' The routines are checked only through fixed inputs and expected digits, so any change to
        ' their weights or to the final digit mapping fails here.
        Assert.Equal("3", utilDV.getDigVerificadorMod10("7992739871"))
        ' 261533 with weights 2..9 from the right: 90 Mod 11 = 2, 11 - 2 = 9; then 2615339 gives 4
        Assert.Equal("9", utilDV.getDigVerificadorMod11("261533"))
        ' The double digit joins the two single steps in the comment above: 9 for 261533, then 4
        ' for 2615339, giving "94".
        Assert.Equal("94", utilDV.getDigVerificadorDuploMod11("261533"))
        ' Validation has to accept the very pair that generation produced for the same base.
        Assert.True(utilDV.ValidaDigVerificadorDuploMod11("261533", "94"))
    End Sub

    <Fact>
    Public Sub PixComCRC16()
        ' The program runs under pt-BR (TabelasDoctors.DataBaseDoctorsOffice sets it), so the value
        ' is written with a comma before the payload turns it into a dot.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' Each field in the expected payload is an ID, a two-digit length and a value, so
        ' 5406150.50 is the amount with two decimals and 6304 opens the four hex digits that close
        ' the string.
        Dim pix = utilPIX.GerarStrPIX("CLINICA TESTE", utilPIX.eTipoChavePix.eChaveCPF, "12345678909", "SAO PAULO", 150.5, "ABC123")
        Assert.Equal("00020126330014br.gov.bcb.pix0111123456789095204000053039865406150.505802BR5913CLINICA TESTE6009SAO PAULO62100506ABC12363049CFC", pix)
        ' A key of only three digits comes back as text starting with "ERRO;" rather than as an
        ' exception.
        Assert.StartsWith("ERRO;", utilPIX.GerarStrPIX("CLINICA TESTE", utilPIX.eTipoChavePix.eChaveCPF, "123", "SAO PAULO"))
        ' A dot decimal separator in the culture, and cents on an amount above 131072
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        ' Under en-US, 150000.01 must still appear as field 54, length 09, with its cents intact.
        Assert.Contains("5409150000.01", utilPIX.GerarStrPIX("CLINICA TESTE", utilPIX.eTipoChavePix.eChaveCPF, "12345678909", "SAO PAULO", 150000.01, "ABC123"))
    End Sub

    <Fact>
    Public Sub CriptografiaIdaEVolta()
        Dim texto = "Paciente José da Silva; CPF 123.456.789-09"
        ' The accented name and the punctuation check that non-ASCII text survives both the plain
        ' and the URL round trip.
        Assert.Equal(texto, utilCrypt.DecryptString(utilCrypt.EncryptString(texto)))
        Assert.Equal(texto, utilCrypt.DecryptURL(utilCrypt.EncryptURL(texto)))
        Dim cifrado = utilCryptoCALROLIA.Encrypt(texto)
        Assert.NotEqual(texto, cifrado)
        ' A "+" of the Base64 text that came back as a space (from a URL) is still read
        Assert.Equal(texto, utilCryptoCALROLIA.Decrypt(cifrado.Replace("+", " ")))
    End Sub

    <Fact>
    Public Sub UfCpfSerieERetorno()
        ' The lowercase "sp" resolves to 35, and an unknown abbreviation gives 0 instead of an
        ' error.
        Assert.Equal(35, utilGeral.getUFCodBySigla("sp"))
        Assert.Equal(0, utilGeral.getUFCodBySigla("X"))
        Assert.Equal("123.456.789-09", utilGeral.FormataCPF("12345678909"))
        ' These two serials differ only in the digit after "/", so that digit is checked: 1 passes
        ' and 2 fails.
        Assert.True(utilGeral.ValidaNumeroDeSerie("DO123456-7890/1"))
        Assert.False(utilGeral.ValidaNumeroDeSerie("DO123456-7890/2"))
        Dim ds = utilGeral.CriaDataSetRetorno("OK")
        Assert.Equal("OK", ds.Tables(0).Rows(0)("STATUS"))
    End Sub

    <Fact>
    Public Sub CBOEConvenioANS()
        Assert.Equal("Cardiologista", DoctorsOffice.Util.utilCBO.getDescricaoCBOByCod(225120))
        Assert.Equal("", DoctorsOffice.Util.utilCBO.getDescricaoCBOByCod(1))
        ' The GUID gives each run its own file, so a leftover or concurrent file is never read.
        Dim arq = IO.Path.Combine(IO.Path.GetTempPath(), "cadop_" & Guid.NewGuid.ToString("N") & ".csv")
        ' The first line is the header, fields are quoted and split by ';', and the second
        ' operator has an empty Nome_Fantasia.
        IO.File.WriteAllLines(arq, {"""Registro_ANS"";""CNPJ"";""Razao_Social"";""Nome_Fantasia""",
                                    """123456"";""00000000000100"";""EXEMPLO SAUDE ASSISTENCIA MEDICA LTDA"";""EXEMPLO DA SAUDE""",
                                    """654321"";""00000000000200"";""COOPERATIVA MEDICA DO VALE LTDA"";"""""})
        ' The data layer reads operators from this shared path, so it must be set before any
        ' lookup.
        DoctorsOffice.Data.dbConvenioANS.ArquivoOperadoras = arq
        Assert.Equal("Exemplo da Saude", utilConvenioANS.getNomeANSByCodANS(123456))
        ' When Nome_Fantasia is empty, the name comes from Razao_Social, shortened and in title
        ' case.
        Assert.Equal("Coop. Medica do Vale", utilConvenioANS.getNomeANSByCodANS(654321))
        Assert.Equal("", utilConvenioANS.getNomeANSByCodANS(999))
        IO.File.Delete(arq)
    End Sub
End Class
