Imports System.Data
Imports System.Threading
Imports DoctorsOffice.Util.Orms

''' <summary>
''' Polls MENSAGEM for unread rows addressed to one station and handles at most one call per poll.
''' All state is Shared, so every caller sees the same list and flags.
''' </summary>
Public Class cmdChamadas

    ''' <summary>
    ''' Call list shown by the panel, sorted by IDSeqChamada from largest to smallest.
    ''' AddItemNoTopoDaLista removes one entry for each one it adds, so the length stays as loaded.
    ''' </summary>
    Public Shared listaChamadas As New List(Of ClasseChamada)
    Private Shared dt As DataTable
    ''' <summary>
    ''' Calls handled in the current poll. It is recreated at the start of getMensagensNaoLidas, and
    ''' setMensagensComoLidas marks all of them read.
    ''' </summary>
    Private Shared listLidas As New List(Of ClasseChamada)
    Private Shared dbEspera As DoctorsOffice.Util.ClasseDataAccess

    ''' <summary>
    ''' These flags describe the last handled message and are read by the caller after
    ''' getMensagensNaoLidas returns. Each poll resets them to their defaults.
    ''' </summary>
    Public Shared UltimaChamadaFoiConfiguracao As Boolean
    Public Shared UltimaChamadaGerouNoticiaClinica As Boolean
    Public Shared AnimarPainelUltimaChamada As Boolean
    Public Shared EmitirSomUltimaChamada As Boolean
    Public Shared SalvarChamadaConfig As Boolean
    Public Shared ConfigParamsTemp As ParametrosConfig

    'Responsável por enviar a lista das mensagens que ainda não foram lidas p/ o ModuloLeitura 
    Public Shared Function getMensagensNaoLidas(NomeEstacao As String, ByRef list As List(Of ClasseChamada), ByRef contador As Integer) As Boolean
        ' The reset must come first so flags from an earlier config message do not carry over into
        ' a normal call.
        listLidas = New List(Of ClasseChamada)
        UltimaChamadaFoiConfiguracao = False 'assume sempre q não é configuração no início
        UltimaChamadaGerouNoticiaClinica = False
        AnimarPainelUltimaChamada = True
        EmitirSomUltimaChamada = True
        SalvarChamadaConfig = False

        ' Single quotes in the station name are doubled before insertion. For example ST'1 becomes
        ' ST''1, which keeps the name inside the literal.
        Dim sql As String = "select * from MENSAGEM where LIDA='N' AND DESTINO='@ESTACAO'"
        Dim res As String = ""

        Try
            dt = New DataTable
            dt = DAL.dalGenerics.getDataTableFromSQL(sql.Replace("@ESTACAO", Replace(NomeEstacao, "'", "''")))

            ' Zero rows returns False. One row returns whatever ProcessaTipoChamada returns. Two
            ' or more rows return True when one of them was handled.
            If dt.Rows.Count > 0 Then
                If dt.Rows.Count = 1 Then    'só existe uma - pode exibir normalmente
                    contador += 1
                    Return ProcessaTipoChamada(contador, list, dt.Rows(0))
                Else

                    'vamos separar as chamadas em duas categorias:
                    '1) urgente
                    '2) e as demais >>  dando prioridade as urgentes

                    Dim chamadaFoiExibida As Boolean = False

                    ' Only rows whose trimmed, lowercased URGENTE contains "s" are tried here. The
                    ' first one handled ends the loop, and the other rows wait for a later poll.
                    For Each r As DataRow In dt.Rows

                        If r("URGENTE").ToString.Trim.ToLower.Contains("s") Then
                            contador += 1
                            If ProcessaTipoChamada(contador, list, r) Then
                                chamadaFoiExibida = True
                                Exit For
                            End If
                        End If

                    Next

                    ' With no urgent row handled, the other rows are tried in query order, and the
                    ' first one handled ends the loop. A row of a type not handled here stays unread,
                    ' and the rows after it are still tried.
                    If Not chamadaFoiExibida Then
                        'Se NÃO foi exibida uma chamada URGENTE, então teremos que pegar a PRIMEIRA chamada da LISTA principal (lista do Painel) 
                        'pra dar vazão ao estacionamento da próxima, que no Ciclo do Timer acabará ENTRANDO aqui nesta função
                        'Se existem apenas mensagens NÃO URGENTES, então PEGO A PRIMEIRA (q é a mais antiga)
                        'DAR UMA NOVA CHANCE QUANDO EXISTIR TB UMA CHAMADA URGENTE
                        For Each r As DataRow In dt.Rows
                            If Not r("URGENTE").ToString.Trim.ToLower.Contains("s") Then
                                contador += 1
                                chamadaFoiExibida = ProcessaTipoChamada(contador, list, r)
                                If chamadaFoiExibida Then Exit For
                            End If
                        Next
                    End If

                    Return chamadaFoiExibida
                End If
            Else
                Return False
            End If


        Catch ex As Exception
            ' The new exception carries the full text of the original, including its stack, as its
            ' message.
            Throw New Exception(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Dispatches one MENSAGEM row by the "tipo=" marker in its text. Returns True only when the
    ''' row was handled. Rows of any other type return False and stay unread.
    ''' </summary>
    Private Shared Function ProcessaTipoChamada(ByRef contador As Integer,
                                 ByRef listaOficial As List(Of ClasseChamada),
                                 r As DataRow) As Boolean
        Try


            Dim _orm As New ClasseORMEspera
            Dim _chamada As ClasseChamada
            Dim msg As String = r("MENSAGEM").ToString.Trim
            ' Matching is a case-insensitive substring test on the whole message.
            If msg.ToLower.Contains("tipo=painel_paciente") OrElse
                      msg.ToLower.Contains("tipo=painel_senha") Then

                _chamada = New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, contador, r)

                If _chamada IsNot Nothing Then
                    listLidas.Add(_chamada)

                    ' AddItemNoTopoDaLista either returns True or throws, so the row is marked
                    ' read only after the list has changed.
                    If AddItemNoTopoDaLista(_chamada, listaOficial) Then

                        ' A CodEspera of zero or less means there is no queue entry to mark.
                        If _chamada.CodEspera > 0 Then
                            'vamos marcar o ORM Espera como Lida / Exibida P (painel)
                            'SÓ PODEMOS FAZER ESTE MARCAÇÃO SE FOR DO TIPO PACIENTE POIS
                            'ENTENDEMOS QUE FOI CHAMADO, AGORA SE FOR UMA SENHA SISTEMA, NÃO
                            'FAZ SENTIDO COLOCAR LIDA='P' POSSIBILITANDO A RETRIADA POSTERIOR

                            Try
                                ' The table is opened once and reused across polls. If Init fails,
                                ' the error text is only captured, and GetById still runs on the
                                ' same object.
                                If dbEspera Is Nothing Then
                                    dbEspera = New DoctorsOffice.Util.ClasseDataAccess
                                    dbEspera.DataBasePath = CfgGlobal.GetDiretorioDados
                                    If Not dbEspera.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Fila) Then
                                        Dim s = dbEspera.LastError.ToString & " - " & dbEspera.LastErrorDescription
                                    End If
                                End If

                                If dbEspera.GetById(_orm, _chamada.CodEspera) Then
                                    If _orm IsNot Nothing Then
                                        ' "P" is appended, so any letters already in Lida are
                                        ' kept. The Contains check stops repeated calls from
                                        ' adding it twice.
                                        If Not _orm.Lida.ToUpper.Contains("P") Then
                                            _orm.Lida &= "P"
                                            dbEspera.Update(_orm)
                                        End If
                                    End If
                                Else
                                    Dim s1 = dbEspera.LastError.ToString & " - " & dbEspera.LastErrorDescription
                                End If
                            Catch ex As Exception

                            End Try

                        End If

                        ' Marks every call collected in this poll as read, not just this one.
                        setMensagensComoLidas(listLidas)
                        Return True
                    End If
                End If
            Else

                ' Config messages are split on ";" and read by position, each field being
                ' "name=value". A message with too few fields throws, and the Catch below turns
                ' that into a message box.
                If msg.ToLower.Contains("tipo=painel_config_newsclinica") Then


                    ' The row is marked read before its text is parsed, so a malformed config
                    ' message is not fetched again.
                    _chamada = New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, contador, r)
                    If _chamada IsNot Nothing Then
                        listLidas.Add(_chamada)
                        setMensagensComoLidas(listLidas)
                    End If

                    UltimaChamadaFoiConfiguracao = True
                    UltimaChamadaGerouNoticiaClinica = True

                    'UMA MENSAGEM DE NOTICIA CLINICA TRAZ NO TEXTO A PROPRIEDADE salvarconfiguração para true (se tiver), 
                    'para que o painel se atualize sem precisar de reinicialização 
                    'ATENÇÃO, pois se tratando de uma Noticia Rotativa, isso foi uma solução.
                    Dim campos = msg.Split(";")
                    Dim parSalvar As String() = campos(1).Split("=")
                    ' A value counts as true whenever it contains "true" in any case. For example,
                    ' " TRUE " gives True.
                    SalvarChamadaConfig = IIf(parSalvar(1).Trim.ToLower.Contains("true"), True, False)

                    Dim parAnimar As String() = campos(2).Split("=")
                    AnimarPainelUltimaChamada = IIf(parAnimar(1).Trim.ToLower.Contains("true"), True, False)
                    Dim parSom As String() = campos(3).Split("=")
                    EmitirSomUltimaChamada = IIf(parSom(1).Trim.ToLower.Contains("true"), True, False)

                    Return True

                ElseIf msg.ToLower.Contains("tipo=painel_config_visual") Then
                    _chamada = New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, contador, r)
                    If _chamada IsNot Nothing Then
                        listLidas.Add(_chamada)
                        setMensagensComoLidas(listLidas)
                    End If

                    UltimaChamadaFoiConfiguracao = True


                    'UMA MENSAGEM DE NOTICIA CLINICA TRAZ NO TEXTO A PROPRIEDADE salvarconfiguração para true (se tiver), 
                    'para que o painel se atualize sem precisar de reinicialização 
                    'ATENÇÃO, pois se tratando de uma Noticia Rotativa, isso foi uma solução.
                    Dim campos = msg.Split(";")
                    Dim parSalvar As String() = campos(1).Split("=")
                    SalvarChamadaConfig = IIf(parSalvar(1).Trim.ToLower.Contains("true"), True, False)

                    Dim parAnimar As String() = campos(2).Split("=")
                    AnimarPainelUltimaChamada = IIf(parAnimar(1).Trim.ToLower.Contains("true"), True, False)
                    Dim parSom As String() = campos(3).Split("=")
                    EmitirSomUltimaChamada = IIf(parSom(1).Trim.ToLower.Contains("true"), True, False)

                    ' campos(4) holds the comma-separated visual settings. The result of
                    ' SetConfigPreview becomes the return value.
                    Dim ConfigData As String() = campos(4).Split(",")
                    If CfgGlobal.SetConfigPreview(ConfigData, SalvarChamadaConfig, AnimarPainelUltimaChamada, EmitirSomUltimaChamada) Then
                        Return True
                    Else
                        Return False
                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors appear as a modal box on the display, and the row counts as not handled.
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.ToString)
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Sets LIDA='S' one row at a time by IDSEQ. The LIDA='N' condition makes a repeated call
    ''' change nothing. Nothing or an empty list does nothing.
    ''' </summary>
    Shared Sub setMensagensComoLidas(lstChamadas As List(Of ClasseChamada))

        'vamos aqui trocar para lida = S no btrieve
        Dim SQLSetAsRead = "update MENSAGEM SET LIDA='S' where IDSEQ=@IdSeq and LIDA='N'"
        Dim res As String = ""

        If lstChamadas IsNot Nothing AndAlso lstChamadas.Count > 0 Then
            For Each c In lstChamadas
                res = SQLSetAsRead.Replace("@IdSeq", c.IDSeqDB.ToString)
                DAL.dalGenerics.UpdateFromSQL(res)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Puts the call into the list without changing its size. An entry with the same NomePaciente
    ''' is replaced; otherwise the last entry, which has the smallest IDSeqChamada after sorting, is
    ''' dropped. An empty list throws.
    ''' </summary>
    Shared Function AddItemNoTopoDaLista(chamada As ClasseChamada, ByRef lista As List(Of ClasseChamada)) As Boolean
        Try
            Dim achei As Boolean = False
            Dim i As Integer

            'chamadas vem desordenadas
            OrdenaLista(lista)

            ' When no match is found, the loop leaves i equal to lista.Count, so i is used only
            ' when achei is True.
            For i = 0 To lista.Count - 1
                If lista(i).NomePaciente = chamada.NomePaciente Then
                    achei = True
                    Exit For
                End If
            Next

            If achei Then
                'somente deletamos o que ja existe para inserir o novo acima
                lista.RemoveAt(i)
            Else
                'não existindo, deletamos o ultimo elemento
                lista.RemoveAt(lista.Count - 1)
            End If

            'insere no topo 'o mais novo 'acima' será consumido primeiro por ser o primeiro sequencialoemte
            lista.Add(chamada)
            ' Sorting again places the new call by its IDSeqChamada rather than at the end. With
            ' the highest number it ends up at index 0.
            OrdenaLista(lista)

            Return True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sorts in descending order, for example 7, 3, 9 becomes 9, 7, 3.
    ''' </summary>
    Private Shared Sub OrdenaLista(ByRef lista As List(Of ClasseChamada))
        lista.Sort(Function(a As ClasseChamada, b As ClasseChamada)
                       'da esquerda para diretia do MAIOR para o MENOR
                       Return b.IDSeqChamada.CompareTo(a.IDSeqChamada)
                   End Function)
    End Sub


    Shared Function checkDataBase(NomeEstacao As String) As Boolean
        Try




        Catch ex As Exception

        End Try

    End Function

    Shared Function getUltimasChamadasFromDB(NomeEstacao As String) As List(Of ClasseChamada)

        listaChamadas = utilMassaDados.MontaListaChamadasFake

        Return Nothing
    End Function

End Class
