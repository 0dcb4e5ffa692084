' Gathers shared file helpers: appending to the diary log and to per-agenda change marker files,
' downloading over HTTP, GZip compression of byte arrays, reading text files, saving bytes or
' text, and listing history format files named in a user's ini. Paths are built by string
' concatenation from a system directory, and the methods that join caller-supplied names onto a
' base folder before writing or reading there pass the result through CaminhoDentroDe first. Most
' methods report failure through a Boolean result plus a ByRef message instead of throwing;
' RegistraDiario rethrows.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports ZenleTro

Public Class utilArquivos

    ''' <summary>
    ''' Copied once when the class is first used, so later changes to Principal.DiretorioSistema are
    ''' not seen here; some methods below read Globals.DiretorioSistema instead.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema

    ''' <summary>
    ''' True when caminho resolves to a location under baseDir, compared case-insensitively;
    ''' GetFullPath resolves ".." first, so base "C:\Sys\TEMP" with "C:\Sys\TEMP\..\x.txt" becomes
    ''' "C:\Sys\x.txt" and is rejected.
    ''' </summary>
    Friend Shared Function CaminhoDentroDe(baseDir As String, caminho As String) As Boolean
        ' Any trailing slash is trimmed and exactly one separator is added, so base "C:\DADOS"
        ' does not match "C:\DADOS2\f.txt".
        Dim baseFull As String = Path.GetFullPath(baseDir).TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar
        Dim caminhoFull As String = Path.GetFullPath(caminho)
        Return caminhoFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Appends "data-hora" to a marker file named after the agenda in DADOS\TEMP; returns False
    ''' only on an exception or a name that escapes TEMP.
    ''' </summary>
    Public Shared Function dbRegistraAlteracaoAgenda(nomeAgenda As String, data As String, hora As String) As Boolean
        Try
            Dim dir As String = DiretorioSistema & "\DADOS" & "\TEMP"

            ' An empty agenda name writes nothing and still returns True; a Nothing name throws
            ' here and yields False.
            If nomeAgenda.Length > 0 Then
                nomeAgenda = nomeAgenda.Replace("AGENDA_", "")
                If Not System.IO.Directory.Exists(dir) Then
                    System.IO.Directory.CreateDirectory(dir)
                End If

                ' "AGENDA_Sala1" becomes "sala1.$$$", so names differing only in case or the
                ' "AGENDA_" prefix share one file.
                Dim arquivo = dir & "\" & nomeAgenda.Trim.ToLower & ".$$$"
                If Not CaminhoDentroDe(dir, arquivo) Then
                    Return False
                End If
                Dim texto As String = data & "-" & hora

                ' No line break is written, so successive calls run together on one line, e.g.
                ' "D1-H1D2-H2".
                System.IO.File.AppendAllText(arquivo, texto)

            End If

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Appends one line to DOCTORS.LOG in the system directory; empty text is ignored.
    ''' </summary>
    Public Shared Sub RegistraDiario(ByVal texto As String)
        Try
            If texto.Length > 0 Then
                Dim arquivo As String = DiretorioSistema & "\DOCTORS.LOG"
                texto = texto & vbNewLine
                ' The log file is never created here, so nothing is written until it already
                ' exists.
                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.AppendAllText(arquivo, texto)
                End If
            End If

        Catch ex As Exception
            ' Any failure, including Nothing text, reaches the caller as a plain Exception whose
            ' message is the full text of the original one.
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    Public Shared Sub RegistraDiarioSMS(ByVal Erro As String, Optional ByVal Tipo As String = " ")

        ' Fields are tab-separated: message, "DorreVex", yyyyMMdd, HH:mm. Tipo follows the time
        ' with no tab, and the default " " separates the time from the version.
        Dim texto = Erro + vbTab + "DorreVex" + vbTab + Now.ToString("yyyyMMdd") + vbTab + Now.ToString("HH:mm") + Tipo + Globals.VersaoDorreVex

        RegistraDiario(texto)

    End Sub

    ''' <summary>
    ''' Downloads a URL into DiretorioDestino\NomeArquivoSalvar, creating the folder if needed;
    ''' returns True on success and False if the file exists and Sobrescrever is False or any error
    ''' occurs.
    ''' </summary>
    Public Shared Function DownloadFile(UrlOrigem As String, DiretorioDestino As String, NomeArquivoSalvar As String, ByRef PathFinalNovoArquivo As String, Optional Sobrescrever As Boolean = True,
                                        Optional Username As String = "", Optional Senha As String = "") As Boolean
        Try

            Dim HTTPSRequest = UrlOrigem.ToLower().Contains("https://")
            Dim wClient = New Net.WebClient()

            Dim cabecPath As String = IIf(HTTPSRequest, "https://", "http://")
            UrlOrigem = UrlOrigem.Replace("https://", "")
            UrlOrigem = UrlOrigem.Replace("http://", "")
            UrlOrigem = UrlOrigem.Replace("//", "/")

            UrlOrigem = cabecPath & UrlOrigem

            Dim ArquivoFinal = (DiretorioDestino & "\" & NomeArquivoSalvar)
            ArquivoFinal = CorrigeBarrasDuplas(ArquivoFinal)
            ' Set before the existence check, so the caller receives the target path even when
            ' False is returned.
            PathFinalNovoArquivo = ArquivoFinal

            If File.Exists(ArquivoFinal) AndAlso Not Sobrescrever Then
                Return False
            End If

            Using wClient
                ' Credentials are always attached, as empty strings when no username and password
                ' are given.
                wClient.Credentials = New Net.NetworkCredential(Username, Senha)
                System.IO.Directory.CreateDirectory(DiretorioDestino)
                wClient.DownloadFile(UrlOrigem, ArquivoFinal)
            End Using

        Catch ex As Exception

            Dim erro = ex.Message
            ' Only failures whose message mentions 404 are logged, with the rewritten URL; other
            ' errors just return False.
            If erro.ToLower.Contains("404") Then
                utilLogs.RegistraDiarioUpdate("Falha no DOWNLOAD do arquivo [" & UrlOrigem & "]: caminho inválido!")
            End If

            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the GZip-compressed form of the whole array.
    ''' </summary>
    Public Shared Function ZIPCompressByteArray(ByVal Vetor() As Byte) As Byte()
        Using MS As New MemoryStream()
            ' leaveOpen is True so MS stays usable after GZS is disposed; disposing GZS writes the
            ' final compressed block before ToArray reads the stream.
            Using GZS As New GZipStream(MS, CompressionMode.Compress, True)
                GZS.Write(Vetor, 0, Vetor.Length)
            End Using

            Return MS.ToArray()
        End Using
    End Function

    Public Shared Function ZIPDecompressByteArray(ByVal VetorComprimido() As Byte) As Byte()

        ' Nothing in gives Nothing out; other inputs must be valid GZip data or the read throws.
        If VetorComprimido Is Nothing Then Return Nothing

        Dim GZS As GZipStream

        Using MS As New MemoryStream()

            MS.Write(VetorComprimido, 0, VetorComprimido.Length)
            ' Rewinds after the write so the GZip stream reads the data from its first byte.
            MS.Position = 0

            GZS = New GZipStream(MS, CompressionMode.Decompress, True)

            Using MSR As New MemoryStream()

                ' An upper bound of 1024 gives this buffer 1025 bytes.
                Dim Buffer() As Byte = New Byte(1024) {}
                Dim total As Integer = -1

                total = GZS.Read(Buffer, 0, Buffer.Length)
                ' Read returns 0 only at the end of the decompressed data, so the loop copies
                ' chunk by chunk until then.
                Do While total > 0
                    MSR.Write(Buffer, 0, total)
                    total = GZS.Read(Buffer, 0, Buffer.Length)
                Loop

                GZS.Close()

                Return MSR.ToArray()

            End Using

        End Using
    End Function

    ''' <summary>
    ''' Collapses the doubled "\" that joining folder and name leaves in a path; a network path
    ''' (\\server\share) keeps its leading "\\".
    ''' </summary>
    Public Shared Function CorrigeBarrasDuplas(ByVal Caminho As String) As String
        ' "\\srv\dados\\x.txt" loses its first "\" to Replace, giving "\srv\dados\x.txt", and gets
        ' it back from the prefix: "\\srv\dados\x.txt".
        Return If(Caminho.StartsWith("\\"), "\", "") & Caminho.Replace("\\", "\")
    End Function

    ''' <summary>
    ''' Returns a brace-wrapped list of single-quoted key/value pairs describing a file's version
    ''' and timestamps, or ERRO and Caminho entries when the file is missing.
    ''' </summary>
    Public Shared Function GetFileInfo(arqPath As String) As String

        Dim builder = New System.Text.StringBuilder

        builder.Append("{")

        Try

            If IO.File.Exists(arqPath) Then
                builder.Append("'Arquivo':'" & FileVersionInfo.GetVersionInfo(arqPath.Replace("\", "\\")).FileName & "',")
                builder.Append("'Descricao':'" & FileVersionInfo.GetVersionInfo(arqPath).FileDescription & "',")
                builder.Append("'DataAlteracao':'" & IO.File.GetLastWriteTime(arqPath).ToString("dd/MM/yyyy HH:mm:ss") & "',")
                builder.Append("'DataCriacao':'" & IO.File.GetCreationTime(arqPath).ToString("dd/MM/yyyy HH:mm:ss") & "',")
                builder.Append("'Versao':'" & FileVersionInfo.GetVersionInfo(arqPath).FileVersion & "',")
                builder.Append("'Company':'" & FileVersionInfo.GetVersionInfo(arqPath).CompanyName & "',")

                builder.Append("'DataAlteracaoUTC':'" & IO.File.GetLastWriteTimeUtc(arqPath).ToString("dd/MM/yyyy HH:mm:ss") & "',")
                builder.Append("'DataCriacaoUTC':'" & IO.File.GetCreationTimeUtc(arqPath).ToString("dd/MM/yyyy HH:mm:ss") & "',")

                ' A fixed last pair lets each entry above end with a comma.
                builder.Append("'--':'--'")
            Else
                builder.Append("'ERRO':'Caminho de arquivo inválido ou arquivo inexistente',")
                builder.Append("'Caminho':'" & arqPath & "'")
            End If

        Catch ex As Exception
            builder.Append("'ERRO':'" & ex.Message & "'")
        Finally
            ' Runs on success and on error, so the result always ends with the closing brace.
            builder.Append("}")
            GetFileInfo = builder.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Returns a comma-separated list of history (".his") or clinic (".cli") format names, taken
    ''' from files in DADOS or in DADOS\CodUserMedico, with the ini's FormatoPrincipal first.
    ''' </summary>
    Public Shared Function GetListaFormatosHistorico(PrivateDir As Boolean, CodMedico As Integer, CodUserMedico As String, Optional ObterClinica As Boolean = False) As String
        Dim builder = New System.Text.StringBuilder
        Dim DiretorioHist As String = IIf(PrivateDir, Globals.DiretorioSistema & "\DADOS\" & CodUserMedico, Globals.DiretorioSistema & "\DADOS")
        Dim arqIni As String = Globals.DiretorioSistema & "\" & CodUserMedico & ".ini"
        Dim listaFormatos As String = ""
        Dim SecaoRegistros As String = IIf(ObterClinica = False, "Historico", "Clinica")
        Dim extFormatos As String = IIf(ObterClinica = False, ".his", ".cli")

        Dim formatoPadrao As String = ""

        Try
            formatoPadrao = UIni.INIRead(arqIni, SecaoRegistros, "FormatoPrincipal", "").ToLower.Trim
            ' The default format goes first; files matching it are skipped below so it is not
            ' listed twice.
            If Not formatoPadrao = "" Then builder.Append(formatoPadrao & ",")
            For Each arquivo As String In Directory.GetFiles(DiretorioHist, "*" & extFormatos)
                arquivo = arquivo.ToLower
                ' Strips the folder and extension, e.g. "C:\Sys\DADOS\Pediatria.his" gives
                ' "pediatria"; with FormatoPrincipal "Geral" and files geral.his and pediatria.his
                ' the result is "geral,pediatria".
                arquivo = arquivo.Replace(DiretorioHist.ToLower & "\", "").Replace(extFormatos, "")
                If Not arquivo = formatoPadrao Then builder.Append(arquivo & ",")
            Next
            listaFormatos = builder.ToString.ToLower.Trim
            If Not listaFormatos = "" Then
                ' Removes the trailing comma left by the last append; a missing folder or ini
                ' error is caught below and gives "".
                If listaFormatos.Substring(listaFormatos.Length - 1, 1) = "," Then listaFormatos = listaFormatos.Substring(0, listaFormatos.Length - 1)
            End If
            Return listaFormatos.Trim

        Catch ex As Exception
            'nenhum formato definido
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Reads a history file from DADOS or DADOS\CodUserMedico; on True msgRetorno holds the file
    ''' text, on False an error message.
    ''' </summary>
    Public Shared Function GetTextoFormatoHistoricoFromFile(CodMedico As Integer, CodUserMedico As String, NomeArquivo As String, FormatoRetorno As Integer, PrivateDir As Boolean, ExtraParams As String, ByRef msgRetorno As String) As Boolean
        Dim ArquivoHistorico As String = IIf(PrivateDir, Globals.DiretorioSistema & "\DADOS\" & CodUserMedico & "\" & NomeArquivo, Globals.DiretorioSistema & "\DADOS\" & NomeArquivo)

        Try

            ' Rejects names such as "..\x" that would resolve outside DADOS, reporting them as
            ' missing files.
            If Not CaminhoDentroDe(Globals.DiretorioSistema & "\DADOS", ArquivoHistorico) Then
                msgRetorno = "Arquivo inexistente - '" & ArquivoHistorico & "'"
                Return False
            End If

            If File.Exists(ArquivoHistorico) Then
                ' Encoding.Default reads with the system's ANSI code page on .NET Framework, so
                ' files saved in another encoding may show altered characters.
                Using reader = New StreamReader(ArquivoHistorico, System.Text.Encoding.Default)
                    msgRetorno = New StringBuilder(reader.ReadToEnd()).ToString

                    Return True
                End Using
            Else
                msgRetorno = "Arquivo inexistente - '" & ArquivoHistorico & "'"
                Return False
            End If

        Catch ex As Exception
            msgRetorno = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same contract as the history reader but for any path: TextoArquivo holds the text on True
    ''' and a message on False.
    ''' </summary>
    Public Shared Function GetTextFromFile(PathArquivo As String, ByRef TextoArquivo As String) As Boolean
        Try

            If File.Exists(PathArquivo) Then
                Using reader = New StreamReader(PathArquivo, System.Text.Encoding.Default)
                    TextoArquivo = New StringBuilder(reader.ReadToEnd()).ToString
                    Return True
                End Using
            Else
                TextoArquivo = "Arquivo inexistente - '" & PathArquivo & "'"
                Return False
            End If

        Catch ex As Exception
            TextoArquivo = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the bytes to CaminhoSalvar\NomeArquivo, resolving that path against the system
    ''' directory first; on False msgErro starts with "erro;".
    ''' </summary>
    Public Shared Function SalvaArquivoFromByteArray(NomeArquivo As String, CaminhoSalvar As String, Arquivo As Byte(), Optional ByRef msgErro As String = "") As Boolean
        Dim Resultado = True
        msgErro = ""
        Try

            'Monta a string do arquivo
            Dim pathArquivo As String = (CaminhoSalvar & "\" & NomeArquivo).Replace("\\", "\")
            ' The "@DIRETORIOSISTEMA" token is replaced in any letter case, e.g.
            ' "@diretoriosistema\DADOS" plus "a.pdf" gives "C:\Sys\DADOS\a.pdf" when the system
            ' directory is "C:\Sys".
            pathArquivo = Replace(pathArquivo, "@DIRETORIOSISTEMA", DiretorioSistema, Compare:=CompareMethod.Text)

            ' A path beginning with "\" is taken as relative to the system directory: "\DADOS"
            ' plus "a.pdf" also gives "C:\Sys\DADOS\a.pdf".
            If pathArquivo.Substring(0, 1) = "\" Then
                pathArquivo = DiretorioSistema + pathArquivo
            End If

            Dim dirArquivo As String = (CaminhoSalvar & "\").Replace("\\", "\")
            dirArquivo = Replace(dirArquivo, "@DIRETORIOSISTEMA", DiretorioSistema, Compare:=CompareMethod.Text)

            If dirArquivo.Substring(0, 1) = "\" Then
                dirArquivo = DiretorioSistema + dirArquivo
            End If

            ' Stops a name containing ".." or a rooted path from writing outside the resolved
            ' folder.
            If Not CaminhoDentroDe(dirArquivo, pathArquivo) Then
                msgErro = "erro; Nao foi possivel salvar o arquivo (4568)"
                Return False
            End If

            If Not IO.Directory.Exists(dirArquivo) Then
                IO.Directory.CreateDirectory(dirArquivo)
            End If

            'SALVA O ARQUIVO
            IO.File.WriteAllBytes(pathArquivo, Arquivo)

            ' Checks for the file after writing, so success means the file is present on disk.
            If Not IO.File.Exists(pathArquivo) Then
                Resultado = False
                msgErro = "erro; Nao foi possivel salvar o arquivo (4568)"
            End If

        Catch ex As Exception
            ' Exceptions return at once with their message after the same "erro;" prefix.
            msgErro = "erro;" & ex.Message
            Return False
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Appends text to DADOS\TEMP\nomeArquivo, creating the folder if needed, and puts an error
    ''' message in erro on failure.
    ''' </summary>
    Public Shared Function SalvaArquivoTemporario(ByVal nomeArquivo As String, ByVal conteudo As String, Optional ByRef erro As String = "") As Boolean
        Try
            Dim dir As String = DiretorioSistema & "\DADOS" & "\TEMP"

            If Not System.IO.Directory.Exists(dir) Then
                System.IO.Directory.CreateDirectory(dir)
            End If

            Dim arquivo = dir & "\" & nomeArquivo
            If Not CaminhoDentroDe(dir, arquivo) Then
                erro = "Nome de arquivo inválido"
                Return False
            End If
            Dim texto As String = conteudo

            ' Existing content is kept, so repeated calls with one name add to the same file
            ' rather than replacing it.
            System.IO.File.AppendAllText(arquivo, texto)

        Catch ex As Exception
            erro = ex.Message
            Return False
        End Try

        Return True
    End Function

End Class
