Imports ZenleTro
Imports PribeVio
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Imports System.Text
Imports System.IO
Imports DorreVex.Tarefas
Imports DorreVex.CALROLIA.DAL

Namespace cmdHandlers
    ''' <summary>
    ''' Serves the two online-agenda commands: it reads and writes a user's public agenda profile,
    ''' kept under that user's section of agendas.ini, and a profile photo reached through the
    ''' USUARIODOCTORS, DETALHEPESSOAS and Imagens tables.
    ''' </summary>
    Public Class cmdInfoAgendaOnline
        Private Const cRetornoString As Integer = 0
        Private Const cRetornoByteArray As Integer = 1
        Private Const cRetornoDataSet As Integer = 2

        ''' <summary>
        ''' Outcome of the latest task. ExecutaTarefaDorreVex resets it at the start of each task
        ''' and fills it in its catch; carregaImagem also writes LastEventDescription.
        ''' </summary>
        Public Shared LastEventDescription As String
        Public Shared LastErrorCode As Integer
        Public Shared LastEventHadError As Boolean
        ''' <summary>
        ''' Filled only when AbreConexoes fails, with the data layer's error code and description
        ''' joined by "; ".
        ''' </summary>
        Private Shared ErrorConnection As String
        ''' <summary>
        ''' Evaluated once, when the class's shared fields are first initialized, so the DADOS
        ''' folder used for agendas.ini and IMAGENS stays fixed after that.
        ''' </summary>
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
        ''' <summary>
        ''' Shared and replaced on every AbreConexoes call. WithEvents moves the CreateNewObject
        ''' handler to each new instance automatically.
        ''' </summary>
        Private Shared WithEvents dbPessoas As ClasseDataAccess
        Private Shared ormPessoa As ClasseORMDetalhePessoas
        Private Shared ormDetalhePessoa As ClasseORMDetalhePessoas

        ''' <summary>
        ''' Runs whenever the data layer needs a blank record object, so every record it builds for
        ''' this table is a ClasseORMDetalhePessoas.
        ''' </summary>
        Private Shared Sub dbPessoas_CreateNewObject(ByRef obj As Object) Handles dbPessoas.CreateNewObject
            obj = New ClasseORMDetalhePessoas()
        End Sub
        ''' <summary>
        ''' Sets the shared DataBasePath before Init so the DetalhePessoas table opens from this
        ''' system's DADOS folder. On failure the False assigned to the function name is returned at
        ''' End Function.
        ''' </summary>
        Private Shared Function AbreConexoes() As Boolean
            dbPessoas = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If dbPessoas.Init(TabelasDoctors.enumTabelasDoctors.eDetalhePessoas) = False Then
                AbreConexoes = False
                ErrorConnection = dbPessoas.LastError.ToString & "; " & dbPessoas.LastErrorDescription
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Callers must have run AbreConexoes first, because dbPessoas is Nothing until then.
        ''' </summary>
        Private Shared Sub fechaConexoes()
            dbPessoas.CloseTable()
        End Sub
        ''' <summary>
        ''' Dispatches a task by its Comando and returns the reply as bytes. A command it does not
        ''' know falls out of the Select and returns Nothing.
        ''' </summary>
        Public Overloads Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()
            LastEventDescription = String.Empty
            LastEventHadError = False
            LastErrorCode = 0
            ' Comando is given a value before the Try so the catch message always has something to
            ' print.
            Dim Comando As String = "'"
            ' User;JSON: the JSON, whose texts may hold a ';', is all that follows the first ';'
            Dim Params() As String = Tarefa.Parametros.Split({";"c}, 2)
            Try
                Comando = Tarefa.Comando
                Select Case Tarefa.Comando
                    Case "GET_INFORMACOES_AGENDA"
                        ' GET uses only the user part. If Parametros has no ';', Params(0) is the
                        ' whole string.
                        Return obtemNovosDetalhes(Params(0))
                    Case "SET_INFORMACOES_AGENDA"
                        Return SetaNovosDetalhes(Params)
                End Select

            Catch ex As Exception
                LastEventHadError = True
                ' The error text is returned as the reply itself, prefixed "erro;", so the caller
                ' receives the message in place of the JSON.
                LastEventDescription = "erro; Exception no comando " & Comando & ". " & ex.Message
                LastErrorCode = 8000
                Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
            End Try
        End Function
        ''' <summary>
        ''' Builds the agenda profile for one user from that user's section of agendas.ini. It falls
        ''' back to the Profissionais table for the address and to the user's stored photo, then
        ''' returns the model serialized as UTF-8 JSON.
        ''' </summary>
        Public Shared Function obtemNovosDetalhes(ByVal Usuario As String) As Byte()
            Dim infoAgenda As New Models.mdlInfoAgendaOnline
            Dim NomeAgendaOnline As String
            Dim EnderecoAgendaOnline As String
            Dim Enderecos() As String
            Dim Fones() As String
            Dim ArquivoAgendas As String = ""

            ArquivoAgendas = DiretorioDadosPublico & "\agendas.ini"
            NomeAgendaOnline = UIni.INIRead(ArquivoAgendas, Usuario, "NomeAgendaOnline", "")
            EnderecoAgendaOnline = UIni.INIRead(ArquivoAgendas, Usuario, "EnderecoAgendaOnline", "")

            ' With no stored name, the user string itself becomes the agenda name.
            If NomeAgendaOnline = "" Then
                infoAgenda.NomeAgenda = Usuario
            Else
                infoAgenda.NomeAgenda = NomeAgendaOnline
            End If

            ' The address is stored as
            ' "Logradouro|Numero|Complemento|Bairro|Municipio|UF|CodIBGE|CEP|TpLogradouro", the
            ' layout salvaNovosDetalhes writes. Fewer than nine fields makes an index throw, and
            ' that exception reaches ExecutaTarefaDorreVex's catch.
            If EnderecoAgendaOnline <> "" Then
                Enderecos = Split(EnderecoAgendaOnline, "|")
                infoAgenda.Logradouro_END = Enderecos(0)
                infoAgenda.Numero_END = Enderecos(1)
                infoAgenda.Complemento_END = Enderecos(2)
                infoAgenda.Bairro_END = Enderecos(3)
                infoAgenda.Municipio_END = Enderecos(4)
                infoAgenda.UF_END = Enderecos(5)
                infoAgenda.CodIBGE_END = Enderecos(6)
                infoAgenda.CEP_END = Enderecos(7)
                infoAgenda.TpLogradouro_END = Enderecos(8)
            Else
                ' Used only when agendas.ini has no address for this user. The result must split
                ' into the same nine positions.
                EnderecoAgendaOnline = GetDadosProfissByUsuario(Usuario)
                If EnderecoAgendaOnline <> "" Then
                    Enderecos = Split(EnderecoAgendaOnline, "|")
                    infoAgenda.Logradouro_END = Enderecos(0)
                    infoAgenda.Numero_END = Enderecos(1)
                    infoAgenda.Complemento_END = Enderecos(2)
                    infoAgenda.Bairro_END = Enderecos(3)
                    infoAgenda.Municipio_END = Enderecos(4)
                    infoAgenda.UF_END = Enderecos(5)
                    infoAgenda.CodIBGE_END = Enderecos(6)
                    infoAgenda.CEP_END = Enderecos(7)
                    infoAgenda.TpLogradouro_END = Enderecos(8)
                End If
            End If
            ' The default "|" splits into two empty strings, so both indexes exist when the key is
            ' missing. A stored "3333|9999" gives Fone 3333 and Celular 9999. An empty part leaves
            ' that field unset.
            Fones = Split(UIni.INIRead(ArquivoAgendas, Usuario, "FonesAgendaOnline", "|"), "|")
            If Fones(0) <> "" Then infoAgenda.Fone = Fones(0)
            If Fones(1) <> "" Then infoAgenda.Celular = Fones(1)
            ' When the key is missing, three "S" flags are returned.
            infoAgenda.PermissoesTpAtend = UIni.INIRead(ArquivoAgendas, Usuario, "PermiteTPAtend", "S,S,S")
            infoAgenda.ConveniosAtend = UIni.INIRead(ArquivoAgendas, Usuario, "CodigoConveniosAgendaOnline", "")


            infoAgenda.Instagram = UIni.INIRead(ArquivoAgendas, Usuario, "Instagram", "")
            infoAgenda.Facebook = UIni.INIRead(ArquivoAgendas, Usuario, "Facebook", "")
            infoAgenda.Twitter = UIni.INIRead(ArquivoAgendas, Usuario, "Twitter", "")
            infoAgenda.Site = UIni.INIRead(ArquivoAgendas, Usuario, "Site", "")
            infoAgenda.TextoAdicional = UIni.INIRead(ArquivoAgendas, Usuario, "TextoAdicionalAgendaOnline", "")
            infoAgenda.MsgConfirmacao = UIni.INIRead(ArquivoAgendas, Usuario, "MensagemConfirmacaoAgendamentoOnline", "")

            ' The photo is resolved in two steps: user code to CodDetalhePessoa, then to the image
            ' bytes. Foto stays Nothing if either step finds nothing.
            infoAgenda.Foto = carregaImagem(GetCodigoDetalhePessoa(Usuario))
            Return System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(infoAgenda))
        End Function

        ''' <summary>
        ''' Returns the first Profissionais row for the user as the nine-field address string, or ""
        ''' when no row matches.
        ''' </summary>
        Private Shared Function GetDadosProfissByUsuario(ByVal Usuario As String) As String
            Dim retorno As String = ""
            Dim retTabela As New DataTable
            Dim strSQL As String = ""

            ' Apostrophes in the user are doubled so the value stays inside the SQL string
            ' literal.
            strSQL = "SELECT ENDERECO, MUNICIPIO, UF, IBGE, CEP, TIPOLOGRADOURO From Profissionais WHERE Usuario='" & Replace(Usuario, "'", "''") & "'"
            retTabela = dalGenerics.getDataTableFromSQL(strSQL)
            For Each linha In retTabela.Rows
                If linha("ENDERECO").ToString <> "" Then
                    retorno = linha("ENDERECO")
                Else
                    ' Stands in for the four empty leading fields. For example, "|||" plus
                    ' "|Recife|PE|2611606|50000000|Rua" splits into nine parts with Municipio at
                    ' index 4. A non-empty ENDERECO lines up only if it carries four '|'-separated
                    ' parts itself.
                    retorno = "|||"
                End If
                retorno &= "|" & linha("MUNICIPIO").ToString
                retorno &= "|" & linha("UF").ToString
                retorno &= "|" & linha("IBGE").ToString
                retorno &= "|" & linha("CEP").ToString
                retorno &= "|" & linha("TIPOLOGRADOURO").ToString
                Return retorno
            Next
            Return retorno
        End Function

        ''' <summary>
        ''' Maps a numeric user code (the Codigo column) to its CodDetalhePessoa. It returns "" for
        ''' a non-numeric user, for no row, or on any query error.
        ''' </summary>
        Private Shared Function GetCodigoDetalhePessoa(ByVal Usuario As String) As String
            Dim retTabela As New DataTable
            Dim strSQL As String = ""

            ' The code is put into the SQL unquoted, so non-numeric input is refused before the
            ' query is built.
            If Not IsNumeric(Usuario) Then Return ""
            strSQL = "SELECT CodDetalhePessoa From USUARIODOCTORS WHERE Codigo=" & Usuario
            Try
                retTabela = dalGenerics.getDataTableFromSQL(strSQL)
                For Each linha In retTabela.Rows
                    Return linha("CodDetalhePessoa").ToString
                Next
            Catch ex As Exception

            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Same lookup as GetCodigoDetalhePessoa but returns CODUSUARIO, the column that
        ''' GerarNovoCodigoDetalhePessoa later filters on.
        ''' </summary>
        Private Shared Function GetCodigoUsuario(ByVal Usuario As String) As String
            Dim retTabela As New DataTable
            Dim strSQL As String = ""

            If Not IsNumeric(Usuario) Then Return ""
            strSQL = "SELECT CODUSUARIO From USUARIODOCTORS WHERE Codigo=" & Usuario
            Try
                retTabela = dalGenerics.getDataTableFromSQL(strSQL)
                For Each linha In retTabela.Rows
                    Return linha("CODUSUARIO").ToString
                Next
            Catch ex As Exception

            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Resolves an image's full path. A relative folder "fotos" or "\fotos" becomes
        ''' DADOS\IMAGENS\fotos\name. A folder containing ":" or "\\" is used as given. An empty
        ''' folder puts the file straight in DADOS\IMAGENS.
        ''' </summary>
        Private Shared Function GetImageFullPath(ByVal CaminhoArquivo As String, ByVal NomeArquivo As String) As String
            If CaminhoArquivo <> "" Then
                If InStr(CaminhoArquivo, ":") = 0 And InStr(CaminhoArquivo, "\\") = 0 Then
                    ' The IIf avoids a doubled backslash when the stored folder already begins
                    ' with "\".
                    Return DiretorioDadosPublico & "\IMAGENS" & IIf(Left(CaminhoArquivo, 1) = "\", "", "\") & CaminhoArquivo & "\" & NomeArquivo
                Else
                    Return CaminhoArquivo & "\" & NomeArquivo
                End If
            Else
                Return DiretorioDadosPublico & "\IMAGENS\" & NomeArquivo
            End If
        End Function
        ''' <summary>
        ''' Loads a DETALHEPESSOAS record's photo as file bytes. It returns Nothing for code "0" or
        ''' "", on any lookup error, or when the file cannot be re-encoded.
        ''' </summary>
        Private Shared Function carregaImagem(ByVal Codigo As String) As Byte()
            Dim retTabela As New DataTable, retImagens As New DataTable
            Dim strSQL As String = "", CaminhoImagem As String
            Dim DrImagem As DataRow = Nothing

            CaminhoImagem = ""
            If Codigo <> "0" AndAlso Codigo <> "" Then
                strSQL = "SELECT FOTO From DETALHEPESSOAS WHERE CodDetalhePessoa=" & Codigo
                Try
                    retTabela = dalGenerics.getDataTableFromSQL(strSQL)
                    If retTabela IsNot Nothing Then
                        ' An empty result makes Rows(0) throw. The outer catch then records the
                        ' message in LastEventDescription and returns Nothing.
                        DrImagem = retTabela.Rows(0)
                        If DrImagem IsNot Nothing Then
                            strSQL = "SELECT NOMEARQUIVO, CAMINHOARQUIVO From Imagens WHERE CODIMAGEM=" & DrImagem("FOTO").ToString
                            retImagens = dalGenerics.getDataTableFromSQL(strSQL)
                            If retImagens IsNot Nothing Then
                                DrImagem = retImagens.Rows(0)
                                If DrImagem IsNot Nothing Then
                                    CaminhoImagem = GetImageFullPath(DrImagem("CAMINHOARQUIVO"), DrImagem("NOMEARQUIVO"))

                                    ' Image.FromFile keeps the file open until the image is
                                    ' disposed.
                                    Dim imgFoto As System.Drawing.Image = System.Drawing.Image.FromFile(Path.GetFullPath(CaminhoImagem))

                                    Try
                                        'Define a nova imagem
                                        Using ms As New MemoryStream()
                                            ' Saving in RawFormat keeps the file's own encoding,
                                            ' so a PNG comes back as PNG bytes.
                                            imgFoto.Save(ms, imgFoto.RawFormat)
                                            Return ms.ToArray
                                        End Using
                                    Catch ex As Exception
                                        Debug.Print(ex.Message)
                                    Finally
                                        ' Runs even after the Return above, after ToArray has
                                        ' already produced the result, releasing the file.
                                        imgFoto.Dispose()
                                    End Try
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Debug.Print(ex.Message)
                    LastEventDescription = ex.Message
                    Return Nothing
                End Try
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Expects Params(0) = user and Params(1) = JSON of the agenda model. It replies "Sucesso",
        ''' "ERRO: &lt;message&gt;" for bad JSON or other exceptions, "ERRO: Falta de parametros"
        ''' when no ';' was given, or plain "ERRO" for an empty user or a failed save.
        ''' </summary>
        Public Shared Function SetaNovosDetalhes(ByVal Params() As String) As Byte()
            Dim Resultado As String = ""
            Dim Usuario As String = ""
            Try
                If Params.Length > 1 Then
                    Usuario = Params(0)
                    Dim infoAgenda As Models.mdlInfoAgendaOnline = JsonConvert.DeserializeObject(Of Models.mdlInfoAgendaOnline)(Params(1))
                    If infoAgenda IsNot Nothing AndAlso Usuario IsNot Nothing Then
                        If Usuario <> "" Then
                            If salvaNovosDetalhes(infoAgenda, Usuario) Then Return System.Text.Encoding.UTF8.GetBytes("Sucesso")
                        End If
                    End If
                Else
                    Return System.Text.Encoding.UTF8.GetBytes("ERRO: Falta de parametros")
                End If
            Catch ex As Exception
                Return System.Text.Encoding.UTF8.GetBytes("ERRO: " & ex.Message)
            End Try
            Return System.Text.Encoding.UTF8.GetBytes("ERRO")
        End Function

        ''' <summary>
        ''' Writes every profile field to the user's section of agendas.ini, then the photo if it
        ''' was marked changed. It returns False on any exception.
        ''' </summary>
        Private Shared Function salvaNovosDetalhes(ByVal mdlInfoAgenda As Models.mdlInfoAgendaOnline, ByVal Usuario As String) As Boolean
            Dim ArquivoAgendas As String = ""
            Dim EnderecoAgendaOnline As String, Telefones As String, PermissoesTpAtend As String, ConveniosAtend As String


            ArquivoAgendas = DiretorioDadosPublico & "\agendas.ini"
            EnderecoAgendaOnline = ""
            Telefones = ""
            PermissoesTpAtend = ""
            ConveniosAtend = ""
            Try
                If mdlInfoAgenda IsNot Nothing Then
                    'monta uma string com o endereco, separado pela |

                    EnderecoAgendaOnline = mdlInfoAgenda.Logradouro_END & "|"
                    ' Each part gets a trailing '|'. A Nothing field concatenates as empty, so the
                    ' positions still hold.
                    EnderecoAgendaOnline &= mdlInfoAgenda.Numero_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.Complemento_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.Bairro_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.Municipio_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.UF_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.CodIBGE_END & "|"
                    EnderecoAgendaOnline &= mdlInfoAgenda.CEP_END & "|"
                    ' With TpLogradouro set, the string splits into ten parts, the last empty.
                    ' Without it, eight values plus the trailing '|' split into nine, so
                    ' Enderecos(8) in obtemNovosDetalhes reads "".
                    If mdlInfoAgenda.TpLogradouro_END IsNot Nothing Then
                        EnderecoAgendaOnline &= mdlInfoAgenda.TpLogradouro_END.ToString & "|"
                    End If
                    ' Saved as "Fone|Celular", matching the split in obtemNovosDetalhes.
                    Telefones = mdlInfoAgenda.Fone & "|"
                    Telefones &= mdlInfoAgenda.Celular

                    PermissoesTpAtend = mdlInfoAgenda.PermissoesTpAtend
                    ConveniosAtend = mdlInfoAgenda.ConveniosAtend

                    UIni.INIWrite(ArquivoAgendas, Usuario, "NomeAgendaOnline", mdlInfoAgenda.NomeAgenda)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "EnderecoAgendaOnline", EnderecoAgendaOnline)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "FonesAgendaOnline", Telefones)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "Instagram", mdlInfoAgenda.Instagram)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "Facebook", mdlInfoAgenda.Facebook)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "Twitter", mdlInfoAgenda.Twitter)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "Site", mdlInfoAgenda.Site)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "TextoAdicionalAgendaOnline", mdlInfoAgenda.TextoAdicional)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "MensagemConfirmacaoAgendamentoOnline", mdlInfoAgenda.MsgConfirmacao)

                    UIni.INIWrite(ArquivoAgendas, Usuario, "PermiteTPAtend", PermissoesTpAtend)
                    UIni.INIWrite(ArquivoAgendas, Usuario, "CodigoConveniosAgendaOnline", ConveniosAtend)

                    ' The INI keys are already written when this runs, so a failed photo save
                    ' returns False with the text fields kept.
                    If mdlInfoAgenda.FotoAlterada AndAlso Not SalvaFoto(Usuario, mdlInfoAgenda) Then Return False
                    Return True
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
                Return False
            End Try
            Return False

        End Function
        ''' <summary>
        ''' Stores the uploaded photo as an image record, then links its code to the user's
        ''' DETALHEPESSOAS row, updating the row if it exists or creating and linking a new one.
        ''' Paths without an explicit Return yield False.
        ''' </summary>
        Private Shared Function SalvaFoto(ByVal Usuario As String, ByVal mdlInfoAgenda As Models.mdlInfoAgendaOnline) As Boolean
            Dim CodigoDetalhe As String = ""
            Dim CodFoto As Integer = 0
            Dim CodigoUsuario As String = ""
            Try
                If mdlInfoAgenda IsNot Nothing Then
                    If mdlInfoAgenda.Foto IsNot Nothing Then
                        CodigoUsuario = GetCodigoUsuario(Usuario)
                        ' A non-numeric user makes GetCodigoUsuario return "", so CLng throws. The
                        ' catch below then leads to a False result.
                        CodFoto = CInt(GerarCodigoImagem(mdlInfoAgenda.NomeFoto, mdlInfoAgenda.Foto, Usuario, CLng(CodigoUsuario)))
                        If CodFoto > 0 Then
                            If Usuario <> "" Then
                                CodigoDetalhe = GetCodigoDetalhePessoa(Usuario)
                                If AbreConexoes() Then
                                    ' A stored code of "" or "0" means the user has no detail row
                                    ' yet, so one is created instead of updated.
                                    If CodigoDetalhe <> "" AndAlso CodigoDetalhe <> "0" Then
                                        ormPessoa = New ClasseORMDetalhePessoas
                                        dbPessoas.SetCurrentKey(0)
                                        If dbPessoas.GetById(ormPessoa, CLng(CodigoDetalhe)) Then
                                            If ormPessoa IsNot Nothing Then
                                                ormPessoa.Foto = CodFoto
                                                If dbPessoas.Update(ormPessoa) Then Return True
                                            End If
                                        End If
                                    Else
                                        ' Runs while dbPessoas is still open, which
                                        ' GerarNovoCodigoDetalhePessoa relies on for its Insert
                                        ' and GetLast.
                                        CodigoDetalhe = GerarNovoCodigoDetalhePessoa(CodFoto, CodigoUsuario)
                                        If CodigoDetalhe <> "" AndAlso Not CodigoDetalhe.Contains("ERRO") Then
                                            Return True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            Finally
                ' Closes the shared dbPessoas on every exit path, including the early Returns
                ' above.
                If dbPessoas IsNot Nothing Then fechaConexoes()
            End Try
        End Function
        ''' <summary>
        ''' Inserts a detail row holding only the photo code and reads the last row back to learn
        ''' its new code. It then points the user's CODDETALHEPESSOA at that code. It returns the
        ''' code when the UPDATE reports a non-zero result, "ERRO: &lt;message&gt;" on an exception,
        ''' and "" otherwise.
        ''' </summary>
        Private Shared Function GerarNovoCodigoDetalhePessoa(ByVal CodigoFoto As Integer, ByVal CodigoUsuario As String) As String
            Dim ormLastDetalhe As ClasseORMDetalhePessoas
            Try
                ormDetalhePessoa = New ClasseORMDetalhePessoas
                ormDetalhePessoa.Foto = CodigoFoto
                If dbPessoas.Insert(ormDetalhePessoa) Then
                    ormLastDetalhe = New ClasseORMDetalhePessoas
                    ' The new code is taken from the last record after the Insert rather than from
                    ' the inserted object.
                    If dbPessoas.GetLast(ormLastDetalhe) Then
                        Dim strSQL As String = ""
                        Dim Ret As Integer = 0
                        strSQL = "UPDATE USUARIODOCTORS SET CODDETALHEPESSOA=" & ormLastDetalhe.CodDetalhePessoa.ToString & " WHERE CODUSUARIO=" & CodigoUsuario
                        Ret = dalGenerics.UpdateFromSQL(strSQL)
                        If Ret <> 0 Then
                            Return ormLastDetalhe.CodDetalhePessoa.ToString
                        End If
                    End If
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
                Return "ERRO: " & ex.Message
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Returns the image code for the upload. When a photo of that file name already belongs to
        ''' this user, the file is overwritten and the code kept. Otherwise a new image record is
        ''' created and the bytes are written to its path. It returns 0 if an exception occurs
        ''' before a code is set.
        ''' </summary>
        Private Shared Function GerarCodigoImagem(ByVal NomeImagem As String, ByVal Imagem As Byte(), ByVal Usuario As String, ByVal CodigoUsuario As Long) As Long
            Dim retImagens As Collection
            Dim ormImagens As New ClasseORMImagens
            Dim CaminhoImagem As String = ""
            Dim bNovaImagem As Boolean
            Dim retCodigo As Integer

            Try
                bNovaImagem = True
                ' Only the bare file name from the client is kept, both for matching and for
                ' naming.
                NomeImagem = Path.GetFileName(NomeImagem)
                retImagens = utilImagensDoctors.GetImageByFileName(NomeImagem, utilImagensDoctors.enumTipoImagem.eTipoImagemFotoUsuario)
                If retImagens IsNot Nothing Then
                    ' A VB Collection is 1-based, so index 1 is the first match, and only that
                    ' match is checked for ownership.
                    If retImagens.Count > 0 AndAlso CType(retImagens(1), ClasseORMImagens).CodDonoImagem = CodigoUsuario Then
                        ormImagens = retImagens(1)
                        CaminhoImagem = GetImageFullPath(ormImagens.CaminhoArquivo, ormImagens.NomeArquivo)
                        File.WriteAllBytes(CaminhoImagem, Imagem)
                        retCodigo = ormImagens.CodImagem
                        bNovaImagem = False
                    ElseIf retImagens.Count > 0 Then
                        ' The name is another user's photo: this one gets a generated name, so that file is kept
                        NomeImagem = ""
                    End If
                End If
                If bNovaImagem Then
                    ormImagens = New ClasseORMImagens
                    ormImagens = utilImagensDoctors.CreateNewImage(utilImagensDoctors.enumTipoImagem.eTipoImagemFotoUsuario, NomeImagem, ".jpg", Usuario, 0, CodigoUsuario, Usuario & ",FOTO_USUARIO", Usuario)

                    CaminhoImagem = GetImageFullPath(ormImagens.CaminhoArquivo, ormImagens.NomeArquivo)

                    File.WriteAllBytes(CaminhoImagem, Imagem)
                    retCodigo = ormImagens.CodImagem
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            End Try
            ' SalvaFoto treats any value not above 0 as failure.
            Return retCodigo

        End Function


    End Class
End Namespace
