Imports System.Text
Imports System.IO
Imports ZenleTro
Imports PribeVio
Imports DoctorsOffice.ModuloDados
Imports DoctorsOffice.PadraoDados
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Forms
Imports DoctorsOffice.Util.Dao
Imports DorreVex.ServicosDoctors
Imports DoctorsOffice.ModuloAgenda
Imports DoctorsOffice.ModuloAgenda.ControleAgenda.Util
Imports Newtonsoft.Json

Namespace cmdHandlers
Public Class cmdImpressosGerais

    ''' <summary>
    ''' Read once, when the class is first used, from Principal.DiretorioSistema. Every path built
    ''' below starts from this folder, so later changes to Principal.DiretorioSistema do not reach
    ''' this class.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    ''' <summary>
    ''' Public data folder. Per-user data lives in subfolders named after the user code, for example
    ''' DiretorioSistema\DADOS\12\atestado.inf.
    ''' </summary>
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    Private Const cRetornoString As Integer = 0
    Private Const cRetornoByteArray As Integer = 1
    Private Const cRetornoDataSet As Integer = 2
    ''' <summary>
    ''' Shared by all methods and replaced by each AbreArquivos call, so only one pair of tables is
    ''' open at a time. Because of WithEvents, the CreateNewObject handler below follows each new
    ''' instance assigned here.
    ''' </summary>
    Private Shared WithEvents dbAtributo As ClasseDataAccess
    Private Shared WithEvents dbValores As ClasseDataAccess
    ''' <summary>
    ''' These three fields describe the last call to ExecutaTarefaDorreVex. They are cleared at its
    ''' start and set by the catch block, GetModelosAtestados and GetAtestado. They are shared
    ''' fields, so each call overwrites what the previous call left.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean

    ''' <summary>
    ''' When dbAtributo raises CreateNewObject, this handler hands back a new ClasseORMAtributo.
    ''' GetGruposExames relies on that type when it walks the filled collection.
    ''' </summary>
    Private Shared Sub dbAtributo_CreateNewObject(ByRef Obj As Object) Handles dbAtributo.CreateNewObject
        Obj = New ClasseORMAtributo
    End Sub

    ''' <summary>
    ''' Same role as the handler above, for dbValores. Here the object is a ClasseORMValor, which
    ''' GetValoresFromAtributo expects when it walks its results.
    ''' </summary>
    Private Shared Sub dbValores_CreateNewObject(ByRef Obj As Object) Handles dbValores.CreateNewObject
        Obj = New ClasseORMValor
    End Sub

    ''' <summary>
    ''' Entry point that dispatches a task by its command name and always answers with bytes. String
    ''' results are UTF-8 encoded, while the header/footer commands return their bytes directly. An
    ''' unknown command leaves vetResult unset, so Nothing is returned.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ClasseTarefa) As Byte()
        Dim vetResult As Byte()
        Dim strComandoLog As String = "'"
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        ' Parametros is split on ';' before the Try block, and positional access follows. For
        ' example, "12;3;450" gives usuario "12", form "3" and patient "450" for GET_ATESTADO.
        Dim vetParams As String() = Tarefa.Parametros.Split(";"c)

        Try
            ' Taken first inside the Try block, so that an exception raised by any handler can
            ' still name the command in the error text.
            strComandoLog = Tarefa.Comando
            Select Case Tarefa.Comando

                Case "GET_MODELOS_ATESTADO"

                    vetResult = System.Text.Encoding.UTF8.GetBytes(GetModelosAtestados(vetParams(0)))
                Case "GET_ATESTADO"

                    vetResult = System.Text.Encoding.UTF8.GetBytes(GetAtestado(vetParams))
                Case "GET_CABECALHO_RODAPE_ATESTADO"

                    vetResult = (getCabecalhoOuRodapeAtestado(vetParams))
                Case "GET_CABECALHO_RODAPE_IMPRESSOS"

                    ' Both header/footer commands go through the same routine, which reads the INI
                    ' section named by the third parameter.
                    vetResult = (getCabecalhoOuRodapeAtestado(vetParams))
                Case "GET_GRUPO_EXAMES"

                    vetResult = (System.Text.Encoding.UTF8.GetBytes(GetGruposExames(vetParams)))
                Case "GET_EXAMES_FROM_GRUPO"

                    vetResult = (System.Text.Encoding.UTF8.GetBytes(GetValoresFromAtributo(vetParams)))
                Case "GET_EXAMES_ROTINAS"

                    vetResult = (System.Text.Encoding.UTF8.GetBytes(GetRotinasExames(vetParams)))
                Case "GET_CONFIG_IMPRESSOS"

                    vetResult = (System.Text.Encoding.UTF8.GetBytes(Get_Config_Impresso(vetParams)))

            End Select
        Catch ex As Exception
            ' Any exception from a handler ends here, including index errors from too few
            ' parameters and number conversions. The message becomes the reply itself, with the
            ' "erro;" prefix and code 8000.
            LastEventHadError = True
            LastEventDescription = "erro; Exception no comando " & strComandoLog & ". " & ex.Message
            LastErrorCode = 8000
            vetResult = System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try

        Return vetResult
    End Function

    Public Shared Function GetModelosAtestados(ByVal usuario As String) As String
        Dim vetConteudoRetorno As String
        Dim caminhoArquivoAtestado As String

        caminhoArquivoAtestado = DiretorioDadosPublico & "\" & usuario & "\atestado.inf"
        ' The containment check runs before File.Exists, so a user code such as "..\x" never
        ' reaches the disk.
        If CaminhoDentroDe(DiretorioDadosPublico, caminhoArquivoAtestado) AndAlso File.Exists(caminhoArquivoAtestado) Then
            'leio e retorno o arquivo
            vetConteudoRetorno = My.Computer.FileSystem.ReadAllText(caminhoArquivoAtestado, System.Text.Encoding.UTF8)
            If vetConteudoRetorno <> "" Then
                Return vetConteudoRetorno
            Else
                Return "vazio"
            End If
        Else
            LastEventHadError = True
            LastEventDescription = "erro;Arquivo não encontrado"
            LastErrorCode = 8000
            Return "erro;" & "Arquivo não encontrado"

        End If
    End Function
    ''' <summary>
    ''' Needs three parameters: the user, the form number and the patient code. It loads the
    ''' numbered certificate file, replaces the common macros for that patient, then converts the
    ''' result through frmTxConverter before returning it as a string.
    ''' </summary>
    Public Shared Function GetAtestado(ByVal params() As String)
        Dim usuario As String = ""
        Dim numeroFormulario As String = ""
        Dim codPaciente As String = ""
        Dim vetConteudoRetorno As String

        usuario = params(0)
        numeroFormulario = params(1)
        codPaciente = params(2)
        ' numeroFormulario é um numero sequencial  a ser adicionado ao nome do arquivo do
        ' atestado, e deve possuir 3 dígitos
        ' Ex: atestado.001

        If numeroFormulario.Trim.Length = 1 Then
            ' Pads the form number to three digits: "7" becomes "007" and "12" becomes "012". A
            ' value that is already three characters long is left as it is.
            numeroFormulario = "00" + numeroFormulario.Trim
        ElseIf numeroFormulario.Length = 2 Then
            numeroFormulario = "0" + numeroFormulario.Trim
        End If
        Dim caminhoArquivoAtestado As String

        caminhoArquivoAtestado = DiretorioDadosPublico & "\" & usuario & "\atestado." & numeroFormulario
        If CaminhoDentroDe(DiretorioDadosPublico, caminhoArquivoAtestado) AndAlso File.Exists(caminhoArquivoAtestado) Then
            'leio e retorno o arquivo
            vetConteudoRetorno = My.Computer.FileSystem.ReadAllText(caminhoArquivoAtestado, System.Text.Encoding.UTF8)
            If vetConteudoRetorno <> "" Then

                ' codPaciente must parse as Int32. A non-numeric code throws here, and
                ' ExecutaTarefaDorreVex turns that into an error reply.
                Dim utMacros As New utilMacros(usuario, Convert.ToInt32(codPaciente))
                ' The three zero arguments are passed unchanged to SubstituiMacrosComuns,
                ' alongside the user and patient given to the constructor.
                vetConteudoRetorno = utMacros.SubstituiMacrosComuns(vetConteudoRetorno, 0, 0, 0)

                Dim frmCVT As New frmTxConverter
                ' The macro-expanded text is handed to the converter as RTF. The output, requested
                ' as eTxTextFormattedUnicode, is decoded as UTF-8 on the next lines.
                frmCVT.SetValorRTF(vetConteudoRetorno)
                Dim vetByteReultadoTx As Byte() = frmCVT.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextFormattedUnicode)
                vetConteudoRetorno = System.Text.Encoding.UTF8.GetString(vetByteReultadoTx)

                Return vetConteudoRetorno

            Else
                Return "vazio"
            End If
        Else
            LastEventHadError = True
            LastEventDescription = "erro;Arquivo não encontrado"
            LastErrorCode = 8000
            Return "erro;" & "Arquivo não encontrado"

        End If


    End Function

    ''' <summary>
    ''' Reads up to three trimmed parameters: user, kind and print-section name. Missing ones stay
    ''' empty. Kind "0" asks for the header and "1" for the footer; any other kind, including an
    ''' empty one, returns Nothing.
    ''' </summary>
    Public Shared Function getCabecalhoOuRodapeAtestado(ByVal params As String()) As Byte()
        Dim usuario As String = ""
        Dim tipoParam As String = ""
        Dim numeroExtencao As String = CType(-1, String)
        Dim sResult As String = ""
        Dim extencao As String = "extensao"
        Dim impresso As String = ""


        If (params.Length > 0) Then
            usuario = params(0).Trim
        End If

        If params.Length >= 2 Then
            tipoParam = params(1).Trim
        End If

        If params.Length >= 3 Then
            impresso = params(2).Trim
        End If

        Select Case tipoParam.Trim

            Case "0" 'retorna o cabecalho (tag ImprimeCabecalho=xxxx.txt no arquivo ini)

                Return getINICabecalhoRodapeImpressos(usuario, "Cabecalho", impresso)


            Case "1" 'retorna o rodape (tag ImprimeRodape=xxxx.txt no arquivo ini)

                Return getINICabecalhoRodapeImpressos(usuario, "Rodape", impresso)


        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up ParamIniBuscar in section Impresso of the file NomeMedico.ini. It then returns
    ''' either the text of the referenced .txt file converted to simple HTML, or the image bytes of
    ''' the referenced picture.
    ''' </summary>
    Public Shared Function getINICabecalhoRodapeImpressos(NomeMedico As String, ParamIniBuscar As String, _
                                                          ByVal Impresso As String) As Byte()
        Dim NomeArquivoINIMedico As String = NomeMedico & ".ini"
        ' Rejects any name that carries a directory part. For example, "..\x" yields a file name
        ' of "x.ini", which differs from "..\x.ini", so Nothing is returned.
        If Path.GetFileName(NomeArquivoINIMedico) <> NomeArquivoINIMedico Then
            Return Nothing
        End If
        Dim sRet As String = Globals.GetIniValor(NomeArquivoINIMedico, Impresso, ParamIniBuscar)
        ' The INI value is split on '=' and the piece after the first '=' is used. For example,
        ' "Cabecalho=@dirsistema\cab.txt" yields "@dirsistema\cab.txt". Fewer than two pieces
        ' returns Nothing.
        Dim vetRet() As String = sRet.Split("="c)

        If vetRet.Length < 2 Then
            Return Nothing
        End If

        Dim Cabecalho_Rodape_Arquivo As String = vetRet(1).Trim
        ' substitui o token @dirsistema pelo valor do diretório no servidor
        If Cabecalho_Rodape_Arquivo.Contains("@dirsistema") Then
            ' Only the all-lowercase or all-uppercase token is replaced, and only one of the two
            ' branches runs. The replacement already ends in "\", so a token followed by "\"
            ' produces a doubled separator before the next step.
            Cabecalho_Rodape_Arquivo = Cabecalho_Rodape_Arquivo.Replace("@dirsistema", DiretorioSistema & "\")
        ElseIf Cabecalho_Rodape_Arquivo.Contains("@DIRSISTEMA") Then
            Cabecalho_Rodape_Arquivo = Cabecalho_Rodape_Arquivo.Replace("@DIRSISTEMA", DiretorioSistema & "\")
        End If
        Cabecalho_Rodape_Arquivo = utilArquivos.CorrigeBarrasDuplas(Cabecalho_Rodape_Arquivo)

        ' The length passed is the number of characters after the first dot, since InStr is
        ' 1-based and returns 0 when there is no dot. For "C:\D\cab.txt", length 12 minus position
        ' 9 gives 3. A dot in a folder name would make the count start there.
        Dim extensaoCabecalhoRodape As String = UString.Right(Cabecalho_Rodape_Arquivo, Cabecalho_Rodape_Arquivo.Length - InStr(Cabecalho_Rodape_Arquivo, "."))

        If extensaoCabecalhoRodape.ToLower = "txt" Then

            'le o texto do arquivo txt e retorna
            Dim sConteudoArquivo As String = My.Computer.FileSystem.ReadAllText(Cabecalho_Rodape_Arquivo)
            ' Spaces become &nbsp; first. CRLF is replaced before a lone CR, so a CRLF pair yields
            ' a single "<br/>" rather than "<br/>" followed by a leftover LF. A lone LF is not
            ' converted.
            sConteudoArquivo = Replace(sConteudoArquivo, " ", "&nbsp;")
            sConteudoArquivo = Replace(sConteudoArquivo, vbCrLf, "<br/>")
            sConteudoArquivo = Replace(sConteudoArquivo, vbCr, "<br/>")
            Return System.Text.Encoding.UTF8.GetBytes(sConteudoArquivo)

        ElseIf extensaoCabecalhoRodape.ToLower = "jpg" Or _
                extensaoCabecalhoRodape = "jpeg" Or _
                extensaoCabecalhoRodape = "bmp" Or _
                extensaoCabecalhoRodape = "png" Or _
            extensaoCabecalhoRodape = "gif" Then

            Return cmdImagem.ObtemArquivoImagemDisco(Cabecalho_Rodape_Arquivo, 0, 0, 0, "")

        Else
            Return (System.Text.Encoding.UTF8.GetBytes("erro; não foi possivel identificar o tipo de arquivo para cabecalho/rodape"))
        End If

    End Function

    Public Shared Function Get_Config_Impresso(ByVal params As String()) As String
        Dim usuario As String = ""
        Dim Impresso As String = ""
        Try

            ' With fewer than two parameters, both values stay empty and the INI path becomes
            ' DiretorioSistema\.INI.
            If (params.Length >= 2) Then
                usuario = params(0)
                Impresso = params(1)
            End If

            Dim vetRetorno As String = ""
            ' Rejects user codes whose resolved path leaves DiretorioSistema, for example "..\x".
            ' The rejection uses its own "Erro;" text rather than throwing.
            If Not CaminhoDentroDe(DiretorioSistema, DiretorioSistema & "\" & usuario & ".INI") Then
                Return "Erro;Usuario inválido"
            End If
            ' Each INIRead defaults to "", so a missing key keeps its slot as an empty field
            ' between semicolons, for example "1;;0;…".
            vetRetorno = ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "Centraliza-Rodape", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "Centraliza-Cabecalho", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "ImprimeData", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "ImprimeMedico", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "ImprimeCabecalho", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "ImprimeRodape", "")
            vetRetorno = vetRetorno + ";" + ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", Impresso, "NumeraItens", "")
            ' Unlike the seven values before it, this one is prefixed with its key, as
            ' "Municipio=…".
            vetRetorno = vetRetorno + ";" + "Municipio" + "=" + ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "EMPRESA", "Municipio", "")

            If vetRetorno <> vbNullString AndAlso vetRetorno <> "" Then
                ' DateAndTime.Now.ToString() uses the server's current culture, so the date format
                ' follows that machine's settings.
                vetRetorno = vetRetorno + ";" + "DataLocal" + "=" + DateAndTime.Now.ToString()
                Return vetRetorno
            End If
            Return ""
        Catch ex As Exception
            Return "Erro;" + ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Same parameter handling as getCabecalhoOuRodapeAtestado, but without a section parameter. It
    ''' delegates to getINICabecalhoRodape, which always reads section "Atestado".
    ''' </summary>
    Public Shared Function getCabecalhoOuRodapeImpressos(ByVal params As String()) As Byte()
        Dim usuario As String = ""
        Dim tipoParam As String = ""
        Dim numeroExtencao As String = CType(-1, String)
        Dim sResult As String = ""
        Dim extencao As String = "extensao"


        If (params.Length > 0) Then
            usuario = params(0).Trim
        End If

        If params.Length >= 2 Then
            tipoParam = params(1).Trim
        End If

        Select Case tipoParam.Trim

            Case "0" 'retorna o cabecalho (tag ImprimeCabecalho=xxxx.txt no arquivo ini)
                Return getINICabecalhoRodape(usuario, "Cabecalho")
            Case "1" 'retorna o rodape (tag ImprimeRodape=xxxx.txt no arquivo ini)
                Return getINICabecalhoRodape(usuario, "Rodape")
        End Select
        Return Nothing
    End Function


    ''' <summary>
    ''' Same steps as getINICabecalhoRodapeImpressos, with the INI section fixed to "Atestado".
    ''' </summary>
    Public Shared Function getINICabecalhoRodape(NomeMedico As String, ParamIniBuscar As String) As Byte()
        Dim NomeArquivoINIMedico As String = NomeMedico & ".ini"
        If Path.GetFileName(NomeArquivoINIMedico) <> NomeArquivoINIMedico Then
            Return Nothing
        End If
        Dim sRet As String = Globals.GetIniValor(NomeArquivoINIMedico, "Atestado", ParamIniBuscar)
        Dim vetRet() As String = sRet.Split("="c)

        If vetRet.Length < 2 Then
            Return Nothing
        End If

        Dim Cabecalho_Rodape_Arquivo As String = vetRet(1).Trim
        ' substitui o token @dirsistema pelo valor do diretório no servidor
        If Cabecalho_Rodape_Arquivo.Contains("@dirsistema") Then
            Cabecalho_Rodape_Arquivo = Cabecalho_Rodape_Arquivo.Replace("@dirsistema", DiretorioSistema & "\")
        ElseIf Cabecalho_Rodape_Arquivo.Contains("@DIRSISTEMA") Then
            Cabecalho_Rodape_Arquivo = Cabecalho_Rodape_Arquivo.Replace("@DIRSISTEMA", DiretorioSistema & "\")
        End If
        Cabecalho_Rodape_Arquivo = utilArquivos.CorrigeBarrasDuplas(Cabecalho_Rodape_Arquivo)

        Dim extensaoCabecalhoRodape As String = UString.Right(Cabecalho_Rodape_Arquivo, Cabecalho_Rodape_Arquivo.Length - InStr(Cabecalho_Rodape_Arquivo, "."))

        If extensaoCabecalhoRodape.ToLower = "txt" Then

            'le o texto do arquivo txt e retorna
            Dim sConteudoArquivo As String = My.Computer.FileSystem.ReadAllText(Cabecalho_Rodape_Arquivo)
            sConteudoArquivo = Replace(sConteudoArquivo, " ", "&nbsp;")
            sConteudoArquivo = Replace(sConteudoArquivo, vbCrLf, "<br/>")
            sConteudoArquivo = Replace(sConteudoArquivo, vbCr, "<br/>")
            Return System.Text.Encoding.UTF8.GetBytes(sConteudoArquivo)

        ElseIf extensaoCabecalhoRodape.ToLower = "jpg" Or _
                extensaoCabecalhoRodape = "jpeg" Or _
                extensaoCabecalhoRodape = "bmp" Or _
                extensaoCabecalhoRodape = "png" Or _
            extensaoCabecalhoRodape = "gif" Then

            Return cmdImagem.ObtemArquivoImagemDisco(Cabecalho_Rodape_Arquivo, 0, 0, 0, "")

        Else
            Return (System.Text.Encoding.UTF8.GetBytes("erro; não foi possivel identificar o tipo de arquivo para cabecalho/rodape"))
        End If

    End Function

    ''' <summary>
    ''' Parameter 0 is the origin user code and parameter 1 is the code checked in share.inf. The
    ''' result is either the JSON array of every ATRIBUTO record, taken from the public folder when
    ''' shared or from the origin user's folder otherwise, or an error text from the data layer.
    ''' </summary>
    Public Shared Function GetGruposExames(ByVal vetParams As String()) As String
        Dim CodDestino As String = ""
        Dim CodOrigem As String = ""


        CodOrigem = vetParams(0)
        CodDestino = vetParams(1)

        ' An empty origin code, or any exception in the block, returns an empty string through the
        ' erro label.
        If CodOrigem <> "" Then
            Try
                Dim Tabela As New Collection


                If VerificaCompartilhamentoImpressos(CodDestino, "Exames") Then

                    If Not AbreArquivos(0, "") Then
                        ' If opening fails, the data layer's error description is returned as the
                        ' reply.
                        Return dbAtributo.LastErrorDescription
                    End If
                    ' The -1 argument is passed unchanged to GetAll. Tables are closed right after
                    ' the read, before the collection is copied into a typed list for Json.NET.
                    If dbAtributo.GetAll(Tabela, -1) Then
                        FechaArquivos()
                        Dim TodosOsmodelos As New List(Of ClasseORMAtributo)
                        Dim Mdl As New ClasseORMAtributo

                        For Each Mdl In Tabela
                            TodosOsmodelos.Add(Mdl)
                        Next

                        Return JsonConvert.SerializeObject(TodosOsmodelos)
                    Else
                        FechaArquivos()
                        Return dbAtributo.LastError
                    End If
                Else ' não é compartilhado

                    ' The unshared case opens the tables in DADOS\CodOrigem. AbreArquivos refuses
                    ' a code that resolves outside DADOS.
                    If Not AbreArquivos(1, CodOrigem) Then
                        Return dbAtributo.LastErrorDescription
                    End If

                    If dbAtributo.GetAll(Tabela, -1) Then
                        FechaArquivos()
                        Dim TodosOsmodelos As New List(Of ClasseORMAtributo)
                        Dim Mdl As New ClasseORMAtributo
                        For Each Mdl In Tabela
                            TodosOsmodelos.Add(Mdl)
                        Next

                        Return JsonConvert.SerializeObject(TodosOsmodelos)
                    Else
                        FechaArquivos()
                        Return dbAtributo.LastError
                    End If

                End If

            Catch ex As Exception
                Debug.Print(ex.Message)
                GoTo erro
            End Try
        Else
            GoTo erro
        End If

erro:
        Return ""

    End Function

    ''' <summary>
    ''' Same flow as GetGruposExames, but it reads VALORES_LISTAS rows whose CODATRIBUTO equals
    ''' parameter 2, and serializes them as ClasseORMValor objects.
    ''' </summary>
    Private Shared Function GetValoresFromAtributo(ByVal vetParams() As String) As String
        Dim CodDestino As String = ""
        Dim CodOrigem As String = ""
        Dim codAtributo As String = ""

        CodOrigem = vetParams(0)
        CodDestino = vetParams(1)
        ' The round trip through Int32 keeps the filter numeric: " 12" or "012" become "12". A
        ' non-numeric value throws here, before the Try block, so the exception reaches
        ' ExecutaTarefaDorreVex.
        codAtributo = Convert.ToInt32(vetParams(2)).ToString

        If CodOrigem <> "" Then
            Try
                Dim Tabela As New Collection


                If VerificaCompartilhamentoImpressos(CodDestino, "Exames") Then

                    If Not AbreArquivos(0, "") Then
                        Return dbValores.LastErrorDescription
                    End If
                    ' The filter is built by concatenation, so it depends on codAtributo holding
                    ' only the digits produced by the conversion above.
                    If dbValores.GetByFilter(Tabela, True, 0L, "*", "CODATRIBUTO=" & codAtributo, "", -1) Then
                        FechaArquivos()
                        Dim TodosOsValores As New List(Of ClasseORMValor)
                        Dim Vlr As New ClasseORMValor

                        For Each Vlr In Tabela
                            TodosOsValores.Add(Vlr)
                        Next

                        Return JsonConvert.SerializeObject(TodosOsValores)
                    Else
                        FechaArquivos()
                        Return dbValores.LastError
                    End If
                Else ' não é compartilhado

                    If Not AbreArquivos(1, CodOrigem) Then
                        Return dbValores.LastErrorDescription
                    End If

                    If dbValores.GetByFilter(Tabela, True, 0L, "*", "CODATRIBUTO=" & codAtributo, "", -1) Then
                        FechaArquivos()

                        Dim TodosOsValores As New List(Of ClasseORMValor)
                        Dim Vlr As New ClasseORMValor
                        For Each Vlr In Tabela
                            TodosOsValores.Add(Vlr)
                        Next

                        Return JsonConvert.SerializeObject(TodosOsValores)
                    Else
                        FechaArquivos()
                        Return dbValores.LastError
                    End If

                End If

            Catch ex As Exception
                Debug.Print(ex.Message)
                GoTo erro
            End Try
        Else
            GoTo erro
        End If

erro:
        Return ""

    End Function

    ''' <summary>
    ''' Returns the lines of the exams routine file for a group. The file is read with the system
    ''' default code page, and every line is followed by ';', so lines "a" and "b" give "a;b;".
    ''' </summary>
    Public Shared Function GetRotinasExames(ByVal vetParams As String()) As String
        Dim CodDestino As String = ""
        Dim CodOrigem As String = ""
        Dim grupoExames As String = ""

        CodOrigem = vetParams(0)
        CodDestino = vetParams(1)
        grupoExames = vetParams(2)

        If CodOrigem <> "" Then
            Try
                Dim Tabela As New Collection
                Dim grupoExamesFmt As String = ""
                Dim arquivoRotinas As String = ""
                ' Group "5" becomes "005" and "12" becomes "012". Any group longer than one
                ' character just gains a single leading zero.
                If grupoExames.Length = 1 Then
                    grupoExamesFmt = "00" + grupoExames
                Else
                    grupoExamesFmt = "0" + grupoExames
                End If

                If VerificaCompartilhamentoImpressos(CodDestino, "Exames") Then
                    ' Shared routines come from DADOS\exames.NNN with no user folder.
                    arquivoRotinas = DiretorioDadosPublico & "\exames." & grupoExamesFmt

                    Dim sr As StreamReader = Nothing
                    Dim retorno As String = ""
                    Try
                        ' A path outside DADOS skips reading, so an empty string is returned.
                        If CaminhoDentroDe(DiretorioDadosPublico, arquivoRotinas) Then
                            sr = New StreamReader(arquivoRotinas, System.Text.Encoding.Default)
                            ' Leio até encontrar o fim do arquivo
                            Do While Not sr.EndOfStream
                                retorno = retorno + sr.ReadLine + ";"
                            Loop
                        End If
                    Catch ex As Exception
                        ' A read failure is only logged. The lines gathered before the failure are
                        ' still returned, and Finally closes the reader.
                        utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, _
                            "MemoryTableDoctors.vb", "CarregaUsuarios", _
                            "", "Erro ao durante criação de Hashtable lendo arquivo share.INF", "", _
                            ex.Message, "")
                    Finally
                        ' Na pior das hipoteses fecho o arquivo
                        If sr IsNot Nothing Then sr.Close()
                    End Try

                    Return retorno
                End If ' não é compartilhado
                ' Reached only when the code is not shared. Routines then come from the origin
                ' user's folder, DADOS\CodOrigem\exames.NNN.
                arquivoRotinas = DiretorioDadosPublico & "\" & CodOrigem & "\exames." & grupoExamesFmt

                Dim sr2 As StreamReader = Nothing
                Dim retorno2 As String = ""
                Try
                    If CaminhoDentroDe(DiretorioDadosPublico, arquivoRotinas) Then
                        sr2 = New StreamReader(arquivoRotinas, System.Text.Encoding.Default)
                        ' Leio até encontrar o fim do arquivo
                        Do While Not sr2.EndOfStream
                            retorno2 = retorno2 + sr2.ReadLine + ";"
                        Loop
                    End If
                Catch ex As Exception
                    utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, _
                        "MemoryTableDoctors.vb", "CarregaUsuarios", _
                        "", "Erro ao durante criação de Hashtable lendo arquivo share.INF", "", _
                        ex.Message, "")
                Finally
                    ' Na pior das hipoteses fecho o arquivo
                    If sr2 IsNot Nothing Then sr2.Close()
                End Try

                Return retorno2


            Catch ex As Exception
                Debug.Print(ex.Message)
                Return ex.Message
            End Try
        Else
            Return "erro;Usuario não informado"

        End If


    End Function


    ''' <summary>
    ''' Resolves both paths with GetFullPath, which removes ".." segments, then compares them by
    ''' prefix, ignoring case. The trailing separator keeps "DADOS2\x" from passing as inside
    ''' "DADOS". For example, "DADOS\..\x" resolves outside and returns False.
    ''' </summary>
    Private Shared Function CaminhoDentroDe(ByVal pastaBase As String, ByVal caminho As String) As Boolean
        Dim baseCompleta As String = Path.GetFullPath(pastaBase & "\")
        If Not baseCompleta.EndsWith(Path.DirectorySeparatorChar) Then
            baseCompleta = baseCompleta & Path.DirectorySeparatorChar
        End If
        Dim caminhoCompleto As String = Path.GetFullPath(caminho)
        Return caminhoCompleto.StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Scans share.inf for the line whose first comma field equals CodigoUsuario. For "Exames",
    ''' field index 6 decides: "0" means not shared, anything else means shared. For example,
    ''' "12,1,1,1,1,1,0" makes user 12 not shared.
    ''' </summary>
    Private Shared Function VerificaCompartilhamentoImpressos(ByVal CodigoUsuario As String, _
                                                   ByVal tipoImpresso As String) As Boolean
        Dim sr As StreamReader = Nothing
        Dim ln As String = ""
        Dim vetCodUsuarios() As String
        Dim posCompartilhamento As Integer
        Select Case tipoImpresso

            Case "Exames"

                posCompartilhamento = 6

        End Select
        Try
            sr = New StreamReader(DiretorioSistema & "\share.inf")
            ' Leio até encontrar o fim do arquivo
            Do While Not sr.EndOfStream
                ln = sr.ReadLine
                If ln <> "" Then
                    vetCodUsuarios = ln.Split(","c)
                    If vetCodUsuarios(0).Trim = CodigoUsuario Then
                        If vetCodUsuarios(posCompartilhamento).Trim = "0" Then
                            ' Returning from inside the loop still runs Finally, so the reader is
                            ' closed on these paths too.
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
            ' Read errors are logged and fall through to True.
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, _
                "MemoryTableDoctors.vb", "CarregaUsuarios", _
                "", "Erro ao durante criação de Hashtable lendo arquivo share.INF", "", _
                ex.Message, "")
        Finally
            ' Na pior das hipoteses fecho o arquivo
            If sr IsNot Nothing Then sr.Close()
        End Try
        ' No matching line, or a failed read, counts as shared, so callers then use the public
        ' DADOS data.
        Return True
    End Function

    ''' <summary>
    ''' TpDb 0 opens ATRIBUTO and VALORES_LISTAS in the public DADOS folder, and TpDb 1 opens them
    ''' in DADOS\Usuario. With TpDb 1 and an empty Usuario, or any other TpDb, nothing is opened and
    ''' True is returned. Callers here pass 1 only with a non-empty code.
    ''' </summary>
    Private Shared Function AbreArquivos(ByVal TpDb As Integer, Optional ByVal Usuario As String = "") As Boolean
        Select Case TpDb

            Case 0

                Try
                    dbAtributo = New ClasseDataAccess
                    ' DataBasePath is a shared setting on ClasseDataAccess, so it is set
                    ' immediately before each Init that must pick up this folder.
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbAtributo.Init(TabelasDoctors.enumTabelasDoctors.ATRIBUTO, ClasseDataAccess.enumDataBaseType.eValorDefault, Nothing) Then
                        Return False
                    End If

                    dbValores = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbValores.Init(TabelasDoctors.enumTabelasDoctors.VALORES_LISTAS, ClasseDataAccess.enumDataBaseType.eValorDefault, Nothing) Then
                        Return False
                    End If


                Catch ex As Exception
                    Debug.Print(ex.Message)
                    Return False
                End Try

            Case 1

                If Usuario <> "" Then

                    Try
                        ' Checks the resolved user folder before the shared path is changed, so a
                        ' code such as "..\x" fails without touching DataBasePath.
                        If Not CaminhoDentroDe(DiretorioDadosPublico, DiretorioDadosPublico & "\" & Usuario) Then
                            Return False
                        End If
                        dbAtributo = New ClasseDataAccess
                        ClasseDataAccess.DataBasePath = DiretorioDadosPublico & "\" & Usuario
                        If Not dbAtributo.Init(TabelasDoctors.enumTabelasDoctors.ATRIBUTO, ClasseDataAccess.enumDataBaseType.eValorDefault, Nothing) Then
                            Return False
                        End If

                        dbValores = New ClasseDataAccess
                        ClasseDataAccess.DataBasePath = DiretorioDadosPublico & "\" & Usuario
                        If Not dbValores.Init(TabelasDoctors.enumTabelasDoctors.VALORES_LISTAS, ClasseDataAccess.enumDataBaseType.eValorDefault, Nothing) Then
                            Return False
                        End If


                    Catch ex As Exception
                        Debug.Print(ex.Message)
                        Return False
                    End Try

                End If

        End Select

        Return True

    End Function

    ''' <summary>
    ''' Closes whichever tables are open on the current dbAtributo and dbValores. The null checks
    ''' allow it to run even if AbreArquivos stopped before creating one of them. Errors are only
    ''' printed to the debug output.
    ''' </summary>
    Private Shared Sub FechaArquivos()
        Try
            If dbAtributo IsNot Nothing Then
                If dbAtributo.Table IsNot Nothing Then
                    If dbAtributo.Table.IsOpen Then
                        dbAtributo.Table.Close()
                    End If
                End If
            End If
            If dbValores IsNot Nothing Then
                If dbValores.Table IsNot Nothing Then
                    If dbValores.Table.IsOpen Then
                        dbValores.Table.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
    End Sub

End Class
End Namespace
