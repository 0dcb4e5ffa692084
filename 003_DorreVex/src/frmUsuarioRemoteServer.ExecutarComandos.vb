Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports DorreVex.ServicosDoctors
Imports System.Math
Imports DorreVex.cmdHandlers
Imports ZenleTro
Imports DoctorsOffice.Util

Partial Public Class frmUsuarioRemoteServer
    Inherits Form

    ''' <summary>
    ''' Dispatches one remote task by its TipoComando, trimmed and uppercased, and returns the reply
    ''' as bytes. Linhas and Tamanho are ByRef counters that start at zero and are filled only by
    ''' branches that pass them on to the SQL, file or image routines. A Nothing result can mean
    ''' either that there is no payload or that the task failed, so callers must also read HouveErro
    ''' and MensagemErro. Any TipoComando that matches no Case reaches the error at the end of the
    ''' method.
    ''' </summary>
    Private Function ExecutarComandos(ByVal Tarefa As ClasseTarefa, ByRef Linhas As Int32, ByRef Tamanho As Int32) As Byte()
        Dim ComandosArray() As String, Params() As String

        ' Cleared at the start of each task so that a note left by the previous task is not
        ' reported with this one; the handler branches below overwrite it with their own
        ' LastEventDescription.
        AnotacaoExtraParaDebug = ""
        ComandosArray = Tarefa.Comando.Split(";")
        Params = Tarefa.Parametros.Split(";")

        ' Both counters are reset before dispatch, so commands that produce no rows or file report
        ' 0 instead of the values from an earlier call.
        Linhas = 0 : Tamanho = 0

        ' The progress bar is reset for every task, including the trivial ones that return at
        ' once.
        AtualizaBarraProgresso(0)

        ' Select Case compares strings exactly, so the text is normalised first: " ping" and
        ' "Ping" both reach the PING case.
        Dim comando As String : comando = Tarefa.TipoComando.Trim().ToUpper()
        Select Case comando
            Case "PING"
                ' Returns fixed bytes and touches no state, so it answers even when the client
                ' object has never been loaded.
                Return System.Text.Encoding.UTF8.GetBytes("PONG")
            Case "GET_VERSAO"
                ' The version is a fixed literal encoded as UTF-8, not a value read at run time.
                Return System.Text.Encoding.UTF8.GetBytes("4.10")
            Case "GET_DADOS_CLIENTE"
                Dim json As String : json = ""
                ' Cliente is loaded only while it is Nothing; once set, it is reused by later
                ' calls, so the reply can reflect an earlier load.
                If Cliente Is Nothing Then getObjetoWSCliente(Cliente, False, False)
                ' When the load leaves Cliente as Nothing, JsonConvert serializes it as the text
                ' "null" rather than throwing.
                json = Newtonsoft.Json.JsonConvert.SerializeObject(Cliente)
                Return System.Text.Encoding.UTF8.GetBytes(json)
            Case "GET_DADOS_CLIENTE_AGENDAS"
                ' This case passes True as the second load argument, but only when Cliente is
                ' still Nothing. If another command has already loaded it, the cached object is
                ' serialized unchanged.
                Dim json As String : json = "" : If Cliente Is Nothing Then getObjetoWSCliente(Cliente, True, False)
                json = Newtonsoft.Json.JsonConvert.SerializeObject(Cliente)
                Return System.Text.Encoding.UTF8.GetBytes(json)

            Case "GET_DEBUG_AGENDAS_ONLINE"
                Dim json As String : json = "" : Dim jsonAux As String : jsonAux = ""
                Try
                    ' Any exception from the listing or from serialization is turned into reply
                    ' text below, so this debug command always returns a readable body.
                    Dim listaAgendas As List(Of AgendamentoOnline.AgOnlineResumido) = cmdHandlers.cmdAgendaMedica.getListaAgendasResumido(Now, "", "")
                    If listaAgendas IsNot Nothing Then
                        jsonAux = Newtonsoft.Json.JsonConvert.SerializeObject(listaAgendas)
                        ' An empty serialization result and a Nothing list are reported as
                        ' distinct messages, so the requester can tell which step produced
                        ' nothing.
                        If jsonAux.Length > 0 Then
                            json = jsonAux
                        Else
                            json = "Converteu List of AgOnlineResumido para Json mas gerou string vazia"
                        End If
                    Else
                        json = "List of AgOnlineResumido chegou null"
                    End If
                Catch ex As Exception
                    ' ex.ToString includes the exception type and stack trace, and that text goes
                    ' back to the requester as the reply.
                    json = "Comando gerou exceção: " + ex.ToString()
                Finally

                End Try
                Return System.Text.Encoding.UTF8.GetBytes(json)

            Case "GET_DEBUG_OBJETO_CLIENTE"
                Dim json As String : json = "" : If Cliente Is Nothing Then getObjetoWSCliente(Cliente, False, False)
                json = Newtonsoft.Json.JsonConvert.SerializeObject(Cliente)
                Return System.Text.Encoding.UTF8.GetBytes(json)

            Case "GET_DEBUG_LISTA_MEDICOS"
                Dim debug = ""
                Try
                    ' Unlike the other client commands, this one always reloads, passing True as
                    ' the third argument, whether or not Cliente is already set. The result is
                    ' checked afterwards.
                    getObjetoWSCliente(Cliente, False, True)
                    If Cliente IsNot Nothing Then
                        If Cliente.MedicosList IsNot Nothing Then
                            debug = Newtonsoft.Json.JsonConvert.SerializeObject(Cliente.MedicosList)
                        Else
                            debug = "Lista de médicos está vazia"
                        End If
                    Else
                        debug = "Objeto ClasseCliente retornou vazio."
                    End If
                Catch ex As Exception
                    debug = ex.ToString
                End Try
                Return System.Text.Encoding.UTF8.GetBytes(debug)

            Case "GET_DEBUG_DTINICIO_DORREVEX"
                Dim json = ""
                Try
                    ' The start time is formatted with a fixed day/month/year pattern, so the
                    ' output does not depend on the machine's culture.
                    Dim dtHorainiciou As String = DataHoraIniciouDorreVex.ToString("dd/MM/yyyy HH:mm:ss")
                    ' The components of ts are not totals. For example, 2 days, 3 hours, 4 minutes
                    ' and 5 seconds of uptime gives "2 dias, 3 horas, 4 minutos e 5 segs.", and
                    ' Hours never exceeds 23.
                    Dim ts As TimeSpan = DateTime.Now - DataHoraIniciouDorreVex
                    Dim tempoAtivo As String = ts.Days.ToString & " dias, " & ts.Hours.ToString & " horas, " & ts.Minutes.ToString & " minutos e " & ts.Seconds.ToString & " segs."
                    ' The reply is assembled by placeholder replacement with single-quoted names
                    ' and values, in the same style as the other hand-built replies in this
                    ' method.
                    json = ("{'DataHoraIniciou':'@dtHorainiciou','TempoAtivo':'@tempoAtivo'}").Replace("@dtHorainiciou", dtHorainiciou).Replace("@tempoAtivo", tempoAtivo)
                Catch ex As Exception
                    json = ex.ToString
                End Try
                Return System.Text.Encoding.UTF8.GetBytes(json)

            Case "GET_DEBUG_GLOBALS"
                Dim json = ""
                Try
                    json = GetJsonFromGlobals()
                Catch ex As Exception
                    json = ex.ToString
                End Try
                Return System.Text.Encoding.UTF8.GetBytes(json)

            Case "GET_INI_VALOR"
                Dim r As String = ""
                Try
                    ' Comando must split on "|" into exactly three parts, so UBound must equal 2.
                    ' For example, "DOCTORS.INI|Servidor|Chave" gives the file, section and key.
                    Dim pars = Tarefa.Comando.Split("|")
                    If UBound(pars) = 2 Then
                        Dim nomeArquivoINI = pars(0)
                        Dim secao = pars(1)
                        Dim chave = pars(2)
                        r = GetIniValor(nomeArquivoINI, secao, chave)
                    Else
                        ' Failures are prefixed with "erro:" so the requester can tell them apart
                        ' from a returned INI value.
                        r = "erro:Comando inválido. Deve estar no formato ARQUIVOINI|SECAO|CHAVE. Se quiser toda uma seção, use * como chave. Se quiser mais de uma secao ou chave, separe-as por ponto e vírgula."
                    End If
                Catch ex As Exception
                    ' Only ex.Message is returned here, not the stack trace as in the debug
                    ' commands.
                    r = "erro:" & ex.Message
                End Try
                Return System.Text.Encoding.UTF8.GetBytes(r)

            Case "SET_INI_VALOR_STRING"

            Case "SET_INI_VALOR_LOGICO"

            Case "SET_INI_VALOR_NUMERICO"

            Case "GET_FILE_INFO"
                Dim r As String : r = "{}"
                Dim pars = Tarefa.Comando.Split("|")
                ' At least two parts are needed, and any parts after the second are ignored. The
                ' first part chooses how the second is resolved.
                If UBound(pars) >= 1 Then
                    Dim raiz As String = pars(0).ToUpper.Trim
                    ' The root is compared case-insensitively. For example,
                    ' "doctors|Imagens\a.jpg" becomes DiretorioSistema & "\Imagens\a.jpg".
                    If raiz = "DOCTORS" Then
                        'pode ser que venha com o caminho inteiro, mas isso não tem problema...pois concatenar o caminho novamente para esta raiz
                        'não afeta nada
                        Dim path As String = Globals.DiretorioSistema & "\" & pars(1).Trim
                        ' The concatenation always inserts a backslash, even when pars(1) already
                        ' begins with one, and the joined path then goes through
                        ' CorrigeBarrasDuplas.
                        path = utilArquivos.CorrigeBarrasDuplas(path)
                        r = utilArquivos.GetFileInfo(path)
                    Else
                        ' For any root other than DOCTORS, the root text is discarded and the
                        ' second part is used as the path exactly as sent.
                        r = utilArquivos.GetFileInfo(pars(1).Trim)
                    End If
                Else
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("{")
                    sb.Append("'ERRO':'Comando inválido. Deve estar no formato RAIZ|SUBPASTA',")
                    ' The trimmed command is echoed back inside the error object, so the requester
                    ' sees exactly what was received.
                    sb.Append("'ComandoEnviado':'" & Tarefa.Comando.Trim & "'")
                    sb.Append("}")
                    r = sb.ToString
                End If
                Return System.Text.Encoding.UTF8.GetBytes(r)

            Case "LAUDO"
                Dim bs() As Byte

                ' Each handler module exposes its outcome through LastEventDescription and
                ' LastEventHadError. These describe the most recent ExecutaTarefaDorreVex call, so
                ' they must be read right after it and before another task uses the same module.
                bs = cmdHandlers.cmdLaudos.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdLaudos.LastEventDescription
                ' The description is copied into MensagemErro even when LastEventHadError is
                ' False, so MensagemErro is overwritten on success as well.
                MensagemErro = cmdHandlers.cmdLaudos.LastEventDescription
                HouveErro = cmdHandlers.cmdLaudos.LastEventHadError
                Return bs

            Case "ESTOQUE"
                Dim bs() As Byte

                bs = cmdHandlers.cmdEstoque.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdEstoque.LastEventDescription
                MensagemErro = cmdHandlers.cmdEstoque.LastEventDescription
                HouveErro = cmdHandlers.cmdEstoque.LastEventHadError
                Return bs

            Case "OBSGERAL"
                Dim bs() As Byte

                bs = cmdHandlers.cmdObsLembrete.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdObsLembrete.LastEventDescription
                MensagemErro = cmdHandlers.cmdObsLembrete.LastEventDescription
                HouveErro = cmdHandlers.cmdObsLembrete.LastEventHadError
                Return bs

            Case "HISTORICO"
                Dim bs() As Byte

                bs = cmdHandlers.cmdHistorico.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdHistorico.LastEventDescription
                MensagemErro = cmdHandlers.cmdHistorico.LastEventDescription
                HouveErro = cmdHandlers.cmdHistorico.LastEventHadError
                Return bs

            Case "SQL"
                Return ExecutarComandoSQL(Tarefa.Usuario, Tarefa.Comando, Linhas, Tamanho)

            Case "AGENDA_MEDICA"
                Dim bs() As Byte
                'coloca para não refrescar,e a rotina do executaTarefaDorreVex, vê se vai refrescar ou não...
                RefrescarAgendasOnline = False

                bs = cmdHandlers.cmdAgendaMedica.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdAgendaMedica.LastEventDescription
                MensagemErro = cmdHandlers.cmdAgendaMedica.LastEventDescription
                HouveErro = cmdHandlers.cmdAgendaMedica.LastEventHadError

                ' The decision is copied back after the handler runs. A task that does not ask for
                ' a refresh leaves the flag False.
                RefrescarAgendasOnline = cmdHandlers.cmdAgendaMedica.DeveRefrescarAgendasOnline
                Return bs

            Case "DADOS_CALROLIA"
                Dim bs() As Byte

                bs = cmdHandlers.cmdDadosCALROLIA.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdDadosCALROLIA.LastEventDescription
                MensagemErro = cmdHandlers.cmdDadosCALROLIA.LastEventDescription
                HouveErro = cmdHandlers.cmdDadosCALROLIA.LastEventHadError
                Return bs

            Case "PACIENTE"
                Dim bs() As Byte

                bs = cmdHandlers.cmdPaciente.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdPaciente.LastEventDescription
                MensagemErro = cmdHandlers.cmdPaciente.LastEventDescription
                HouveErro = cmdHandlers.cmdPaciente.LastEventHadError
                Return bs

            Case "CONVENIO"
                Dim bs() As Byte

                bs = cmdHandlers.cmdConvenio.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdConvenio.LastEventDescription
                ' From this branch onward, the handler branches copy only the description and the
                ' error flag, and MensagemErro keeps whatever value it already had.
                HouveErro = cmdHandlers.cmdConvenio.LastEventHadError
                Return bs
            Case "IMAGENS"
                Dim bs() As Byte

                bs = cmdHandlers.cmdImagem.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdImagem.LastEventDescription
                HouveErro = cmdHandlers.cmdImagem.LastEventHadError
                Return bs

            Case "LISTAESPERA"
                Dim bs() As Byte

                bs = cmdHandlers.cmdListaEspera.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdListaEspera.LastEventDescription
                HouveErro = cmdHandlers.cmdListaEspera.LastEventHadError
                Return bs

            Case "RECEITA"
                Dim bs() As Byte

                bs = cmdHandlers.cmdReceita.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdReceita.LastEventDescription
                HouveErro = cmdHandlers.cmdReceita.LastEventHadError
                Return bs

            Case "ANEXOS"
                Dim bs() As Byte

                bs = cmdHandlers.cmdAnexos.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdAnexos.LastEventDescription
                HouveErro = cmdHandlers.cmdAnexos.LastEventHadError
                Return bs
            Case "IMPRESSOSGERAIS"
                Dim bs() As Byte

                bs = cmdHandlers.cmdImpressosGerais.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdImpressosGerais.LastEventDescription
                HouveErro = cmdHandlers.cmdImpressosGerais.LastEventHadError
                Return bs

            Case "INFOAGENDAONLINE"
                Dim bs() As Byte

                bs = cmdHandlers.cmdInfoAgendaOnline.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdInfoAgendaOnline.LastEventDescription
                HouveErro = cmdHandlers.cmdInfoAgendaOnline.LastEventHadError
                Return bs

            Case "TABELA"
                ' The name must be one or more word characters, dots or brackets. For example,
                ' "dbo.[Paciente]" passes, while "Paciente x" fails on the space. A Nothing or
                ' empty Comando becomes "" and fails, because + needs at least one character.
                If Not Regex.IsMatch(If(Tarefa.Comando, ""), "^[\w\.\[\]]+$") Then
                    HouveErro = True : MensagemErro = "Nome de tabela inválido: '" & Tarefa.Comando & "'"
                    Return Nothing
                End If
                ' Runs before the select, with the user and the parameters, so any table update it
                ' performs happens before the rows are read.
                VerificaSeDeveAtualizarTabelas(Tarefa.Usuario, Tarefa.Comando, Tarefa.Parametros)
                ' The whole table is returned; ExecutaSQL fills Linhas and Tamanho through the
                ' ByRef arguments.
                Return ExecutaSQL("select * from " & Tarefa.Comando, Linhas, Tamanho)

            Case "BUSCAR_PACIENTE"
                Return BuscarPaciente(Tarefa.Usuario, Tarefa.Comando, Tarefa.Parametros, Linhas, Tamanho)

            Case "ARQUIVO"
                ' Both ARQUIVO cases share one routine, and the Boolean selects whether the file
                ' is returned zipped.
                Return ObtemArquivoDisco(Tarefa.Comando, Tamanho, False)

            Case "ARQUIVO_ZIP"
                Return ObtemArquivoDisco(Tarefa.Comando, Tamanho, True)
            Case "IMAGEM", "IMAGEMFICHA", "IMAGEMFICHA_PRINCIPAL" 'no doctors server, estão sem tratamento nenhum
                Dim x, y As Int32
                ' An empty Comando returns Nothing without setting HouveErro.
                If Tarefa.Comando <> "" Then
                    If Tarefa.Parametros <> "" Then
                        Dim paramsArray() As String
                        ' Parametros must hold two comma-separated integers. For example,
                        ' "640,480" gives x=640 and y=480. A single value or non-numeric text
                        ' throws from Convert.ToInt32 or the index, and that exception is not
                        ' caught in this method.
                        paramsArray = Tarefa.Parametros.Split(",")
                        x = Convert.ToInt32(paramsArray(0))
                        y = Convert.ToInt32(paramsArray(1))
                    Else
                        ' With no parameters, 0 and 0 are passed on to the image routines.
                        x = 0 : y = 0
                    End If

                    Select Case Tarefa.TipoComando
                        Case "IMAGEM"
                            Return ObtemImagemDoctors(Tarefa.Comando, x, y, Tamanho)
                        Case "IMAGEMFICHA"
                            Return ObtemImagemFichaDoctors(Tarefa.Comando, x, y, Tamanho)
                        Case "IMAGEMFICHA_PRINCIPAL"
                            ' For this command, Comando must be an integer code; non-numeric text
                            ' makes Convert.ToInt32 throw.
                            Dim cd As Int32 = Convert.ToInt32(Tarefa.Comando)
                            Return ObtemImagemPrincipalFichaDoctors(cd, x, y, Tamanho)
                    End Select
                Else
                    Return Nothing
                End If

            Case "ENVIAR_MENSAGEM_USUARIO"
                'Enviar mensagem para determinado usuário: será enviado o conteúdo do campo comando, destinado ao usuário especificado no parametro
                Return EnviarMensagemUsuario(Tarefa.Comando, Tarefa.Parametros)
            Case "OBTER_ELIMINAR_MENSAGENS_USUARIO"
                ' The table name and destination are placeholders that are substituted below,
                ' depending on the version.
                Dim sql As String : sql = "SELECT Destino,TipoDestino,Origem,DataEnvio,HoraEnvio,Mensagem FROM @NOMETABELA@ WHERE Destino='@DESTINO@'"
                Dim res() As Byte
                ' Val reads the leading number of VersaoDoctors. For example, "5.2" selects
                ' MENSAGEMOLD and "6.0" selects MENSAGEM. Text with no leading digits gives 0,
                ' which selects the old table.
                If Val(VersaoDoctors) < 6 Then
                    ' The destination is uppercased, and single quotes are doubled so it stays
                    ' inside the SQL literal. For example, O'BRIEN becomes O''BRIEN.
                    res = ExecutaSQL(sql.Replace("@NOMETABELA@", "MENSAGEMOLD").Replace("@DESTINO@", Tarefa.Comando.ToUpper.Replace("'", "''")), Linhas, Tamanho)
                Else
                    res = ExecutaSQL(sql.Replace("@NOMETABELA@", "MENSAGEM").Replace("@DESTINO@", Tarefa.Comando.ToUpper.Replace("'", "''")), Linhas, Tamanho)
                End If
                ' VB's And evaluates every operand. Post-processing runs only when rows came back
                ' without an error.
                If res IsNot Nothing And Not HouveErro And Linhas > 0 Then
                    'Altera Html do campo mensagem
                    Try
                        Dim resStr As String : resStr = System.Text.Encoding.UTF8.GetString(res)

                        ' The reply is split on "|", and the field at index 10 is taken to be the
                        ' RTF text of the message.
                        Dim resArray() As String : resArray = resStr.Split("|")
                        Dim rtb1 As New System.Windows.Forms.RichTextBox
                        ' The <CR>, <LF> and <PI> markers are turned back into CR, LF and "|"
                        ' before the text is loaded as RTF. The RichTextBox then yields the plain
                        ' text without formatting.
                        rtb1.Rtf = resArray(10).Replace("<CR>", vbCr).Replace("<LF>", vbLf).Replace("<PI>", "|")
                        resArray(10) = rtb1.Text
                        Dim novoRes As String : novoRes = ""
                        For Each linha As String In resArray
                            novoRes += linha + "|"
                        Next
                        ' The fields are rejoined with "|", and the final separator added by the
                        ' loop is removed.
                        res = System.Text.Encoding.UTF8.GetBytes(novoRes.Substring(0, novoRes.Length - 1))
                    Catch ex As Exception

                    End Try
                    ' The messages are deleted once they have been read, even when the conversion
                    ' above failed and the empty Catch left res as the raw query result.
                    EliminarMensagemUsuario(Tarefa.Comando, "", "")
                End If
                Return res

            Case "ELIMINAR_MENSAGEM_USUARIO"
                'see: eliminar mensagem para determinado usuário: será eliminada a mensagem da fila do receptor
                'sendo especificada por codigo(id) que está no campo paramentro eo remetente no campo comando.
                Dim resArray() As String
                Dim msgId As String = ""
                Dim origem As String = ""
                Dim receptor As String = ""
                ' A comma counts only after the first character, because a comma at position 0
                ' gives 0 and takes the Else branch. For example, "15,RECEPCAO" gives msgId 15 and
                ' receptor RECEPCAO, with the sender taken from Comando.
                If Tarefa.Parametros.IndexOf(",") > 0 Then
                    origem = Tarefa.Comando
                    resArray = Tarefa.Parametros.Split(",")
                    If resArray.Length > 0 Then
                        msgId = resArray(0)
                        If resArray.Length > 1 Then receptor = resArray(1)
                    End If
                    EliminarMensagemUsuario(origem, msgId, receptor)
                Else
                    ' Without a comma, the whole Parametros value is the message id and the
                    ' receptor is empty.
                    EliminarMensagemUsuario(Tarefa.Comando, Tarefa.Parametros, "")
                End If
                ' Deletion returns no payload and does not set HouveErro here.
                Return Nothing
            Case "SMS"
                Dim bs() As Byte

                ' SMS, REVENDA and PESQUISA reach their modules through the Imports, without the
                ' cmdHandlers prefix, and follow the same handler pattern.
                bs = cmdEnvioSMS.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdEnvioSMS.LastEventDescription
                HouveErro = cmdEnvioSMS.LastEventHadError
                Return bs
            Case "WHATSAPP"
                Dim bs() As Byte

                bs = cmdHandlers.cmdEnvioWpps.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdHandlers.cmdEnvioWpps.LastEventDescription
                HouveErro = cmdHandlers.cmdEnvioWpps.LastEventHadError
                Return bs
            Case "REVENDA"
                Dim bs() As Byte

                bs = cmdRevendas.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdRevendas.LastEventDescription
                HouveErro = cmdRevendas.LastEventHadError
                Return bs
            Case "LISTA_IMAGENS_FICHA"
                Return ObtemListaImagensFichaPaciente(Tarefa.Comando)
            Case "LISTA_IMAGENS"
                Return Nothing
            Case "LISTA_MEDICOS"
                Return Nothing
            Case "LISTA_ESPERAS"
                Return Nothing
            Case "LISTA_AGENDAS"
                Return Nothing
            Case "ENVIAR_IMAGEM_PACIENTE", "ENVIAR_IMAGEM_FICHA_PACIENTE"
                ' Both image commands share one routine, which receives the uppercased command
                ' type to tell them apart. Comando and Parametros are passed unchanged.
                Return EnviarImagemDoctors(Tarefa.Usuario, Tarefa.TipoComando.ToUpper, Tarefa.Comando, Tarefa.Parametros)
            Case "ENVIAR_ARQUIVO"
                Return EnviarArquivoDoctors(Tarefa.Usuario, Tarefa.TipoComando.ToUpper, Tarefa.Comando, Tarefa.Parametros)
            Case "ADICIONAR_OBSERVACAO_PACIENTE"
            Case "ALTERAR_OBSERVACAO_PACIENTE"
            Case "ADICIONAR_LEMBRETE_PACIENTE"
            Case "ALTERAR_LEMBRETE_PACIENTE"
            Case "LISTA_FORMATOS"
            Case "INSERIR_HISTORICO"
            Case "ALTERAR_HISTORICO"
            Case "LOGIN"
                ' Repeats the login with the "reloginperiodo" tag and returns no payload.
                TentaEfetuarLogin(False, "reloginperiodo")
                Return Nothing
                'Accoes de atualização do DorreVex
            Case "VERIFICAR_ATUALIZACOES"
                ' DeveReiniciar is only ever set to True here, so after a positive check every
                ' later reply reports "Sim".
                If VerificarAtualizacoes() Then
                    DeveReiniciar = True
                End If
                ' The column specs and the single row of values are both separated by "|" and
                ' match in order.
                Return CriarTabelaRetorno("Info,String,20|Valor,String,3", "Atualizar|" + IIf(DeveReiniciar, "Sim", "Não"))
            Case "VERIFICAR_UPDATE_DOCTORS"
                ChecarUpdatesDoctors()
                Return Nothing
            Case "REINICIAR"
                'Pedido vindo do Cliente
                DeveReiniciar = True
                Return Nothing
            Case "SERVIDOR"
                'Tarefa para alterar o IP do WS sem ser pelo INI (sim por código) do dorreVex
                If Tarefa.Comando.ToUpper = "PADRAO" Then
                    ws.Url = "http://www.servidor-central.example/dorrevex/servicos.asmx"
                    TentaEfetuarLogin(False, "")
                    Return Nothing
                ElseIf Tarefa.Comando = "" Then
                    Return CriarTabelaRetorno("URL Servidor,String", ws.Url)
                Else
                    ws.Url = Tarefa.Comando
                    TentaEfetuarLogin(False, "")
                    Return Nothing
                End If

                '*******************************
            Case "ATUALIZACAO_AUTOMATICA"
                'Caso o "parametro" seja um -1 ou "sim", liga as atualizações autoomáticas
                'Caso o "parametro" seja um 0 ou "não", desliga as atualizações automáticas
                'Caso seja qualquer outro parametro ou vazio, apenas retormna o estado
                If Tarefa.Comando.ToUpper = "SIM" Or Tarefa.Comando = "-1" Then
                    ' The setting is written to DOCTORS.INI so it survives a restart, and the
                    ' in-memory flag is also updated so it takes effect at once.
                    UIni.INIWrite(DiretorioSistema & "\DOCTORS.INI", "Servidor", "DorreVexAtualizacaoAutomatica", "-1")
                    AnotarEvento("Atualizações automáticas: ligado")
                    ChecarAtualizacoes = True
                ElseIf Tarefa.Comando.ToUpper = "NAO" Or Tarefa.Comando = "0" Then
                    UIni.INIWrite(DiretorioSistema & "\DOCTORS.INI", "Servidor", "DorreVexAtualizacaoAutomatica", "0")
                    AnotarEvento("Atualizações automáticas: desligado")
                    ChecarAtualizacoes = False
                Else
                    ' The status query returns early, so the indicator below is updated only when
                    ' the setting has changed.
                    Return CriarTabelaRetorno("Info,String,30|Valor,String,3", "Atualizações automáticas|" + IIf(ChecarAtualizacoes, "Sim", "Não"))
                End If
                ' The indicator is kept in step with the flag after either change.
                picChecarAtualizacoes.Visible = ChecarAtualizacoes
                Return Nothing
            Case "DEBUG"
                ' Uses the same SIM/-1 and NAO/0 tests as the automatic-update setting, and
                ' applies the mode to the form at once.
                If Tarefa.Comando.ToUpper = "SIM" Or Tarefa.Comando = "-1" Then
                    IsModoDebug = True
                    setFormByModoDebug(IsModoDebug)
                    Return CriarTabelaRetorno("Info,String,30|Valor,String,3", "DEBUG|Ativado para 'Sim'")
                ElseIf Tarefa.Comando.ToUpper = "NAO" Or Tarefa.Comando = "0" Then
                    IsModoDebug = False
                    setFormByModoDebug(IsModoDebug)
                    Return CriarTabelaRetorno("Info,String,30|Valor,String,3", "DEBUG|Ativado para 'Não'")
                Else
                    Return CriarTabelaRetorno("Info,String,30|Valor,String,3", "DEBUG|" + IIf(IsModoDebug, "Sim", "Não"))
                End If

            Case "DIARIO"
                ' "LIMPAR" is compared case-insensitively and clears the event list without
                ' returning any content.
                If Tarefa.Comando.ToUpper = "LIMPAR" Then
                    lstEventos.Items.Clear()
                    Return Nothing
                End If
                Dim sb As New System.Text.StringBuilder
                For i = 0 To lstEventos.Items.Count - 1
                    ' Every event line is followed by LF, so the whole log travels as the single
                    ' value of one column.
                    sb.Append(lstEventos.Items(i) + ControlChars.Lf)
                Next
                Return CriarTabelaRetorno("Diário,String,1000", sb.ToString())
            Case "PESQUISA"
                Dim bs() As Byte

                bs = cmdEnvioPesquisa.ExecutaTarefaDorreVex(Tarefa)
                AnotacaoExtraParaDebug = cmdEnvioPesquisa.LastEventDescription
                HouveErro = cmdEnvioPesquisa.LastEventHadError
                Return bs
        End Select

        ' The message says the sender may be using a command that this build does not recognise,
        ' and it echoes the TipoComando exactly as received.
        HouveErro = True : MensagemErro = "Comando inválido: '" & Tarefa.TipoComando & "' , seu DorreVex pode estar desatualizado!"
        Return Nothing
    End Function
End Class
