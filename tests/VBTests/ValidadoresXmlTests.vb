Imports System.IO
Imports Xunit

' Runs the two TISS validators as their users do: the exe with a schema folder and an XML file or folder.
Public Class ValidadoresXmlTests
    ''' <summary>
    ''' The schema requires guia to hold an int numero followed by a string paciente. ruim.xml
    ''' breaks both rules (its numero is not numeric and it has no paciente), which is why its error
    ''' file must name each one.
    ''' </summary>
    Private Const Xsd As String = "<?xml version=""1.0""?><xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" targetNamespace=""http://www.ans.gov.br/padroes/tiss/schemas"" elementFormDefault=""qualified"">" &
        "<xs:element name=""guia""><xs:complexType><xs:sequence><xs:element name=""numero"" type=""xs:int""/><xs:element name=""paciente"" type=""xs:string""/></xs:sequence></xs:complexType></xs:element></xs:schema>"

    ''' <summary>
    ''' Each call makes a new GUID-named tree under the temp folder and returns the root, the schema
    ''' folder and the XML folder, in that order.
    ''' </summary>
    Private Shared Function Pastas() As String()
        Dim raiz = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(raiz, "xsd"))
        Directory.CreateDirectory(Path.Combine(raiz, "xml"))
        ' The schema file's name ends with the same suffix the ValidarXML test passes as its last
        ' argument.
        File.WriteAllText(Path.Combine(raiz, "xsd", "tissV3_02_00.xsd"), Xsd)
        File.WriteAllText(Path.Combine(raiz, "xml", "ok.xml"), "<guia xmlns=""http://www.ans.gov.br/padroes/tiss/schemas""><numero>12</numero><paciente>Ana</paciente></guia>")
        File.WriteAllText(Path.Combine(raiz, "xml", "ruim.xml"), "<guia xmlns=""http://www.ans.gov.br/padroes/tiss/schemas""><numero>doze</numero></guia>")
        Return {raiz, Path.Combine(raiz, "xsd"), Path.Combine(raiz, "xml")}
    End Function

    Private Shared Sub Rodar(exe As String, pasta As String, ParamArray args As String())
        ' Each argument is quoted so that paths with spaces stay whole, and MONO_IOMAP=all makes
        ' Mono tolerate case and separator differences in paths. The exit code is not checked, so
        ' results are judged only by the files left behind, and a run longer than 60 seconds fails
        ' the assertion.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .WorkingDirectory = pasta}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
        End Using
    End Sub

    <Fact>
    Public Sub ValidarXML_WritesErrOnlyBesideTheInvalidXml()
        Dim d = Pastas()
        ' This file is not well-formed (guia never closes), so its error comes from parsing rather
        ' than the schema, and it must still get an error file.
        File.WriteAllText(Path.Combine(d(2), "quebrado.xml"), "<guia xmlns=""http://www.ans.gov.br/padroes/tiss/schemas""><numero>12</numero>")
        Rodar(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValidarXML.exe"), d(0), d(1), d(2), "3_02_00")
        ' Each .ERR file sits beside its XML file with the same base name, and a valid file gets
        ' none.
        Assert.False(File.Exists(Path.Combine(d(2), "ok.ERR")))
        Assert.True(File.Exists(Path.Combine(d(2), "quebrado.ERR")))
        Dim erros = File.ReadAllText(Path.Combine(d(2), "ruim.ERR"))
        Assert.Contains("numero", erros)
        Assert.Contains("paciente", erros)
        ' A folder whose name has a dot is still a folder
        Dim lote = Path.Combine(d(0), "lote.2024")
        Directory.CreateDirectory(lote)
        File.Copy(Path.Combine(d(2), "ruim.xml"), Path.Combine(lote, "ruim.xml"))
        Rodar(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ValidarXML.exe"), d(0), d(1), lote, "3_02_00")
        Assert.True(File.Exists(Path.Combine(lote, "ruim.ERR")))
    End Sub

    <Fact>
    Public Sub App_WritesErrPerInvalidXmlAndValidacaoErrOnBadArguments()
        Dim d = Pastas()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.exe")
        Rodar(exe, d(0), d(1), d(2))
        Assert.False(File.Exists(Path.Combine(d(2), "ok.ERR")))
        Assert.Contains("numero", File.ReadAllText(Path.Combine(d(2), "ruim.ERR")))
        ' Fixed and validated again: its old error file goes
        File.Copy(Path.Combine(d(2), "ok.xml"), Path.Combine(d(2), "ruim.xml"), True)
        Rodar(exe, d(0), d(1), d(2))
        Assert.False(File.Exists(Path.Combine(d(2), "ruim.ERR")))
        ' A schema folder that does not exist is reported in VALIDACAO.ERR, which is written in
        ' the working directory, the root.
        Rodar(exe, d(0), Path.Combine(d(0), "semxsd"), d(2))
        Assert.Contains("Pasta de XSD", File.ReadAllText(Path.Combine(d(0), "VALIDACAO.ERR")))
        ' The file is removed so the next check reads only the new run's message.
        File.Delete(Path.Combine(d(0), "VALIDACAO.ERR"))
        Rodar(exe, d(0), d(1))
        ' The file is read with Encoding.Default so the accented message compares correctly.
        Assert.Contains("Parâmetros insuficientes", File.ReadAllText(Path.Combine(d(0), "VALIDACAO.ERR"), Text.Encoding.Default))
    End Sub
End Class
