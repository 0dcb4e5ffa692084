Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Models
Imports DorreVex.CALROLIA.DAL
Imports DoctorsOffice.Util.Orms
Imports PribeVio
Imports DoctorsOffice.Util.Utils


Namespace cmdHandlers

    ''' <summary>
    ''' All members are Shared, so the status fields and VetParametros are common to every caller.
    ''' ExecutaTarefaDorreVex is the entry point: it picks a command and calls the quote and
    ''' supplier helpers below, which read through dalGenerics SQL queries or write through a
    ''' dalCotacao instance opened and closed per call.
    ''' </summary>
    Public Class cmdEstoque

        ''' <summary>
        ''' Holds the fields split from the parameters of the last COTACAO_GET_BY_GUID task, and
        ''' each such task overwrites it.
        ''' </summary>
        Private Shared VetParametros() As String
        ''' <summary>
        ''' Shared initializers run once, when the class is first used. A later change to
        ''' Principal.DiretorioSistema therefore does not reach this field or DiretorioDadosPublico.
        ''' </summary>
        Shared DiretorioSistema As String = Principal.DiretorioSistema
        ''' <summary>
        ''' Every dalCotacao instance created in this class is opened against this DADOS folder.
        ''' </summary>
        Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"
        Shared conexao As BtrvConnection = Principal.Cn
        Shared cmd As New BtrvCommand("", conexao)

        ''' <summary>
        ''' These hold the status of the last operation. The update methods set them, and
        ''' ExecutaTarefaDorreVex clears them at the start of each task.
        ''' </summary>
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean

#Region "Cotação Web"
        ''' <summary>
        ''' Builds what one supplier sees of a quote, starting from the GUID of one of its
        ''' COTACAOITENS rows. It adds clinic data, finds the item and its header, rejects quotes
        ''' that are not active or are past their deadline, then loads the supplier, that supplier's
        ''' items and the material names. When the quote is closed or expired, it returns Nothing
        ''' with msgErro set to "erro;…". When the item or header is missing, it returns the object
        ''' with only clinic data and leaves msgErro untouched.
        ''' </summary>
        Public Shared Function getMdlCotacaoUmFornecedor(ByVal Guid As String, ByRef msgErro As String) As mdlCotacaoFornecedor
            Dim ObjRetorno As New mdlCotacaoFornecedor()
            ' This assignment sits outside the Try, so an exception here reaches the caller. The
            ' contact fields below keep their defaults if reading them fails.
            ObjRetorno.ClinicaNome = Principal.Cliente.NomeCliente
            Try
                ObjRetorno.ClinicaEndereco = Principal.Cliente.Endereco
                ObjRetorno.ClinicaFone1 = Principal.Cliente.Fone1
                ObjRetorno.ClinicaFone2 = Principal.Cliente.Fone2
                ObjRetorno.ClinicaEmail = Principal.Cliente.Email
            Catch ex As Exception

            End Try
            ' The matched row supplies both keys used below: CodCotacao for the header and
            ' CodFornecedor for the supplier and its items.
            Dim cotacaoItemTarefa As ClasseORMCotacaoItens = getCotacaoItemByGUID(Guid)
            If Not cotacaoItemTarefa Is Nothing Then
                ObjRetorno.HeaderCotacao = getCotacaoHeaderByIDSeq(cotacaoItemTarefa.CodCotacao)
                If Not ObjRetorno.HeaderCotacao Is Nothing Then
                    ' The header must have a positive IDSeq before any status or deadline check
                    ' runs. Otherwise the partly filled object is returned.
                    If ObjRetorno.HeaderCotacao.IDSeq > 0 Then
                        '1-ativa 2-inativa 3-Em edicao 8-cancelada 9-Finalizada


                        If ObjRetorno.HeaderCotacao.Status <> 1 Then
                            msgErro = "erro;" + AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByCode(8107)
                            Return Nothing
                        End If
                        Dim dataLimite As Date
                        ' If DataLimite does not parse, the deadline is not checked at all. Only
                        ' the date part of Now is compared: with a limit of the 10th, any time on
                        ' the 10th passes and the 11th is rejected.
                        If utilGeral.getDataNormalParse(ObjRetorno.HeaderCotacao.DataLimite, dataLimite) Then
                            'aceita submeter até o ultimo minuto do dia indicado
                            If Now.Date > dataLimite Then
                                msgErro = "erro;" + AgendamentoOnline.AgOnlineErros.getErrorFullDescriptionByCode(8107)
                                Return Nothing
                            End If
                        End If

                        '============================'
                        ObjRetorno.Fornecedor = getFornecedorByIDSeq(cotacaoItemTarefa.CodFornecedor)
                        ' The query filters by both quote and supplier, so the supplier receives
                        ' only its own rows.
                        ObjRetorno.ItensCotacao = getMdlCotacaoItensByIDCotacaoFornecedor(ObjRetorno.HeaderCotacao.IDSeq, cotacaoItemTarefa.CodFornecedor)

                        ' Material codes are collected to look up product names in a single
                        ' dictionary. Repeated codes are harmless because getDicMateriais keeps
                        ' the first name per key.
                        Dim vetCodigos As New List(Of Integer)
                        Dim vetCont As New mdlCotacaoItem
                        For Each vetCont In ObjRetorno.ItensCotacao
                            vetCodigos.Add(vetCont.CodMaterial)
                        Next
                        ' Maps each material code to its trimmed PRODUTOESTOQUE text.
                        ObjRetorno.ListMaterial = getDicMateriais(vetCodigos)
                    Else
                        'erro, sistema não encontrou o registro.

                    End If
                Else

                End If
            Else


            End If


            Return ObjRetorno
        End Function

        ''' <summary>
        ''' Applies contact data sent as "code;fone1;fone2;fone3;email1;email2;contato". It loads
        ''' the supplier by code, overwrites the six fields and writes the record back. Every exit
        ''' path closes the DAO connections. msgErro starts with "sucesso;" or "erro;", and the
        ''' caller returns it as it is.
        ''' </summary>
        Public Shared Function UpdateDadosFornecedor(ByVal params As String, ByRef msgErro As String) As Boolean
            Dim Dao As New dalCotacao(DiretorioDadosPublico)
            If Not Dao.AbreConexoes() Then
                msgErro = "erro;Erro ao tentar acessar o banco de dados"
                ' Connections are closed even though opening them failed.
                Dao.FechaConexoes()
                Return False
            End If

            Dim CodFornecedor As Integer
            Dim IdFornecedor As Integer = 0
            ' Fields are split on ";", so no value can itself contain ";". For example,
            ' "15;\"3333\";;;a@b;;Ana" gives code 15, fone1 3333, email1 a@b and contato Ana, with
            ' the other fields empty.
            Dim vetParams As String() = params.Split(";")
            Dim fone1 As String = ""
            Dim fone2 As String = ""
            Dim fone3 As String = ""
            Dim email1 As String = ""
            Dim email2 As String = ""
            Dim contato As String = ""

            Try
                ' A non-numeric code returns before any record is read.
                If Not Integer.TryParse(vetParams(0), CodFornecedor) Then
                    msgErro = "erro;Codigo de fornecedor invalido"
                    Dao.FechaConexoes()
                    Return False
                End If
                ' Double quotes are stripped from each value. With fewer than seven fields, the
                ' index error is caught here. Fields already read keep their values and the rest
                ' stay "", so "15;111" saves fone1 and blanks the other five.
                fone1 = vetParams(1).Replace("""", "")
                fone2 = vetParams(2).Replace("""", "")
                fone3 = vetParams(3).Replace("""", "")
                email1 = vetParams(4).Replace("""", "")
                email2 = vetParams(5).Replace("""", "")
                contato = vetParams(6).Replace("""", "")
            Catch ex As Exception

            End Try

            Try
                Dim ObjOriginal As New ClasseORMFornecedores()

                ' The full existing record is loaded first, so columns outside these six keep
                ' their stored values.
                If Not Dao.GetFornecedorByCod(ObjOriginal, CodFornecedor) Then
                    msgErro = "erro;" + Dao.LastErrorDescription
                    LastEventDescription = Dao.LastErrorDescription
                    LastEventHadError = True
                    Dao.FechaConexoes()
                    Return False
                End If

                ' All six fields are overwritten, including with empty strings, so sending an
                ' empty field clears it.
                ObjOriginal.Fone1 = fone1
                ObjOriginal.Fone2 = fone2
                ObjOriginal.Fone3 = fone3
                ObjOriginal.EMail1 = email1
                ObjOriginal.EMail2 = email2
                ObjOriginal.Contato = contato

                If Not Dao.DbUpdateFornecedor(ObjOriginal) Then
                    msgErro = "erro;" + Dao.LastErrorDescription
                    LastEventDescription = Dao.LastErrorDescription
                    LastEventHadError = True
                    Dao.FechaConexoes()
                    Return False
                End If


                msgErro = "sucesso;Dados atualizados com sucesso"
                LastEventDescription = msgErro
                LastEventHadError = False
                Dao.FechaConexoes()

                Return True



            Catch ex As Exception
                ' msgErro is not set on this path. The dispatcher then substitutes its own generic
                ' text.
                LastEventDescription = ex.ToString()
                LastEventHadError = True
                Dao.FechaConexoes()
                Return False

            End Try

        End Function

        ''' <summary>
        ''' Saves a supplier's web offers. Each item with QtdOfertada &gt; 0 whose IDSeq exists gets
        ''' its prices, recomputed ValorFinal and observation stored, and each successful row update
        ''' adds one to atualizados. Items with zero quantity or an unknown IDSeq are skipped
        ''' without error. It returns True whenever the loop completes, even if some rows failed, so
        ''' the caller must compare atualizados with the number of offered items. It returns False
        ''' for an empty list, a failed open, a failed observation insert or any exception.
        ''' </summary>
        Public Shared Function UpdateItensCotacaoFromWeb(ByVal ListOrigem As List(Of mdlCotacaoItem), ByRef atualizados As Integer, ByRef msgErro As String) As Boolean
            Dim DaoCotacao As New dalCotacao(DiretorioDadosPublico)

            If Not ListOrigem Is Nothing AndAlso ListOrigem.Count > 0 Then
                Dim IDSeqItem As Integer
                Dim qtd, VL, acresc, frete, desconto As Single
                Dim prazo As Integer
                Dim vlFinal As Single

                Dim idSeqObs As Integer
                Dim msg As String = ""
                Try
                    If DaoCotacao.AbreConexoes() Then
                        For Each ItemOrigem As mdlCotacaoItem In ListOrigem
                            Dim ClsDestino As New ClasseORMCotacaoItens()
                            IDSeqItem = ItemOrigem.IDSeq

                            ' This is the same filter the dispatcher uses to count offered items.
                            ' Both must agree, or a full success is reported as partial.
                            If ItemOrigem.QtdOfertada > 0 Then
                                If DaoCotacao.GetCotacaoItemByIDSeq(ClsDestino, IDSeqItem) Then
                                    qtd = ItemOrigem.QtdOfertada
                                    VL = ItemOrigem.VlPorUnidade
                                    acresc = ItemOrigem.Acrescimo
                                    frete = ItemOrigem.Frete
                                    desconto = ItemOrigem.Desconto
                                    prazo = ItemOrigem.Prazo
                                    ' For example, qtd 10, VL 2.5, acrescimo 1, frete 4 and
                                    ' desconto 3 give 25 + 1 + 4 − 3 = 27. The value is computed
                                    ' in Single precision.
                                    vlFinal = qtd * VL + acresc + frete - desconto
                                    ' The item's current observation code. Zero means no
                                    ' observation is linked yet.
                                    idSeqObs = ClsDestino.CodObsGeral

                                    '==================================================================
                                    'observações da cotação
                                    If Not ItemOrigem.Observacoes Is Nothing AndAlso ItemOrigem.Observacoes.Length > 0 Then
                                        Dim ClsObs As New ClasseORMObsGeral
                                        ' The result is an eight-digit yyyyMMdd date followed by
                                        ' hour, colon and minutes, for example "yyyyMMdd14:05".
                                        ClsObs.UltimaAlteracao = Now.ToString("yyyyMMdd") + Now.ToString("HH") + ":" + Now.ToString("mm")
                                        ClsObs.TipoObs = "E"
                                        ClsObs.Obs = ItemOrigem.Observacoes
                                        ClsObs.CodObs = idSeqObs
                                        ' For an existing observation, only the text and timestamp
                                        ' are copied onto the stored record, so its other columns
                                        ' are kept. A failed lookup or update here does not stop
                                        ' the item itself from being saved.
                                        If idSeqObs > 0 Then
                                            'atualiza o registro já existente
                                            'e busca o registro original
                                            ClsObs.CodObs = idSeqObs

                                            Dim clsObsOriginal As New ClasseORMObsGeral
                                            If DaoCotacao.GetObsGeralByCod(clsObsOriginal, idSeqObs) Then
                                                clsObsOriginal.Obs = ClsObs.Obs
                                                clsObsOriginal.UltimaAlteracao = ClsObs.UltimaAlteracao
                                                DaoCotacao.DbUpdateObsGeral(clsObsOriginal)
                                            End If
                                        Else
                                            ' A new observation takes a fresh code from the DAO. A
                                            ' failure aborts the whole batch, and items already
                                            ' saved earlier in the loop stay saved.
                                            Dim novoCod As Integer = DaoCotacao.GetNewCodObsGeral()
                                            If novoCod > 0 Then
                                                ClsObs.CodObs = novoCod
                                                If Not DaoCotacao.DbInsertObsGeral(ClsObs) Then
                                                    LastEventDescription = DaoCotacao.LastErrorDescription
                                                    ' The error flag follows the DAO's LastError, and
                                                    ' the message has no "erro;" prefix.
                                                    LastEventHadError = DaoCotacao.LastError > 0
                                                    msgErro = LastEventDescription
                                                    DaoCotacao.FechaConexoes()
                                                    Return False
                                                Else
                                                    idSeqObs = novoCod
                                                End If
                                            Else
                                                LastEventDescription = DaoCotacao.LastErrorDescription
                                                LastEventHadError = True
                                                DaoCotacao.FechaConexoes()
                                                Return False
                                            End If
                                        End If

                                    End If
                                    '==================================================================
                                    With ClsDestino
                                        .QtdOfertada = qtd
                                        .VlPorUnidade = VL
                                        .Acrescimo = acresc
                                        .Frete = frete
                                        .Desconto = desconto
                                        .Prazo = prazo
                                        .ValorFinal = vlFinal
                                        ' Links the item to the existing observation code or the
                                        ' one just inserted.
                                        .CodObsGeral = idSeqObs
                                    End With
                                    ' atualizados is ByRef and only incremented, never reset, so
                                    ' the caller must start it at zero.
                                    If DaoCotacao.DbUpdateCotacaoItem(ClsDestino) Then
                                        atualizados += 1
                                    End If
                                    '----------------------------------------------------------------------
                                End If

                            End If
                        Next
                        DaoCotacao.FechaConexoes()
                        Return True
                    End If

                Catch ex As Exception
                    LastEventDescription = ex.ToString()
                    LastEventHadError = True
                    DaoCotacao.FechaConexoes()
                    Return False

                End Try

            End If
            ' This is reached when the list is empty or the connections could not be opened.
            DaoCotacao.FechaConexoes()
            Return False
        End Function

        ''' <summary>
        ''' The integer is put into the SQL text directly. The method returns the first matching row
        ''' as a header, or Nothing.
        ''' </summary>
        Public Shared Function getCotacaoHeaderByIDSeq(ByVal IdSeq As Integer) As ClasseORMCotacao
            Dim strSql As String = "select * from COTACAO where IDSEQ=@IDSEQ"
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql.Replace("@IDSEQ", CStr(IdSeq)))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return New ClasseORMCotacao(dt.Rows(0))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Braces are stripped and then restored by the template, so both "{abc}" and "abc" search
        ''' for '{abc}'. Single quotes are doubled so the literal stays closed.
        ''' </summary>
        Public Shared Function getCotacaoItemByGUID(ByVal Guid As String) As ClasseORMCotacaoItens
            Dim strSql As String = "select * from COTACAOITENS where GUID='{@_guid}'"
            Guid = Guid.Replace("{", "")
            Guid = Guid.Replace("}", "")
            Guid = Guid.Replace("'", "''")
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql.Replace("@_guid", Guid))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return New ClasseORMCotacaoItens(dt.Rows(0))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the quote has no items.
        ''' </summary>
        Public Shared Function getCotacaoItensByIDCotacao(ByVal IDSeqCotacao As Integer) As List(Of ClasseORMCotacaoItens)
            Dim strSql As String = "select * from COTACAOITENS where CODCOTACAO=@IDSeqCotacao"
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql.Replace("@IDSeqCotacao", IDSeqCotacao.ToString()))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim cls As New ClasseORMCotacaoItens

                Return cls.ConverteDataTableToList(dt)
            End If
            Return Nothing
        End Function

        Public Shared Function getMdlCotacaoItensByIDCotacaoFornecedor(ByVal IDSeqCotacao As Integer, ByVal CodFornecedor As Integer) As List(Of mdlCotacaoItem)
            ' The left outer join keeps items that have no observation, with obs empty for them.
            Dim strSql As String = "select COTACAOITENS.*, OBSGERAL.obs from cotacaoitens left outer join obsgeral on cotacaoitens.codobsgeral=obsgeral.CodObs where COTACAOITENS.CODCOTACAO=@_IDSeqCot and COTACAOITENS.CODFORNECEDOR=@_IDFornec"
            strSql = strSql.Replace("@_IDSeqCot", IDSeqCotacao.ToString())
            strSql = strSql.Replace("@_IDFornec", CodFornecedor.ToString())
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim dao As New dalCotacao(DiretorioDadosPublico)
                Dim lista As New List(Of mdlCotacaoItem)

                Dim cls As New mdlCotacaoItem
                lista = cls.ConverteDataTableToList(dt)

                Return lista
            End If
            Return Nothing

        End Function

        ''' <summary>
        ''' Runs one query per code. An empty list returns an empty dictionary without querying.
        ''' </summary>
        Private Shared Function getDicMateriais(ByVal listaCodigos As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim ObjRetorno As New Dictionary(Of Integer, String)
            If listaCodigos.Count > 0 Then
                Dim strSql As String = "select CODMATERIAL, PRODUTOESTOQUE from ESTOQUE where CODMATERIAL=@CODMATERIAL@"
                For Each codigo As Integer In listaCodigos
                    Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql.Replace("@CODMATERIAL@", codigo.ToString()))
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Try
                            For Each dr As DataRow In dt.Rows
                                Dim tmp As Integer = 0

                                ' Rows whose code is not numeric are skipped, and the first name
                                ' seen for a code wins.
                                If Integer.TryParse(dr("CODMATERIAL"), tmp) Then
                                    If Not ObjRetorno.ContainsKey(tmp) Then
                                        ObjRetorno.Add(tmp, dr("PRODUTOESTOQUE").ToString().Trim())
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            ' Only the message of the original exception is passed on, not its
                            ' type or stack trace.
                            Throw New Exception(ex.Message)
                        End Try
                    End If
                Next
            End If
            Return ObjRetorno

        End Function

        ''' <summary>
        ''' Despite the parameter name, the filter is on CODFORNECEDOR. The method returns the first
        ''' row or Nothing.
        ''' </summary>
        Public Shared Function getFornecedorByIDSeq(ByVal idseq As Integer) As ClasseORMFornecedores
            Dim strSql As String = "select * from Fornecedores where CODFORNECEDOR=@idseq"
            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(strSql.Replace("@idseq", CStr(idseq)))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return New ClasseORMFornecedores(dt.Rows(0))
            End If
            Return Nothing
        End Function


#End Region


#Region "ControleGeneric"
        ''' <summary>
        ''' Both are reset at the start of every task, and no branch shown here sets them
        ''' afterwards.
        ''' </summary>
        Public Shared MsgParaDiario As String
        Public Shared AnotarDiario As Boolean

        'Faz a execução da tarefa e traz o resultado, 
        'pode retornar uma estrutura simples, delimitada por ; ou enviar um json com qualquer objeto de qualquer complexidade
        Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
            LastEventDescription = String.Empty  'sempre limpa a ultima descrição
            LastEventHadError = False
            MsgParaDiario = String.Empty
            AnotarDiario = False
            Dim msgErro As String = ""
            Try
                Select Case Tarefa.Comando

                    Case "COTACAO_GET_BY_GUID"
                        ' Only the first ";" field is used, as the item GUID.
                        VetParametros = Tarefa.Parametros.Split(";")
                        Dim vGuid As String = VetParametros(0) 'Guid da cotação*
                        msgErro = ""
                        Dim cotacao As New mdlCotacaoFornecedor
                        cotacao = getMdlCotacaoUmFornecedor(vGuid, msgErro)
                        If Not cotacao Is Nothing Then
                            Dim tmpStr As String = Newtonsoft.Json.JsonConvert.SerializeObject(cotacao)
                            Return System.Text.Encoding.UTF8.GetBytes(tmpStr)
                        ElseIf msgErro.Length > 0 Then
                            LastEventHadError = True
                            LastEventDescription = msgErro
                            Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                        Else
                            msgErro = "erro;não foi possivel obter os dados desta cotação"
                            LastEventHadError = True
                            LastEventDescription = msgErro
                            Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                        End If

                    Case "COTACAO_UPDATE_OFERTAS"
                        msgErro = ""
                        Dim atualizados As Integer = 0
                        Dim NaoAtualizados As Integer = 0
                        Try
                            Dim ExteriorList As New List(Of mdlCotacaoItem)
                            ' For this command, Parametros is a JSON array of items, not
                            ' ";"-separated text.
                            ExteriorList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of mdlCotacaoItem))(Tarefa.Parametros)

                            If Not ExteriorList Is Nothing AndAlso ExteriorList.Count >= 1 Then
                                atualizados = 0
                                ' Success requires every offered item to be saved. For example,
                                ' with 5 items, 3 of them offered, and 2 saved, NaoAtualizados is
                                ' 1 and the partial error is returned. If none is offered, the
                                ' atualizados > 0 test fails and the generic error text applies.
                                Dim Ofertados As Integer = ExteriorList.FindAll(Function(i) i.QtdOfertada > 0).Count

                                If UpdateItensCotacaoFromWeb(ExteriorList, atualizados, msgErro) AndAlso atualizados > 0 AndAlso atualizados = Ofertados Then
                                    msgErro = "sucesso;Oferta feita com sucesso"
                                    Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                                Else
                                    NaoAtualizados = Ofertados - atualizados
                                    If NaoAtualizados > 0 Then
                                        msgErro = "erro;Nem todos os produtos foram ser atualizados"
                                    End If

                                    ' msgErro may already hold the observation-insert error from
                                    ' UpdateItensCotacaoFromWeb. In that case it is kept.
                                    If msgErro.Length <= 0 Then
                                        msgErro = "erro;Não foi possível registrar sua oferta no momento"
                                    End If

                                    LastEventDescription = msgErro
                                    LastEventHadError = True
                                    Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                                End If

                            End If

                        Catch ex As Exception
                            msgErro = "erro;" + ex.ToString() + ""
                            LastEventHadError = True
                            LastEventDescription = msgErro
                            Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                        End Try

                    Case "UPDATE_DADOS_FORNECEDOR"
                        msgErro = ""

                        Dim okUpdate As Boolean
                        Try
                            ' The success text from UpdateDadosFornecedor is returned unchanged.
                            okUpdate = cmdEstoque.UpdateDadosFornecedor(Tarefa.Parametros, msgErro)
                            If okUpdate Then
                                Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                            Else
                                If msgErro.Length > 0 Then
                                    LastEventHadError = True
                                    LastEventDescription = msgErro
                                    Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                                Else
                                    ' This covers failures that left msgErro empty, such as an
                                    ' exception caught inside UpdateDadosFornecedor.
                                    msgErro = "erro;não foi possivel obter os dados desta cotação"
                                    LastEventHadError = True
                                    LastEventDescription = msgErro
                                    Return System.Text.Encoding.UTF8.GetBytes(msgErro)
                                End If
                            End If

                        Catch ex As Exception
                            msgErro = "erro;" + ex.ToString() + ""
                            LastEventHadError = True
                            LastEventDescription = msgErro
                        End Try

                        ' This is reached only after the Catch above, returning its "erro;" text.
                        Return System.Text.Encoding.UTF8.GetBytes(msgErro)

                    ' Unknown commands fall through to Return Nothing, with LastEventHadError
                    ' still False.
                    Case Else

                End Select


            Catch ex As Exception
                ' The full exception text is returned without the "erro;" prefix that the other
                ' replies use.
                LastEventDescription = ex.ToString()
                LastEventHadError = True
                Return System.Text.Encoding.UTF8.GetBytes(ex.ToString())

            End Try

            Return Nothing
        End Function


#End Region

    End Class


End Namespace
