Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports DorreVex.Globals

Public Class cmdUpdateDoctors


#Region "Declarations"
    Public Const cUrlDominioUpdateDoctors As String = "http://updates.example"
    Public Const cUrlMajorUpdate As String = "http://updates.example/updatev2/ultimaversao.inf"
    Public Const cUrlMinorUpdate As String = "http://updates.example/updatev2/@arquivo@.inf"
    Public Const cTipoClienteComum As String = "2"
    Public Const cTipoClienteAssinante As String = "1"
    Public Const cTipoClienteRevenda As String = "3"
    ''' <summary>
    ''' These are shared status fields. ExecutaTarefaDorreVex clears them, and the catch blocks of
    ''' the check methods set them. Because they are Shared, each call overwrites what the previous
    ''' call left.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastEventHadError As Boolean
    ''' <summary>
    ''' This is the lazily created handle to the notices table. AbreConexoes creates and opens it,
    ''' and FechaConexoes closes it. It is declared WithEvents so that dbAvisos_CreateNewObject can
    ''' handle its CreateNewObject event.
    ''' </summary>
    Private Shared WithEvents dbAvisos As ClasseDataAccess

    ''' <summary>The update server's address: the setting DORREVEX_URL_UPDATE_DOCTORS points it elsewhere (e.g. this machine).</summary>
    Private Shared Function UrlUpdate(ByVal Url As String) As String
        ' When the environment variable is unset, If() falls back to the default domain, and
        ' Replace then changes nothing. Only the leading domain is swapped. For example, a
        ' variable holding another base turns cUrlMajorUpdate into that base followed by
        ' "/updatev2/ultimaversao.inf".
        Return Url.Replace(cUrlDominioUpdateDoctors, If(Environment.GetEnvironmentVariable("DORREVEX_URL_UPDATE_DOCTORS"), cUrlDominioUpdateDoctors))
    End Function

#End Region

#Region "Execucao Servico"
    ''' <summary>
    ''' Both status fields are cleared before anything else, so after the call they describe only
    ''' this task.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        LastEventDescription = String.Empty
        LastEventHadError = False


        ' A null task returns Nothing straight away, before the Select on Parametros.
        If Tarefa Is Nothing Then Return Nothing
        Select Case Tarefa.Parametros

            Case Else


        End Select

    End Function
#End Region


#Region "Metodos Staticos - Verificar se Possui Updates Disponíveis"

    ''' <summary>
    ''' Verifica se há algum update disponível, caso exista envia uma mensagem para o admin
    ''' e/ou faz o auto-download e/ou auto-update.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub VerificaUpdateDoctorsENotifica(ByRef UsersAvisados As Integer, ByRef MsgRetorno As String, ByRef HorasProximoCheckUpdate As Integer)
        ' ExisteUpdateDoctors fills the major, minor and critical flags and the filtered file
        ' list. For a minor-only update, critical files whose action contains AUTO are downloaded
        ' and optionally run here, and the rest are left for an admin notice. A major update only
        ' notifies the admins. HorasProximoCheckUpdate is written only when a file is deferred
        ' (24) or blocked by active users (4); otherwise the caller's value is kept. UsersAvisados
        ' is not assigned here.
        Dim numeroItemLista As Integer = 0
        Dim Erro As Boolean = False
        Dim UpdateTotalPendente As Boolean = True
        Dim MajorUpdate As Boolean = False
        Dim CriticalUpdate As Boolean = False
        Dim MinorUpdate As Boolean = False
        Dim ColMinorUpdateFiles As New Collection
        Dim objArquivosUpdate As ClasseArquivosUpdateDoctors
        Dim Critical As Boolean = False
        Dim TemNaoCritico As Boolean = False
        Dim temCriticos As Boolean = False
        Dim CodUltimaVersao As String = ""
        Dim DescUltimaVersao As String = ""

        Try

            If IsModoDebug Then RegistraDiarioUpdate("--Iniciada verificacao por Atualizacao Doctors")

            ' All six arguments are ByRef outputs filled by ExisteUpdateDoctors. When it reports a
            ' major update, it forces MinorUpdate to False.
            If ExisteUpdateDoctors(MajorUpdate, CriticalUpdate, MinorUpdate, ColMinorUpdateFiles, CodUltimaVersao, DescUltimaVersao) = True Then

                ' Pode haver casos em que há tanto Major quanto Minor, nesse caso Major tem
                'prioridade: minor é ignorado e o admin é avisado da nova versão.

                MsgRetorno = "-   Sucesso:"

                ' Files are processed only when there is no major update. A major update therefore
                ' always skips the whole per-file loop.
                If MajorUpdate = False Then

                    ' Suppose MinorUpdate is True but the list is empty. Control then falls to the
                    ' MajorUpdate test below, which is False, so MsgRetorno stays "-   Sucesso:"
                    ' and no notice is sent.
                    If MinorUpdate = True AndAlso ColMinorUpdateFiles.Count > 0 Then

                        If IsModoDebug Then RegistraDiarioUpdate("Iniciando download dos arquivos da lista...")

                        ' ColMinorUpdateFiles is a non-generic Collection. Each element is cast to
                        ' ClasseArquivosUpdateDoctors through the loop variable.
                        For Each objArquivosUpdate In ColMinorUpdateFiles
                            numeroItemLista += 1
                            Dim msgError As String = ""
                            If IsModoDebug Then RegistraDiarioUpdate("- Arquivo " & numeroItemLista.ToString & "/" & ColMinorUpdateFiles.Count.ToString & " [" & objArquivosUpdate.NomeArquivoNovo & "][Critical:" & objArquivosUpdate.IsCriticalUpdate.ToString & "]")
                            If objArquivosUpdate.IsCriticalUpdate Then
                                'para cada arquivo critico da lista:
                                'consiste se eh para aplicar agora (não agendado)
                                'faz download e executa (se aplicável)

                                Try

                                    Dim DirApp As String = My.Application.Info.DirectoryPath

                                    'se nao for para aplicar agora, entao fica para depois
                                    If objArquivosUpdate.AcaoNovoArquivo.ToUpper.Contains("AUTO") = False Then
                                        ' A critical file without AUTO in its action is not
                                        ' applied now. The next check is pushed to 24 hours, and
                                        ' both flags are set so that the admins are notified after
                                        ' the loop.
                                        HorasProximoCheckUpdate = 24
                                        TemNaoCritico = True
                                        temCriticos = True
                                        Continue For
                                    End If


                                    Dim diretorioSalvar As String
                                    ' With CHECKUSERS, the file is applied only when
                                    ' UsuariosAtivos finds no one logged into the system
                                    ' directory. A null or empty list counts as no users.
                                    If objArquivosUpdate.AcaoNovoArquivo.ToUpper.Contains("CHECKUSERS") Then
                                        Dim refUsers As New List(Of String)
                                        refUsers = DocServ.UsuariosAtivos(DiretorioSistema)

                                        If refUsers IsNot Nothing AndAlso refUsers.Count > 0 Then
                                            'nao pode atualizar com usuarios logados
                                            Critical = True
                                            ' The 4-hour interval makes the next check retry
                                            ' sooner. Resetting TemNaoCritico to False here means
                                            ' an earlier deferred file triggers no admin notice
                                            ' unless a later file sets the flag again.
                                            HorasProximoCheckUpdate = 4 'roda com mais frequencia
                                            TemNaoCritico = False
                                            RegistraDiarioUpdate("Atualizacao Autom ERRO no arquivo [" & objArquivosUpdate.NomeArquivoNovo & "] não pode ser atualizado com usuários ativos.")

                                            Continue For
                                        Else
                                            'pode atualizar, segue o baile
                                        End If
                                    End If
                                    ' The file goes to the folder that GetObjNovoArquivo resolved
                                    ' through GetPastaSalvar, which may include the optional
                                    ' subfolder field.
                                    diretorioSalvar = objArquivosUpdate.DiretorioSalvar
                                    'o arquivo baixado (e executado) fica dentro da pasta do seu destino
                                    If Not utilArquivos.CaminhoDentroDe(GetPastaSalvar(objArquivosUpdate.Destino, ""), Path.Combine(diretorioSalvar, objArquivosUpdate.NomeArquivoNovo)) Then
                                        Erro = True
                                        RegistraDiarioUpdate("Atualizacao Autom ERRO no arquivo [" & objArquivosUpdate.NomeArquivoNovo & "] fora da pasta do destino.")
                                        Continue For
                                    End If

                                    ' A failed download sets Erro, logs the failure and moves on.
                                    ' Success is logged unconditionally.
                                    If utilArquivos.DownloadFile(objArquivosUpdate.UrlDownload, diretorioSalvar, objArquivosUpdate.NomeArquivoNovo, msgError, True, "", "") Then
                                        RegistraDiarioUpdate("Atualizacao Autom SUCESSO no DOWNLOAD do arquivo [" & objArquivosUpdate.NomeArquivoNovo & "]")

                                    Else
                                        Erro = True
                                        RegistraDiarioUpdate("Atualizacao Autom ERRO no DOWNLOAD do arquivo [" & objArquivosUpdate.NomeArquivoNovo & "]")
                                    End If

                                    'executa programa (se aplicável)
                                    If objArquivosUpdate.AcaoNovoArquivo.ToUpper.Contains("RUN") Then
                                        ' The path is rebuilt from the same folder and name that
                                        ' were checked above. ParametrosAcao may hold a quoted UNC
                                        ' path produced from @docpath.
                                        Dim sArquivoComCaminho As String = Path.Combine(objArquivosUpdate.DiretorioSalvar, objArquivosUpdate.NomeArquivoNovo)
                                        If ExecutarPrograma(sArquivoComCaminho, objArquivosUpdate.ParametrosAcao) = True Then
                                            RegistraDiarioUpdate("Atualizacao Autom SUCESSO na EXECUCAO do arquivo [" & objArquivosUpdate.NomeArquivoNovo & "]")
                                        Else
                                            Erro = True
                                            RegistraDiarioUpdate("Atualizacao Autom ERRO na EXECUCAO do arquivo [" & objArquivosUpdate.NomeArquivoNovo & "]")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Each file has its own catch, so an exception on one file is
                                    ' logged and the loop continues with the next.
                                    Erro = True
                                    RegistraDiarioUpdate("Atualizacao Autom ERRO EXCECAO no arquivo [" & objArquivosUpdate.NomeArquivoNovo & "] " & ex.Message)
                                End Try

                            Else
                                'se nao eh critico
                                'fica pendente para depois
                                TemNaoCritico = True
                                ' The flag is reset for every non-critical file, so its final
                                ' value reflects the last file in the list. For example, a
                                ' deferred critical file followed by a non-critical one gives
                                ' False.
                                temCriticos = False
                            End If

                        Next

                        ' This notice is always a non-major one. temCriticos chooses between the
                        ' critical and normal subject and text.
                        If TemNaoCritico Then
                            AvisarAdminUpdateDisponivel(False, temCriticos)
                        End If

                        ' On success the text is appended to the "Sucesso" prefix. On any error
                        ' the whole message is replaced.
                        If Not Erro Then
                            MsgRetorno = MsgRetorno & "Atualizacoes feitas com sucesso! Verifique o arquivo UPDATE.LOG para mais informações."

                        Else
                            MsgRetorno = "- ERRO: alguns arquivos não puderam ser atualizados, verifique o arquivo UPDATE.LOG para mais informações"
                        End If

                        ' Exit Sub skips the major-update branch below. The Finally block still
                        ' writes its closing log line.
                        Exit Sub

                    End If

                End If 'not major update

                'como tem major, avisar admin
                If MajorUpdate Then
                    ' The version code becomes part of the notice's ORIGEM key, which prevents a
                    ' second notice for the same major version.
                    AvisarAdminUpdateDisponivel(True, False, CodUltimaVersao, DescUltimaVersao)
                End If

            Else 'Nenhum Update

                ' This branch is also reached when the checks catch their own exceptions and
                ' return False. LastEventHadError tells that case apart from a real "no update".
                If IsModoDebug Then RegistraDiarioUpdate("Nenhum arquivo a atualizar")
                MsgRetorno = "-  Seu Doctors já está atualizado, nenhuma ação necessaria!"

            End If

        Catch ex As Exception
            ' This catch reports the failure through MsgRetorno and the shared status fields, not
            ' by rethrowing.
            RegistraDiarioUpdate("Atualizacao Autom ERRO EXCECAO em [cmdUpdateDoctors.VerificaUpdateDoctorsENotifica()]: " & ex.Message)

            Erro = True
            MsgRetorno = "-   Erro: Erro ao tentar checar por updates Doctors. " & ex.Message
            LastEventDescription = ex.Message
            LastEventHadError = True

        Finally
            If IsModoDebug Then RegistraDiarioUpdate("--Finalizada verificacao por Atualizacao Doctors!")
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Close errors are ignored. dbAvisos stays non-null, so AbreConexoes later reopens it through
    ''' the IsOpen test.
    ''' </summary>
    Public Shared Sub FechaConexoes()
        If dbAvisos IsNot Nothing Then
            Try
                dbAvisos.CloseTable()
            Catch exx As Exception

            End Try
        End If
    End Sub
#Region "Metodos Staticos - Download/Checagem"

    ''' <summary>
    ''' Checar por updates Doctors e lista dos arquivos pendentes
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function ExisteUpdateDoctors(ByRef UpdateCheio As Boolean, ByRef UpdateCritico As Boolean, ByRef UpdateMenor As Boolean, ByRef ColMinorUpdateFiles As Collection, ByRef CodUltimaVersaoMajor As String, ByRef DescUltimaVersaoMajor As String) As Boolean
        ' The function returns True for a major update, or for a minor list that produced at least
        ' one queued file. A major update short-circuits the minor check entirely.
        Try
            Dim CodUltimaVersaoWeb As String = ""
            Dim HasCriticUpdate As Boolean = False

            ' HasMajorUpdateDoctors fills CodUltimaVersaoWeb whenever the server file has content,
            ' even when that version is not newer. That code is what selects the minor list below.
            If HasMajorUpdateDoctors(CodUltimaVersaoWeb, DescUltimaVersaoMajor) = True Then

                CodUltimaVersaoMajor = CodUltimaVersaoWeb

                UpdateCheio = True
                UpdateCritico = False 'Automaticamente deixa de ser critico o update pois efetua update completo, nao precisa ficar atualizando apenas parcialmente arquivo por arquivo
                UpdateMenor = False
                'Se tem MajorUpdate não precisa mais verificar se existe MinorUpdate, primeiro atualiza para major
                Return True

            ElseIf CodUltimaVersaoWeb.Length > 0 Then

                ' Se nao existir MajorUpdate verifica se hah MinorUpdate.

                If HasMinorUpdateDoctors(CodUltimaVersaoWeb, HasCriticUpdate, ColMinorUpdateFiles) Then

                    ' The count is logged only in debug mode. Reaching this point already means
                    ' HasMinorUpdateDoctors found at least one file.
                    If IsModoDebug Then
                        If ColMinorUpdateFiles.Count > 0 Then
                            RegistraDiarioUpdate("Encontrou MinorUpdate, " & ColMinorUpdateFiles.Count.ToString & " arquivos na lista")
                        Else
                            RegistraDiarioUpdate("Nenhum MinorUpdate disponível, " & ColMinorUpdateFiles.Count.ToString & " arquivos na lista")
                        End If
                    End If

                    UpdateCheio = False
                    UpdateMenor = True
                    ' The critical flag comes from the filtered list only, that is, from files
                    ' that passed the restriction and date filters.
                    UpdateCritico = HasCriticUpdate

                    Return True

                End If

            Else

                ' An empty code means the version file could not be read or was empty, so there is
                ' no list name to build.
                If IsModoDebug Then
                    If CodUltimaVersaoWeb.Length = 0 Then RegistraDiarioUpdate("CodUltimaVersaoWeb retornou vazio abortando checagem por MinorUpdateDoctors")

                End If
            End If

            If IsModoDebug Then RegistraDiarioUpdate("Busca finalizada sem erros. ")
            Return False

        Catch ex As Exception
            If IsModoDebug Then RegistraDiarioUpdate("Erro ao buscar lista de Arquivos Doctors para atualizacao [cmdUpdateDoctors.ExisteUpdateDoctors()]: " & ex.Message)

            LastEventDescription = ex.Message
            LastEventHadError = True

            ' A failure anywhere is reported as "no update" and recorded in the shared status
            ' fields.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Compara versao Doctors local com versao do arquivo @web ultimaversao.inf para identificar Major Update
    ''' </summary>
    ''' <param name="CodUltimaVersaoNaWeb"></param>
    ''' <param name="DescUltimaVersaoNaWeb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function HasMajorUpdateDoctors(ByRef CodUltimaVersaoNaWeb As String, ByRef DescUltimaVersaoNaWeb As String) As Boolean

        ' The server text is expected to be "code,description". Val of the code is compared with
        ' Val of the first dot-separated part of VersaoDoctors. For example, local "7.3.1" against
        ' web "8,Versao 8" gives 8 > 7, so True. Web "7,..." gives False but still returns the
        ' code "7".
        If IsModoDebug Then RegistraDiarioUpdate("Buscando por MajorUpdateDoctors... ")


        Try
            Dim myVersaoDoctors() As String
            Dim myWC As New System.Net.WebClient()
            myVersaoDoctors = VersaoDoctors.Split(".")

            ' The text is decoded as ISO-8859-1, so accented descriptions arrive intact.
            Dim myStream As New StreamReader(myWC.OpenRead(UrlUpdate(cUrlMajorUpdate)), Text.Encoding.GetEncoding("iso-8859-1"))

            Dim strContent As String = myStream.ReadToEnd()
            myStream.Close()

            If IsModoDebug Then RegistraDiarioUpdate("Texto obtido da checagem por MajorUpdate: [" & strContent.ToString & "]")
            ' With empty content, the ByRef outputs stay untouched and the function ends with its
            ' default False.
            If strContent.Length > 0 Then
                Dim myUpdate() As String
                myUpdate = strContent.Split(",")

                Dim UltimaVersaoWeb As String = ""

                UltimaVersaoWeb = myUpdate(0)
                CodUltimaVersaoNaWeb = myUpdate(0)
                ' If the text has no comma, myUpdate(1) throws. The catch below then returns
                ' False, but CodUltimaVersaoNaWeb has already been set.
                DescUltimaVersaoNaWeb = myUpdate(1)

                ' Val reads leading digits only, so a code such as "8b" compares as 8. Minor
                ' version parts are never compared here.
                If Val(UltimaVersaoWeb) > Val(myVersaoDoctors(0)) Then
                    If IsModoDebug Then RegistraDiarioUpdate("Encontrou MajorUpdate, nova versão: " & UltimaVersaoWeb)
                    Return True
                Else
                    If IsModoDebug Then RegistraDiarioUpdate("Sem MajorUpdate, versão atual é maior")
                    Return False
                End If
            End If

        Catch ex As Exception
            If IsModoDebug Then RegistraDiarioUpdate("ERRO EXCECAO no método [cmdUpdateDoctors.HasMajorUpdateDoctors()]: " & ex.Message)
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Le a lista de arquivos da versao na web e filtra os que devem ser atualizados
    ''' </summary>
    ''' <param name="VersaoAtualNaWeb"></param>
    ''' <param name="HasCritical"></param>
    ''' <param name="colecaoArquivos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function HasMinorUpdateDoctors(ByVal VersaoAtualNaWeb As String, ByRef HasCritical As Boolean, ByRef colecaoArquivos As Collection) As Boolean

        If IsModoDebug Then RegistraDiarioUpdate("Buscando MinorUpdateDoctors...")

        ' The list file name is built from the web version code. For example, code "8" gives
        ' "update_8", which replaces @arquivo@ in the minor-update address.
        Dim NomeArquivoLista As String = "update_" & VersaoAtualNaWeb
        Dim TemUpdate As Boolean = False
        Dim colTodosArquivos As New Collection
        Dim colArquivosFiltrados As New Collection
        Dim numeroLinha As Integer = 0
        Dim myWC As System.Net.WebClient
        Dim myStream As StreamReader
        Dim strContent As String
        Dim objArquivo As ClasseArquivosUpdateDoctors
        Dim leitorLinhas As StringReader
        Dim Linha As String
        Dim camposLinha() As String
        Dim dataArquivoLocal As DateTime

        Try
            myWC = New System.Net.WebClient()
            If IsModoDebug Then RegistraDiarioUpdate("Iniciando leitura do arquivo [" & NomeArquivoLista & "]")
            myStream = New StreamReader(myWC.OpenRead(UrlUpdate(cUrlMinorUpdate).Replace("@arquivo@", NomeArquivoLista)), Text.Encoding.GetEncoding("iso-8859-1"))
            strContent = myStream.ReadToEnd()
            myStream.Close()
            leitorLinhas = New StringReader(strContent)

            ' Lines are read until ReadLine returns Nothing. numeroLinha also counts that final
            ' read, so a three-line file logs 4.
            Do
                Linha = leitorLinhas.ReadLine()
                numeroLinha += 1
                If Linha IsNot Nothing Then
                    'ignora linhas vazias e comentarios
                    If Linha.Trim.Length > 0 AndAlso Linha.Substring(0, 1) <> "#" Then
                        ' Every remaining line is turned into an object. Lines with few fields get
                        ' defaults in GetObjNovoArquivo.
                        objArquivo = GetObjNovoArquivo(Linha)
                        If objArquivo IsNot Nothing Then
                            If IsModoDebug Then RegistraDiarioUpdate("- Montou objeto ArquivoUpdateDoctors [" & objArquivo.NomeArquivoNovo & "]")
                            colTodosArquivos.Add(objArquivo)
                        End If
                    End If
                Else
                    Exit Do
                End If
            Loop

            If IsModoDebug Then RegistraDiarioUpdate("Finalizada leitura do arquivo [" & NomeArquivoLista & "], " & numeroLinha.ToString & " linhas percorridas")
            If IsModoDebug Then RegistraDiarioUpdate("Iniciando filtragem na coleção de arquivos [" & colTodosArquivos.Count.ToString & "]")

            ' A file is queued when it is not restricted for this client type and either no local
            ' file exists to compare or the listed date is newer than the local file's last write
            ' date.
            For Each objItem As ClasseArquivosUpdateDoctors In colTodosArquivos
                Dim msgDebug As String = ""
                If IsModoDebug Then msgDebug = " - Arquivo [" & objItem.NomeArquivoNovo & "]: "
                ' The action is trimmed and uppercased once here, so UpdateRestrito's Contains
                ' tests match tags in any case.
                Dim acao As String = objItem.AcaoNovoArquivo.Trim.ToUpper

                If UpdateRestrito(acao, msgDebug) Then
                    If IsModoDebug Then RegistraDiarioUpdate(msgDebug)
                Else
                    If File.Exists(objItem.ArquivoCompararFullPath) Then
                        dataArquivoLocal = File.GetLastWriteTime(objItem.ArquivoCompararFullPath)
                        ' This relies on GetDataNovoArquivoInvertida giving the same fixed-width
                        ' yyyyMMdd form as the local date, so ordinal string order equals date
                        ' order. A listed date equal to the local day is not newer, so the file is
                        ' skipped.
                        If objItem.GetDataNovoArquivoInvertida() > dataArquivoLocal.ToString("yyyyMMdd") Then
                            If IsModoDebug Then RegistraDiarioUpdate(msgDebug & "EM FILA : Arquivo obedece filtros, deve ser atualizado")
                            TemUpdate = True
                            If objItem.IsCriticalUpdate Then HasCritical = True
                            colArquivosFiltrados.Add(objItem)
                        Else
                            If IsModoDebug Then RegistraDiarioUpdate("PULOU : arquivo atual é mais recente!")
                        End If
                    Else
                        ' A missing comparison file always queues the update, whatever the listed
                        ' date.
                        If IsModoDebug Then RegistraDiarioUpdate(msgDebug & "EM FILA : Arquivo obedece filtros, deve ser atualizado")
                        TemUpdate = True
                        If objItem.IsCriticalUpdate Then HasCritical = True
                        colArquivosFiltrados.Add(objItem)
                    End If
                End If
            Next

            If IsModoDebug Then RegistraDiarioUpdate("Finalizada filtragem na coleção de arquivos.")
            ' The caller's collection is replaced only on success. On an exception it keeps
            ' whatever it held before the call.
            colecaoArquivos = colArquivosFiltrados
            Return TemUpdate

        Catch ex As Exception
            If IsModoDebug Then RegistraDiarioUpdate("ERRO EXCECAO ao filtrar lista de arquivos para atualizacao [cmdUpdateDoctors.HasMinorUpdateDoctors()]:" & ex.Message)
            ' On failure the critical flag is cleared, even if earlier files had set it.
            HasCritical = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Verifica se o arquivo e restrito a um tipo de cliente diferente do atual
    ''' </summary>
    ''' <param name="acao"></param>
    ''' <param name="msgDebug"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function UpdateRestrito(ByVal acao As String, Optional ByRef msgDebug As String = "") As Boolean
        ' Three client tags are counted in the action. None or all three means unrestricted. For a
        ' subscriber, the file is restricted unless ASSINANTE is present. For other clients, a
        ' single tag allows CLICOMUM, allows REVENDA only for resellers, and blocks ASSINANTE.
        ' Where two tags are present, CLICOMUM allows the file, and REVENDA with ASSINANTE allows
        ' it only for resellers. Branches that never assign the result return the default False.
        Dim qtdRestricoes As Integer = 0

        If acao.Contains("ASSINANTE") Then qtdRestricoes += 1
        If acao.Contains("REVENDA") Then qtdRestricoes += 1
        If acao.Contains("CLICOMUM") Then qtdRestricoes += 1

        If qtdRestricoes = 0 Or qtdRestricoes = 3 Then
            UpdateRestrito = False
        ElseIf IsClienteAssinante Then
            If Not acao.Contains("ASSINANTE") Then
                ' The skip reason is appended to the caller's debug prefix through ByRef, and only
                ' in debug mode.
                If IsModoDebug Then msgDebug = msgDebug & "PULOU : Arquivo não disponível para assinantes!"
                UpdateRestrito = True
            End If
        Else
            ' For example, a common client and the action "AUTO REVENDA ASSINANTE" give a count of
            ' 2 with no CLICOMUM and no reseller status, so the file is restricted.
            If qtdRestricoes = 1 Then
                If acao.Contains("CLICOMUM") Then
                    UpdateRestrito = False
                ElseIf acao.Contains("REVENDA") Then
                    If Not IsClienteRevenda Then
                        If IsModoDebug Then msgDebug = msgDebug & "PULOU : Arquivo somente para revendedores!"
                        UpdateRestrito = True
                    Else
                        UpdateRestrito = False
                    End If
                Else
                    If IsModoDebug Then msgDebug = msgDebug & "PULOU : Arquivo somente para Assinantes!"
                    UpdateRestrito = True
                End If
            Else
                If acao.Contains("CLICOMUM") Then
                    UpdateRestrito = False
                ElseIf acao.Contains("REVENDA") Then
                    If IsClienteRevenda Then
                        UpdateRestrito = False
                    Else
                        If Not acao.Contains("CLICOMUM") Then
                            If IsModoDebug Then msgDebug = msgDebug & "PULOU : Arquivo proibido para não assinantes!"
                            UpdateRestrito = True
                        Else
                            UpdateRestrito = False
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Monta o objeto do arquivo a substituir a partir de uma linha da lista
    ''' </summary>
    ''' <param name="Linha"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetObjNovoArquivo(ByVal Linha As String) As ClasseArquivosUpdateDoctors

        ' Fields are comma positions named by enumCampoVetor, and missing trailing fields take
        ' defaults. A file is critical when "critic" appears anywhere in the line, in any field
        ' and in any case. Any exception is swallowed, and the partly filled object is still
        ' returned.
        Dim myArquivos() As String = Linha.Split(",")
        Dim objReturn As New ClasseArquivosUpdateDoctors()
        Try

            If Linha.Trim.ToLower.Contains("critic") = True Then objReturn.IsCriticalUpdate = True

            objReturn.NomeArquivoNovo = myArquivos(CInt(enumCampoVetor.eArquivo)).Trim '0
            objReturn.ArquivoComparar = If(myArquivos.Length >= 2, myArquivos(CInt(enumCampoVetor.eArquivoChecagem)).Trim, "") '1
            objReturn.DataNovoArquivo = If(myArquivos.Length >= 3, myArquivos(CInt(enumCampoVetor.eData)).Trim, "") '2
            objReturn.Tamanho = If(myArquivos.Length >= 4, myArquivos(CInt(enumCampoVetor.eTamanho)).Trim, "0") '3

            ' novos campos
            If myArquivos.Length >= 5 Then
                ' A present but blank fifth field becomes "DOCTORS". Fewer than five fields leave
                ' it empty, which consumers also map to DiretorioSistema. Consumers compare with
                ' ToUpper, so the lowercasing is harmless there.
                objReturn.Destino = myArquivos(CInt(enumCampoVetor.eDestino)).Trim.ToLower
                If objReturn.Destino.Trim.Length > 0 Then
                Else
                    objReturn.Destino = "DOCTORS"
                End If
            Else
                objReturn.Destino = ""
            End If

            If myArquivos.Length >= 6 Then
                Dim sURL As String = myArquivos(CInt(enumCampoVetor.eURLDownload)).ToLower.Trim
                Dim isSecure As Boolean = IIf(sURL.ToLower.Contains("https://") = True, True, False)
                objReturn.UrlDownload = IIf(isSecure = True, sURL.Replace("https://", ""), sURL.Replace("http://", ""))
                objReturn.UrlDownload = objReturn.UrlDownload & "/" & objReturn.NomeArquivoNovo
                objReturn.UrlDownload = objReturn.UrlDownload.Replace("///", "/")
                objReturn.UrlDownload = objReturn.UrlDownload.Replace("//", "/")
                objReturn.UrlDownload = IIf(isSecure = True, "https://" & objReturn.UrlDownload, "http://" & objReturn.UrlDownload)
                objReturn.UrlDownload = objReturn.UrlDownload.Replace("///", "//")
            Else
                objReturn.UrlDownload = ""
            End If


            objReturn.AcaoNovoArquivo = If(myArquivos.Length >= 7, myArquivos(CInt(enumCampoVetor.eAcao)).Trim, "") '6
            If myArquivos.Length >= 8 Then  '7
                ' Parameters are lowercased. @docpath becomes the quoted UNC form of the system
                ' directory, and an unmappable drive yields an empty pair of quotes.
                Dim sParametros As String = myArquivos(CInt(enumCampoVetor.eParametros)).ToLower.Trim
                If sParametros.ToLower.Contains("@docpath") = True Then
                    Dim PathComputador As String = GetUNCPath(DiretorioSistema)
                    sParametros = sParametros.Replace("@docpath", """" & PathComputador & """")
                End If
                objReturn.ParametrosAcao = sParametros
            End If

            objReturn.DescricaoNovoArquivo = If(myArquivos.Length >= 9, myArquivos(CInt(enumCampoVetor.eDescricao)).Trim, "")
            objReturn.FecharSistema = If(myArquivos.Length >= 10, myArquivos(CInt(enumCampoVetor.eFecharSistema)).Trim, "")

            ' This path is what the date filter in HasMinorUpdateDoctors checks with File.Exists.
            objReturn.ArquivoCompararFullPath = GetCaminhoArquivoLocalComparar(objReturn.Destino, objReturn.ArquivoComparar)

            ' The eleventh field is an optional subfolder under the destination's base. Without
            ' it, the file goes straight into the base folder.
            objReturn.DiretorioSalvar = If(myArquivos.Length >= 11, GetPastaSalvar(objReturn.Destino, myArquivos(CInt(enumCampoVetor.ePastaSalvar))), GetPastaSalvar(objReturn.Destino, "")) '10


        Catch ex As Exception

        Finally

        End Try


        Return objReturn

    End Function

    ''' <summary>
    ''' This maps a destination keyword to a base folder, plus an optional subfolder. The leading
    ''' slash is stripped for DOCTORS and for custom folders because Path.Combine returns its second
    ''' argument whenever that argument is rooted. For example, "D:\App" with "\bin" becomes
    ''' "D:\App\bin" only after the strip. With an empty subfolder, the result is the bare base that
    ''' the containment check uses.
    ''' </summary>
    Private Shared Function GetPastaSalvar(ByVal Destino As String, ByVal PastaSalvar As String) As String

        Dim DiretorioSalvar As String = ""

        If Destino.ToUpper = "DOCTORS" Then
            If PastaSalvar.Trim.Length = 0 Then
                Return DiretorioSistema
            Else
                ' remove barra inicial pois deve ser relativo ao diretorio do sistema
                If PastaSalvar.Substring(0, 1) = "\" Or PastaSalvar.Substring(0, 1) = "/" Then PastaSalvar = PastaSalvar.Substring(1)
                DiretorioSalvar = Path.Combine(DiretorioSistema, PastaSalvar)

                Return DiretorioSalvar
            End If
        ElseIf Destino.ToUpper = "WINDOWS" Then

            If PastaSalvar.Trim.Length = 0 Then
                Return "C:\windows"
            Else
                DiretorioSalvar = Path.Combine("c:\windows", PastaSalvar)
                Return DiretorioSalvar
            End If
        ElseIf Destino.ToUpper = "SYSTEM" Then
            If PastaSalvar.Trim.Length = 0 Then
                Return "C:\Windows\System"
            Else
                DiretorioSalvar = Path.Combine("c:\windows\System", PastaSalvar)
                Return DiretorioSalvar
            End If
        ElseIf Destino.ToUpper = "SYSTEM32" Then
            If PastaSalvar.Trim.Length = 0 Then
                Return "C:\Windows\System32"
            Else
                DiretorioSalvar = Path.Combine("c:\windows\System32", PastaSalvar)
                Return DiretorioSalvar
            End If
        ElseIf Destino.Length > 0 Then
            ' uma pasta: o arquivo fica nela, onde é comparado
            If PastaSalvar.Trim.Length = 0 Then Return Destino
            ' For a custom folder, the subfolder is also made relative, so the result stays under
            ' Destino.
            If PastaSalvar.Substring(0, 1) = "\" Or PastaSalvar.Substring(0, 1) = "/" Then PastaSalvar = PastaSalvar.Substring(1)
            Return Path.Combine(Destino, PastaSalvar)
        Else
            ' An empty destination, which comes from lines with fewer than five fields, falls back
            ' to the system directory.
            Return DiretorioSistema
        End If

    End Function
    ''' <summary>
    ''' This builds the local file whose last write date decides whether an update is newer. A
    ''' custom folder with an empty comparison name leaves the path empty, so File.Exists is False
    ''' and the file is always queued.
    ''' </summary>
    Private Shared Function GetCaminhoArquivoLocalComparar(ByVal Destino As String, ByVal ArquivoChecagem As String) As String
        Dim sCaminhoArquivoSistema As String = ""
        Select Case Destino.ToUpper
            Case ""
                sCaminhoArquivoSistema = DiretorioSistema & "\" & ArquivoChecagem
            Case "DOCTORS"
                sCaminhoArquivoSistema = DiretorioSistema & "\" & ArquivoChecagem

            Case "WINDOWS"
                sCaminhoArquivoSistema = "c:\windows\" & ArquivoChecagem
            Case "SYSTEM"
                sCaminhoArquivoSistema = "c:\windows\system\" & ArquivoChecagem
            Case "SYSTEM32"
                sCaminhoArquivoSistema = "c:\windows\system32\" & ArquivoChecagem
            Case Else
                If ArquivoChecagem.Trim.Length = 0 Then

                Else
                    ' A leading backslash on the name is joined directly, so the folder and name
                    ' are not separated by a second backslash.
                    If ArquivoChecagem.Substring(0, 1) <> "\" Then
                        sCaminhoArquivoSistema = Destino & "\" & ArquivoChecagem
                    Else
                        sCaminhoArquivoSistema = Destino & ArquivoChecagem
                    End If
                End If


        End Select

        sCaminhoArquivoSistema = utilArquivos.CorrigeBarrasDuplas(sCaminhoArquivoSistema)

        Return sCaminhoArquivoSistema

    End Function

#End Region


#Region "Metodos Privados de Criticas aos Updates para definir se pode atualizar em 'modo doctors' / agenda processo update / atualiza menu"

    ''' <summary>
    ''' This handler hands the data access object a fresh ClasseORMAvisos whenever it raises
    ''' CreateNewObject.
    ''' </summary>
    Private Shared Sub dbAvisos_CreateNewObject(ByRef Obj As Object) Handles dbAvisos.CreateNewObject
        Obj = New ClasseORMAvisos
    End Sub

    Private Enum enumTipoCliente
        eTipoClienteComum = 1
        eTipoClienteAssinante = 2
        eTipoClienteRevenda = 3
    End Enum

    ''' <summary>
    ''' Envia mensagem de update disponível diretamente na tabela Avisos do Doctors
    ''' </summary>
    ''' <remarks>
    ''' Verifica se já existe aviso para esta versão e, caso não exista, grava um aviso
    ''' para cada usuário administrador que ainda não recebeu a mensagem.
    ''' </remarks>
    Private Shared Function AvisarAdminUpdateDisponivel(ByVal MajorUpdate As Boolean, ByVal CriticalUpdate As Boolean, Optional ByVal CodMajorUpdate As String = "", Optional ByVal DescMajorUpdate As String = "") As Boolean

        'Descobre nome do admin
        If AbreConexoes() = False Then Exit Function

        ' The ORIGEM filter prevents duplicates. Major notices use "VERSAO" plus the code, so code
        ' 8 gives ORIGEM='VERSAO8'. Normal non-major notices use "UPDATE". Critical ones skip this
        ' check and rely only on the per-admin check below. The function returns True only when a
        ' notice already exists. Otherwise it ends with the default False.
        Dim pProcurarOrigem As String = "ORIGEM='@VERSAO@'"
        Dim pOrigem As String = "UPDATE"
        Dim coll As New Collection
        Dim NomeAviso As String = "Nova versao Doctors Office"
        Dim MensagemNormalPadrao As String = "Uma nova versão do Doctors Office foi lançada! Acesse www.updates.example e saiba mais sobre a versão '@Versao@'!"
        Dim AssuntoNormal As String = "Atualização do Sistema"
        Dim AssuntoCritico As String = "Atualização Importante!"


        Dim Assunto As String = ""
        Dim Mensagem As String = ""
        ' For a major update the subject and message are fixed here, so the defaults below never
        ' override them.
        If MajorUpdate Then
            pOrigem = "VERSAO" & CodMajorUpdate
            If dbAvisos.GetByFilter(coll, True, 1, "*", pProcurarOrigem.Replace("@VERSAO@", pOrigem), "", 1) Then
                'já existe aviso para esta versão
                Return True
            End If
            Mensagem = MensagemNormalPadrao.Replace("@Versao@", DescMajorUpdate)
            Assunto = "Nova versão Doctors Office!"
        Else
            If Not CriticalUpdate Then
                If dbAvisos.GetByFilter(coll, True, 1, "*", pProcurarOrigem.Replace("@VERSAO@", pOrigem), "", 1) Then
                    'já existe aviso para normal
                    Return True
                End If
            End If
        End If


        Dim MsgNormalPadrao As String = "Existe uma atualização do Doctors Office disponível; acesse as configurações do sistema e faça sua atualização o quanto antes!"
        Dim MsgCriticaPadrao As String = "ATENÇÃO: existe uma atualização crítica do Doctors Office disponível; acesse as configurações do sistema e faça esta atualização o quanto antes!"
        Dim ProcuraMensagem As String = "DESTINO='@NomeAdmin' AND LIDA='N'"
        Dim eNovo As ClasseORMAvisos
        Dim NomeAdmin As String
        Dim ExisteMensagem As Boolean = False
        ' The admins come from the usuario table. Each row's Administrador value is checked again
        ' below before anything is written.
        Dim dtAdmins As DataTable = DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from usuario where Administrador='true'")
        Dim drAdmin As DataRow
        For Each drAdmin In dtAdmins.Rows
            coll = New Collection
            ExisteMensagem = False
            NomeAdmin = drAdmin("CODIGO").ToString.Trim.ToUpper
            eNovo = New ClasseORMAvisos
            ' The subject and message are filled on the first admin only and then reused for every
            ' later admin.
            If Assunto = "" Then Assunto = IIf(CriticalUpdate = True, AssuntoCritico, AssuntoNormal)
            If Mensagem = "" Then Mensagem = IIf(CriticalUpdate = True, MsgCriticaPadrao, MsgNormalPadrao)

            If drAdmin("Administrador").ToString.ToLower.Contains("true") Then
                coll = New Collection

                ' Only this admin's unread notices are searched. A matching subject counts as
                ' already sent and skips the insert.
                If dbAvisos.GetByFilter(coll, True, 0, "*", ProcuraMensagem.Replace("@NomeAdmin", NomeAdmin), "", 1) Then
                    'Verifica se mensagem já foi colocada na tabela
                    For Each admin1 As ClasseORMAvisos In coll
                        If admin1.Assunto = Assunto Or admin1.DataEnvio = Now.ToString("YYYYMMDD") Then
                            ExisteMensagem = True
                            Exit For
                        End If
                    Next
                End If

                If ExisteMensagem Then Continue For

                dbAvisos.Table.SetRangeOff()
                dbAvisos.SetCurrentKey(1)

                ' Origem stores pOrigem, which is how later runs find this notice through the
                ' ORIGEM filter above. DataEnvio uses dd/MM/yyyy and HoraEnvio uses HH:mm.
                eNovo = New ClasseORMAvisos() With {
                                .CodMensagem = 0,
                                .Assunto = Assunto,
                                .TipoMensagem = "A",
                                .DataEnvio = Now.ToString("dd/MM/yyyy"),
                                .DataLida = "",
                                .DataValidadeAviso = "",
                                .Destino = NomeAdmin,
                                .Eliminado = "",
                                .EstacaoOrigem = "DORREVEX",
                                .Filler = "",
                                .HoraEnvio = Now.ToString("HH:mm"),
                                .HoraLida = "",
                                .Todos = 0,
                                .HoraMarcada = "",
                                .HoraMensagem = "",
                                .Importante = "N",
                                .Lida = "N",
                                .Mensagem = Mensagem,
                                .Origem = pOrigem,
                                .Permanente = 0,
                                .Protocolo = 0,
                                .ReceberRecibo = "N",
                                .TempoValidade = 0,
                                .TipoDestino = "U",
                                .ValidaSomenteHoje = 0
                                }
                ' A failed insert is not reported. Only success is logged, and only in debug mode.
                If dbAvisos.Insert(eNovo) Then
                    If IsModoDebug Then RegistraDiarioUpdate("Mensagem de update disponível enviada para [" & eNovo.Destino & "]")
                End If
            End If
        Next


    End Function

    ''' <summary>
    ''' The handle is created once. DataBasePath, a class-level setting, is pointed at the DADOS
    ''' folder under the system directory before Init, and only when the table is missing or closed.
    ''' Returning False makes AvisarAdminUpdateDisponivel exit without sending anything.
    ''' </summary>
    Private Shared Function AbreConexoes() As Boolean
        If dbAvisos Is Nothing Then dbAvisos = New ClasseDataAccess
        If dbAvisos.Table Is Nothing OrElse dbAvisos.Table.IsOpen = False Then
            ClasseDataAccess.DataBasePath = DiretorioSistema & "\DADOS"
            If dbAvisos.Init(TabelasDoctors.enumTabelasDoctors.eAvisos) = False Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' These are the comma positions of a list line, in the order GetObjNovoArquivo reads them.
    ''' Each field after the first is optional and defaults when absent.
    ''' </summary>
    Private Enum enumCampoVetor
        eArquivo = 0
        eArquivoChecagem = 1
        eData = 2
        eTamanho = 3
        eDestino = 4 'pode ser doctors, windows, system, system32 ou uma pasta
        eURLDownload = 5
        eAcao = 6
        eParametros = 7 ' parametros necessários em caso de ação run
        eDescricao = 8
        eFecharSistema = 9
        ePastaSalvar = 10
    End Enum

#End Region

#Region "RunFile - API"
    ''' <summary>
    ''' The program starts without waiting for it. The result is only whether CreateProcess managed
    ''' to launch it. parametros is passed as the whole command line.
    ''' </summary>
    Private Shared Function ExecutarPrograma(caminhoArquivo As String, parametros As String) As Boolean
        Dim info As New PROCESS_INFORMATION()
        Dim starti As New STARTUPINFO()

        Return CreateProcess(caminhoArquivo, parametros, IntPtr.Zero, IntPtr.Zero, False, 0, IntPtr.Zero, Nothing, starti, info)
    End Function
    ''' <summary>
    ''' This maps a local drive name such as "S:" to its remote name, written into the caller's
    ''' preallocated string. A return of 0 means success.
    ''' </summary>
    <DllImport("mpr.dll", CharSet:=CharSet.Ansi, EntryPoint:="WNetGetConnectionA", SetLastError:=True, ExactSpelling:=True)>
    Public Shared Function WNetGetConnection(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszLocalName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer
    End Function
    ''' <summary>
    ''' No CharSet is given, so strings are marshalled as ANSI and the runtime resolves the ANSI
    ''' variant of CreateProcess.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CreateProcess")>
    Public Shared Function CreateProcess(
    lpApplicationName As String, lpCommandLine As String, lpProcessAttributes As IntPtr,
    lpThreadAttributes As IntPtr, bInheritHandles As Boolean, dwCreationFlags As UInteger,
    lpEnvironment As IntPtr, lpCurrentDirectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Boolean
    End Function
    ''' <summary>
    ''' A path already in UNC form is returned as is. A network drive is rewritten through
    ''' WNetGetConnection. A fixed drive is returned unchanged. Removable or optical drives, or a
    ''' root that matches no drive (TipoDrive stays 0), give an empty string.
    ''' </summary>
    Private Shared Function GetUNCPath(ByVal sFilePath As String) As String
        Dim drives() As DriveInfo = DriveInfo.GetDrives()
        Dim drive As DriveInfo
        Dim iLetra As Integer
        Dim sTemp As String
        Dim sBuffer As String
        Dim TipoDrive As Integer

        Dim sBufSize As Integer
        Dim TextBuilder As New System.Text.StringBuilder
        Dim CodigoLetra As Integer

        If sFilePath.StartsWith("\\") Then Return sFilePath

        ' The 160-space buffer gives WNetGetConnection room to write into, through VBByRefStr.
        sTemp = Space(160)
        GetUNCPath = ""

        sBuffer = Path.GetPathRoot(sFilePath)

        For Each drive In drives
            If drive.Name.ToUpper = sBuffer.ToUpper Then
                TipoDrive = drive.DriveType
                Exit For
            End If
        Next
        If TipoDrive = DriveType.Network Then
            ' The first two characters, such as "S:", are the local device name the API expects.
            sBuffer = sFilePath.Substring(0, 2)
            sBufSize = sTemp.Length
            iLetra = WNetGetConnection(sBuffer, sTemp, sBufSize)        ' ex: s:\pasta\arquivo -> '\\Server\Share\pasta\arquivo'
            If iLetra = 0 Then
                sTemp = sTemp.Trim()
                ' The API result ends in a NUL. Characters are copied up to the first one with
                ' code 0, and the rest of the original path after the drive letter is then
                ' appended.
                For iLetra = 0 To sTemp.Length - 1
                    Dim Letra As Char = sTemp.Chars(iLetra)
                    CodigoLetra = Asc(Letra)
                    If CodigoLetra > 0 Then TextBuilder.Append(Letra) Else Exit For
                Next
                TextBuilder.Append(sFilePath.Substring(2))
                GetUNCPath = TextBuilder.ToString
            Else
                GetUNCPath = ""
            End If
        ElseIf TipoDrive = DriveType.Fixed Then
            GetUNCPath = sFilePath
        Else
            'dvd, removivel
        End If

    End Function

#End Region

End Class
