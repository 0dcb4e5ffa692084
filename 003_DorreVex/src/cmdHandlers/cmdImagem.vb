' Serves image bytes for task commands, looking images up by image code, by a path under the
' system folder, or through a user's person-detail record. ExecutaTarefaDorreVex reads the command
' and the first ';'-separated parameter, then hands off to the lookup helpers, which query tables
' through dalGenerics and read files from disk. Failures mostly come back as Nothing, but an
' invalid image code returns message text as bytes and an exception returns an empty array. The
' shared LastEvent fields are reset on every dispatch, so they only describe the latest call.
Imports DorreVex.ZenleTro
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.CALROLIA.Model
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Namespace cmdHandlers

    Public Class cmdImagem
        ''' <summary>
        ''' Read once, when the class is first used, so later changes to Principal.DiretorioSistema
        ''' are not seen here.
        ''' </summary>
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        Private Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"

        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean

        ''' <summary>
        ''' Only parametros(0) is ever used, e.g. Parametros "42;x" gives "42".
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
            ' Cleared first because carregaImagem may write a message during this call.
            LastEventDescription = String.Empty
            LastEventHadError = False

            ' Exit Function here returns Nothing.
            If Tarefa Is Nothing Then Exit Function

            Dim parametros() As String = Tarefa.Parametros.Split(";")

            Try
                Select Case Tarefa.Comando
                    Case "OBTEM_POR_CODIMAGEM"
                        Dim codImagem As Integer
                        ' A non-numeric code returns readable text as bytes, which callers cannot
                        ' tell apart from image data by type alone.
                        If Not Integer.TryParse(parametros(0), codImagem) Then
                            Dim txtErro As String = "Código de Imagem/Foto inválido ou inexistente"
                            Return System.Text.Encoding.UTF8.GetBytes(txtErro)
                        End If
                        ' With no matching row an empty model comes back, so the file-existence
                        ' check decides the result; a missing file falls out of the Select and
                        ' returns Nothing.
                        Dim objImagem = getObjImagemByCodImagem(codImagem)
                        If objImagem IsNot Nothing Then
                            Dim arquivo As String = DiretorioDadosPublico + "\IMAGENS\" + objImagem.NomeArquivo
                            If File.Exists(arquivo) Then
                                ' Zero width and height make the helper return the file's raw
                                ' bytes; the size written back is discarded.
                                Return ObtemArquivoImagemDisco(arquivo, 0, 0, 0)
                            End If
                        End If

                    Case "OBTEM_POR_CAMINHO"
                        'Retorna a imagem ao celular, com o mesmo caminho.
                        Dim arquivo As String = CaminhoDentroDoDiretorio(Globals.DiretorioSistema, parametros(0))
                        If arquivo IsNot Nothing AndAlso File.Exists(arquivo) Then
                            Return ObtemArquivoImagemDisco(arquivo, 0, 0, 0)
                        Else
                            Return Nothing
                        End If
                    Case "OBTEM_IMAGEM_DETALHE_PESSOA"
                        Dim Usuario As String = ""
                        Usuario = parametros(0)
                        ' A non-numeric user makes the code "", which carregaImagem answers with
                        ' Nothing.
                        Return carregaImagem(GetCodigoDetalhePessoa(Usuario))
                End Select
            Catch ex As Exception
                ' Any error yields an empty array, unlike the Nothing returned for a missing file.
                Return System.Text.Encoding.UTF8.GetBytes("")
            End Try
        End Function

        Public Shared Function getObjImagemByCodImagem(ByVal codImagem As Integer) As mdlImagens
            ' The token is filled from an Integer, so only digits and a sign can reach the SQL.
            Dim strSQL As String = "select * from Imagens where CodImagem=@CODIMAGEM"
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSQL.Replace("@CODIMAGEM", codImagem.ToString()))

            If dt IsNot Nothing Then
                ' Only the first row is used.
                If dt.Rows.Count > 0 Then Return New mdlImagens(dt.Rows(0))
            End If

            Return New mdlImagens
        End Function

        Public Shared Function ObtemArquivoImagemDisco(ByVal Arquivo As String, ByVal LarguraImagem As Integer, ByVal AlturaImagem As Integer, ByRef Tamanho As Integer, Optional ByRef msgErro As String = "") As Byte()
            ' The token matches in any letter case; the rest of the path keeps its own.
            Arquivo = Replace(Arquivo, "@DIRETORIOSISTEMA", DiretorioSistema, Compare:=CompareMethod.Text)

            Try
                Dim imgBytes() As Byte = Nothing
                ' A thumbnail is made only when both sizes are non-zero; e.g. 120x90 always gives
                ' a JPEG, whatever the source format.
                If LarguraImagem <> 0 And AlturaImagem <> 0 Then
                    Using newImage As Image = Image.FromFile(Arquivo)
                        If newImage IsNot Nothing Then
                            Dim msAux As New IO.MemoryStream
                            Dim img As Image = newImage.GetThumbnailImage(LarguraImagem, AlturaImagem, Nothing, Nothing)
                            img.Save(msAux, Imaging.ImageFormat.Jpeg)
                            ' ToArray still works on a closed MemoryStream, so the bytes survive
                            ' this order.
                            msAux.Close()
                            imgBytes = msAux.ToArray
                            msAux.Dispose()
                            Tamanho = imgBytes.Length
                        End If
                    End Using
                Else
                    imgBytes = System.IO.File.ReadAllBytes(Arquivo)
                    Tamanho = imgBytes.Length
                End If

                Return imgBytes
            Catch ex As Exception
                ' On error Tamanho keeps its incoming value and Nothing is returned.
                msgErro = ex.Message
            End Try

            Return Nothing
        End Function

        Private Shared Function GetCodigoDetalhePessoa(ByVal Usuario As String) As String
            Dim dt As New DataTable
            Dim Sql As String = ""
            Dim codigoUsuario As Long
            ' Parsing to Long keeps anything but a number out of the query.
            If Not Long.TryParse(Usuario, codigoUsuario) Then Return ""
            Sql = "SELECT CodDetalhePessoa From USUARIODOCTORS WHERE Codigo=" + codigoUsuario.ToString()
            Try
                dt = dalGenerics.getDataTableFromSQL(Sql)
                ' Returns the first row's value; no rows or a query error give "".
                For Each dr In dt.Rows
                    Return dr.Item("CodDetalhePessoa").ToString
                Next
            Catch ex As Exception
            End Try
            Return ""
        End Function

        Private Shared Function CaminhoDentroDoDiretorio(ByVal Base As String, ByVal Relativo As String) As String
            Try
                ' The trailing separator stops "C:\App" from matching "C:\AppX\..."; an empty base
                ' resolves against the current directory.
                Dim baseCompleta As String = Path.GetFullPath(If(String.IsNullOrEmpty(Base), ".", Base)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
                ' Relativo is appended directly, so it needs a leading separator: "C:\App" plus
                ' "\IMAGENS\a.jpg" gives "C:\App\IMAGENS\a.jpg", which passes, while "\..\a.jpg"
                ' gives "C:\a.jpg" and fails.
                Dim completo As String = Path.GetFullPath(If(Base, "") + Relativo)
                If completo.StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase) Then Return completo
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Private Shared Function GetImageFullPath(ByVal CaminhoArquivo As String, ByVal NomeArquivo As String) As String
            If CaminhoArquivo <> "" Then
                ' No drive colon and no "\\" means a path relative to DADOS\IMAGENS: "fotos" and
                ' "\fotos" both give DADOS\IMAGENS\fotos\name.
                If InStr(CaminhoArquivo, ":") = 0 And InStr(CaminhoArquivo, "\\") = 0 Then ' não é um caminho absoluto
                    Return DiretorioDadosPublico + "\IMAGENS" + IIf(Left(CaminhoArquivo, 1) = "\", "", "\") + CaminhoArquivo + "\" + NomeArquivo
                Else
                    ' A drive or "\\server\share" path is used as it is, e.g. "C:\fotos" gives
                    ' "C:\fotos\name".
                    Return CaminhoArquivo + "\" + NomeArquivo
                End If
            Else
                Return DiretorioDadosPublico + "\IMAGENS\" + NomeArquivo
            End If
        End Function

        Friend Shared Function carregaImagem(ByVal Codigo As String) As Byte()
            Dim dt As New DataTable
            Dim dtImg As New DataTable
            Dim Sql As String = ""
            Dim dr As DataRow
            Dim drImg As DataRow
            Dim imgBytes() As Byte
            Dim FotoNome As String = ""

            ' "0" and "" mean no person detail, so nothing is queried.
            If Codigo <> "0" And Codigo <> "" Then
                Sql = "SELECT FOTO From DETALHEPESSOAS WHERE CodDetalhePessoa=" + Codigo
                Try
                    dt = dalGenerics.getDataTableFromSQL(Sql)
                    If dt IsNot Nothing Then
                        ' An empty result makes Rows(0) throw, which the outer Catch records in
                        ' LastEventDescription.
                        dr = dt.Rows(0)
                        If dr IsNot Nothing Then
                            ' FOTO holds the CODIMAGEM of the person's picture in Imagens.
                            Sql = "SELECT NOMEARQUIVO, CAMINHOARQUIVO From Imagens WHERE CODIMAGEM=" + dr.Item("FOTO").ToString
                            dtImg = dalGenerics.getDataTableFromSQL(Sql)
                            If dtImg IsNot Nothing Then
                                drImg = dtImg.Rows(0)
                                If drImg IsNot Nothing Then
                                    FotoNome = GetImageFullPath(drImg("CAMINHOARQUIVO"), drImg("NOMEARQUIVO"))
                                    Dim foto As Image = Image.FromFile(Path.GetFullPath(FotoNome))
                                    Try
                                        Using ms As New System.IO.MemoryStream
                                            ' Re-encoding in RawFormat keeps the file's own format
                                            ' in the returned bytes.
                                            foto.Save(ms, foto.RawFormat)
                                            imgBytes = ms.ToArray()
                                            Return imgBytes
                                        End Using
                                    Catch ex As Exception
                                        ' An encoding error only prints and falls through to
                                        ' Return Nothing, leaving LastEventDescription empty.
                                        Debug.Print(ex.Message)
                                    Finally
                                        ' Runs after the bytes are copied, even when returning
                                        ' from inside the Using.
                                        foto.Dispose()
                                    End Try
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Debug.Print(ex.Message)
                    ' Records only failures of the queries or of loading the image file.
                    LastEventDescription = ex.Message
                    Return Nothing
                End Try
            End If
            Return Nothing
        End Function
    End Class

End Namespace
