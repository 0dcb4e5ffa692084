Imports DorreVex.ServicosDoctors
Imports PribeVio
Imports ZenleTro.UString

Partial Public Class frmUsuarioRemoteServer
    Inherits Form

#Region " Constantes "


#End Region


#Region " Variáveis "

#End Region


#Region " Funções de execução dos comandos do cliente "

    ''' <summary>
    ''' Picks an in-memory table to refresh from the table named after FROM in Tarefa.Comando, then
    ''' runs the SQL argument. The table checks read Tarefa.Comando, while the statement that
    ''' actually runs is the SQL argument. A command with a semicolon is split, and each result is
    ''' joined with a "&lt;DATASET&gt;" marker. Linhas and Tamanho are passed by reference down to
    ''' ExecutaSQL.
    ''' </summary>
    Public Function ExecutarComandoSQL(ByVal Usuario As String, ByVal SQL As String, ByRef Linhas As Int32, ByRef Tamanho As Int32) As Byte()
        Dim Retorno As Byte()
        Usuario = ULCase(Usuario)

        ' The branches are tested in order, and the first FROM match wins. A command naming
        ' several tables refreshes only the first one matched.
        If Tarefa.Comando.ToUpper.IndexOf("FROM USUARIO") <> -1 Then
            VerificaSeDeveAtualizarTabelas(Usuario, "USUARIO", "")
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM CONFIGURACAO") <> -1 Then
            VerificaSeDeveAtualizarTabelas(Usuario, "CONFIGURACAO", "")
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM MEDICO") <> -1 Then
            VerificaSeDeveAtualizarTabelas(Usuario, "LISTAMEDICOS", "")
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM LISTAHISTORICOSPACIENTE") <> -1 Then
            ' Only the history and image lists pass a filter. It is the upper-cased text from
            ' WHERE to the end, so for "SELECT * FROM IMAGENSHISTORICO WHERE X=1" the filter is
            ' "WHERE X=1".
            Dim Index As Int32 = Tarefa.Comando.ToUpper.IndexOf("WHERE")
            If Index = -1 Then
                VerificaSeDeveAtualizarTabelas(Usuario, "LISTAHISTORICOSPACIENTE", "")
            Else
                Dim Filtro As String = Tarefa.Comando.ToUpper.Substring(Index)
                VerificaSeDeveAtualizarTabelas(Usuario, "LISTAHISTORICOSPACIENTE", Filtro)
            End If
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM IMAGENSHISTORICO") <> -1 Then
            Dim Index As Int32 = Tarefa.Comando.ToUpper.IndexOf("WHERE")
            If Index = -1 Then
                VerificaSeDeveAtualizarTabelas(Usuario, "IMAGENSHISTORICO", "")
            Else
                Dim Filtro As String = Tarefa.Comando.ToUpper.Substring(Index)
                VerificaSeDeveAtualizarTabelas(Usuario, "IMAGENSHISTORICO", Filtro)
            End If
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM SISTEMA") <> -1 Then
            VerificaSeDeveAtualizarTabelas(Usuario, "SISTEMA", "")
        ElseIf Tarefa.Comando.ToUpper.IndexOf("FROM ESTACAO") <> -1 Then
            VerificaSeDeveAtualizarTabelas(Usuario, "ESTACAO", "")
        ElseIf Tarefa.Comando.ToUpper Like "*FROM *.INI*" Then
            Dim Tabela As CALROLIAMemoryTable
            Dim NomeTabela As String = ""
            Dim Partes As String() = Tarefa.Comando.ToUpper.Split(" "c)
            Dim i As Int32
            For i = 0 To Partes.Length - 1
                If Partes(i) = "FROM" Then
                    NomeTabela = Partes(i + 1)
                    Exit For
                End If
            Next
            If NomeTabela <> "" Then
                Tabela = Cn.Tables(NomeTabela)
                If Tabela IsNot Nothing Then
                    MemoryTableDoctors.CarregarTabelaArquivoINI(Tabela, NomeTabela)
                Else
                    MemoryTableDoctors.MontarTabelaArquivoINI(NomeTabela)
                End If
            End If
        End If

        ' Whether to split is decided from Tarefa.Comando, but the split itself is done on SQL.
        ' Without a semicolon, the first word of SQL picks the reader path (SELECT) or the
        ' non-query path.
        If Tarefa.Comando.IndexOf(";") = -1 Then
            If StrCLeft(SQL.ToUpper, " ") = "SELECT" Then
                Retorno = ExecutaSQL(SQL, Linhas, Tamanho)
            Else
                Retorno = ExecutaSQLNonQuery(SQL, Linhas, Tamanho)
            End If
        Else
            ' Every piece goes through ExecutaSQL, whatever its verb. Linhas keeps adding up
            ' across pieces, and Tamanho holds the last piece's value. An empty piece (as after a
            ' trailing ";") leaves a Nothing slot, but its separator is still written.
            Dim Comandos As String() = SQL.Split(";"c)
            Dim Partes(Comandos.Length - 1) As Object
            Dim TamTotal As Int32 = 0
            Dim TamParte As Int32
            Dim i As Int32
            For i = 0 To Comandos.Length - 1
                If Comandos(i).Trim <> "" Then
                    Partes(i) = ExecutaSQL(Comandos(i), Linhas, Tamanho)
                    If Partes(i) IsNot Nothing Then
                        TamTotal += CType(Partes(i), Byte()).Length
                    End If
                End If
            Next i
            Dim Separador As Byte() = System.Text.Encoding.UTF8.GetBytes("<DATASET>")
            Dim Posicao As Int32 = 0
            ' One separator goes between each pair of split entries. With three entries of 10, 20
            ' and 0 bytes, and the 9-byte "<DATASET>", the buffer is 30 + 9*2 = 48 bytes. So empty
            ' entries still add separators.
            Retorno = New Byte(TamTotal + (Separador.Length * (Comandos.Length - 1)) - 1) {}
            For i = 0 To Comandos.Length - 1
                If Partes(i) IsNot Nothing Then
                    TamParte = CType(Partes(i), Byte()).Length
                    Array.Copy(Partes(i), 0, Retorno, Posicao, TamParte)
                    Posicao += TamParte
                End If
                If i <> Comandos.Length - 1 Then
                    Array.Copy(Separador, 0, Retorno, Posicao, Separador.Length)
                    Posicao += Separador.Length
                End If
            Next i
        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Builds a SELECT over PACIENTE from a "fields|top" parameter string, adding only the joins
    ''' the requested fields need. It filters by code or by phonetic name, and may limit a doctor
    ''' user to their own patients. The result is the same encoded table that ExecutaSQL returns.
    ''' </summary>
    Private Function BuscarPaciente(ByVal Usuario As String, ByVal Paciente As String, ByVal Parametros As String, ByRef Linhas As Int32, ByRef Tamanho As Int32) As Byte()
        Dim Campos As String
        Dim Comando As String
        Dim Join As String
        Dim Where As String
        Dim Ordem As String
        Dim Top As String
        ' When the configuration's Compartilhar is true, the per-doctor visibility filter further
        ' down is skipped.
        Dim TrataVisibilidade As Boolean = CBool(CfgDoctors.Configuracao.Compartilhar)

        Dim Partes As String()
        Dim ListaCampos As String

        Campos = "*"
        Top = ""
        If Parametros <> "" Then
            ' Parametros "NOME,CPF|10" gives Campos "NOME,CPF" and Top "10". A single part leaves
            ' Top empty.
            Partes = Parametros.Split(CChar("|"))
            If Not Partes Is Nothing AndAlso Partes.GetUpperBound(0) >= 0 Then
                Campos = Partes(0)
            End If
            If Not Partes Is Nothing AndAlso Partes.GetUpperBound(0) >= 1 Then
                Top = Partes(1)
            End If
        End If

        ListaCampos = ""
        Join = ""
        Campos = Campos.ToUpper
        If Campos = "*" Then
            ' "*" expands to every patient column plus the guide, insurer, observation and
            ' reminder columns. The @CAMPOS_GUIA@ placeholder is replaced by a longer column list
            ' from version 6 on.
            Campos = "PACIENTE.*,@CAMPOS_GUIA@,NOMECONVENIO,OBSERVACAO,LEMBRETE"
            If Val(Globals.VersaoDoctors) >= 6 Then
                Campos = Campos.Replace("@CAMPOS_GUIA@", "NomeSegurado,Matricula,Validade,Documento,CPF,Email,AlteracaoPaciente,Plano,CartaoNacionalSaude,ProfissaoPai,ProfissaoMae,PaiPaciente,IndicacaoPaciente,MaePaciente,ParentesCoIndicacao,FoneAdicional2,TipoFoneAdicional2,ZapFone1,ZapFone2,ZapFone3,FoneSMS,OperadoraFone1,OperadoraFone2,OperadoraFone3,NomeSocial")
            Else
                Campos = Campos.Replace("@CAMPOS_GUIA@", "MATRICULA,EMAIL,CPF,Documento,Validade,AlteracaoPaciente,Plano,NomeSegurado")
            End If

            ' The join table names follow the version: GUIA from version 6 and LEMBRETE from
            ' version 5, otherwise the OLD tables. The joins are joined with spaces, so each keeps
            ' its trailing space except the last.
            If Val(Globals.VersaoDoctors) >= 6 Then
                Join = "Join GUIA on PACIENTE.CODPACIENTE=GUIA.CODPACIENTE "
            Else
                Join = "Join GUIAOLD on PACIENTE.CODPACIENTE=GUIAOLD.CODPACIENTE "
            End If
            Join += "Join CONVENIO on PACIENTE.CODCONVENIO=CONVENIO.CODCONVENIO "
            Join += "Join OBSPACIENTE on PACIENTE.CODPACIENTE=OBSPACIENTE.CODPACIENTE "
            If Val(Globals.VersaoDoctors) >= 5 Then
                Join += "Join LEMBRETE on PACIENTE.CODPACIENTE=LEMBRETE.CODPACIENTE"
            Else
                Join += "Join LEMBRETEOLD on PACIENTE.CODPACIENTE=LEMBRETEOLD.CODPACIENTE"
            End If

        Else
            ' For an explicit field list, a join is added only when a field from that table
            ' appears as a substring. For example, "NOME,CPF" gets the guide join. This guide
            ' check uses "> 5", while the "*" branch uses ">= 6".
            If (Campos.IndexOf("EMAIL") <> -1) Or (Campos.IndexOf("CPF") <> -1) Or (Campos.IndexOf("MATRICULA") <> -1) Then
                If Val(Globals.VersaoDoctors) > 5 Then
                    Join = "Join GUIA on PACIENTE.CODPACIENTE=GUIA.CODPACIENTE"
                Else
                    Join = "Join GUIAOLD on PACIENTE.CODPACIENTE=GUIAOLD.CODPACIENTE"
                End If
            End If
            If Campos.IndexOf("NOMECONVENIO") <> -1 Then
                Join += IIf(Join <> "", " ", "") + "Join CONVENIO on PACIENTE.CODCONVENIO=CONVENIO.CODCONVENIO"
            End If
            If Campos.IndexOf("OBSERVACAO") <> -1 Then
                Join += IIf(Join <> "", " ", "") + "Join OBSPACIENTE on PACIENTE.CODPACIENTE=OBSPACIENTE.CODPACIENTE"
            End If
            If Campos.IndexOf("LEMBRETE") <> -1 Then
                If Val(Globals.VersaoDoctors) >= 5 Then
                    Join += IIf(Join <> "", " ", "") + "Join LEMBRETE on PACIENTE.CODPACIENTE=LEMBRETE.CODPACIENTE"
                Else
                    Join += IIf(Join <> "", " ", "") + "Join LEMBRETEOLD on PACIENTE.CODPACIENTE=LEMBRETEOLD.CODPACIENTE"
                End If
            End If
        End If

        ' With Top "10" and Campos "NOME", ListaCampos is " Top 10 NOME". "0" or empty means no
        ' limit.
        If (Top <> "") And (Top <> "0") Then
            'Se pediu para trazer apenas algumas linhas
            ListaCampos = " Top " + Top + " " + Campos
        Else
            ListaCampos = Campos
        End If

        If Paciente <> "" Then
            'Se pediu por paciente especifico
            Ordem = ""
            ' A numeric Paciente is used directly as the code. Any other text is turned into its
            ' phonetic form and matched as a range from that prefix up to prefix+"Z", which acts
            ' as a starts-with search. A specific patient gets no ORDER BY; a full list is sorted
            ' by Nome.
            If IsNumeric(Paciente) Then
                Where = "CodPaciente=" + Paciente
            Else
                Paciente = Replace(StringFonetica(Paciente.ToUpper), "'", "''")
                Where = "NomeFonetico>='" + Paciente + "' AND NomeFonetico<='" + Paciente + "Z'"
            End If
        Else
            Where = ""
            Ordem = " Order By Nome"
        End If

        'Se for o usuário medico, traz apenas os pacientes dele (a menos que o compartilhamento esteja marcado na configuração)
        If Not TrataVisibilidade Then
            ' The user table is refreshed before the lookup so that the Medico and Administrador
            ' flags are current. A doctor who is not an administrator gets a NomeUsrMedico filter.
            ' If the lookup fails or finds no row, the exception is swallowed and no filter is
            ' added.
            Dim Tabela As DataSet = New DataSet
            MemoryTableDoctors.AtualizarTabelaUsuarios()
            Dim da As New BtrvDataAdapter("select Medico, Administrador from Usuario where Codigo='" + Replace(ULCase(Usuario), "'", "''") + "'", Cn)
            Try
                da.Fill(Tabela)
                If (Tabela.Tables.Count > 0) AndAlso (Tabela.Tables(0).Rows.Count > 0) Then
                    Dim Medico As Boolean = CBool(Tabela.Tables(0).Rows(0).Item("Medico"))
                    Dim Administrador As Boolean = CBool(Tabela.Tables(0).Rows(0).Item("Administrador"))
                    If Medico And (Not Administrador) Then
                        Where += IIf(Where <> "", " AND ", "") + "NomeUsrMedico='" + Replace(Usuario.ToUpper, "'", "''") + "'"
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        ' For example, this produces "Select  Top 10 NOME from PACIENTE Where CodPaciente=5". The
        ' Where clause is added only when it is non-empty.
        Comando = "Select " + ListaCampos + " from PACIENTE " + Join + IIf(Where <> "", " Where " + Where, "") + Ordem

        Return ExecutaSQL(Comando, Linhas, Tamanho)
    End Function

    ''' <summary>
    ''' Deletes messages sent to the user. The scope narrows with the arguments given: date and time
    ''' give one send moment, a date alone gives that day, and neither gives all of the user's
    ''' messages. A time given without a date is ignored. Failures are only logged, and the result
    ''' is always Nothing.
    ''' </summary>
    Private Function EliminarMensagemUsuario(ByVal Usuario As String, ByVal DataMensagem As String, ByVal HoraMensagem As String) As Byte()
        Dim cmd As BtrvCommand
        ' Versions below 6 use the MENSAGEMOLD table.
        Dim TabelaMensagem As String = IIf(Val(Globals.VersaoDoctors) < 6, "MENSAGEMOLD", "MENSAGEM")

        If (DataMensagem <> "") And (HoraMensagem <> "") Then
            cmd = New BtrvCommand("delete from " + TabelaMensagem + " where Destino='" + Replace(Usuario.ToUpper, "'", "''") + "' and DataEnvio='" + Replace(DataMensagem, "'", "''") + "' and HoraEnvio='" + Replace(HoraMensagem, "'", "''") + "'", Cn)
        ElseIf DataMensagem <> "" Then
            cmd = New BtrvCommand("delete from " + TabelaMensagem + " where Destino='" + Replace(Usuario.ToUpper, "'", "''") + "' and DataEnvio='" + Replace(DataMensagem, "'", "''") + "'", Cn)
        Else
            cmd = New BtrvCommand("delete from " + TabelaMensagem + " where Destino='" + Replace(Usuario.ToUpper, "'", "''") + "'", Cn)
        End If
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            AnotarEvento("ERRO:Falha ao eliminar mensagem: " + ex.Message)
        End Try
        ' Dispose runs after the Try, so it is reached whether or not the delete threw.
        cmd.Dispose()

        Return Nothing
    End Function

    ''' <summary>
    ''' Dados holds the numeric buffer code to fetch from the web service with the maintenance
    ''' password. An empty Dados returns Nothing at once; non-numeric text throws from
    ''' Convert.ToInt32.
    ''' </summary>
    Private Function EnviarArquivoDoctors(ByVal Usuario As String, ByVal Tipo As String, ByVal Dados As String, ByVal Arquivo As String) As Byte()
        Dim Buffer As Byte() = Nothing
        Dim CodArquivo As Int32
        Dim index As Integer

        'Converte o código do buffer para inteiro
        If Dados <> "" Then
            CodArquivo = Convert.ToInt32(Dados)
        Else
            Return Nothing
        End If

        Buffer = ws.UsuarioObterBuffer(NS, Usuario, cSenhaAcessoManutencao, CodArquivo)

        If Not Buffer Is Nothing Then
            'Extrai a parte do nome do arquivo (para trocar a pasta da origem)
            index = Arquivo.LastIndexOf("\")
            If index <> -1 Then
                Arquivo = Arquivo.Substring(index + 1)
            End If

            'Se o arquivo já não tem diretório, então coloca na pasta do usuário
            If Arquivo.IndexOf("\") = -1 Then
                'Verifica se o usuário é médico
                If FileIO.FileSystem.FileExists(DiretorioSistema + "\DADOS\" + Usuario.ToUpper + "\remedio.dat") Then
                    'Coloca na pasta do usuário
                    Try
                        FileIO.FileSystem.CreateDirectory(DiretorioSistema + "\DADOS\" + Usuario.ToUpper + "\DOWNLOAD")
                    Catch
                    End Try
                    Arquivo = DiretorioSistema + "\DADOS\" + Usuario.ToUpper + "\DOWNLOAD\" + Arquivo
                    If Not utilArquivos.CaminhoDentroDe(DiretorioSistema + "\DADOS\" + Usuario.ToUpper + "\DOWNLOAD", Arquivo) Then Return Nothing
                Else
                    'Verifica se tem o diretório DOWNLOAD, se não existir, cria
                    Try
                        FileIO.FileSystem.CreateDirectory(DiretorioSistema + "\DADOS\DOWNLOAD")
                    Catch
                    End Try
                    'Verifica se tem o diretório do usuário dentro de DOWNLOAD, se não tiver cria
                    Try
                        FileIO.FileSystem.CreateDirectory(DiretorioSistema + "\DADOS\DOWNLOAD\" + Usuario.ToUpper)
                    Catch
                    End Try
                    Arquivo = DiretorioSistema + "\DADOS\DOWNLOAD\" + Usuario.ToUpper + "\" + Arquivo
                    If Not utilArquivos.CaminhoDentroDe(DiretorioSistema + "\DADOS\DOWNLOAD\" + Usuario.ToUpper, Arquivo) Then Return Nothing
                End If
            End If

            ' A write or file-info failure is swallowed, and the function falls through to return
            ' Nothing.
            Try
                'Grava o arquivo em disco
                System.IO.File.WriteAllBytes(Arquivo, Buffer)

                Dim InfoArquivo As System.IO.FileInfo
                InfoArquivo = My.Computer.FileSystem.GetFileInfo(Arquivo)

                'Retorna o nome do arquivo e o tamanho
                Return CriarTabelaRetorno("Arquivo,String,256|Tamanho,Integer,0|Data,Date,0", Arquivo + "|" + InfoArquivo.Length.ToString + "|" + InfoArquivo.LastWriteTime.ToShortDateString + " " + InfoArquivo.LastWriteTime.ToShortTimeString)
            Catch
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Dados must be exactly "CodPaciente,CodArquivo" (for example "15,302") with both parts
    ''' non-empty, or Nothing is returned. A missing file name is asked from the image naming
    ''' helpers before the buffer is fetched and written.
    ''' </summary>
    Private Function EnviarImagemDoctors(ByVal Usuario As String, ByVal Tipo As String, ByVal Dados As String, ByVal Arquivo As String) As Byte()
        Dim Buffer As Byte() = Nothing
        Dim CodPaciente As Int32
        Dim ContadorImagem As Int32
        Dim CodArquivo As Int32
        Dim Objeto As String()
        Dim EhImagemPrincipalFichaPaciente As Boolean = False

        Select Case Tipo

            Case "ENVIAR_IMAGEM_PACIENTE"

                Objeto = Dados.Split(","c)
                If (Objeto IsNot Nothing) AndAlso (Objeto.Length = 2) AndAlso (Objeto(0) <> "") AndAlso (Objeto(1) <> "") Then
                    CodPaciente = Convert.ToInt32(Objeto(0))
                    CodArquivo = Convert.ToInt32(Objeto(1))

                    If Arquivo = "" Then
                        'Se o nome do arquivo não foi informado, então ele dever ser obtido
                        Arquivo = ObtemNomeArquivoImagem(CodPaciente)
                    End If
                Else
                    'Se a estrutura estiver errada, então sai da função
                    Return Nothing
                End If

            ' "PRINCIPAL" marks the main image of the patient form. Its name is obtained like an
            ' empty name, and after writing, ContadorImagem is stored on the patient record.
            Case "ENVIAR_IMAGEM_FICHA_PACIENTE"

                Objeto = Dados.Split(","c)
                If (Objeto IsNot Nothing) AndAlso (Objeto.Length = 2) AndAlso (Objeto(0) <> "") AndAlso (Objeto(1) <> "") Then
                    CodPaciente = Convert.ToInt32(Objeto(0))
                    CodArquivo = Convert.ToInt32(Objeto(1))

                    'Se o tipo de imagem for a principal, informa que o arquivo deve ser vazio (que é a principal)
                    If Arquivo = "PRINCIPAL" Then
                        Arquivo = ""
                        EhImagemPrincipalFichaPaciente = True
                    End If

                    If Arquivo = "" Then
                        'Se o nome do arquivo não foi informado, então ele dever ser obtido
                        Arquivo = ObtemNomeArquivoImagemFicha(CodPaciente, ContadorImagem)
                    End If
                Else
                    'Se a estrutura estiver errada, então sai da função
                    Return Nothing
                End If

        End Select

        'O arquivo informado fica na pasta de imagens (IMAGENS ou FOTOS da ficha)
        If Not utilArquivos.CaminhoDentroDe(DiretorioSistema + If(Tipo = "ENVIAR_IMAGEM_PACIENTE", "\DADOS\IMAGENS", "\DADOS\FOTOS"), Arquivo) Then Return Nothing

        ' The buffer is fetched only after the path check passes, so a rejected path costs no
        ' service call.
        Buffer = ws.UsuarioObterBuffer(NS, Usuario, cSenhaAcessoManutencao, CodArquivo)

        If Not Buffer Is Nothing Then
            Try
                'Grava o arquivo em disco
                System.IO.File.WriteAllBytes(Arquivo, Buffer)

                'Atualiza a referência da imagem principal no cadasro do paciente (se for a imagem principal)
                If EhImagemPrincipalFichaPaciente Then AtualizaImagemPrincipalFichaPaciente(CodPaciente, ContadorImagem)

                Dim InfoArquivo As System.IO.FileInfo
                InfoArquivo = My.Computer.FileSystem.GetFileInfo(Arquivo)

                'Retorna o nome do arquivo e o tamanho
                Return CriarTabelaRetorno("Arquivo,String,256|Tamanho,Integer,0|Data,Date,0", Arquivo + "|" + InfoArquivo.Length.ToString + "|" + InfoArquivo.LastWriteTime.ToShortDateString + " " + InfoArquivo.LastWriteTime.ToShortTimeString)
            Catch
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens PACIENTE.DAT directly and seeks the code on index 0. A status of 0 means the open or
    ''' seek succeeded. FotoFicha is changed only when the row is found. The table is closed only if
    ''' it was opened, and errors are logged, not raised.
    ''' </summary>
    Private Sub AtualizaImagemPrincipalFichaPaciente(ByVal CodPaciente As Int32, ByVal ContadorImagem As Int32)
        Dim PacientesBtr As BtrvTable = New BtrvTable(DiretorioSistema + "\DADOS\PACIENTE.DAT", DoctorsOffice.Util.TabelasDoctors.Pacientes())

        Try
            If PacientesBtr.Open("", BtrvTable.eOpenMode.Normal) = 0 Then
                PacientesBtr.IndexNumber = 0
                If PacientesBtr.Seek("=", CodPaciente) = 0 Then
                    PacientesBtr.FieldValue("FotoFicha") = ContadorImagem
                    PacientesBtr.Update()
                End If
                PacientesBtr.Close()
            End If
        Catch ex As Exception
            AnotarEvento("Erro ao atualizar ficha do paciente: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the named in-memory table before a query reads it. Table names with no Case do
    ''' nothing.
    ''' </summary>
    Private Sub VerificaSeDeveAtualizarTabelas(ByVal Usuario As String, ByVal Tabela As String, ByVal Parametro As String)
        Dim Data As DateTime

        Usuario = ULCase(Usuario)

        Select Case Tabela.ToUpper

            Case "USUARIO"
                'Atualiza a tabela de usuários para o usuário medico não retornar pacientes que não são dele
                Try
                    ' If GetLastWriteTime throws, Data keeps its default value, and the comparison
                    ' below decides whether to reload.
                    Data = System.IO.File.GetLastWriteTime(DiretorioSistema + "\USUARIOS.INF")
                Catch ex As Exception

                End Try
                ' Users reload on ">=", so an unchanged timestamp still reloads. Configuration
                ' reloads only on a strictly newer one. Each stores the timestamp it saw.
                If Data >= DataHoraUsuario Then
                    DataHoraUsuario = Data
                    MemoryTableDoctors.AtualizarTabelaUsuarios()
                End If
                Exit Sub

            Case "CONFIGURACAO"
                'Atualiza a tabela de configuração para o usuário medico não retornar pacientes que não são dele
                Try
                    Data = System.IO.File.GetLastWriteTime(DiretorioSistema + "\DOCTORS.CFG")
                Catch ex As Exception

                End Try
                If Data > DataHoraConfiguracao Then
                    DataHoraConfiguracao = Data
                    MemoryTableDoctors.AtualizarTabelaConfiguracoes()
                End If
                Exit Sub

            Case "LISTAAGENDA"
                'Se a tabela LISTAAGENDA foi selecionada, de certeza que está atualizando tabelas
                MemoryTableDoctors.AtualizarTabelaListaAgendas()
                Exit Sub

            Case "LISTAHISTORICOSPACIENTE"
                ' A parameter without WHERE is split on "|". Five parts pass p(0) and four extra
                ' values; anything else passes only p(0). From ExecutarComandoSQL this is "",
                ' which splits to one empty part.
                If Parametro.ToUpper.IndexOf("WHERE") = -1 Then
                    Dim p As String() = Parametro.Split("|"c)
                    If p.Length = 5 Then
                        'Atualiza a tabela que contém os históricos dos pacientes do mês especificado
                        MemoryTableDoctors.AtualizarTabelaListaHistoricosPaciente(p(0), Usuario, "", p(1), p(2), p(3), p(4))
                    Else
                        'Atualiza a tabela que contém os históricos dos pacientes do mês especificado
                        MemoryTableDoctors.AtualizarTabelaListaHistoricosPaciente(p(0), Usuario, "", "", "", "", "")
                    End If
                Else
                    'Atualiza a tabela que contém os históricos dos pacientes com base em um filtro
                    MemoryTableDoctors.AtualizarTabelaListaHistoricosPaciente("", Usuario, Parametro, "", "", "", "")
                End If
                Exit Sub

            Case "IMAGENSHISTORICO"
                'Atualiza a tabela que contém as imagens de histórico de cada paciente com base em um filtro
                MemoryTableDoctors.AtualizarTabelaListaImagensHistoricoPaciente(Parametro, Usuario)
                Exit Sub

            Case "LISTAMEDICOS"
                'Atualiza a lista de médicos para o usuário medico
                MemoryTableDoctors.AtualizarTabelaMedicos(Usuario)
                Exit Sub

            Case "ESTACAO"
                MemoryTableDoctors.AtualizarTabelaEstacoesAtivas()
                Exit Sub

            Case "SISTEMA"
                'Atualiza a tabela para o sistema saber se tem ou não backup remoto
                MemoryTableDoctors.AtualizarTabelaSistema()
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Runs a reader and encodes the result as UTF-8 text. The first line lists each column as
    ''' "name,type,size", joined by "|". Size is the field size for String (0 if negative), 1 for
    ''' Memo and 0 otherwise. Each row follows as values joined by "|", ending in a line feed.
    ''' </summary>
    Private Function ExecutaSQL(ByVal SQL As String, ByRef Linhas As Int32, ByRef Tamanho As Int32) As Byte()
        Dim Retorno As Byte()
        Dim retSQL As New System.Text.StringBuilder
        Dim cmd As New BtrvCommand(SQL, Cn)
        Dim dr As BtrvDataReader
        Dim Tipo As String
        Dim i As Int32
        Dim j As Int32
        Dim Terminou As Boolean = True

        ' DatesAsDateType is set on the BtrvTable type itself, so the setting stays in effect
        ' after this call.
        BtrvTable.DatesAsDateType = True
        Try
            dr = cmd.ExecuteReader()
            ' Valores is sized once from FieldCount and reused for every row. PreparaValores
            ' adjusts the values before each is turned to text.
            Dim Valores(dr.FieldCount - 1) As Object
            AtualizaBarraProgresso(30)
            Try
                'Retorna as informações dos campos para o programa cliente montar a tabela
                For i = 0 To dr.FieldCount - 1
                    retSQL.Append(dr.GetName(i))
                    retSQL.Append(",")
                    Tipo = ObtemNomeTipoColuna(dr, i)
                    retSQL.Append(Tipo)
                    retSQL.Append(",")
                    If Tipo = "String" Then
                        If dr.GetFieldSize(i) >= 0 Then
                            retSQL.Append(dr.GetFieldSize(i).ToString)
                        Else
                            retSQL.Append("0")
                        End If
                    ElseIf Tipo = "Memo" Then
                        retSQL.Append("1")
                    Else
                        retSQL.Append("0")
                    End If
                    If i <> dr.FieldCount - 1 Then
                        retSQL.Append("|")
                    End If
                Next

                'Retorna os dados
                retSQL.Append(ControlChars.Lf)
                AtualizaBarraProgresso(40)
                While dr.Read
                    dr.GetValues(Valores)
                    PreparaValores(Valores)
                    For j = 0 To Valores.Length - 1
                        retSQL.Append(Valores(j).ToString)
                        If j <> Valores.Length - 1 Then
                            retSQL.Append("|")
                        End If
                    Next
                    retSQL.Append(ControlChars.Lf)
                    ' Linhas is added to, not reset, so the caller's starting value carries over.
                    ' Tamanho is the character count of the text, which can differ from the UTF-8
                    ' byte count when values contain non-ASCII characters.
                    Linhas += 1
                End While
                Tamanho = retSQL.Length
                AtualizaBarraProgresso(cIntervaloPingDoctorsINI)

            Catch ex As Exception
                MensagemErro = ex.Message
                HouveErro = True
            Finally
                ' The inner Finally closes the reader even when building the text fails. The outer
                ' Finally disposes the command even when ExecuteReader throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

        Catch ex As Exception
            MensagemErro = ex.Message
            HouveErro = True
        Finally
            cmd.Dispose()
        End Try
        ' HouveErro is set but never cleared here. Once it is true, this returns Nothing even for
        ' a query that succeeded, and the partial text is dropped.
        If Not HouveErro Then
            Retorno = System.Text.Encoding.UTF8.GetBytes(retSQL.ToString)
        Else
            Retorno = Nothing
        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Runs a statement without reading rows. A result of 0 logs the connection's SQL error
    ''' message, and an exception sets MensagemErro and HouveErro. Linhas and Tamanho are left
    ''' unchanged, and the result is always Nothing.
    ''' </summary>
    Private Function ExecutaSQLNonQuery(ByVal SQL As String, ByRef Linhas As Int32, ByRef Tamanho As Int32) As Byte()
        Dim cmd As New BtrvCommand(SQL, Cn)
        Dim Resp As Int32

        Try
            Resp = cmd.ExecuteNonQuery()
            'Resp indica o código de erro
            If Resp = 0 Then
                AnotarEvento("Erro executando comando: " + Cn.SQL.ErrorMessage)
            End If
        Catch ex As Exception
            MensagemErro = ex.Message
            HouveErro = True
        End Try
        cmd.Dispose()

        Return Nothing
    End Function

#End Region

End Class
