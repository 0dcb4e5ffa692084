Imports System.Reflection
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' The commands the main form's dispatch (ExecutarComandos) runs itself, on the sample clinic.
''' </summary>
<Collection("DorreVex")>
Public Class DorreVexComandosTests
    Private ReadOnly Clinica As DorreVexClinica
    Private Erro As String

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
    End Sub

    Private Function Campo(ByVal Nome As String) As FieldInfo
        Return GetType(DorreVex.frmUsuarioRemoteServer).GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' Runs a task as the task thread hands it over (ObterTarefasPendentes, TheadObterTarefas): the form's
    ''' error cleared and the task made its current one. Erro gets the error message, if any.
    ''' </summary>
    Private Function Rodar(ByVal Tipo As String, ByVal Comando As String, Optional ByVal Parametros As String = "", Optional ByVal Usuario As String = "") As Byte()
        Return Clinica.NaVezDaTarefa(Function()
                                         Campo("HouveErro").SetValue(Clinica.Form, False)
                                         Campo("MensagemErro").SetValue(Clinica.Form, "")
                                         Campo("Tarefa").SetValue(Clinica.Form, New DorreVex.ServicosDoctors.ClasseTarefa With {.TipoComando = Tipo, .Comando = Comando, .Parametros = Parametros, .Usuario = Usuario})
                                         Dim Bytes() As Byte = Clinica.Executar(Tipo, Comando, Parametros, Usuario)
                                         Erro = If(CBool(Campo("HouveErro").GetValue(Clinica.Form)), CStr(Campo("MensagemErro").GetValue(Clinica.Form)), Nothing)
                                         Campo("HouveErro").SetValue(Clinica.Form, False)
                                         Return Bytes
                                     End Function)
    End Function

    Private Function Texto(ByVal Tipo As String, ByVal Comando As String, Optional ByVal Parametros As String = "", Optional ByVal Usuario As String = "") As String
        Dim Bytes() As Byte = Rodar(Tipo, Comando, Parametros, Usuario)
        Return If(Bytes Is Nothing, Nothing, Text.Encoding.UTF8.GetString(Bytes))
    End Function

    Private Shared Function EhJpeg(ByVal Bytes() As Byte) As Boolean
        Return Bytes IsNot Nothing AndAlso Bytes.Length > 2 AndAlso Bytes(0) = &HFF AndAlso Bytes(1) = &HD8
    End Function

    <Fact>
    Public Sub Versao_E_ComandoDesconhecido()
        Assert.Equal("4.10", Texto("GET_VERSAO", ""))
        Assert.Null(Rodar("XYZ", ""))
        Assert.StartsWith("Comando inválido: 'XYZ'", Erro)
    End Sub

    ' The form has no client object before a login: it is made from the local data
    <Fact>
    Public Sub DadosCliente_DoSistemaLocal()
        Campo("Cliente").SetValue(Clinica.Form, Nothing)
        Dim ComAgendas = JObject.Parse(Texto("GET_DADOS_CLIENTE_AGENDAS", ""))
        Assert.Equal(DorreVexClinica.NS, CStr(ComAgendas("NS")))
        Assert.Contains("""AgendaNome"":""DRSILVA""", CStr(ComAgendas("ListaAgendasConfig")))
        Assert.Equal(DorreVexClinica.NS, CStr(JObject.Parse(Texto("GET_DADOS_CLIENTE", ""))("NS")))
        Assert.Equal(DorreVexClinica.NS, CStr(JObject.Parse(Texto("GET_DEBUG_OBJETO_CLIENTE", ""))("NS")))
    End Sub

    <Fact>
    Public Sub Debug_AgendasMedicosInicioGlobais()
        Assert.Equal("DRSILVA", CStr(JArray.Parse(Texto("GET_DEBUG_AGENDAS_ONLINE", ""))(0)("AgendaNome")))
        Assert.Contains("Maria Souza", JArray.Parse(Texto("GET_DEBUG_LISTA_MEDICOS", "")).Select(Function(m) CStr(m("Nome"))))
        Assert.NotNull(JObject.Parse(Texto("GET_DEBUG_DTINICIO_DORREVEX", ""))("TempoAtivo"))
        Assert.Equal(DorreVexClinica.NS, CStr(JObject.Parse(Texto("GET_DEBUG_GLOBALS", ""))("NumeroSerie")))
    End Sub

    <Fact>
    Public Sub IniValor_ChaveESecao_FormatoInvalido()
        Assert.Equal("[Medicos].DRASOUZA=Maria Souza,2,CRM 54321-SP,F,Pediatra,225124", Texto("GET_INI_VALOR", "DOCTORS.INI|Medicos|DRASOUZA").Trim)
        Assert.Contains("[Medicos].DRSILVA=", Texto("GET_INI_VALOR", "DOCTORS.INI|Medicos|*"))
        Assert.StartsWith("erro:Comando inválido", Texto("GET_INI_VALOR", "DOCTORS.INI|Medicos"))
    End Sub

    ' The answer to a command without its folder part is JSON too (a comma was missing)
    <Fact>
    Public Sub FileInfo_ArquivoDoSistema_ComandoInvalido()
        Dim Info = JObject.Parse(Texto("GET_FILE_INFO", "DOCTORS|DOCTORS.INI"))
        Assert.EndsWith("DOCTORS.INI", CStr(Info("Arquivo")))
        Assert.NotEqual("", CStr(Info("DataAlteracao")))
        Assert.Equal("X", CStr(JObject.Parse(Texto("GET_FILE_INFO", "X"))("ComandoEnviado")))
    End Sub

    <Fact>
    Public Sub Sql_Select_EVariosComandos()
        Assert.Equal("CODPACIENTE,Integer,0|NOME,String,50" & vbLf & "1|ANA PEREIRA" & vbLf, Texto("SQL", "select CodPaciente,Nome from PACIENTE where CodPaciente=1", , "RECEPCAO"))
        Dim Dois As String = Texto("SQL", "select CodPaciente from PACIENTE where CodPaciente=2;select NomeConvenio from CONVENIO where CodConvenio=2", , "RECEPCAO")
        Assert.StartsWith("CODPACIENTE,Integer,0" & vbLf & "2" & vbLf & "<DATASET>NOMECONVENIO,String,29" & vbLf & "UNIMED", Dois)
        Assert.EndsWith(",Integer,0" & vbLf & "2" & vbLf, Texto("SQL", "select count(*) from PACIENTE where CodPaciente<=2", , "RECEPCAO"))
        ' A trailing ';' leaves an empty last command, whose dataset is empty
        Assert.Equal("CODPACIENTE,Integer,0" & vbLf & "2" & vbLf & "<DATASET>", Texto("SQL", "select CodPaciente from PACIENTE where CodPaciente=2;", , "RECEPCAO"))
    End Sub

    <Fact>
    Public Sub Sql_NaoSelect_AlteraSemRetorno()
        Assert.Null(Texto("SQL", "update PACIENTE set TemFoto='S', FotoFicha=1 where CodPaciente=3", , "RECEPCAO"))
        Assert.Null(Erro)
        Assert.EndsWith(vbLf & "S|1" & vbLf, Texto("SQL", "select TemFoto,FotoFicha from PACIENTE where CodPaciente=3", , "RECEPCAO"))
        ' DESPESA's keys CodCabDesp and CodUnicoDespesas: a select by the one finds the row by it, not by the other
        Assert.Null(Texto("SQL", "insert into DESPESA (CodPaciente,DataConsulta,TipoDespesa,CodDespesa,CodCabDesp,CodUnicoDespesas) values (1,'" & Today.ToString("dd/MM/yyyy") & "','C',1,810,820)", , "RECEPCAO"))
        Assert.Null(Texto("SQL", "insert into DESPESA (CodPaciente,DataConsulta,TipoDespesa,CodDespesa,CodCabDesp,CodUnicoDespesas) values (2,'" & Today.ToString("dd/MM/yyyy") & "','C',2,820,810)", , "RECEPCAO"))
        Assert.EndsWith(vbLf & "2" & vbLf, Texto("SQL", "select CodPaciente from DESPESA where CodUnicoDespesas=810", , "RECEPCAO"))
    End Sub

    ' USUARIO is a table in memory, filled from USUARIOS.INF before it is read; so is a patient's
    ' list of histories, also with no client logged in (local use)
    <Fact>
    Public Sub Tabela_EmMemoria_NomeInvalido()
        Assert.Contains(vbLf & "Drasouza|Usuarios|Maria Souza|", Texto("TABELA", "USUARIO", , "RECEPCAO"))
        GetType(DorreVex.Principal).Assembly.GetType("DorreVex.MemoryTableDoctors").GetField("Cliente", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Assert.EndsWith(vbLf & Today.ToString("dd/MM/yyyy") & " 00:00:00||Drsilva|1||N" & vbLf, Texto("TABELA", "LISTAHISTORICOSPACIENTE", "1", "RECEPCAO"))
        Assert.Null(Rodar("TABELA", "USUARIO; delete from PACIENTE", , "RECEPCAO"))
        Assert.StartsWith("Nome de tabela inválido", Erro)
    End Sub

    ' By code with all fields (guide, insurance, notes); by phonetic name; a doctor who is not an
    ' administrator sees only his own patients, also with no filter
    <Fact>
    Public Sub BuscarPaciente_PorNome_VisibilidadeDoMedico()
        Dim Ana As String = Texto("BUSCAR_PACIENTE", "1", "", "RECEPCAO")
        Assert.Contains("|CARTAONACIONALSAUDE,String,20|", Ana)
        Assert.Contains("|ANA PEREIRA|0001234500|12/2030||12345678909|ana@exemplo.com|", Ana)
        Assert.EndsWith(vbLf & "ANA PEREIRA|1|12345678909" & vbLf, Texto("BUSCAR_PACIENTE", "ana", "Nome,CodPaciente,CPF", "RECEPCAO"))
        Assert.DoesNotContain("CARLA", Texto("BUSCAR_PACIENTE", "CARLA", "Nome", "DRSILVA"))
        Assert.Equal("NOME,String,50" & vbLf & "ANA PEREIRA" & vbLf & "BRUNO COSTA" & vbLf, Texto("BUSCAR_PACIENTE", "", "Nome", "DRSILVA"))
        Assert.Null(Erro)
    End Sub

    <Fact>
    Public Sub Arquivo_EZip_ArquivoInexistente()
        Assert.StartsWith("[Medicos]", Texto("ARQUIVO", "\DOCTORS.INI"))
        Dim Zip() As Byte = Rodar("ARQUIVO_ZIP", "@DIRETORIOSISTEMA\DOCTORS.INI")
        Assert.StartsWith("[Medicos]", Text.Encoding.UTF8.GetString(Clinica.Form.ZIPDecompressByteArray(Zip)))
        Assert.Null(Rodar("ARQUIVO", "\NADA.INI"))
        Assert.Null(Erro)
    End Sub

    ' Pictures of DADOS\IMAGENS, as they are or as thumbnails; several at once joined by <IMG>, also
    ' when one is missing; none outside the folder
    <Fact>
    Public Sub Imagem_PastaDeImagens()
        Dim Logo() As Byte = Rodar("IMAGEM", "LOGO.JPG")
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Clinica.Pasta, "DADOS", "IMAGENS", "LOGO.JPG")), Logo)
        Assert.True(EhJpeg(Rodar("IMAGEM", "LOGO.JPG", "2,2")))
        Dim Duas() As Byte = Rodar("IMAGEM", "LOGO.JPG,NADA.JPG")
        Assert.Equal("<IMG>", Text.Encoding.ASCII.GetString(Duas, Logo.Length, 5))
        Assert.Null(Rodar("IMAGEM", "..\..\DOCTORS.INI"))
        Assert.StartsWith("Erro ao ler arquivo", Erro)
    End Sub

    <Fact>
    Public Sub ImagensDaFicha_PorNome_Principal_Lista()
        Assert.True(EhJpeg(Rodar("IMAGEMFICHA", "00000301.JPG", "2,2")))
        Rodar("SQL", "update PACIENTE set TemFoto='S', FotoFicha=1 where CodPaciente=3", , "RECEPCAO")
        Assert.True(EhJpeg(Rodar("IMAGEMFICHA_PRINCIPAL", "3")))
        Assert.Null(Rodar("IMAGEMFICHA_PRINCIPAL", "1"))
        Assert.Null(Rodar("IMAGEMFICHA", ""))
        Assert.Contains(vbLf & "00000301.JPG|", Texto("LISTA_IMAGENS_FICHA", "3"))
        ' A file whose name breaks the counter format is listed too, and the list goes on
        Dim Avulsa As String = IO.Path.Combine(Clinica.Pasta, "DADOS", "FOTOS", "3", "000003AB.JPG")
        IO.File.Copy(IO.Path.Combine(Clinica.Pasta, "DADOS", "FOTOS", "3", "00000301.JPG"), Avulsa)
        Try
            Dim Lista As String = Texto("LISTA_IMAGENS_FICHA", "3")
            Assert.Contains("000003AB.JPG|", Lista)
            Assert.Contains("00000301.JPG|", Lista)
        Finally
            IO.File.Delete(Avulsa)
        End Try
    End Sub

    ' ENVIAR_MENSAGEM_USUARIO takes "A,B" and the text; the message is then B's (Destino), as the
    ' code lays out its fields. Fetching a user's messages removes them. An UPDATE before left its
    ' field names to the engine's next INSERT without a column list.
    <Fact>
    Public Sub Mensagens_EnviarObterEliminar()
        Rodar("SQL", "update PACIENTE set TemFoto='S' where CodPaciente=3", , "RECEPCAO")
        Rodar("ENVIAR_MENSAGEM_USUARIO", "DRASOUZA", "sem remetente")
        Rodar("ENVIAR_MENSAGEM_USUARIO", "RECEPCAO,DRASOUZA", "Exame pronto")
        Dim Msgs As String = Texto("OBTER_ELIMINAR_MENSAGENS_USUARIO", "drasouza")
        Assert.Contains(vbLf & "DRASOUZA|U|RECEPCAO|" & Now.ToString("yyyyMMdd") & "|", Msgs)
        Assert.EndsWith("|Exame pronto", Msgs)
        Assert.DoesNotContain("sem remetente", Msgs)
        Assert.Equal(1, Texto("OBTER_ELIMINAR_MENSAGENS_USUARIO", "DRASOUZA").Split(CChar(vbLf)).Length - 1)
        Rodar("ENVIAR_MENSAGEM_USUARIO", "RECEPCAO,DRASOUZA", "Outro")
        Assert.Null(Rodar("ELIMINAR_MENSAGEM_USUARIO", "DRASOUZA", Now.ToString("yyyyMMdd")))
        Assert.Equal(1, Texto("SQL", "select Destino from MENSAGEM where Destino='DRASOUZA'", , "RECEPCAO").Split(CChar(vbLf)).Length - 1)
    End Sub

    ' Without the code of the bytes queued at the cloud service there is nothing to fetch
    <Fact>
    Public Sub EnviarArquivoEImagem_SemCodigo()
        Assert.Null(Rodar("ENVIAR_ARQUIVO", "", "EXAME.PDF", "DRSILVA"))
        Assert.Null(Rodar("ENVIAR_IMAGEM_PACIENTE", "2", "", "DRSILVA"))
        Assert.Null(Rodar("ENVIAR_IMAGEM_FICHA_PACIENTE", "2,", "PRINCIPAL", "DRSILVA"))
    End Sub

    ' The bytes come from the cloud service stand-in (tarefas\<code>.buf): a file to the user's
    ' download folder, a picture to DADOS\IMAGENS and the main chart photo, which the patient's
    ' record then names
    <Fact>
    Public Sub EnviarArquivoEImagem_DoServicoNaNuvem()
        Dim Estado As String = IO.Path.Combine(Clinica.Pasta, "nuvem")
        IO.Directory.CreateDirectory(IO.Path.Combine(Estado, "tarefas"))
        Dim Foto() As Byte = Rodar("IMAGEM", "LOGO.JPG")
        IO.File.WriteAllText(IO.Path.Combine(Estado, "tarefas", "901.buf"), "laudo")
        IO.File.WriteAllBytes(IO.Path.Combine(Estado, "tarefas", "902.buf"), Foto)
        Assert.False(NuvemLocal.Responde(), "another program listens on port 23785")
        Dim Raiz As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Dim Servico As Process = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(Raiz, "stubs", "CloudService", "bin", "Debug", "CloudService.exe") & """ """ & Estado & """") With {.UseShellExecute = False})
        Try
            For i As Integer = 1 To 100
                If NuvemLocal.Responde() Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Dim Arquivo As String = Texto("ENVIAR_ARQUIVO", "901", "C:\EXAMES\LAUDO.TXT", "drsilva")
            Assert.Null(Erro)
            Dim Caminho As String = Arquivo.Split(CChar(vbLf))(1).Split("|"c)(0)
            Assert.EndsWith("\DOWNLOAD\DRSILVA\LAUDO.TXT", Caminho)
            Assert.Equal("laudo", IO.File.ReadAllText(Caminho))
            Caminho = Texto("ENVIAR_IMAGEM_PACIENTE", "2,902", "", "DRSILVA").Split(CChar(vbLf))(1).Split("|"c)(0)
            Assert.EndsWith("\DADOS\IMAGENS\00000201.JPG", Caminho)
            Assert.Equal(Foto, IO.File.ReadAllBytes(Caminho))
            Caminho = Texto("ENVIAR_IMAGEM_FICHA_PACIENTE", "2,902", "PRINCIPAL", "DRSILVA").Split(CChar(vbLf))(1).Split("|"c)(0)
            Assert.EndsWith("\DADOS\FOTOS\2\00000201.JPG", Caminho)
            Assert.EndsWith(vbLf & "1" & vbLf, Texto("SQL", "select FotoFicha from PACIENTE where CodPaciente=2", , "RECEPCAO"))
            Assert.Null(Rodar("ENVIAR_ARQUIVO", "999", "NADA.TXT", "DRSILVA"))
            ' A path given stays in its folder: a picture named inside DADOS\IMAGENS is written, one
            ' outside it is not
            Caminho = Texto("ENVIAR_IMAGEM_PACIENTE", "2,902", Clinica.Pasta & "\DADOS\IMAGENS\00000209.JPG", "DRSILVA").Split(CChar(vbLf))(1).Split("|"c)(0)
            Assert.Equal(Foto, IO.File.ReadAllBytes(Caminho))
            Assert.Null(Rodar("ENVIAR_IMAGEM_PACIENTE", "2,902", Clinica.Pasta & "\DADOS\FORA.JPG", "DRSILVA"))
            Assert.False(IO.File.Exists(IO.Path.Combine(Clinica.Pasta, "DADOS", "FORA.JPG")))
            ' Nor does a file name with forward slashes leave the user's download folder
            Assert.Null(Rodar("ENVIAR_ARQUIVO", "901", "../FORA.TXT", "drsilva"))
            Assert.False(IO.File.Exists(IO.Path.Combine(Clinica.Pasta, "DADOS", "DOWNLOAD", "FORA.TXT")))
        Finally
            Servico.Kill()
            Servico.WaitForExit()
        End Try
    End Sub
End Class
