Imports PribeVio
Imports ZenleTro
Imports System.IO
Imports System.Net.WebRequestMethods
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Web
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Utils
Imports Newtonsoft.Json.Linq
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.CALROLIA.Model

Namespace cmdHandlers
''' <summary>
''' Handles the WhatsApp Cloud API integration for agendas. ExecutaTarefaDorreVex dispatches service
''' commands that store or read per-account credentials and INI flags. The credentials are kept as
''' JSON in DadosPaciente records with TIPO 5 and ATRIBUTO INTEGRACAO_META. The queue methods turn
''' ListaEnvioMensagens rows into Graph API posts. The webhook handlers use RoutesWHK to map
''' delivery failures and button replies back to rows and appointments. Table handles and
''' credentials are shared fields, so AbrirConexao and ObterDadosMeta have to run before the methods
''' that read them.
''' </summary>
Public Class cmdMetaOficial

    ''' <summary>
    ''' Base folder taken from Principal when the class is first used. agendas.INI lives under
    ''' DiretorioDadosPublico, while Doctors.INI and its METAOFICIAL section live directly under
    ''' this folder.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"
    ''' <summary>
    ''' The five table handles are shared by every instance and created lazily by AbrirConexao.
    ''' WithEvents lets the CreateNewObject handlers below supply the ORM type that each table
    ''' fills.
    ''' </summary>
    Public Shared WithEvents dbDadosPaci As ClasseDataAccess
    Public Shared WithEvents dbLstMsg As ClasseDataAccess
    Private Shared WithEvents dbVTable As ClasseDataAccess
    Private Shared WithEvents dbVTablefd As ClasseDataAccess
    Private Shared WithEvents dbRoutesWHK As ClasseDataAccess
    ''' <summary>
    ''' IdSeq of the virtual table named TEMPLATESMETA, found by AbrirConexao when dbVTable is
    ''' opened. ObterComponentsTemplate and ObterTextoTemplate return empty text while it is zero or
    ''' negative.
    ''' </summary>
    Private Shared cCODIGO_TABELA_META As Integer

    ''' <summary>
    ''' Relative path template whose brace tokens getUrlCompletaConfirmacaoAgendamento replaces. For
    ''' example, agenda AGENDA1, appointment 57, phone '11 98765 4321' and Excluir=False give
    ''' AgConfirma/&lt;NS digits&gt;/AGENDA1/57-&lt;check digits&gt;/11987654321/exc=n.
    ''' </summary>
    Private UrlConfirmacaoAgendamentoPadrao As String = "AgConfirma/{NS}/{AGENDA}/{CODAGENDAMENTO}/{FONE}/{EXC}"
    Private UrlAreaPaciente As String = "{NS}/{PARAMS}"
    Private UrlImpressos As String = "?NS=@NS&id=@IDIMPRESSO&op=@OPERACAO"

    ''' <summary>
    ''' Shared outcome of the last command-style call. ExecutaTarefaDorreVex, getDadosAPIMeta and
    ''' SetDadosVencidosMeta reset these fields. The handlers set codes such as 600, 601, 602, 603,
    ''' 605, 502 and 8000. ObterDadosMeta reads them right after getDadosAPIMeta to decide whether
    ''' the lookup failed.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean

    ''' <summary>
    ''' Per-instance error state written by the template lookups and by getWPPSByStatus. The
    ''' template lookups also put 1000 into the shared LastErrorCode.
    ''' </summary>
    Public LastError As Integer
    Public LastErrorDescription As String

    ''' <summary>
    ''' Cache of the doctor list taken from the memory tables. VerificaListaMedicos fills it while
    ''' it is Nothing or empty; once it has rows it is reused rather than reloaded.
    ''' </summary>
    Public Shared dtGeralMedicos As DataTable
        ''' <summary>
        ''' Btrieve command on the main connection, handed to dalAgendaMedica and to
        ''' cmdAgendaMedica.getObjByCodAgendamento for appointment reads and updates.
        ''' </summary>
        Private cmd As New BtrvCommand("", Principal.Cn)

        ''' <summary>
        ''' Macro resolver shared by the send paths. AbrirConexao creates it and FinalizaConexao
        ''' sets it to Nothing, so macro substitution needs AbrirConexao to have run since the last
        ''' FinalizaConexao.
        ''' </summary>
        Private Shared utilMacros As utilMacros
        ''' <summary>
        ''' Default area code that TratarTelefone puts in front of 8- and 9-digit numbers. It is
        ''' shared but assigned only in the constructor, so a shared caller sees it only after an
        ''' instance has been created.
        ''' </summary>
        Private Shared dddPadrao As String
        ''' <summary>
        ''' Must stay above NomeFantasiaSMS. Instance field initializers run top to bottom, so this
        ''' path is already set when getNomeFantasiaWPP reads it.
        ''' </summary>
        Private DoctorsINI As String = Principal.DiretorioSistema + "\doctors.ini"
        Private NomeFantasiaSMS As String = getNomeFantasiaWPP()

        'Configuração para API META
        Private Shared BUSINESS_TOKEN As String
        ''' <summary>
        ''' Credentials of the account that ObterDadosMeta loaded last.
        ''' FazRequisicaoEnvioMensagemMeta and the Enviar methods read these shared values directly,
        ''' so the matching ObterDadosMeta call must come first. With one class-wide set, the
        ''' account loaded last is the one used.
        ''' </summary>
        Private Shared PHONE_ID As String
        Private Shared WABA_ID As String
        Private Shared CODE As String
        ''' <summary>
        ''' Filled from the stored key 'consetimento', spelled that way in the JSON, through CBool.
        ''' </summary>
        Private Shared CONSENTIMENTO As Boolean

        ''' <summary>
        ''' Account whose credentials the shared fields currently hold; ObterDadosMeta compares it
        ''' with the requested user before reloading.
        ''' </summary>
        Private Shared usuarioMetaAnterior As String
        ''' <summary>
        ''' Created on first need in ProcessaWPPConfirmacaoAgendamento_Meta, using cmd.
        ''' </summary>
        Private dbAgendaMedica As dalAgendaMedica

    ''' <summary>
    ''' Besides the field initializers, which read the INI for NomeFantasiaSMS, the constructor only
    ''' loads the shared dddPadrao.
    ''' </summary>
    Public Sub New()
        dddPadrao = utilGenerics.getDDDPadrao
    End Sub

    ''' <summary>
    ''' Factory for the data access layer: a handle raises CreateNewObject when it needs a record
    ''' object, and these handlers return the ORM class that matches the table that handle opened.
    ''' </summary>
    Private Shared Sub dbDadosPaci_CreateNewObject(ByRef Obj As Object) Handles dbDadosPaci.CreateNewObject
        Obj = New ClasseORMDadosPaciente
    End Sub
    Private Shared Sub dbLstMsg_CreateNewObject(ByRef Obj As Object) Handles dbLstMsg.CreateNewObject
        Obj = New ClasseORMListaEnvioMensagens
    End Sub
    Private Shared Sub dbVTable_CreateNewObject(ByRef Obj As Object) Handles dbVTable.CreateNewObject
        Obj = New ClasseORMVirtualTable
    End Sub

    Private Shared Sub dbVTablefd_CreateNewObject(ByRef Obj As Object) Handles dbVTablefd.CreateNewObject
        Obj = New ClasseORMVirtualTableField
    End Sub

    Private Shared Sub dbRoutesWHK_CreateNewObject(ByRef Obj As Object) Handles dbRoutesWHK.CreateNewObject
        Obj = New ClasseORMRoutesWHK
    End Sub

    ''' <summary>
    ''' Opens each shared table handle that is missing or closed. It returns False with ErrorMsg at
    ''' the first failure, leaving the later tables unopened. ClasseDataAccess.DataBasePath is a
    ''' shared setting that Init reads, so it is assigned before each Init. Once the tables are
    ''' open, repeated calls do little work, which is why many methods start with this call.
    ''' </summary>
    Private Shared Function AbrirConexao(Optional ByRef ErrorMsg As String = "") As Boolean
        Try

            ' Re-creates the handle when it exists but has no Table behind it.
            If dbDadosPaci Is Nothing OrElse dbDadosPaci.Table Is Nothing Then
                dbDadosPaci = New ClasseDataAccess
                ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                If dbDadosPaci.Init(TabelasDoctors.enumTabelasDoctors.eDadosPacientes) = False Then
                    ErrorMsg = "Erro ao abrir tabela Dados Paciente: " & dbDadosPaci.LastError.ToString & " - " & dbDadosPaci.LastErrorDescription
                    Return False
                Else
                    ' Init can leave the table closed, so it is opened explicitly before use.
                    If dbDadosPaci.Table Is Nothing OrElse dbDadosPaci.Table.IsOpen = False Then
                        dbDadosPaci.Table.Open()
                    End If
                    ' Keeps record positions on the ORM objects; the error-9 update retries copy
                    ' that Position onto a stale object.
                    dbDadosPaci.AlwaysGetBtrievePosition = True
                End If
            End If

            ' This handle is created only while it is Nothing; the IsOpen test inside runs on the
            ' freshly created handle.
            If dbLstMsg Is Nothing Then
                dbLstMsg = New ClasseDataAccess
                If (Not dbLstMsg Is Nothing) Then
                    If dbLstMsg.Table Is Nothing OrElse dbLstMsg.Table.IsOpen = False Then
                        ClasseDataAccess.DataBasePath = Principal.DiretorioSistema & "\DADOS"
                        If dbLstMsg.Init(TabelasDoctors.enumTabelasDoctors.eListaEnvioMensagens) = False Then
                            ErrorMsg = "Erro ao abrir tabela lista mensagem: " & dbLstMsg.LastError.ToString & " - " & dbLstMsg.LastErrorDescription
                            Return False
                        End If
                    End If
                End If
            End If

            ' Reopening this table also re-reads the TEMPLATESMETA row, which refreshes
            ' cCODIGO_TABELA_META.
            If dbVTable Is Nothing OrElse dbVTable.Table.IsOpen = False Then
                dbVTable = New ClasseDataAccess
                ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                If dbVTable.Init(TabelasDoctors.enumTabelasDoctors.eVirtualTable) = False Then
                    ErrorMsg = "Erro ao abrir tabela virtual table: " & dbVTable.LastError.ToString & " - " & dbVTable.LastErrorDescription
                    Return False
                Else
                    dbVTable.AlwaysGetBtrievePosition = True
                    Dim vtb As New ClasseORMVirtualTable

                    ' Looks up the virtual table named TEMPLATESMETA; its IdSeq is the
                    ' IDTABELAVIRTUAL that filters template fields. vtb is created before the
                    ' call, so the assignment below runs whether or not a row was read.
                    dbVTable.GetByFilter(vtb, True, 0, "*", "TABELA='TEMPLATESMETA'", "", -1)
                    If vtb IsNot Nothing Then
                        cCODIGO_TABELA_META = vtb.IdSeq
                    End If

                End If
            End If

            ' Holds the per-record fields of the stored templates, such as COMPONENTS and MODELO.
            If dbVTablefd Is Nothing OrElse dbVTablefd.Table.IsOpen = False Then
                dbVTablefd = New ClasseDataAccess
                ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                If dbVTablefd.Init(TabelasDoctors.enumTabelasDoctors.eVirtualTableField) = False Then
                    ErrorMsg = "Erro ao abrir tabela virtual table field: " & dbVTablefd.LastError.ToString & " - " & dbVTablefd.LastErrorDescription
                    Return False
                Else
                    dbVTablefd.AlwaysGetBtrievePosition = True
                End If
            End If

            ' RoutesWHK links a sent message id (WAMID) to its queue row and appointment, so
            ' webhook callbacks can be traced back.
            If dbRoutesWHK Is Nothing OrElse dbRoutesWHK.Table.IsOpen = False Then
                dbRoutesWHK = New ClasseDataAccess
                ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                If dbRoutesWHK.Init(TabelasDoctors.enumTabelasDoctors.eRoutesWHK) = False Then
                    ErrorMsg = "Erro ao abrir tabela RoutesWHK: " & dbRoutesWHK.LastError.ToString & " - " & dbRoutesWHK.LastErrorDescription
                    Return False
                Else
                    dbRoutesWHK.AlwaysGetBtrievePosition = True
                End If
            End If

            ' The macro helper is set up together with the tables because it has tables of its
            ' own, which FinalizaConexao closes through FinalizaTabelas.
            If utilMacros Is Nothing Then
                utilMacros = New utilMacros
            End If

        Catch ex As Exception
            ' Any exception becomes a False result carrying its message, so callers only need to
            ' test the return value.
            ErrorMsg = "Exception: " & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted filter literal by doubling quotes: D'AVILA becomes
    ''' D''AVILA, and Nothing becomes empty text.
    ''' </summary>
    Private Shared Function LiteralFiltro(valor As String) As String
        If valor Is Nothing Then Return ""
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Closes the open tables but keeps the handle objects. utilMacros is dropped so that the next
    ''' AbrirConexao builds a fresh one.
    ''' </summary>
    Private Shared Sub FinalizaConexao()
        If (Not dbDadosPaci Is Nothing) Then
            If (Not dbDadosPaci.Table Is Nothing) Then
                If (dbDadosPaci.Table.IsOpen) Then
                    dbDadosPaci.Table.Close()
                End If
            End If
        End If
        If (Not dbLstMsg Is Nothing) Then
            If (Not dbLstMsg.Table Is Nothing) Then
                If (dbLstMsg.Table.IsOpen) Then
                    dbLstMsg.Table.Close()
                End If
            End If
        End If

        If (Not dbVTable Is Nothing) Then
            If (Not dbVTable.Table Is Nothing) Then
                If (dbVTable.Table.IsOpen) Then
                    dbVTable.Table.Close()
                End If
            End If
        End If

        If (Not dbVTablefd Is Nothing) Then
            If (Not dbVTablefd.Table Is Nothing) Then
                If (dbVTablefd.Table.IsOpen) Then
                    dbVTablefd.Table.Close()
                End If
            End If
        End If

        If (Not dbRoutesWHK Is Nothing) Then
            If (Not dbRoutesWHK.Table Is Nothing) Then
                If (dbRoutesWHK.Table.IsOpen) Then
                    dbRoutesWHK.Table.Close()
                End If
            End If
        End If

        ' A failure here is logged and swallowed so the shutdown continues. utilMacros stays set
        ' when FinalizaTabelas throws, because the assignment to Nothing is skipped.
        If utilMacros IsNot Nothing Then
                Try
                    utilMacros.FinalizaTabelas()
                    utilMacros = Nothing
                Catch ex As Exception
                    utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps.vb", "FecharTabelas - utilMacros", "C02", "Erro ao fechar tabelas utilMacros", 0, ex.Message, "")
                End Try
        End If

    End Sub

#Region "Handler para executar as tarefas no método ExecutaTarefaDorreVex"

    ''' <summary>
    ''' Entry point for service tasks. Tarefa.Parametros is split on ';' and passed to the handler
    ''' chosen by Tarefa.Comando, and replies come back as UTF-8 bytes. An unknown command leaves
    ''' the Select and returns Nothing, as the two webhook commands do; their effect shows only in
    ''' the tables. Because of the split, one value (JSON included) cannot contain ';' without
    ''' spilling into the following elements.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        ' Resetting the shared status first means that a caller reading it after this call sees
        ' only this command's outcome.
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        ' Starts as a quote so the exception text has a command value even if Comando could not be
        ' read.
        Dim Comando As String = "'"


        Dim Parametros() As String = Tarefa.Parametros.Split(";")

        Try


            Comando = Tarefa.Comando
            Select Case Comando
                Case "CADASTRO_DADOS_API_META"
                    Return cadastraDadosAPIMeta(Parametros)
                ' The dictionary holds the stored credentials plus the two INI keys added by
                ' getDadosAPIMeta and goes back as JSON text. A missing or expired record gives
                ' Nothing.
                Case "GET_DADOS_API_META"
                    Dim dicDadosMeta As Dictionary(Of String, Object) = getDadosAPIMeta(Parametros)
                    If dicDadosMeta IsNot Nothing Then
                        Dim txtDadosMeta As String = Newtonsoft.Json.JsonConvert.SerializeObject(dicDadosMeta)
                        Return Text.Encoding.UTF8.GetBytes(txtDadosMeta)
                    End If
                    Return Nothing
                Case "SET_TEMPLATE_META"
                    Return setTemplateMeta(Parametros)
                ' Delivery-status webhook: marks failed sends in ListaEnvioMensagens or re-queues
                ' them with another phone.
                Case "WHK_META_MENSAGEM_AUTOMATICA"
                    Atualiza_StatusMsg_Whk(Parametros)
                    Return Nothing
                ' Button-reply webhook: confirms or cancels the appointment tied to the message.
                Case "WHK_META_ATUALIZA_STATUS_AGENDAMENTO"
                    Atualiza_Agendamento_ReplyButton(Parametros)
                    Return Nothing
            End Select

        Catch ex As Exception
            ' Code 8000 flags an unexpected exception. Its reply starts with 'erro;', in the same
            ' shape as the handlers' 'ERRO;' replies.
            LastEventHadError = True
            LastEventDescription = "erro; Exception no comando " & Comando & ". " & ex.Message()
            LastErrorCode = 8000
            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try
    End Function

    ''' <summary>
    ''' Saves the Meta credentials JSON for one agenda user; params are usuario;codigo;json. The
    ''' record is keyed by the upper-cased USUARIO with TIPO 5 and ATRIBUTO INTEGRACAO_META. It is
    ''' updated in place when found, inserted otherwise, and set to Status 1, which marks it active.
    ''' The reply is 'SUCESSO' or 'ERRO;...' as UTF-8. A database open failure instead returns
    ''' Nothing with code 502.
    ''' </summary>
    Public Shared Function cadastraDadosAPIMeta(ByVal params() As String) As Byte()
        ' Fewer than three elements returns Nothing without touching the shared status fields.
        If params Is Nothing OrElse params.Length < 3 Then
            Return Nothing
        End If
        Dim usuario As String = ""
            Dim CodUsuario As String = ""
            Dim codPaciente As Integer = 0
            Dim dadosCadastro As String = ""

            usuario = params(0)
            CodUsuario = params(1)
            dadosCadastro = params(2)

        If usuario Is Nothing OrElse usuario = "" Then
                LastEventHadError = True
                LastErrorCode = 600
                LastEventDescription = "Erro USUARIO NÃO INFORMADO."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;USUARIO NÃO INFORMADO.")
            End If

            If CodUsuario Is Nothing OrElse CodUsuario = "" Then
                LastEventHadError = True
                LastErrorCode = 600
                LastEventDescription = "Erro USUARIO NÃO INFORMADO."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;CODIGO DO USUARIO NÃO INFORMADO.")
            End If

            If dadosCadastro Is Nothing OrElse dadosCadastro = "" Then
                LastEventHadError = True
                LastErrorCode = 601
                LastEventDescription = "Erro DADOS NÃO INFORMADOS."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;DADOS NÃO INFORMADOS.")
            End If

            ' The code doubles as the record's CodPaciente. 0 passes this check and later selects
            ' the shared METAOFICIAL section instead of the agenda's own.
            If Integer.TryParse(CodUsuario, codPaciente) = False Then
                LastEventHadError = True
                LastErrorCode = 602
                LastEventDescription = "Erro ao converter codigo de usuario."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;Erro ao converter codigo de usuario.")
            End If

            Dim MsgRetorno As String = ""
            ' A database failure returns Nothing instead of an 'ERRO;' reply, so the caller
            ' receives no text for it.
            If AbrirConexao(MsgRetorno) = False Then
                LastEventHadError = True
                LastErrorCode = 502
                LastEventDescription = "Erro ao inicializar banco de dados"
                Return Nothing
            End If

            Dim objDadosPaci As New ClasseORMDadosPaciente

            ' Only the first matching record is used. On a match the date, time, status and JSON
            ' are overwritten, while CodPaciente and Info keep their stored values.
            If dbDadosPaci.GetByFilter(objDadosPaci, True, 0, "*", "TIPO=5 AND ATRIBUTO='INTEGRACAO_META'", "USUARIO='" & LiteralFiltro(usuario.ToUpper) & "'", -1) Then
                ' Dates are stored as yyyyMMdd and times as HH:mm, the same text formats the queue
                ' rows use.
                objDadosPaci.Data = Now.ToString("yyyyMMdd")
                objDadosPaci.Hora = Now.ToString("HH:mm")
                objDadosPaci.Status = 1
                objDadosPaci.Valor = dadosCadastro

                If dbDadosPaci.Update(objDadosPaci) = False Then
                    LastEventHadError = True
                    LastErrorCode = 603
                    LastEventDescription = "Erro ao atualizar dados"
                    Return System.Text.Encoding.UTF8.GetBytes("ERRO;PROBLEMA AO ATUALIZAR DADOS")
                End If

            Else
                objDadosPaci = New ClasseORMDadosPaciente
                objDadosPaci.CodDadoPaciente = 0
                objDadosPaci.CodPaciente = codPaciente
                objDadosPaci.Tipo = 5
                objDadosPaci.Usuario = usuario.ToUpper
                objDadosPaci.Data = Now.ToString("yyyyMMdd")
                objDadosPaci.Hora = Now.ToString("HH:mm")
                objDadosPaci.Status = 1
                objDadosPaci.Info = "Integração Meta"
                objDadosPaci.Atributo = "INTEGRACAO_META"

                objDadosPaci.Valor = dadosCadastro

                If dbDadosPaci.Insert(objDadosPaci) = False Then
                    LastEventHadError = True
                    LastErrorCode = 603
                    LastEventDescription = "Erro ao inserir dados"
                    Return System.Text.Encoding.UTF8.GetBytes("ERRO;PROBLEMA AO INSERIR DADOS")
                End If

            End If

            'Inserir o flag nas configurações como a agenda que usa o meta
            If codPaciente <> 0 AndAlso usuario.ToUpper <> "COMUMUSR" Then
                ' An agenda-specific account (non-zero code and not COMUMUSR) gets flags in its
                ' own agendas.INI section. COMUMUSR or code 0 writes the METAOFICIAL section of
                ' Doctors.INI. Example: 'AGENDA1;15;{...}' writes USA_META=1 under [AGENDA1].
                ' DATA_CONFIGURACAO_META is also the date from which RevalidarBusinessToken counts
                ' its 50 days.
                UIni.INIWrite(DiretorioDadosPublico + "\agendas.INI", usuario.ToUpper, "DATA_CONFIGURACAO_META", Now.ToString("dd/MM/yyyy"))
                UIni.INIWrite(DiretorioDadosPublico + "\agendas.INI", usuario.ToUpper, "USA_META", "1")
                UIni.INIWrite(DiretorioDadosPublico + "\agendas.INI", usuario.ToUpper, "META_CONECTADA", "1")
            Else
                'Inserir o flag nas configurações como a agenda que usa o meta
                UIni.INIWrite(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "DATA_CONFIGURACAO_META", Now.ToString("dd/MM/yyyy"))
                UIni.INIWrite(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "USA_META", "1")
            UIni.INIWrite(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "META_CONECTADA", "1")
        End If

        Return System.Text.Encoding.UTF8.GetBytes("SUCESSO")

    End Function

    ''' <summary>
    ''' Replaces only the JSON (Valor) of the first INTEGRACAO_META record for usuario, leaving
    ''' Status and dates as they were. Returns False for empty input, no record or a failed update.
    ''' RevalidarBusinessToken uses it to store a renewed token.
    ''' </summary>
    Public Shared Function atualizarDadosAPIMeta(ByVal usuario As String, ByVal dadosMeta As String) As Boolean

        ' In Visual Basic, Nothing and "" compare as equal strings, so either input returns False
        ' here.
        If usuario = "" OrElse dadosMeta = "" Then
            Return False
        End If

        Dim MsgRetorno As String = ""
        If AbrirConexao(MsgRetorno) = False Then
            LastEventHadError = True
            LastErrorCode = 502
            LastEventDescription = "Erro ao inicializar banco de dados"
            Return False
        End If

        Dim collDadosPaci As New Collection
        If dbDadosPaci.GetByFilter(collDadosPaci, True, 0, "*", "TIPO=5 AND ATRIBUTO='INTEGRACAO_META'", "USUARIO='" & LiteralFiltro(usuario.ToUpper) & "'", -1) Then
            If collDadosPaci.Count < 1 Then
                Return False
            End If

            Dim objRegistro As New ClasseORMDadosPaciente()
            objRegistro = DirectCast(collDadosPaci(1), ClasseORMDadosPaciente)
            If objRegistro IsNot Nothing Then
                objRegistro.Valor = dadosMeta
                If dbDadosPaci.Update(objRegistro) Then
                    Return True
                End If

            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads the stored credentials for params(0) and returns them as a dictionary deserialized
    ''' from the record's JSON. It adds NOME_TEMPLATE_ENVIO_AUTOMATICO_META and USA_META, read from
    ''' the account's INI section. Only Status 1 yields data; Status 2 sets code 602. Any other
    ''' status, or no record, returns Nothing with the error fields left clear. ObterDadosMeta and
    ''' RevalidarBusinessToken use both the result and the shared status it sets.
    ''' </summary>
    Public Shared Function getDadosAPIMeta(ByVal params() As String) As Dictionary(Of String, Object)
        If params Is Nothing OrElse params.Length < 2 Then
            Return Nothing
        End If
        Dim usuario As String = ""
        Dim codUsuario As String = ""
        usuario = params(0)
        codUsuario = params(1)

        LastEventHadError = False
        LastErrorCode = 0
        LastEventDescription = ""
        If Not usuario Is Nothing AndAlso usuario = "" Then
            LastEventHadError = True
            LastErrorCode = 600
            LastEventDescription = "Erro USUARIO NÃO INFORMADO."
            Return Nothing
        End If

        ' codUsuario is only checked for emptiness; the record lookup filters on the user name
        ' alone.
        If Not codUsuario Is Nothing AndAlso codUsuario = "" Then
            LastEventHadError = True
            LastErrorCode = 601
            LastEventDescription = "Erro codUsuario NÃO INFORMADOS."
            Return Nothing
        End If

        Dim MsgRetorno As String = ""
        If AbrirConexao(MsgRetorno) = False Then
            LastEventHadError = True
            LastErrorCode = 502
            LastEventDescription = "Erro ao inicializar banco de dados para MetaOfial -> getDadosAPIMeta ->" & MsgRetorno
            Return Nothing
        End If

        Dim collDadosPaci As New Collection
        Dim filtroBKP1 As String = "TIPO=5 AND ATRIBUTO='INTEGRACAO_META'"
        Dim filtroBKP2 As String = "USUARIO='" & LiteralFiltro(usuario.ToUpper) & "'"

        If dbDadosPaci.GetByFilter(collDadosPaci, True, 0, "*", "TIPO=5 AND ATRIBUTO='INTEGRACAO_META'", "USUARIO='" & LiteralFiltro(usuario.ToUpper) & "'", -1) Then
            If collDadosPaci.Count < 1 Then
                Return Nothing
            End If

            Dim objRegistro As New ClasseORMDadosPaciente()
            objRegistro = DirectCast(collDadosPaci(1), ClasseORMDadosPaciente)
            If objRegistro IsNot Nothing Then
                If objRegistro.Status = 1 Then
                    Dim dicDadosAPI As New Dictionary(Of String, Object)
                    ' Valor holds the JSON saved by cadastraDadosAPIMeta or atualizarDadosAPIMeta.
                    ' Other methods read keys such as business_token, phoneID, wabaID, code,
                    ' consetimento and data_assinatura from it.
                    dicDadosAPI = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(objRegistro.Valor)

                    'obter template de envio automatico de mensagem de agendamento ->
                    Dim templateEnvioAutomatico As String = ""
                    Dim usaTemplateEnvioAutomatico As String = ""
                    ' Section choice mirrors cadastraDadosAPIMeta: a named agenda with a non-zero
                    ' CodPaciente reads agendas.ini, otherwise Doctors.ini [METAOFICIAL]. Here the
                    ' user name is used as given, not upper-cased.
                    If usuario <> "COMUMUSR" AndAlso objRegistro.CodPaciente <> 0 Then
                        templateEnvioAutomatico = UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", usuario, "NOME_TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        usaTemplateEnvioAutomatico = UIni.INIRead(DiretorioDadosPublico + "\agendas.ini", usuario, "USA_META", "0")
                    Else
                        templateEnvioAutomatico = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "METAOFICIAL", "NOME_TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        usaTemplateEnvioAutomatico = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "METAOFICIAL", "USA_META", "0")
                    End If

                    If Not dicDadosAPI Is Nothing Then
                        ' Add throws if the stored JSON already contains these keys. That is why
                        ' RevalidarBusinessToken removes them before saving the dictionary back.
                        dicDadosAPI.Add("NOME_TEMPLATE_ENVIO_AUTOMATICO_META", templateEnvioAutomatico)
                        dicDadosAPI.Add("USA_META", usaTemplateEnvioAutomatico)
                    End If

                    Return dicDadosAPI

                ElseIf objRegistro.Status = 2 Then
                    'O token da API expirou 
                    LastEventHadError = True
                    LastErrorCode = 602
                    LastEventDescription = "ERRO;602 - DADOS DE INTEGRAÇÂO VENCIDOS."
                    Return Nothing
                End If

            End If

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the automatic-send template chosen for an account; params are
    ''' usuario;nome;id;texto;habilitar;template. texto is the readable body, saved as
    ''' TEXTO_TEMPLATE_ENVIO_AUTOMATICO_META and later turned into @ macros by
    ''' ConverteMacrosMetaEmComum. template is the send payload saved as
    ''' TEMPLATE_ENVIO_AUTOMATICO_META for EnvioMensagem_Agendamento. idTemplate is read but not
    ''' written anywhere.
    ''' </summary>
    Public Shared Function setTemplateMeta(ByVal params() As String) As Byte()
        If params Is Nothing OrElse params.Length < 4 Then
            Return Nothing
        End If
        Dim usuario As String = ""
            Dim nomeTemplate As String = ""
            Dim textoTemplate As String = ""
            Dim idTemplate As String = ""
            Dim habilitar As String = ""
            Dim template As String = ""
            Dim idRegistro As Integer = 0
            usuario = params(0)
            nomeTemplate = params(1)
            idTemplate = params(2)
            textoTemplate = params(3)
            textoTemplate = textoTemplate.Trim
            habilitar = params(4)
            template = params(5)

            If usuario = "" OrElse nomeTemplate = "" Then
                LastEventHadError = True
                LastErrorCode = 600
                LastEventDescription = "Erro DADOS INCOMPLETOS."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;DADOS INCOMPLETOS.")
            End If

            If template = "" Then
                LastEventHadError = True
                LastErrorCode = 601
                LastEventDescription = "Erro TEMPLATE NÃO ENVIADA."
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;TEMPLATE NÃO ENVIADA.")
            End If

            Try
                ' INI values are single lines, so line breaks become spaces: 'Olá' CRLF 'Até'
                ' turns into 'Olá Até'. CRLF is replaced before the lone CR and LF, so a pair
                ' yields one space rather than two.
                textoTemplate = textoTemplate.Replace(vbCrLf, " ")
                textoTemplate = textoTemplate.Replace(vbCr, " ")
                textoTemplate = textoTemplate.Replace(vbLf, " ")

                Dim diretorioIni As String = ""
                Dim secao As String = ""
                ' COMUMUSR selects Doctors.ini [METAOFICIAL]; any other user writes its own
                ' agendas.INI section. Unlike cadastraDadosAPIMeta, there is no CodPaciente test
                ' here.
                If usuario <> "COMUMUSR" Then
                    diretorioIni = DiretorioDadosPublico + "\agendas.INI"
                    secao = usuario
                Else
                    diretorioIni = DiretorioSistema + "\Doctors.ini"
                secao = "METAOFICIAL"
            End If

                UIni.INIWrite(diretorioIni, secao, "NOME_TEMPLATE_ENVIO_AUTOMATICO_META", nomeTemplate)
                UIni.INIWrite(diretorioIni, secao, "TEXTO_TEMPLATE_ENVIO_AUTOMATICO_META", textoTemplate)
                UIni.INIWrite(diretorioIni, secao, "TEMPLATE_ENVIO_AUTOMATICO_META", template.ToString)
                ' Compared with the exact text 'True', as Boolean.ToString produces it. Any other
                ' value, 'true' included, writes 0, and MetaTemplateEnvioAutomaticoConfigurado
                ' then reports the template as not configured.
                If habilitar = "True" Then
                    UIni.INIWrite(diretorioIni, secao, "CONFIG_TEMPLATE_ENVIO_AUTOMATICO_META", "1")
                Else
                    UIni.INIWrite(diretorioIni, secao, "CONFIG_TEMPLATE_ENVIO_AUTOMATICO_META", "0")
                End If

                Return System.Text.Encoding.UTF8.GetBytes("SUCESSO")
            Catch ex As Exception
                LastEventHadError = True
                LastErrorCode = 605
                LastEventDescription = "Erro: " & ex.Message
                Return System.Text.Encoding.UTF8.GetBytes("ERRO;" + ex.Message.ToUpper())
            End Try

    End Function

#End Region

    ''' <summary>
    ''' Picks the INI section by membership in the doctor list rather than by the literal COMUMUSR.
    ''' A user found in dtGeralMedicos reads agendas.INI; anyone else reads Doctors.INI
    ''' [METAOFICIAL]. True only when USA_META is exactly '1'.
    ''' </summary>
    Public Shared Function UsaMetaOficial(usuario As String) As Boolean
        Dim ValorConfig As String = ""
        Dim consideraMeta As Boolean = True
        If IsUsuarioMedico(usuario) = False Then
            consideraMeta = False
        End If

        If consideraMeta Then
            ValorConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.INI", usuario, "USA_META", "0")
        Else
            ValorConfig = UIni.INIRead(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "USA_META", "0")
        End If
        If ValorConfig = "1" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' META_CONECTADA is set to 1 by cadastraDadosAPIMeta and to 0 by SetDadosVencidosMeta. A
    ''' missing key defaults to 0, so an unconfigured account reads as not connected.
    ''' </summary>
    Public Shared Function MetaConectada(usuario As String, Optional isAgenda As Boolean = False) As Boolean

        Dim ValorConfig As String = ""
        If usuario <> "COMUMUSR" Then
            ValorConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.INI", usuario, "META_CONECTADA", "0")
        Else
            ValorConfig = UIni.INIRead(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "META_CONECTADA", "0")
        End If

        If ValorConfig = "1" Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Reads the flag written by setTemplateMeta; only '1' counts as configured, and a missing key
    ''' reads as '0'.
    ''' </summary>
    Public Shared Function MetaTemplateEnvioAutomaticoConfigurado(usuario As String) As Boolean
        Dim ValorConfig As String = ""
        If usuario <> "COMUMUSR" Then
            ValorConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.INI", usuario, "CONFIG_TEMPLATE_ENVIO_AUTOMATICO_META", "0")
        Else
            ValorConfig = UIni.INIRead(DiretorioSistema + "\Doctors.INI", "METAOFICIAL", "CONFIG_TEMPLATE_ENVIO_AUTOMATICO_META", "0")
        End If

        If ValorConfig = "1" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads an account's Meta credentials into the shared fields read by the send methods. A user
    ''' missing from the doctor list becomes COMUMUSR with code 0, so non-doctor agendas send
    ''' through the METAOFICIAL account. KEY records the last step reached and goes into the logs.
    ''' Returns True once the fields are filled. Returns False with MsgRetornoErro set when
    ''' getDadosAPIMeta reports an error, and False without a message when it returns Nothing
    ''' quietly.
    ''' </summary>
    Private Shared Function ObterDadosMeta(usuario As String, Optional ByRef MsgRetornoErro As String = "") As Boolean

        'Esta funçao esta usando valores de KEY de acordo com o before
        Dim KEY = "0"
        Try

            KEY = "1"
            ' The early exit needs all three credentials present and usuarioMetaAnterior holding a
            ' non-empty name equal to usuario, ignoring case.
            If BUSINESS_TOKEN <> "" _
                AndAlso PHONE_ID <> "" _
                AndAlso WABA_ID <> "" Then
                If usuarioMetaAnterior <> "" AndAlso _
                        usuarioMetaAnterior.ToUpper = usuario.ToUpper Then
                    Return True
                End If

            End If

            KEY = "2"
            ' usuarioMetaAnterior is replaced only when it already holds a different name; while
            ' it is Nothing it stays Nothing.
            If Not usuarioMetaAnterior Is Nothing AndAlso usuarioMetaAnterior.ToUpper <> usuario.ToUpper Then
                usuarioMetaAnterior = usuario
            End If

            KEY = "3"
            Dim rowDadosUSR As DataRow = ObtemDadosUsuarioMedico(usuario)
            Dim codMed As Integer = 0

            KEY = "4"
            If rowDadosUSR IsNot Nothing Then
                ' The row search ignores case, but this comparison uses usuario as passed, so a
                ' lower-case name keeps codMed at 0.
                If rowDadosUSR("CODIGO").ToString.ToUpper = usuario Then
                    codMed = Integer.Parse(rowDadosUSR("CODMEDICO").ToString)
                End If
            Else
                usuario = "COMUMUSR"
                codMed = 0
            End If

            KEY = "5"
            ' Example: doctor AGENDA1 with CODMEDICO 15 gives 'AGENDA1;15'; a non-doctor gives
            ' 'COMUMUSR;0'.
            Dim params As String = usuario & ";" & codMed.ToString

            KEY = "6"
            Dim MetaDados As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            MetaDados = getDadosAPIMeta(params.Split(";"))

            ' getDadosAPIMeta resets the shared status on entry, so these flags describe its own
            ' outcome and not an earlier call's.
            If LastEventHadError AndAlso LastErrorCode <> 0 Then
                If LastEventDescription <> "" Then
                    MsgRetornoErro = LastEventDescription
                Else
                    MsgRetornoErro = "Erro ao obter dados Meta: " & usuario.ToUpper
                End If
                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "ObterDadosMeta", KEY, "Não retornou dados Meta dos usuarios", "cd.646", "Chamada para obter dados de configuração Meta não retornou informações", "")
                Return False
            Else
                KEY = "7"
                If MetaDados IsNot Nothing Then
                    KEY = "8"
                    ' A key missing from the JSON leaves the previous account's value in that
                    ' shared field.
                    If MetaDados.ContainsKey("business_token") Then
                        BUSINESS_TOKEN = MetaDados("business_token").ToString
                    End If
                    If MetaDados.ContainsKey("phoneID") Then
                        PHONE_ID = MetaDados("phoneID").ToString
                    End If
                    If MetaDados.ContainsKey("wabaID") Then
                        WABA_ID = MetaDados("wabaID").ToString
                    End If
                    If MetaDados.ContainsKey("code") Then
                        CODE = MetaDados("code").ToString
                    End If
                    If MetaDados.ContainsKey("consetimento") Then
                        CONSENTIMENTO = CBool(MetaDados("consetimento").ToString)
                    End If

                    Return True
                Else
                    KEY = "9"
                    If IsModoDebug Then
                        utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "ObterDadosMeta", KEY, "Não retornou dados Meta dos usuarios", "cd.647", "Chamada para obter dados de configuração Meta não retornou informações", "")
                    End If
                End If
            End If

        Catch ex As Exception
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "ObterDadosMeta", KEY, "Erro ao tentar obter os dados Meta dos usuarios", "cd.648", ex.Message, "")
            MsgRetornoErro = "Erro ao tentar obter os dados Meta dos usuarios - " & ex.Message
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Posts a ready JSON message body to the Graph API messages endpoint of the PHONE_ID currently
    ''' held, authorised with BUSINESS_TOKEN. ObterDadosMeta must therefore have loaded the sending
    ''' account first. On HTTP success the raw reply goes to MsgRetornoAPI, and the result is True
    ''' unless the upper-cased reply contains 'ERRO'. An HTTP error yields False with
    ''' TrataErro_Meta's text; other exceptions yield False with their message.
    ''' </summary>
    Public Function FazRequisicaoEnvioMensagemMeta(ByVal mensagem As String, ByRef MsgRetornoAPI As String) As Boolean
        Try
            ' SecurityProtocol is a process-wide setting, so it also applies to other requests the
            ' process makes.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            'obter dados da API META
            Dim idTelefone As String = PHONE_ID
            Dim tokenNegocio As String = BUSINESS_TOKEN
            Dim url As String = String.Format("https://graph.facebook.com/v22.0/{0}/messages", idTelefone)

            Dim data As Byte() = Text.Encoding.UTF8.GetBytes(mensagem)
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            request.KeepAlive = True
            request.Method = "POST"
            ' ContentLength is the UTF-8 byte count, not the string length, since accented
            ' characters take more than one byte.
            request.ContentLength = data.Length
            request.ContentType = "application/json;charset=UTF-8"
            request.Headers.Add("Authorization", "Bearer " & tokenNegocio)

            Using dataStream As IO.Stream = request.GetRequestStream()
                dataStream.Write(data, 0, data.Length)
            End Using

            Try
                MsgRetornoAPI = ""
                Using response As System.Net.HttpWebResponse = request.GetResponse()
                    Using parseData As IO.Stream = response.GetResponseStream()
                        Using sR As New StreamReader(parseData)
                            MsgRetornoAPI = sR.ReadToEnd()
                        End Using
                    End Using
                End Using
                If IsModoDebug Then
                    utilLogs.EscreveLogEmArquivo("ChamadasMETAOFICIAL", Now.ToString("dd/MM/yyyy") & " - EnvioMensagem_Automatica_Agendamento - 645 - " & MsgRetornoAPI.ToUpper)
                End If
                ' After ToUpper, 'ERROR' also contains 'ERRO', so English error words count as
                ' failures too.
                If MsgRetornoAPI.ToUpper.Contains("ERRO") Then
                    Return False
                End If
                Return True
            Catch ee As Net.WebException
                Dim msgTratativa As String = ""
                msgTratativa = TrataErro_Meta(ee)
                MsgRetornoAPI = msgTratativa
                If IsModoDebug Then
                    utilLogs.EscreveLogEmArquivo("ChamadasMETA", Now.ToString("dd/MM/yyyy") & " - EnvioMensagem_Automatica_Agendamento - 645 - " & msgTratativa)
                End If
            End Try
        Catch ex As Exception
            MsgRetornoAPI = ex.Message
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Queues a notice for an online booking instead of sending it. It inserts a
    ''' ListaEnvioMensagens row with status P, TipoCodDono G and MotivoMensagem 2. When the row is
    ''' sent, EnvioMensagem_Agendamento therefore uses the template named in TEMPLATEMANUAL. The
    ''' agenda's INI section supplies the phone and a 'nome|id' template reference, and that id's
    ''' MODELO text becomes Mensagem. Exceptions and insert failures return False with nothing
    ''' logged.
    ''' </summary>
    Public Function EnvioMensagem_Automatica_AgendamentoRealizadoAgOnline(regAgenda As mdlAgendaMedica) As Boolean
        Dim DIriniAgenda As String = DiretorioDadosPublico + "\agendas.ini"
        Dim TemplateMsg As String = ""
        Dim MsgEnviar As String = ""
        Dim NumeroEnviar As String = ""
        Dim macroSMSAGSalvo As String = ""

        Try
            NumeroEnviar = UIni.INIRead(DIriniAgenda, regAgenda.NomeAgenda.ToUpper, "AGOnlineNumeroEnviarWppsAgendamento", "")
            TemplateMsg = UIni.INIRead(DIriniAgenda, regAgenda.NomeAgenda.ToUpper, "AGOnlineTemplateMensagemEnviarAgendamento", "")
            If TemplateMsg <> "" Then
                ' Needs at least one '|': 'lembrete|42' gives id 42. Text without '|' throws, and
                ' the method returns False. A non-numeric id leaves edId at 0, for which
                ' ObterTextoTemplate returns empty text.
                macroSMSAGSalvo = TemplateMsg.Split("|")(1)
                Dim edId As Integer = 0
                Integer.TryParse(macroSMSAGSalvo, edId)
                MsgEnviar = ObterTextoTemplate(edId)
            End If


            Dim objmsgZAP As New ClasseORMListaEnvioMensagens

            With objmsgZAP
                .Tipo = "M"
                .Status = "P"
                .ObsStatus = TemplateMsg
                .DataCriou = Now.ToString("yyyyMMdd")
                .HoraCriou = Now.ToString("HH:mm")
                .Usuario = "DORREVEX"
                .CodigoDono = CInt(regAgenda.CodAgendamento.ToString)
                .TipoCodDono = "G"
                .Urgente = "N"
                .Remetente = regAgenda.NomeAgenda.ToUpper
                ' Destinatarios follows the 'phones|name' layout that the send methods read; they
                ' use only the part before the first '|'.
                .Destinatarios = NumeroEnviar & "|" & regAgenda.NomeAgenda.ToUpper   'vai ignorar
                .Assunto = "Geracao WPP de aviso de agendamento online"
                .CodPaciente = CInt(regAgenda.CodPaciente.ToString)

                .Mensagem = MsgEnviar
                ' CONTAMETAUSADA names the account whose credentials ObterDadosMeta loads when
                ' this row is sent.
                .CONTAMETAUSADA = regAgenda.NomeAgenda.ToUpper
                .TEMPLATEMANUAL = TemplateMsg
                .MotivoMensagem = 2
            End With

            Dim MsgRetorno As String = ""
            If AbrirConexao(MsgRetorno) Then
                If dbLstMsg.Insert(objmsgZAP) Then
                    Return True
                End If
            End If

        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function EnvioMensagem_Agendamento(objWPP As ClasseORMListaEnvioMensagens, objAgendamento As mdlAgendaMedica, macrosAgendamento As String, ByRef MsgRetornoAPI As String) As Boolean
        Dim MsgRetornoErro As String = ""
        If ObterDadosMeta(objWPP.CONTAMETAUSADA, MsgRetornoErro) = False Then
            MsgRetornoAPI = MsgRetornoErro
            Return False
        End If

        Select Case objWPP.TipoCodDono
            Case "A", "G"

                'usuario remetente e usuario que envia ZAP
                Dim Usuario As String = objWPP.Remetente
                Dim Destinatario As String = objWPP.Destinatarios
                Dim FoneEnviarOriginal As String = ""

                Dim usaTemplateManual As Boolean = False
                ' MotivoMensagem 0 marks a regular automatic message. Any other value, such as 2
                ' from online booking, means the row names its own template.
                If objWPP.MotivoMensagem <> 0 Then
                    usaTemplateManual = True
                End If
                Dim templateManual As String = ""
                Dim textoTemplateManual As String = ""
                If usaTemplateManual Then
                    'utiliza o template escolhido para enviar
                    templateManual = objWPP.TEMPLATEMANUAL
                    If templateManual <> "" Then
                        Dim templateName As String = ""
                        Dim templateId As String = ""
                        Dim idRegistro As Integer = 0
                        Dim templateComponents As String = ""
                        Try
                            ' Reference format is 'nome|id'. For 'confirmacao|42', the COMPONENTS
                            ' field of record 42 is read and ObterBodyTemplate turns it into a
                            ' payload. Without '|', templateId stays empty and the INI payload
                            ' below is used instead.
                            templateName = templateManual.Split("|")(0)
                            templateId = templateManual.Split("|")(1)
                        Catch
                        End Try
                        If templateName <> "" AndAlso templateId <> "" Then
                            If Integer.TryParse(templateId, idRegistro) Then
                                templateComponents = ObterComponentsTemplate(templateName, idRegistro)
                            End If
                            If templateComponents <> "" Then
                                'obter texto do template
                                textoTemplateManual = ObterBodyTemplate(templateName, templateComponents)
                            End If
                        End If
                    End If
                    If textoTemplateManual = "" Then
                        'obter mensagem anteriormente havia dos parametros de agenda
                        If objWPP.CONTAMETAUSADA <> "COMUMUSR" Then
                            textoTemplateManual = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", Usuario, "TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        Else
                            textoTemplateManual = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "METAOFICIAL", "TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        End If

                    End If
                Else
                    'obter mensagem anteriormente havia dos parametros de agenda
                    If objWPP.CONTAMETAUSADA <> "COMUMUSR" Then
                        textoTemplateManual = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", Usuario, "TEMPLATE_ENVIO_AUTOMATICO_META", "")
                    Else
                        ' For COMUMUSR, only owner type A reads the agenda section and then
                        ' Doctors.ini. Type G finds no text here, so the method returns False
                        ' further down.
                        If objWPP.TipoCodDono = "A" Then
                            textoTemplateManual = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", Usuario, "TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        If textoTemplateManual = "" Then
                            'tentar obter as configurações padrão da int Meta
                            textoTemplateManual = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "METAOFICIAL", "TEMPLATE_ENVIO_AUTOMATICO_META", "")
                        End If

                        End If
                    End If
                End If

                Try
                    ' Destinatarios is 'phone1;phone2|NAME': the name part is dropped and the
                    ' phones are split on ';'.
                    FoneEnviarOriginal = objWPP.Destinatarios.Split("|")(0)
                Catch ex As Exception
                    MsgRetornoAPI = "ERRO; Destinatario não encontrado"
                    Return False
                End Try
                Dim destinos() As String = FoneEnviarOriginal.Split(";")
                FoneEnviarOriginal = ""

                If destinos.Length <= 0 Then
                'Não tem dispositivos para receber msg.
                Return False
                End If

                If textoTemplateManual = "" Then
                    Return False
                End If

                Try
                    ' Both branches of the send return, so only the first number in destinos is
                    ' used.
                    For Each FoneEnviarOriginal In destinos

                        Dim MsgEnviarFinal As String = textoTemplateManual
                        Dim FoneEnviarFinal As String = FoneEnviarOriginal

                        ' TratarTelefone returns an 'Erro;' text for a bad number instead of
                        ' throwing, and that text goes into the payload as the recipient.
                        FoneEnviarFinal = TratarTelefone(FoneEnviarFinal)

                        'refresh no numero do destinatario
                        MsgEnviarFinal = MsgEnviarFinal.Replace("@NUMERO_DESTINATARIO", FoneEnviarFinal)

                        ' The appointment values passed in by the queue processor are applied
                        ' before utilMacros, which then sees only the tokens they left.
                        MsgEnviarFinal = ReplaceMacrosGerais(MsgEnviarFinal, macrosAgendamento)

                        ' utilMacros is initialised for the sender and patient only when a token
                        ' remains, so fully resolved texts skip its lookups.
                        If MsgEnviarFinal.Contains("@") Then
                            utilMacros.InicializarDados(objWPP.Remetente.ToUpper, objWPP.CodPaciente)
                            MsgEnviarFinal = utilMacros.SubstituiMacrosComuns(MsgEnviarFinal, 0, 0, 0)
                            'verificar macros Meta
                            MsgEnviarFinal = utilMacros.ResolverMacrosNovasAgendamento_META(MsgEnviarFinal, objWPP.Remetente, objAgendamento, Nothing)
                        End If

                        If FazRequisicaoEnvioMensagemMeta(MsgEnviarFinal, MsgRetornoAPI) Then
                            Dim msgRetornoMeta As String = MsgRetornoAPI
                            'obter id
                            MsgRetornoAPI = utilMeta.Obtem_Id_Primeira_Mensagem_Enviada(msgRetornoMeta)
                            Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "id", "message_status", "accepted")
                            Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "wa_id", "", "")
                            If WamId <> "" AndAlso chatID <> "" Then
                                'REGISTRAR ENVIO DA MENSAGEM
                                gravarEnvioRoutesWHK(WamId, chatID, "I", objWPP.IDSeq.ToString, objAgendamento.CodAgendamento.ToString, Usuario, "A")
                            End If
                            Return True
                        Else
                            Return False
                        End If
                    Next
                Catch ex As Exception
                    MsgRetornoAPI = "error: " & ex.Message
                    Return False
                End Try
        End Select
        Return False
    End Function

    Public Function EnvioMensagem_Template_Manual(objWPP As ClasseORMListaEnvioMensagens, ByRef MsgRetornoAPI As String, Optional macrosSubstituicao As String = "") As Boolean
        Dim Usuario As String = ""
        ' The account is CONTAMETAUSADA upper-cased, whereas EnvioMensagem_Agendamento passes it
        ' as stored.
        Usuario = objWPP.CONTAMETAUSADA.ToUpper


        Dim MsgRetornoErro As String = ""
        If ObterDadosMeta(Usuario, MsgRetornoErro) = False Then
            MsgRetornoAPI = MsgRetornoErro
            Return False
        End If

        Select Case objWPP.TipoCodDono
            Case "A"

            Case Else


                Dim Destinatario As String = objWPP.Destinatarios
                Dim FoneEnviarOriginal As String = ""

                Try
                    FoneEnviarOriginal = objWPP.Destinatarios.Split("|")(0)
                Catch ex As Exception
                    MsgRetornoAPI = "ERRO; Destinatario não encontrado"
                    Return False
                End Try
                Dim destinos() As String = FoneEnviarOriginal.Split(";")
                FoneEnviarOriginal = ""

                'Iniciar configuraçes e obter template
                Dim templateManual As String = ""
                Dim templateName As String = ""
                Dim templateId As String = ""
                Dim idRegistro As Integer = 0
                Dim templateComponents As String = ""

                templateManual = objWPP.TEMPLATEMANUAL
                If templateManual <> "" Then
                    Try
                        templateName = templateManual.Split("|")(0)
                        templateId = templateManual.Split("|")(1)
                    Catch
                    End Try
                Else
                    'erro
                    Return False
                End If
                'verificar a existencia do template
                Dim textoTemplate As String = ""
                If templateName <> "" AndAlso templateId <> "" Then
                    If Integer.TryParse(templateId, idRegistro) Then
                        templateComponents = ObterComponentsTemplate(templateName, idRegistro)
                    End If
                    If templateComponents <> "" Then
                        'obter texto do template
                        textoTemplate = ObterBodyTemplate(templateName, templateComponents)
                    Else
                        'erro
                        Return False
                    End If
                Else
                    'erro
                    Return False
                End If

                If textoTemplate = "" Then
                    Return False
                End If

                Try
                    For Each FoneEnviarOriginal In destinos

                        Dim MsgEnviarFinal As String = textoTemplate
                        Dim FoneEnviarFinal As String = FoneEnviarOriginal
                        'tratar o telefone 
                        FoneEnviarFinal = TratarTelefone(FoneEnviarFinal)

                        'refresh no numero do destinatario
                        MsgEnviarFinal = MsgEnviarFinal.Replace("@NUMERO_DESTINATARIO", FoneEnviarFinal)
                        If objWPP.TipoCodDono = "G" Then
                            MsgEnviarFinal = ReplaceMacrosGerais(MsgEnviarFinal, macrosSubstituicao)
                        Else
                            ' Owner I: the link macros get a relative link from
                            ' getUrlCompletaImpressos. Operation 1 (download) is used when
                            ' @LINKBAIXARIMPRESSO is present, otherwise operation 2 (display) for
                            ' @LINKEXIBIRIMPRESSO. Both macros then receive that same link.
                            If objWPP.TipoCodDono.ToUpper = "I" Then
                                Dim nomeMed As String = getNomeMedicoByAgenda(objWPP.CONTAMETAUSADA.ToUpper, True)
                                Dim linkImpresso As String = ""
                                Dim tipoImpresso As String = ""
                                If MsgEnviarFinal.Contains("@LINKBAIXARIMPRESSO") Then
                                    linkImpresso = getUrlCompletaImpressos(Principal.NS, CStr(objWPP.CodigoDono), "1")
                                ElseIf MsgEnviarFinal.Contains("@LINKEXIBIRIMPRESSO") Then
                                    linkImpresso = getUrlCompletaImpressos(Principal.NS, CStr(objWPP.CodigoDono), "2")
                                End If
                                tipoImpresso = objWPP.MetodoEnvio
                                ' Built in the same 'macro>value|...' form as the appointment
                                ' lists, with MetodoEnvio as @TIPOIMPRESSO.
                                macrosSubstituicao = "@PRIMEIRONOMEMEDICO>" & getPrimeiroNomeMedico(nomeMed) & "|" & "@NOMEMEDICO>" & utilGenerics.getStringNormalizada(nomeMed) & "|" & "@LINKBAIXARIMPRESSO>" & linkImpresso & "|" & "@LINKEXIBIRIMPRESSO>" & linkImpresso & "|" & "@TIPOIMPRESSO>" & tipoImpresso
                                MsgEnviarFinal = ReplaceMacrosGerais(MsgEnviarFinal, macrosSubstituicao)
                            End If
                        End If

                        'verificar macros de paciente e outras
                        If MsgEnviarFinal.Contains("@") Then
                            utilMacros.InicializarDados(Usuario, objWPP.CodPaciente)
                            MsgEnviarFinal = utilMacros.SubstituiMacrosComuns(MsgEnviarFinal, 0, 0, 0)
                        End If

                        If FazRequisicaoEnvioMensagemMeta(MsgEnviarFinal, MsgRetornoAPI) Then
                            Dim msgRetornoMeta As String = MsgRetornoAPI
                            'obter id
                            MsgRetornoAPI = utilMeta.Obtem_Id_Primeira_Mensagem_Enviada(msgRetornoMeta)
                            Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "id", "message_status", "accepted")
                            ' Here chatID also requires message_status 'accepted', unlike the
                            ' lookup in EnvioMensagem_Agendamento. CodigoAgendamento is empty, so
                            ' the RoutesWHK Extrainfo ends up as '{}'.
                            Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "wa_id", "message_status", "accepted")
                            If WamId <> "" AndAlso chatID <> "" Then
                                'REGISTRAR ENVIO DA MENSAGEM
                                gravarEnvioRoutesWHK(WamId, chatID, "I", objWPP.IDSeq.ToString, "", "", "A")
                            End If
                            Return True
                        Else
                            Return False
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' Exceptions in the send loop are swallowed and end here as False, with
                ' MsgRetornoAPI holding whatever was set last.
                Return False

        End Select

        Return False
    End Function

    Public Function EnviarMensagem_Pesquisa(ByVal fone As String, ByVal template As String, remetente As String, ByRef erro As String, objAgendamento As mdlAgendaMedica) As Boolean
        Try
            If ObterDadosMeta(remetente, erro) = False Then
                Return False
            End If

            Dim Link As String = ""
            Dim codPaciente As String = objAgendamento.CodPaciente
            Dim codAgendamento As String = objAgendamento.CodAgendamento
            If template <> "" Then
                Dim templateName As String = ""
                Dim templateId As String = ""
                Dim idRegistro As Integer = 0
                Dim templateComponents As String = ""
                templateName = template.Split("|")(0).Trim
                templateId = template.Split("|")(1).Trim
                ' The third part is the survey link; only its query string is used further down.
                Link = template.Split("|")(2).Trim
                If templateName <> "" AndAlso templateId <> "" Then
                    If Integer.TryParse(templateId, idRegistro) Then
                        templateComponents = ObterComponentsTemplate(templateName, idRegistro)
                    End If
                    If templateComponents <> "" Then
                        'obter texto do template
                        template = ObterBodyTemplate(templateName, templateComponents)
                    End If
                End If
            End If

            Dim msgEnviarFinal As String = template
            Dim FoneEnviarFinal As String = fone

            'tratar o telefone 
            FoneEnviarFinal = TratarTelefone(FoneEnviarFinal)

            'refresh no numero do destinatario
            msgEnviarFinal = msgEnviarFinal.Replace("@NUMERO_DESTINATARIO", FoneEnviarFinal)

            'verificar macros de paciente e outras
            If msgEnviarFinal.Contains("@") Then
                ' codPaciente and codAgendamento are strings compared with 0 through Visual
                ' Basic's implicit numeric conversion. A non-numeric value throws and ends in the
                ' outer Catch.
                If codPaciente <> 0 Then
                    utilMacros.InicializarDados(remetente.ToUpper, CInt(codPaciente))
                    msgEnviarFinal = utilMacros.SubstituiMacrosComuns(msgEnviarFinal, 0, 0, 0)
                End If

                If codAgendamento <> 0 Then
                    If Not objAgendamento Is Nothing Then
                        If msgEnviarFinal.Contains("@DATAAG") Then
                            msgEnviarFinal = msgEnviarFinal.Replace("@DATAAG", objAgendamento.Data)
                        End If
                        If msgEnviarFinal.Contains("@HORAAG") Then
                            msgEnviarFinal = msgEnviarFinal.Replace("@HORAAG", objAgendamento.Hora)
                        End If
                    End If
                End If

                If Link <> "" Then
                    ' Only the query part is kept: 'pesquisa.aspx?ag=57&p=3' becomes '?ag=57&p=3'.
                    ' Without '?' the whole link replaces @LINKPESQUISAATENDIMENTO.
                    Dim arrParams As String() = CType(IIf(Link.Contains("?"), Link.Split("?"), Nothing), String())
                    If Not arrParams Is Nothing Then
                        Link = "?" & arrParams(1)
                    End If
                    msgEnviarFinal = msgEnviarFinal.Replace("@LINKPESQUISAATENDIMENTO", Link)
                End If
            End If

            If FazRequisicaoEnvioMensagemMeta(msgEnviarFinal, erro) Then
                Dim msgRetornoMeta As String = erro
                'obter id
                erro = utilMeta.Obtem_Id_Primeira_Mensagem_Enviada(msgRetornoMeta)
                Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "id", "message_status", "accepted")
                Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(msgRetornoMeta, "wa_id", "", "")
                Return True
            Else
                ' The API reply stays in front of the suffix, so the cause of the failure is kept.
                erro = erro & " - Erro no envio da mensagem para Meta."
                Return False
            End If

        Catch ex As Exception
            erro = erro & ex.Message.ToString
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Sends free text as a plain 'text' message, not a template. The ObterDadosMeta result is not
    ''' checked, so the post uses whatever PHONE_ID and BUSINESS_TOKEN the shared fields hold
    ''' afterwards. On success msgRetornoAPI becomes 'wamid|chatid' when both are found, otherwise
    ''' the raw reply. HTTP failures return False with TrataErro_Meta's text. The body is written
    ''' before the Try, so a connection error there reaches the caller as an exception.
    ''' </summary>
    Public Shared Function EnviarMensagem_TextoLivre(ByVal phoneNumber As String, ByVal messagem As String, ByVal usuarioRemetente As String, ByRef msgRetornoAPI As String) As Boolean
        Dim MsgRetornoErro As String = ""
        ObterDadosMeta(usuarioRemetente, MsgRetornoErro)
        Dim idTelefone As String = PHONE_ID
        Dim tokenNegocio As String = BUSINESS_TOKEN
        Dim url As String = String.Format("https://graph.facebook.com/v22.0/{0}/messages", idTelefone)
        Dim partes As New Dictionary(Of String, Object)
        Dim data As New Dictionary(Of String, Object)
        partes.Add("messaging_product", "whatsapp")
        ' phoneNumber is used as given; unlike the template senders, this method does not pass it
        ' through TratarTelefone.
        partes.Add("to", phoneNumber)
        Dim div As New Dictionary(Of String, String)
        div.Add("body", messagem)
        partes.Add("text", div)

        data = partes

        ' Serialises to {"messaging_product":"whatsapp","to":phone,"text":{"body":message}}.
        Dim JSON_txt As String = Newtonsoft.Json.JsonConvert.SerializeObject(data)

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Dim dataBytes As Byte() = Text.Encoding.UTF8.GetBytes(JSON_txt)
        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
        request.KeepAlive = True
        request.Method = "POST"
        request.ContentLength = dataBytes.Length
        request.ContentType = "application/json;charset=UTF-8"
        request.Headers.Add("Authorization", "Bearer " & tokenNegocio)

        Using dataStream As IO.Stream = request.GetRequestStream()
            dataStream.Write(dataBytes, 0, dataBytes.Length)
        End Using

        Try
            msgRetornoAPI = ""
            Using response As System.Net.HttpWebResponse = request.GetResponse()
                Using parseData As IO.Stream = response.GetResponseStream()
                    Using sR As New StreamReader(parseData)
                        msgRetornoAPI = sR.ReadToEnd()
                    End Using
                End Using
            End Using
            If msgRetornoAPI.ToUpper.Contains("ERRO") Then
                Return False
            End If
            Dim partsJSON As String = msgRetornoAPI
            Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "id", "message_status", "accepted")
            Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "wa_id", "message_status", "accepted")
            If WamId <> "" AndAlso chatID <> "" Then
                'REGISTRAR ENVIO DA MENSAGEM
                msgRetornoAPI = WamId & "|" & chatID
            End If
            Return True
        Catch ee As Net.WebException
            Dim msgTratativa As String = ""
            msgTratativa = TrataErro_Meta(ee)
            msgRetornoAPI = msgTratativa
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends an interactive list. cabecalhoGeral must be 'header;body;footer' with three parts, or
    ''' the indexing throws. cabecalhoOpcoes is 'button label;section title'. Each entry of
    ''' listaOpcoes becomes a numbered row. Credential handling, errors and the 'wamid|chatid' reply
    ''' follow EnviarMensagem_TextoLivre.
    ''' </summary>
    Public Shared Function EnviarListaInterativa(ByVal phoneNumber As String, ByVal cabecalhoGeral As String, ByVal cabecalhoOpcoes As String, ByVal listaOpcoes As List(Of String), ByVal usuarioRemetente As String, ByRef msgRetornoAPI As String) As Boolean
        Dim MsgRetornoErro As String = ""
        ObterDadosMeta(usuarioRemetente, MsgRetornoErro)
        Dim idTelefone As String = PHONE_ID
        Dim tokenNegocio As String = BUSINESS_TOKEN
        Dim lista As List(Of Object)
        Dim Opcoes() As String
        If Not cabecalhoOpcoes Is Nothing AndAlso cabecalhoOpcoes.Trim <> "" Then
            Opcoes = cabecalhoOpcoes.Split(";")
        End If
        ' Example: options {'Manhã','Tarde'} give one section with row id 1 titled 'Opção 1' and
        ' described 'Manhã', and row id 2 titled 'Opção 2' and described 'Tarde'.
        lista = FormataListaEnvioMSG(If(Opcoes IsNot Nothing, Opcoes(1), "..."), listaOpcoes)
        Dim url As String = String.Format("https://graph.facebook.com/v22.0/{0}/messages", idTelefone)

        Dim partes As New Dictionary(Of String, Object)
        Dim data As New Dictionary(Of String, Object)
        partes.Add("messaging_product", "whatsapp")
        partes.Add("recipient_type", "individual")
        partes.Add("to", phoneNumber)
        partes.Add("type", "interactive")
        partes.Add("interactive", New Dictionary(Of String, Object) From {
            {"type", "list"},
            {"header", New Dictionary(Of String, String) From {
                {"type", "text"},
                {"text", cabecalhoGeral.Split(";")(0)}
            }},
            {"body", New Dictionary(Of String, String) From {
                {"text", cabecalhoGeral.Split(";")(1)}
            }},
            {"footer", New Dictionary(Of String, String) From {
                {"text", cabecalhoGeral.Split(";")(2)}
            }},
            {"action", New Dictionary(Of Object, Object) From {
                {"button", If(Opcoes IsNot Nothing, Opcoes(0), "Opções")},
                {"sections", lista}
            }}
        })
        data = partes
        Dim JSON_txt As String = Newtonsoft.Json.JsonConvert.SerializeObject(data)

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Dim dataBytes As Byte() = Text.Encoding.UTF8.GetBytes(JSON_txt)
        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
        request.KeepAlive = True
        request.Method = "POST"
        request.ContentLength = dataBytes.Length
        request.ContentType = "application/json;charset=UTF-8"
        request.Headers.Add("Authorization", "Bearer " & tokenNegocio)

        Using dataStream As IO.Stream = request.GetRequestStream()
            dataStream.Write(dataBytes, 0, dataBytes.Length)
        End Using

        Try
            msgRetornoAPI = ""
            Using response As System.Net.HttpWebResponse = request.GetResponse()
                Using parseData As IO.Stream = response.GetResponseStream()
                    Using sR As New StreamReader(parseData)
                        msgRetornoAPI = sR.ReadToEnd()
                    End Using
                End Using
            End Using
            If msgRetornoAPI.ToUpper.Contains("ERRO") Then
                Return False
            End If
            Dim partsJSON As String = msgRetornoAPI
            Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "id", "message_status", "accepted")
            Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "wa_id", "message_status", "accepted")
            If WamId <> "" AndAlso chatID <> "" Then
                'REGISTRAR ENVIO DA MENSAGEM
                msgRetornoAPI = WamId & "|" & chatID
            End If
            Return True
        Catch ee As Net.WebException
            Dim msgTratativa As String = ""
            msgTratativa = TrataErro_Meta(ee)
            msgRetornoAPI = msgTratativa
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends reply buttons. textos is 'header;body;footer'; missing parts become empty strings
    ''' instead of throwing. Each option becomes a reply button whose id is its 1-based position and
    ''' whose title is its trimmed text. Credentials, errors and reply handling follow
    ''' EnviarMensagem_TextoLivre.
    ''' </summary>
    Public Shared Function EnviarBotoesInterativos(ByVal phoneNumber As String, ByVal textos As String, ByVal listaOpcoes As List(Of String), ByVal usuarioRemetente As String, ByRef msgRetornoAPI As String) As Boolean
        Dim MsgRetornoErro As String = ""
        ObterDadosMeta(usuarioRemetente, MsgRetornoErro)
        Dim idTelefone As String = PHONE_ID
        Dim tokenNegocio As String = BUSINESS_TOKEN
        Dim lista As List(Of Object)
        ' FormataBotoesEnvio reads listaOpcoes.Count, so the list itself must not be Nothing.
        lista = FormataBotoesEnvio(listaOpcoes)
        Dim textosConfig() As String = New String() {}
        If Not textos Is Nothing AndAlso textos.Trim <> "" Then
            textosConfig = textos.Split(";")
        End If
        Dim url As String = String.Format("https://graph.facebook.com/v22.0/{0}/messages", idTelefone)

        Dim partes As New Dictionary(Of String, Object)
        Dim data As New Dictionary(Of String, Object)
        partes.Add("messaging_product", "whatsapp")
        partes.Add("recipient_type", "individual")
        partes.Add("to", phoneNumber)
        partes.Add("type", "interactive")
        partes.Add("interactive", New Dictionary(Of String, Object) From {
            {"type", "button"},
            {"header", New Dictionary(Of String, String) From {
                {"type", "text"},
                {"text", If(textosConfig.Length >= 1, textosConfig(0), "")}
            }},
            {"body", New Dictionary(Of String, String) From {
                {"text", If(textosConfig.Length >= 2, textosConfig(1), "")}
            }},
            {"footer", New Dictionary(Of String, String) From {
                {"text", If(textosConfig.Length >= 3, textosConfig(2), "")}
            }},
            {"action", New Dictionary(Of String, Object) From {
                {"buttons", lista}
            }}
        })
        data = partes
        Dim JSON_txt As String = Newtonsoft.Json.JsonConvert.SerializeObject(data)

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Dim dataBytes As Byte() = Text.Encoding.UTF8.GetBytes(JSON_txt)
        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
        request.KeepAlive = True
        request.Method = "POST"
        request.ContentLength = dataBytes.Length
        request.ContentType = "application/json;charset=UTF-8"
        request.Headers.Add("Authorization", "Bearer " & tokenNegocio)

        Using dataStream As IO.Stream = request.GetRequestStream()
            dataStream.Write(dataBytes, 0, dataBytes.Length)
        End Using

        Try
            msgRetornoAPI = ""
            Using response As System.Net.HttpWebResponse = request.GetResponse()
                Using parseData As IO.Stream = response.GetResponseStream()
                    Using sR As New StreamReader(parseData)
                        msgRetornoAPI = sR.ReadToEnd()
                    End Using
                End Using
            End Using
            If msgRetornoAPI.ToUpper.Contains("ERRO") Then
                Return False
            End If
            Dim partsJSON As String = msgRetornoAPI
            Dim WamId As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "id", "message_status", "accepted")
            Dim chatID As String = utilMeta.ObtemValorDoJson_Primeira_Mensagem_Enviada(partsJSON, "wa_id", "message_status", "accepted")
            If WamId <> "" AndAlso chatID <> "" Then
                'REGISTRAR ENVIO DA MENSAGEM
                msgRetornoAPI = WamId & "|" & chatID
            End If
            Return True
        Catch ee As Net.WebException
            Dim msgTratativa As String = ""
            msgTratativa = TrataErro_Meta(ee)
            msgRetornoAPI = msgTratativa
            Return False
        End Try
    End Function

#Region "Atualizar Ag a partir do webhook"
    ''' <summary>
    ''' Webhook handler for template button replies; params are destination;webhook JSON;extra-info
    ''' JSON. The extra info is the RoutesWHK Extrainfo (CODLSTMSG, CODAGENDAMENTO, NOMEAGENDA)
    ''' written by gravarEnvioRoutesWHK. It walks entry, changes, value and messages. For each
    ''' button reply, 'SIM' or 'CONFIRMAR' sets the appointment to C and 'NÃO' or 'CANCELAR' sets it
    ''' to D, ignoring case, with a note giving day and time. Other texts are ignored, and the
    ''' result is False on every path.
    ''' </summary>
    Private Shared Function Atualiza_Agendamento_ReplyButton(ByVal params As String()) As Boolean

        If params Is Nothing OrElse params.Length < 3 Then
            Return False
        End If
        Dim EnviarPara As String = ""
        Dim MensagemWhk As String = ""
        Dim parametrosWhk As String = ""

        Dim parametros As New Dictionary(Of String, Object)
        Dim CODLSTMSG As String = ""
        Dim CODAGENDAMENTO As String = ""
        Dim NOMEAGENDA As String = ""
        Dim CODLSTMSGlong As Long = 0
        Dim codAgendamentoNum As Integer = 0

        If params.Length < 3 Then
            Return False
        End If
        EnviarPara = params(0)
        MensagemWhk = params(1)
        parametrosWhk = params(2)

        If parametrosWhk <> "" Then
            Try
                ' Malformed extra-info JSON is ignored, leaving the empty dictionary and so empty
                ' codes.
                parametros = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(parametrosWhk)
            Catch ex As Exception
            End Try

            If parametros.ContainsKey("CODLSTMSG") Then
                CODLSTMSG = parametros("CODLSTMSG")
            End If
            If parametros.ContainsKey("CODAGENDAMENTO") Then
                CODAGENDAMENTO = parametros("CODAGENDAMENTO")
            End If
            If parametros.ContainsKey("NOMEAGENDA") Then
                NOMEAGENDA = parametros("NOMEAGENDA")
            End If

            ' These Parse calls sit outside the Try blocks, so a non-numeric code throws up to
            ' ExecutaTarefaDorreVex, which replies with error 8000.
            If CODLSTMSG <> "" Then
                CODLSTMSGlong = Long.Parse(CODLSTMSG)
            End If
            If CODAGENDAMENTO <> "" Then
                codAgendamentoNum = Integer.Parse(CODAGENDAMENTO)
            End If
        End If

        Try
            Dim entryObj As JObject = JObject.Parse(MensagemWhk)
            Dim entryArray As JToken = entryObj("entry")

            If entryArray IsNot Nothing Then
                ' A missing 'changes' or 'value' node raises an exception that the Catch below
                ' swallows, ending the walk without changes.
                For Each entryItem As JObject In entryArray
                    Dim changesArray As JToken = entryItem("changes")
                    For Each changeItem As JObject In changesArray
                        Dim valueObj As JToken = changeItem("value")
                        Dim messagesArray As JToken = valueObj("messages")
                        If messagesArray IsNot Nothing Then
                            For Each message As JObject In messagesArray
                                Dim buttonObj As JToken = message("button")
                                If buttonObj IsNot Nothing Then
                                    Dim payload As String = buttonObj("payload")?.ToString()
                                    Dim textButton As String = buttonObj("text")?.ToString()
                                    If textButton <> "" AndAlso textButton IsNot Nothing Then
                                        If textButton.ToUpper = "SIM" _
                                            OrElse textButton.ToUpper = "CONFIRMAR" Then
                                            ' codAgendamentoNum stays 0 when the extra info lacked
                                            ' CODAGENDAMENTO, and the status call is still made
                                            ' with 0.
                                            cmdAgendaMedica.SetAlteraStatusAgendamento_EX(NOMEAGENDA, codAgendamentoNum, "C", "(Confirmado via mensagem de confirmação em " & Now.ToString("dd/MM") & " às " & Now.ToString("HH:mm") & ")", True, "M")
                                        ElseIf textButton.ToUpper = "NÃO" _
                                            OrElse textButton.ToUpper = "CANCELAR" Then
                                            cmdAgendaMedica.SetAlteraStatusAgendamento_EX(NOMEAGENDA, codAgendamentoNum, "D", "(Desistiu via mensagem de confirmação em " & Now.ToString("dd/MM") & " às " & Now.ToString("HH:mm") & ")", True, "M")
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Catch exParse As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Webhook handler for delivery statuses. Only a 'failed' status with an errors array leads to
    ''' work. The queue row is found by CODLSTMSG plus message id, or else by message id among
    ''' today's sent rows. It is then marked F with the error text, or put back to P with another
    ''' phone when the error code and agenda option allow. Processing stops once such a status is
    ''' saved; other outcomes return False.
    ''' </summary>
    Private Shared Function Atualiza_StatusMsg_Whk(ByVal params As String()) As Boolean
        If params Is Nothing OrElse params.Length < 3 Then
            Return False
        End If
        Dim EnviarPara As String = ""
        Dim MensagemWhk As String = ""
        Dim parametrosWhk As String = ""

        Dim parametros As New Dictionary(Of String, Object)
        Dim CODLSTMSG As String = ""
        Dim CODLSTMSGlong As Long = 0

        If params.Length < 3 Then
            Return False
        End If
        EnviarPara = params(0)
        MensagemWhk = params(1)
        parametrosWhk = params(2)

        If parametrosWhk <> "" Then
            Try
                parametros = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(parametrosWhk)
            Catch ex As Exception
            End Try

            If parametros.ContainsKey("CODLSTMSG") Then
                CODLSTMSG = parametros("CODLSTMSG")
            End If
            If CODLSTMSG <> "" Then
                CODLSTMSGlong = Long.Parse(CODLSTMSG)
            End If
        End If

        Try
            Dim entryObj As JObject = JObject.Parse(MensagemWhk)
            Dim entryArray As JToken = entryObj("entry")

            If entryArray IsNot Nothing Then
                For Each entryItem As JObject In entryArray
                    Dim changesArray As JToken = entryItem("changes")

                    For Each changeItem As JObject In changesArray
                        Dim valueObj As JToken = changeItem("value")
                        Dim statusesArray As JToken = valueObj("statuses")

                        If statusesArray IsNot Nothing Then
                            For Each status As JObject In statusesArray
                                Dim WamId As String = status("id")?.ToString()
                                Dim Status_value As String = status("status")?.ToString()
                                Dim timestamp As String = status("timestamp")?.ToString()
                                Dim recipient_id As String = status("recipient_id")?.ToString()
                                Dim errorsArray As JToken = status("errors")

                                ' Statuses such as sent, delivered or read, and failures without
                                ' an errors array, pass through without any database access.
                                If Status_value = "failed" AndAlso errorsArray IsNot Nothing Then
                                    Dim errorMessage As String = ""
                                    Dim errorCode As String = ""

                                    ' errorMessage concatenates every error, but errorCode keeps
                                    ' only the last one, and that code drives the re-queue
                                    ' decision below.
                                    For Each errorItem As JObject In errorsArray
                                        errorCode = errorItem("code")?.ToString()
                                        Dim errorTitle As String = errorItem("title")?.ToString()
                                        Dim errorDetails As String = errorItem("error_data")?("details")?.ToString()
                                        errorMessage &= $"ERRO - Código: {errorCode}, Título: {errorTitle}, Detalhes: {errorDetails}"

                                    Next

                                    'atualizar na listaMsg com status falho e saber se é template iterativo para correção
                                    Dim msgInfs As String = ""
                                    If AbrirConexao(msgInfs) = False Then
                                        LastEventHadError = True
                                        LastErrorCode = 502
                                        LastEventDescription = "Erro ao inicializar banco de dados"
                                        Return False
                                    End If

                                    Dim listaEnvio As New ClasseORMListaEnvioMensagens

                                    ' The first lookup needs both the row key and the message id
                                    ' to match. The fallback drops the key but searches only rows
                                    ' with status E created today, so a row created on an earlier
                                    ' day is not found by it.
                                    If dbLstMsg.GetByFilter(listaEnvio, True, 0, "*", "IDSEQ=" & CODLSTMSGlong.ToString, "IDMENSAGEM='" & LiteralFiltro(WamId) & "'", -1) = False Then
                                        If dbLstMsg.GetByFilter(listaEnvio, True, 0, "*", "TIPO='M' AND STATUS='E' AND DATACRIOU='" & Now.ToString("yyyyMMdd") & "'", "IDMENSAGEM='" & LiteralFiltro(WamId) & "'", -1) = False Then
                                            utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "Atualiza_StatusMsg_Whk", "Etapa1", "Erro ao tentar Obter mensagem em ListaEnvioMensagens ", "0", dbLstMsg.LastError.ToString & " - " & dbLstMsg.LastErrorDescription, "")
                                            Return False
                                        End If
                                    End If
                                    If listaEnvio IsNot Nothing Then
                                        If listaEnvio.TipoCodDono = "A" Then
                                            Dim NomeAgenda As String = ""
                                            NomeAgenda = listaEnvio.Remetente
                                            Dim mdlConfig As mdlAgendaSMSConfig = cmdAgendaMedica.getModelSMSAgenda(NomeAgenda)
                                            ' Error 131026 on an appointment message (TipoCodDono
                                            ' A) counts as recoverable when the agenda's phone
                                            ' option is above 1. The row is re-queued as P to
                                            ' TELEFONE2 for option 2 or TELEFONE for option 3,
                                            ' taken from the agenda table. For other option
                                            ' values, or an empty alternative phone, only
                                            ' ObsStatus is cleared. Nothing changes when the
                                            ' appointment row is not found.
                                            If errorCode = "131026" AndAlso mdlConfig.SMSConfirmaAgendaFoneAEnviar > 1 Then
                                                'pode ser corrigido
                                                Dim dtFoneAlternativo As DataTable = dalGenerics.getDataTableFromSQL("select * from AGENDA_" & NomeAgenda.ToUpper & " WHERE CODAGENDAMENTO =" & listaEnvio.CodigoDono.ToString)
                                                If dtFoneAlternativo IsNot Nothing AndAlso dtFoneAlternativo.Rows.Count > 0 Then
                                                    Dim rowAgendamento As DataRow = dtFoneAlternativo.Rows(0)
                                                    Select Case mdlConfig.SMSConfirmaAgendaFoneAEnviar
                                                        Case 2
                                                            'tentar substituir o fone de envio para telefone 2
                                                            Dim fone2 As String = ""
                                                            fone2 = rowAgendamento("TELEFONE2").ToString
                                                            If fone2 <> "" Then
                                                                listaEnvio.Status = "P"
                                                                listaEnvio.Destinatarios = fone2 + "|" + rowAgendamento("NOMEPACIENTE")
                                                            End If
                                                        Case 3
                                                            'tentar substituir o fone de envio para telefone fixo
                                                            Dim foneFix As String = ""
                                                            foneFix = rowAgendamento("TELEFONE").ToString
                                                            If foneFix <> "" Then
                                                                listaEnvio.Status = "P"
                                                                listaEnvio.Destinatarios = foneFix + "|" + rowAgendamento("NOMEPACIENTE")
                                                            End If
                                                    End Select
                                                    listaEnvio.ObsStatus = ""

                                                End If
                                            Else
                                                listaEnvio.Status = "F"
                                                listaEnvio.ObsStatus = errorMessage
                                            End If

                                        Else
                                            listaEnvio.Status = "F"
                                            listaEnvio.ObsStatus = errorMessage
                                        End If

                                        Try
                                            Dim MsgRetorno As String = ""
                                            ' Same error-9 recovery as setUpdateWPP: the stored
                                            ' record's Position is copied onto this object and the
                                            ' update is retried once.
                                            If dbLstMsg.Update(listaEnvio) = False Then
                                                If dbLstMsg.LastError = 9 Then
                                                    Dim oCurrObjLstMsg As New ClasseORMListaEnvioMensagens
                                                    If dbLstMsg.GetById(oCurrObjLstMsg, listaEnvio.IDSeq) Then
                                                        DirectCast(listaEnvio, IClasseORM).Position = DirectCast(oCurrObjLstMsg, IClasseORM).Position
                                                        If dbLstMsg.Update(listaEnvio) = False Then
                                                            MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                                                            utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "Atualiza_StatusMsg_Whk", "Etapa_2", "Erro ao tentar Update de mensagem que falhou em ListaEnvioMensagens", listaEnvio.IDSeq, MsgRetorno, "")
                                                            Return False
                                                        End If
                                                    Else
                                                        MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                                                        utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "Atualiza_StatusMsg_Whk", "Etapa_3", "Erro ao tentar Update de mensagem que falhou em ListaEnvioMensagens", listaEnvio.IDSeq, MsgRetorno, "")
                                                        Return False
                                                    End If
                                                Else
                                                    MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                                                    utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "Atualiza_StatusMsg_Whk", "Etapa4", "Erro ao tentar Update de mensagem que falhou em ListaEnvioMensagens", listaEnvio.IDSeq, MsgRetorno, "")
                                                    Return False
                                                End If
                                            End If
                                            Return True
                                        Catch ex As Exception
                                            utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "Atualiza_StatusMsg_Whk", "Excecao", "Erro ao tentar Update de mensagem que falhou em ListaEnvioMensagens", listaEnvio.IDSeq, ex.ToString, "")
                                        End Try

                                    End If

                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Catch exParse As Exception
        End Try
        Return False

    End Function
#End Region

#Region "Dados Vencidos ou Revalidar Tokens"
    ''' <summary>
    ''' Marks an account's credentials as expired. The INTEGRACAO_META record gets Status 2 with its
    ''' JSON cleared, so getDadosAPIMeta reports code 602 from then on. META_CONECTADA becomes 0
    ''' under the upper-cased name in agendas.INI, COMUMUSR included. Returns True also when the
    ''' filter finds nothing. Returns False on an empty name, an empty result collection, a failed
    ''' update or an exception.
    ''' </summary>
    Public Shared Function SetDadosVencidosMeta(Agenda As String) As Boolean
        Try
            Dim usuario As String = ""
            usuario = Agenda

            LastEventHadError = False
            LastErrorCode = 0
            LastEventDescription = ""
            If usuario IsNot Nothing AndAlso usuario = "" Then
                LastEventHadError = True
                LastErrorCode = 600
                LastEventDescription = "Erro USUARIO NÃO INFORMADO."
                Return False
            End If

            Dim MsgRetorno As String = ""
            If AbrirConexao(MsgRetorno) = False Then
                LastEventHadError = True
                LastErrorCode = 502
                LastEventDescription = "Erro ao inicializar banco de dados para MetaOfial -> getDadosAPIMeta"
                Return False
            End If

            Dim collDadosPaci As New Collection
            If dbDadosPaci.GetByFilter(collDadosPaci, True, 0, "*", "TIPO=5 AND ATRIBUTO='INTEGRACAO_META'", "USUARIO='" & LiteralFiltro(usuario.ToUpper) & "'", -1) Then
                If collDadosPaci.Count < 1 Then
                    Return False
                End If

                Dim objRegistro As New ClasseORMDadosPaciente()
                objRegistro = DirectCast(collDadosPaci(1), ClasseORMDadosPaciente)
                If objRegistro IsNot Nothing Then
                    objRegistro.Status = 2
                    objRegistro.Valor = ""
                    If dbDadosPaci.Update(objRegistro) Then
                        UIni.INIWrite(DiretorioDadosPublico + "\agendas.INI", usuario.ToUpper, "META_CONECTADA", "0")
                    Else
                        utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "SetDadosVencidosMeta", "ETAPA_UPDATE", "Erro - " & dbDadosPaci.LastError.ToString, "600", dbDadosPaci.LastErrorDescription, "")
                        Return False
                    End If
                End If
            End If

        Catch ex1 As Exception
            Console.WriteLine("Erro: " & ex1.Message)
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "SetDadosVencidosMeta", "ETAPA_FINAL", "Erro", "400", ex1.Message, "")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Renews the long-lived business token once 50 or more days have passed since the
    ''' configuration date. That date comes from DATA_CONFIGURACAO_META in the account's INI
    ''' section, or else from data_assinatura in the stored JSON. The old token is exchanged through
    ''' the Graph API OAuth endpoint, asking for a 60-day token. The JSON is then saved with the new
    ''' token and today's date, and the INI date is reset. An expired-token answer with code 190
    ''' marks the account expired and returns True.
    ''' </summary>
    Public Shared Function RevalidarBusinessToken(Agenda As String) As Boolean
        Try
            Dim DataRevalidacao As DateTime
            Dim DIRINI As String = ""
            Dim Secao As String = ""
            Dim usParam As String = Agenda & ";" & "0"
            If Agenda <> "COMUMUSR" Then
                DIRINI = DiretorioDadosPublico + "\agendas.ini"
                Secao = Agenda
            Else
                DIRINI = DiretorioSistema + "\Doctors.ini"
                Secao = "METAOFICIAL"
            End If
            Dim dadosMeta As Dictionary(Of String, Object)
            ' TryParse uses the current culture, while the INI value is written as dd/MM/yyyy by
            ' cadastraDadosAPIMeta and by this method.
            If Not DateTime.TryParse(UIni.INIRead(DIRINI, Secao, "DATA_CONFIGURACAO_META", ""), DataRevalidacao) Then
                'não tem, obter dados da integracao tentar obter a Data revalidação
                dadosMeta = getDadosAPIMeta(usParam.Split(";"))
                If Not dadosMeta Is Nothing Then
                    If dadosMeta.ContainsKey("data_assinatura") Then
                        ' An unparseable data_assinatura becomes 100 days ago, which forces
                        ' renewal. When the key is absent, DataRevalidacao stays at
                        ' DateTime.MinValue, which also passes the 50-day test.
                        If Not DateTime.TryParse(dadosMeta.Item("data_assinatura").ToString, DataRevalidacao) Then
                            DataRevalidacao = Now.AddDays(-100)
                        End If
                    End If
                Else
                    Return False
                End If
            End If

            'revalidar somente quando estiver proximo da data de revalidação 
            If DateDiff(DateInterval.Day, DataRevalidacao, Now) >= 50 Then
                If dadosMeta Is Nothing Then
                    dadosMeta = getDadosAPIMeta(usParam.Split(";"))
                    If dadosMeta Is Nothing Then
                        Return False
                    End If
                End If
                ' This local hides the shared BUSINESS_TOKEN field, so the renewal does not change
                ' the copy cached for sending. That copy changes only when ObterDadosMeta next
                ' reads the stored JSON.
                Dim BUSINESS_TOKEN As String = ""
                If dadosMeta.ContainsKey("business_token") Then
                    BUSINESS_TOKEN = dadosMeta.Item("business_token").ToString
                End If

                Dim app_id As String = "YOUR_META_APP_ID"
                Dim app_secret As String = "YOUR_META_APP_SECRET"
                Dim urlRevalidacao As String = ""
                Dim RetornoRevalidacao As String
                Dim dicRevalidacao As New Dictionary(Of String, Object)
                urlRevalidacao = "https://graph.facebook.com/v22.0/oauth/access_token?grant_type=fb_exchange_token&client_id=" & app_id & "&client_secret=" & app_secret & "&fb_exchange_token=" & BUSINESS_TOKEN & "&set_token_expires_in_60_days=true"

                Try

                    Dim solicitacao As System.Net.HttpWebRequest = System.Net.WebRequest.Create(urlRevalidacao)
                    solicitacao.Method = "GET"
                    ' The 10-second timeout bounds only this renewal request; the send methods set
                    ' no timeout of their own.
                    solicitacao.Timeout = 10000 ' 10s
                    Dim respostaWeb As System.Net.HttpWebResponse = solicitacao.GetResponse()
                    Dim buscador As IO.StreamReader = New IO.StreamReader(respostaWeb.GetResponseStream())
                    RetornoRevalidacao = buscador.ReadToEnd()
                    buscador.Close()
                    respostaWeb.Close()
                Catch ex1 As System.Net.WebException
                    Dim msgTratativa As String = ""
                    If ex1.Response IsNot Nothing Then
                        Dim response As System.Net.HttpWebResponse = DirectCast(ex1.Response, System.Net.HttpWebResponse)
                        Dim statusCode As Integer = CInt(response.StatusCode)
                        Dim responseBody As String = ""
                        Using stream As IO.Stream = response.GetResponseStream()
                            Using reader As New IO.StreamReader(stream)
                                responseBody = reader.ReadToEnd()
                            End Using
                        End Using
                        If responseBody IsNot Nothing AndAlso responseBody <> "" Then
                            Dim resultados As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseBody)
                            If Not resultados Is Nothing AndAlso resultados.Count > 0 Then
                                ' Graph API error bodies hold an 'error' object with message and
                                ' code; valor("message") indexes that nested object late-bound.
                                For Each entry As KeyValuePair(Of String, Object) In resultados
                                    Dim chave As String = entry.Key
                                    Dim valor As Object = entry.Value
                                    If valor IsNot Nothing Then
                                        If valor("message").ToString.Contains("The token has expired on") AndAlso valor("code").ToString = "190" Then
                                            If SetDadosVencidosMeta(Agenda) Then
                                                Return True
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Any other HTTP or network error is logged and ends the renewal with False,
                    ' leaving dates and token unchanged.
                    msgTratativa = ""
                    msgTratativa = TrataErro_Meta(ex1)
                    Console.WriteLine("Erro ao enviar a requisição: " & msgTratativa)
                    utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "RevalidarBusinessToken", "ETAPA", "Erro ao obter business token", "400", msgTratativa, "")
                    Return False
                End Try

                'converter json
                dicRevalidacao = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(RetornoRevalidacao)
                If dicRevalidacao.ContainsKey("access_token") Then
                    BUSINESS_TOKEN = dicRevalidacao.Item("access_token").ToString
                    dadosMeta("business_token") = BUSINESS_TOKEN
                    ' data_assinatura is written as dd/MM/yyyy, the value read above when the INI
                    ' date is missing.
                    dadosMeta("data_assinatura") = Now.ToString("dd/MM/yyyy")
                    Try
                        ' These two keys were added by getDadosAPIMeta from the INI and are not
                        ' part of the record. Removing them keeps them out of the saved JSON, so
                        ' the next getDadosAPIMeta Add does not meet duplicates.
                        dadosMeta.Remove("NOME_TEMPLATE_ENVIO_AUTOMATICO_META")
                        dadosMeta.Remove("USA_META")
                    Catch
                    End Try

                    Dim dadosJson As String = Newtonsoft.Json.JsonConvert.SerializeObject(dadosMeta)
                    If atualizarDadosAPIMeta(Agenda, dadosJson) = False Then
                        Return False
                    End If
                Else
                    utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "RevalidarBusinessToken", "ETAPA_2", "Erro ao obter business token", "400", "Falha no token: " & RetornoRevalidacao, "")
                    Return False
                End If
                ' Resetting the INI date restarts the 50-day count.
                UIni.INIWrite(DIRINI, Secao, "DATA_CONFIGURACAO_META", Now.ToString("dd/MM/yyyy"))

            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial", "RevalidarBusinessToken", "ETAPA_3", "Erro", "500", ex.Message, "")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Makes sure dtGeralMedicos has rows. It loads them from the memory tables and, when that is
    ''' empty, asks MemoryTableDoctors to refresh the doctor table and reads again. Returns False
    ''' when still empty, or on an exception, which is logged.
    ''' </summary>
    Private Shared Function VerificaListaMedicos() As Boolean

        Try
            If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                dtGeralMedicos = dalMemoryTables.getTodosMedicos

                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                    'Tentar atualizar a memoria com informações de medicos
                    MemoryTableDoctors.AtualizarTabelaMedicos("")
                    dtGeralMedicos = dalMemoryTables.getTodosMedicos

                    If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdMetaOficial.vb", "VerificaListaMedicos", "", "Erro ao obter usuarios meicos", "", ex.Message, "")
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Returns the doctor row whose CODIGO equals usuario ignoring case, or Nothing when the list
    ''' cannot be loaded or has no match.
    ''' </summary>
    Private Shared Function ObtemDadosUsuarioMedico(usuario As String) As DataRow
        If VerificaListaMedicos() Then
            'Se não achar retornar nada.. como na função de verificação
            If Not dtGeralMedicos Is Nothing Then

                For Each rowMed As DataRow In dtGeralMedicos.Rows
                    If rowMed("CODIGO").ToString.ToUpper = usuario.ToUpper Then
                        Return rowMed
                    End If
                Next

            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same case-insensitive match on Codigo. Its answer decides between an agenda's own Meta
    ''' account and COMUMUSR in UsaMetaOficial and ProcessaWPPConfirmacaoAgendamento_Meta.
    ''' </summary>
    Private Shared Function IsUsuarioMedico(usuario As String) As Boolean

        If VerificaListaMedicos() Then
            'Se não achar retornar nada.. como na função de verificação
            If Not dtGeralMedicos Is Nothing AndAlso dtGeralMedicos.Rows.Count <> 0 Then

                For Each rowDR As Object In dtGeralMedicos.Rows
                    If rowDR("Codigo").ToString.ToUpper = usuario.ToUpper Then
                        Return True
                    End If
                Next

            End If
        End If
        Return False

    End Function

#End Region

    ''' <summary>
    ''' Finds the normalised doctor name for an agenda, first by an exact doctor-code match. When
    ''' asked, it then looks up the agenda's owner in ListaAgenda. Dono may list several codes
    ''' separated by commas, and the first one counts, so 'MEDA, MEDB' gives MEDA. Empty text means
    ''' nothing matched.
    ''' </summary>
    Private Function getNomeMedicoByAgenda(NomeAgenda As String, Optional TambemBuscarPorNomeDono As Boolean = False) As String
        Dim NomeMedico As String = ""
        Dim NomeAgDorreVex As String = ""
        Dim sql As String = "select * from ListaAgenda where NomeAgenda='@NomeAgenda'"
        NomeAgenda = NomeAgenda.Trim.ToUpper
        Try
            Dim dt As DataTable = dalMemoryTables.getTodosMedicos

            For Each rowDr As DataRow In dt.Rows
                NomeAgDorreVex = rowDr("Codigo").ToString.Trim.ToUpper
                If NomeAgDorreVex = NomeAgenda Then
                    NomeMedico = utilGenerics.getStringNormalizada(rowDr("Nome").ToString.Trim)
                    Exit For
                End If
            Next

            'SE NÃO ACHOU... É AGENDA COMPARTILHADA... ENTÃO BUSCAMOS PELO DONO DELA
            If NomeMedico = "" AndAlso TambemBuscarPorNomeDono Then
                Dim dtMemo As DataTable = dalMemoryTables.getDataTableBySQL(sql.Replace("@NomeAgenda", NomeAgenda))
                Dim DonoAgenda As String = ""
                If Not dtMemo Is Nothing AndAlso Not dtMemo.Rows Is Nothing AndAlso dtMemo.Rows.Count > 0 Then
                    Dim dono1() As String = dtMemo.Rows(0)("Dono").ToString.Trim.Split(",")
                    DonoAgenda = dono1(0).ToString.Trim.ToUpper

                    For Each rowDr As DataRow In dt.Rows
                        NomeAgDorreVex = rowDr("Codigo").ToString.Trim.ToUpper
                        If NomeAgDorreVex = DonoAgenda Then
                            NomeMedico = utilGenerics.getStringNormalizada(rowDr("Nome").ToString.Trim)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            'Alguma falha ... retorna uma aspas simple' 
            NomeMedico = "'"
        End Try
        Return NomeMedico
    End Function

    ''' <summary>
    ''' Fills the confirmation path template. NS keeps only its digits, and the appointment code
    ''' gets '-' plus the double mod-11 check digits from utilDV. Spaces are removed from the phone,
    ''' and Excluir selects exc=s or exc=n.
    ''' </summary>
    Private Function getUrlCompletaConfirmacaoAgendamento(NumSerie As String, AgendaName As String, CodAgendamento As String, Fone As String, Excluir As Boolean) As String
        Dim url As String = UrlConfirmacaoAgendamentoPadrao
        Dim ns As String = utilGenerics.getNumerosFromString(NumSerie)
        Dim cod As String = CodAgendamento & "-" & utilDV.getDigVerificadorDuploMod11(CodAgendamento)
        url = url.Replace("{NS}", ns)
        url = url.Replace("{AGENDA}", AgendaName)
        url = url.Replace("{CODAGENDAMENTO}", cod)
        url = url.Replace("{FONE}", Fone.Replace(" ", ""))
        url = url.Replace("{EXC}", CStr(IIf(Excluir, "exc=s", "exc=n")))
        Return url
    End Function
    ''' <summary>
    ''' Builds '{NS}/{PARAMS}'. NS is the first 10 digits of the serial number, and PARAMS is
    ''' 'AGENDA|TYPE|code' in Base64 and then URL-encoded. Type A appends the appointment code and
    ''' type M the patient code, as in 'AGENDA1|A|57'. Fewer than 10 digits makes Substring throw,
    ''' and the template is then returned with its placeholders unreplaced.
    ''' </summary>
    Private Function getUrlCompletaAreaPaciente(NumSerie As String, AgendaName As String, TipoURL As String, Optional CodAgendamento As String = "", Optional CodPaciente As String = "") As String
        Dim url As String = UrlAreaPaciente
        Dim ns As String = utilGenerics.getNumerosFromString(NumSerie)
        Dim params As String = ""

        Try
            ns = ns.Substring(0, 10)
            url = url.Replace("{NS}", ns)
            params = AgendaName.ToUpper & "|" & TipoURL.ToUpper & "|"
            If TipoURL = "A" Then
                params &= CodAgendamento
            ElseIf TipoURL = "M" Then
                params &= CodPaciente
            End If
            Dim paramsBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(params)
            Dim paramBase64 As String = ""
            paramBase64 = System.Convert.ToBase64String(paramsBytes)
            ' URL encoding is needed because Base64 can contain '+', '/' and '='; HttpUtility
            ' writes '=' as %3d.
            Dim paramsSCape As String = System.Web.HttpUtility.UrlEncode(paramBase64)
            url = url.Replace("{PARAMS}", paramsSCape)
        Catch ex As Exception

        End Try

        Return url
    End Function
    ''' <summary>
    ''' Fills '?NS=..&amp;id=..&amp;op=..'. The serial drops '/', the text 'DO' and '-', so
    ''' 'DO-1234/56' gives '123456'. Id 88 with operation 1 then yields
    ''' '?NS=123456&amp;id=88&amp;op=1'.
    ''' </summary>
    Private Function getUrlCompletaImpressos(NumSerie As String, idImpresso As String, tipoOperacao As String) As String
        Dim url As String = UrlImpressos
        Dim ns As String = NumSerie
        ns = ns.Replace("/", "").Replace("DO", "").Replace("-", "")
        Dim params As String = ""
        Try

            url = url.Replace("@NS", ns)
            url = url.Replace("@IDIMPRESSO", idImpresso)
            url = url.Replace("@OPERACAO", tipoOperacao)

        Catch ex As Exception
            Return ""
        End Try

        Return url
    End Function
    ''' <summary>
    ''' Loads the account's credentials and returns its phone number id, or empty text. A failed
    ''' load leaves whatever PHONE_ID an earlier account set.
    ''' </summary>
    Public Shared Function getPhoneID(usuarioRemetente As String) As String
        Dim MsgRetornoErro As String = ""
        ObterDadosMeta(usuarioRemetente, MsgRetornoErro)
        If PHONE_ID IsNot Nothing AndAlso PHONE_ID <> "" Then
            Return PHONE_ID
        End If
        Return ""
    End Function

    ''' <summary>
    ''' First name for greetings that keeps a title. When the first word contains 'dr', ignoring
    ''' case, the next word is kept too: 'Dra. Fulana de Tal' gives 'Dra. Fulana', while 'Fulana de
    ''' Tal' gives 'Fulana'. Double spaces are reduced once before the split.
    ''' </summary>
    Private Function getPrimeiroNomeMedico(nome As String) As String
        Try
            nome = nome.Replace("  ", " ").Trim
            Dim arrayNome As String() = nome.Split(" ")
            If arrayNome(0).Trim.ToLower.Contains("dr") Then
                If arrayNome.Length >= 2 Then
                    Return utilGenerics.getStringNormalizada(arrayNome(0)) & " " & utilGenerics.getStringNormalizada(arrayNome(1))
                Else
                    Return utilGenerics.getStringNormalizada(arrayNome(0))
                End If
            Else
                Return utilGenerics.getStringNormalizada(arrayNome(0))
            End If

        Catch ex As Exception
            Return utilGenerics.getStringNormalizada(nome)
        End Try

    End Function

    ''' <summary>
    ''' Saves a queue row. When the data layer reports error 9, the current record is read by IDSeq,
    ''' its Position is copied onto orm and the update is tried once more. The text in t tags the
    ''' log stages of this method.
    ''' </summary>
    Public Function setUpdateWPP(orm As ClasseORMListaEnvioMensagens) As Boolean
        Dim t As String = "WIKOLIAW"
        Dim MsgRetorno As String = ""
        If (dbLstMsg Is Nothing OrElse dbLstMsg.Table Is Nothing) OrElse (dbLstMsg.Table.IsOpen = False) Then
            Dim MsgAbertura As String = ""
            If AbrirConexao(MsgAbertura) = False Then
                MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "setUpdateWpps", t & ":etapa_1", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, MsgRetorno, "")
                Return False
            End If
        End If

        Try
            If dbLstMsg.Update(orm) = False Then
                If dbLstMsg.LastError = 9 Then
                    'Erro 9: Cannot update record. Another user has updated it after it has been read.
                    Dim oCurrObjLstMsg As New ClasseORMListaEnvioMensagens
                    If dbLstMsg.GetById(oCurrObjLstMsg, orm.IDSeq) Then
                        DirectCast(orm, IClasseORM).Position = DirectCast(oCurrObjLstMsg, IClasseORM).Position
                        If dbLstMsg.Update(orm) = False Then
                            MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                            utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "setUpdateWpps", t & ":etapa_2", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, MsgRetorno, "")
                            Return False
                        End If
                    Else
                        MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                        utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "setUpdateWpps", t & ":etapa_3", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, MsgRetorno, "")
                        Return False
                    End If
                Else
                    MsgRetorno = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                    utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "setUpdateWpps", t & ":etapa1", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, MsgRetorno, "")
                    Return False
                End If
            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioWPP("cmdEnvioWpps", "setUpdateWpps", t & ":excecao", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, ex.ToString, "")
            Return False
        End Try

        Return True

    End Function

    Public Function ReplaceMacrosGerais(mensagem As String, Optional MacrosToReplace As String = "") As String
        Dim msg As String = mensagem

        msg = msg.Replace("@NOMEFANTASIA", NomeFantasiaSMS)
        msg = msg.Replace("@DATAATUAL", Now.ToString("dd/MM/yyyy"))
        msg = msg.Replace("@HORAATUAL", Now.ToString("HH:mm"))

        'Macros repassados como parametro .. por exemplo do template manulas
        If MacrosToReplace <> "" Then
            Dim arrMacros() As String
            arrMacros = MacrosToReplace.Trim.Split("|")
            Dim macroSimples As String
            Dim auxmsg() As String = Nothing
            For Each macroSimples In arrMacros
                auxmsg = Nothing
                auxmsg = macroSimples.Trim.Split(">")
                ' A pair whose value itself contains '>' splits into three parts and is skipped,
                ' as is a piece with no '>'.
                If UBound(auxmsg) = 1 Then
                    msg = msg.Replace(auxmsg(0), auxmsg(1))
                End If
            Next
        End If

        'tratamentos da macro de  encaixe ->
        If msg.Contains("TT:TT") Or msg.Contains("MM:MM") Or msg.Contains("NN:NN") Then
            Dim pAux As String = " (encaixe)"
            msg = msg.Replace("  ", " ")
            msg = msg.Replace("as TT:TT", pAux).Replace("as MM:MM", pAux).Replace("as NN:NN", pAux)
            msg = msg.Replace("às TT:TT", pAux).Replace("às MM:MM", pAux).Replace("às NN:NN", pAux)
        End If

        Return msg

    End Function

    ''' <summary>
    ''' Normalises a Brazilian phone to +55 form once brackets, dashes and spaces are removed. An
    ''' 11-digit number loses a leading 0. Ten digits get '9' after the area code, 8 digits get
    ''' dddPadrao plus '9', and 9 digits get dddPadrao. Other lengths under 11 return a format error
    ''' text. Numbers starting with 55 get '+', and other 11-digit results get '+55'. Empty input
    ''' returns a text error, and errors always come back as text.
    ''' </summary>
    Public Shared Function TratarTelefone(ByVal Telefone As String) As String
        Dim Retorno As String = ""

        If Telefone = "" Then
            Return "Erro; Numero de telefone vazio"
        End If

        ' Example: '(11) 3333-4444' becomes '1133334444' (10 digits), then '11933334444', then
        ' '+5511933334444'.
        TratarTelefone = Telefone

        TratarTelefone = TratarTelefone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "")

        TratarTelefone = TratarTelefone.Trim

        If TratarTelefone = "" Then
            Return "Erro; Numero de telefone vazio"
        End If

        'PADRÃO DE TELEFONES 
        'máxima quantidade de números disponíveis no Brasil. O Brasil possui 10 dígitos para números fixos: 2 dígitos para o código de área 
        'e 8 dígitos para o número. Para celulares, temos 11 dígitos: 2 para o DDD e 9 para o número

        If TratarTelefone.Length = 11 Then
            ' '01198765432' drops the 0 and, now 10 digits, becomes '11' & '9' & '98765432' =
            ' '11998765432' in the next step.
            If TratarTelefone.Substring(0, 1) = "0" Then
                TratarTelefone = TratarTelefone.Remove(0, 1)
            End If
        End If

        If TratarTelefone.Length < 11 Then
            If TratarTelefone.Length = 10 Then
                Dim ddd As String = ""

                ddd = TratarTelefone.Substring(0, 2)
                TratarTelefone = TratarTelefone.Remove(0, 2)
                TratarTelefone = ddd & "9" & TratarTelefone

            Else

                If TratarTelefone.Length = 8 Then
                    ' With dddPadrao '21', '98765432' becomes '21998765432' and finally
                    ' '+5521998765432'.
                    TratarTelefone = dddPadrao & "9" & TratarTelefone
                Else
                    If TratarTelefone.Length = 9 Then
                        TratarTelefone = dddPadrao & TratarTelefone
                    Else
                        Return "Erro; Numero de telefone com formato incorreto"
                    End If
                End If

            End If
        End If

        ' Handles a 12-digit number with a leading 0: '011987654321' becomes '11987654321', which
        ' then receives '+55'.
        If TratarTelefone.Length = 12 Then
            If TratarTelefone.Substring(0, 1) = "0" Then
                TratarTelefone = TratarTelefone.Remove(0, 1)
            End If
        End If

        ' '5511987654321' (13 digits) only gains '+'. The ElseIf compares two characters against
        ' the three-character '+55', so in effect only the length test decides. A result of 12 or
        ' more digits that does not start with 55 comes back with no prefix.
        If TratarTelefone.Substring(0, 2) = "55" Then
            TratarTelefone = "+" & TratarTelefone
        ElseIf TratarTelefone.Substring(0, 2) <> "+55" And TratarTelefone.Length = 11 Then
            TratarTelefone = "+55" & TratarTelefone
        End If

        Return TratarTelefone

    End Function

    ''' <summary>
    ''' Picks the phone for confirmation messages by the agenda option. Option 0 gives TELEFONE and
    ''' 1 gives TELEFONE2. Option 2 gives TELEFONE when it has 8 to 13 characters, else TELEFONE2.
    ''' Other values give TELEFONE2 when it has 8 to 13 characters, else TELEFONE. An empty phone
    ''' has length 0, so the other one is chosen.
    ''' </summary>
    Private Function getFoneEnviarWPPConfirmaAgendamento(Fone1 As String, Fone2 As String, Opcao As Integer) As String
        Select Case Opcao

            Case 0 'Telefone 1 sempre
                Return Fone1
            Case 1 'Telefone 2 sempre
                Return Fone2
            Case 2 'TELEFONE1 SE CELULAR SE NÃO TELEFONE 2
                If Fone1.Length >= 8 AndAlso Fone1.Length <= 13 Then
                    Return Fone1
                Else
                    Return Fone2
                End If
            Case Else 'Celular1 ou Celular2
                'Se os dois telefones forem celulares enviar para o telefone 1
                If Fone2.Length >= 8 AndAlso Fone2.Length <= 13 Then
                    Return Fone2
                Else
                    Return Fone1
                End If
        End Select

    End Function
    ''' <summary>
    ''' Trimmed [SMS] NomeFantasiaSMS, or [Empresa] NomeFantasia when that is blank; the result can
    ''' be empty.
    ''' </summary>
    Private Function getNomeFantasiaWPP() As String
        Dim nome As String = ""
        nome = UIni.INIRead(DoctorsINI, "SMS", "NomeFantasiaSMS", "").Trim
        If nome = "" Then
            nome = UIni.INIRead(DoctorsINI, "Empresa", "NomeFantasia", "").Trim
        End If

        Return nome

    End Function

    ''' <summary>
    ''' Turns a failed Graph API call into text. With an HTTP response it gives 'Error Code:
    ''' &lt;status&gt; &lt;body&gt;', such as 'Error Code: 400 {"error":...}', also echoed to the
    ''' console. Without a response it gives the exception message. ProcessaFilaDeWPPSPendentes_META
    ''' looks for 'error' in lower case, which 'Error Code' satisfies.
    ''' </summary>
    Public Shared Function TrataErro_Meta(ex As System.Net.WebException) As String
        Dim msgErro As String = ""
        If ex.Response IsNot Nothing Then
            Dim response As System.Net.HttpWebResponse = DirectCast(ex.Response, System.Net.HttpWebResponse)
            Dim statusCode As Integer = CInt(response.StatusCode)

            Dim responseBody As String = ""
            Using stream As IO.Stream = response.GetResponseStream()
                Using reader As New IO.StreamReader(stream)
                    responseBody = reader.ReadToEnd()
                End Using
            End Using
            msgErro = "Error Code: " & statusCode.ToString & " " & responseBody

            Console.WriteLine("Código de status: " & statusCode)
            Console.WriteLine("Corpo da resposta de erro: " & responseBody)
        Else
            Console.WriteLine("Erro ao enviar a requisição: " & ex.Message)
            msgErro = ex.Message
        End If
        Return msgErro
    End Function

    Private Function ConverteMacrosMetaEmComum(texto As String) As String
        Dim mensagem As String = ""
        Try
            mensagem = texto
            If mensagem <> "" Then
                mensagem = mensagem.ToUpper
                mensagem = mensagem.Replace("{{", "@")
                mensagem = mensagem.Replace("}}", "")
            End If
        Catch

        End Try

        Return mensagem

    End Function

#Region "Templates Meta"

    ''' <summary>
    ''' Reads the COMPONENTS field, the template component JSON, of record idRegistro in the
    ''' TEMPLATESMETA virtual table. cCODIGO_TABELA_META is set by AbrirConexao, so it is checked
    ''' only after the connection call. Non-positive ids, an open failure (LastErrorCode 1000) or no
    ''' match return empty text. nomeTemplate is not part of the filter.
    ''' </summary>
    Private Function ObterComponentsTemplate(nomeTemplate As String, idRegistro As Integer) As String
        If idRegistro <= 0 Then
            Return ""
        End If

        Dim MsgRetorno As String = ""
        If AbrirConexao(MsgRetorno) = False Then
            LastErrorCode = 1000
            LastErrorDescription = MsgRetorno
            LastError = -1
            Return ""
        End If

        If cCODIGO_TABELA_META <= 0 Then
            Return ""
        End If

        Dim objCampo As New ClasseORMVirtualTableField
        ' Example: table key 7 and record 42 give the filter IDTABELAVIRTUAL=7 AND IDREGISTRO=42
        ' AND CAMPO='COMPONENTS'.
        If dbVTablefd.GetByFilter(objCampo, True, 0, "*", "IDTABELAVIRTUAL=" & cCODIGO_TABELA_META.ToString & " AND IDREGISTRO=" & idRegistro.ToString & " AND CAMPO='COMPONENTS'", "", -1) Then
            If objCampo IsNot Nothing Then
                Return objCampo.Valor
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as ObterComponentsTemplate, but for the MODELO field, which is the template's
    ''' readable model text.
    ''' </summary>
    Public Function ObterTextoTemplate(idRegistro As Integer) As String
        If idRegistro <= 0 Then
            Return ""
        End If

        Dim MsgRetorno As String = ""
        If AbrirConexao(MsgRetorno) = False Then
            LastErrorCode = 1000
            LastErrorDescription = MsgRetorno
            LastError = -1
            Return ""
        End If

        If cCODIGO_TABELA_META <= 0 Then
            Return ""
        End If

        Dim objCampo As New ClasseORMVirtualTableField
        If dbVTablefd.GetByFilter(objCampo, True, 0, "*", "IDTABELAVIRTUAL=" & cCODIGO_TABELA_META.ToString & " AND IDREGISTRO=" & idRegistro.ToString & " AND CAMPO='MODELO'", "", -1) Then
            If objCampo IsNot Nothing Then
                Return objCampo.Valor
            End If
        End If
        Return ""
    End Function

    Private Function ObterBodyTemplate(templateName As String, templateComponents As String) As String
        If templateName = "" OrElse templateComponents = "" Then
            Return ""
        End If

        Try
            Dim dicMensagem As New Dictionary(Of String, Object) From {
                {"messaging_product", "whatsapp"},
                {"to", "@NUMERO_DESTINATARIO"},
                {"type", "template"}
            }
            Dim textoBody As String = ""
            Dim componentes As String = templateComponents.Trim
            Dim formatoParametros As String = "NAMED"
            Dim idioma As String = "pt_BR"
            ' COMPONENTS is stored as comma-separated objects, possibly with leading or trailing
            ' commas, so it is trimmed of commas and wrapped in brackets: '{…},{…},' becomes
            ' '[{…},{…}]'.
            Dim arrComponentes As JArray = JArray.Parse("[" & componentes.Trim.Trim(","c) & "]")
            Dim lstComponentes As New List(Of Object)

            For Each componente As JObject In arrComponentes
                Dim tipo As String = componente("type").ToString.ToUpper
                If tipo = "BODY" Then
                    Dim lstParametros As New List(Of Object)
                    textoBody &= componente("text").ToString
                    ' In the named form, each body_text_named_params entry becomes a parameter
                    ' with its parameter_name and the text '@' plus the upper-cased name.
                    If formatoParametros = "NAMED" AndAlso componente("example")?("body_text_named_params") IsNot Nothing Then
                        For Each parametro As JToken In componente("example")("body_text_named_params")
                            lstParametros.Add(New Dictionary(Of String, String) From {
                                {"type", "text"},
                                {"parameter_name", parametro("param_name").ToString},
                                {"text", String.Format("@{0}", parametro("param_name").ToString.ToUpper)}
                            })
                        Next
                    ElseIf formatoParametros = "POSITIONAL" AndAlso componente("example")?("body_text") IsNot Nothing Then
                        For Each parametro As JToken In componente("example")("body_text")(0)
                            lstParametros.Add(New Dictionary(Of String, String) From {
                                {"type", "text"},
                                {"text", parametro.ToString}
                            })
                        Next
                    End If
                    lstComponentes.Add(New Dictionary(Of String, Object) From {
                        {"type", "body"},
                        {"parameters", lstParametros.ToArray}
                    })
                ElseIf tipo = "BUTTONS" AndAlso componente("buttons") IsNot Nothing Then
                    ' indice counts every button in order, including types not handled here,
                    ' because the API addresses a button parameter by its position in the
                    ' template.
                    Dim indice As Integer = 0
                    For Each botao As JToken In componente("buttons")
                        Dim tipoBotao As String = botao("type").ToString.ToUpper
                        If tipoBotao = "URL" Then
                            Dim exemplo As String = botao("example")(0).ToString
                            Dim macroLink As String = ""
                            ' @LinkAreaPacienteAgendamento is tested before
                            ' @LinkAreaPacienteAgenda because the shorter name is contained in the
                            ' longer one. The chosen macro is upper-cased, as in @LINKAGENDAMENTO,
                            ' to match the 'macro>value' lists. An example containing none of
                            ' these names leaves the parameter text empty.
                            If exemplo.Contains("@LinkAgendamento") Then
                                macroLink = "@LinkAgendamento"
                            ElseIf exemplo.Contains("@LinkAreaPacienteAgendamento") Then
                                macroLink = "@LinkAreaPacienteAgendamento"
                            ElseIf exemplo.Contains("@LinkAreaPacienteAgenda") Then
                                macroLink = "@LinkAreaPacienteAgenda"
                            ElseIf exemplo.Contains("@LinkPesquisaAtendimento") Then
                                macroLink = "@LinkPesquisaAtendimento"
                            ElseIf exemplo.Contains("@LinkBaixarImpresso") Then
                                macroLink = "@LinkBaixarImpresso"
                            ElseIf exemplo.Contains("@LinkExibirImpresso") Then
                                macroLink = "@LinkExibirImpresso"
                            End If
                            lstComponentes.Add(New Dictionary(Of String, Object) From {
                                {"type", "button"},
                                {"sub_type", "url"},
                                {"index", indice},
                                {"parameters", New Object() {New Dictionary(Of String, String) From {
                                    {"type", "text"},
                                    {"text", macroLink.ToUpper}
                                }}}
                            })
                        ElseIf tipoBotao = "QUICK_REPLY" Then
                            ' A quick-reply button carries only its index; its reply arrives
                            ' through the button webhook that Atualiza_Agendamento_ReplyButton
                            ' reads.
                            lstComponentes.Add(New Dictionary(Of String, Object) From {
                                {"type", "button"},
                                {"sub_type", "quick_reply"},
                                {"index", indice}
                            })
                        End If
                        indice += 1
                    Next
                End If
            Next

            ' Resulting shape: {messaging_product, to:'@NUMERO_DESTINATARIO', type:'template',
            ' template:{name, language:{code:'pt_BR'}, components:[...]}}.
            dicMensagem.Add("template", New Dictionary(Of String, Object) From {
                {"name", templateName},
                {"language", New Dictionary(Of String, String) From {{"code", idioma}}},
                {"components", lstComponentes.ToArray}
            })

            Return Newtonsoft.Json.JsonConvert.SerializeObject(dicMensagem)
        Catch ex As Exception
            Dim msgLog As String = Now.ToString("dd/MM/yyyy") & " - MetaOfial: Obter Body template - " & ex.Message
            utilLogs.EscreveLogEmArquivo("MetaOficial", ex.Message)
        End Try

        Return ""
    End Function

#End Region

#Region "Rotina RoutesWHK - Status das mensagens"

    ''' <summary>
    ''' Records a sent message id (WAMID) with its chat id so that webhook callbacks can be matched.
    ''' With API 'A' plus both an appointment code and an agenda name, Extrainfo holds CODLSTMSG,
    ''' CODAGENDAMENTO and NOMEAGENDA. API 'B' stores the first code under BOT, and otherwise
    ''' Extrainfo is '{}'. Insert failures and exceptions return False silently.
    ''' </summary>
    Public Shared Function gravarEnvioRoutesWHK(WAMID As String, CHATID As String, Status As String, Optional CodigoLstMsg As String = "", Optional CodigoAgendamento As String = "", Optional NomeAgenda As String = "", Optional NomeAPI As String = "A") As Boolean

        Dim msgRetornoErro As String = ""
        If AbrirConexao(msgRetornoErro) = False Then
            Return False
        End If

        Try
            Dim extrainfoDic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            If NomeAPI = "A" AndAlso Not CodigoAgendamento Is Nothing AndAlso CodigoAgendamento <> "" AndAlso NomeAgenda <> "" Then
                extrainfoDic.Add("CODLSTMSG", CodigoLstMsg)
                extrainfoDic.Add("CODAGENDAMENTO", CodigoAgendamento)
                extrainfoDic.Add("NOMEAGENDA", NomeAgenda)
            ElseIf NomeAPI = "B" Then
                extrainfoDic.Add("BOT", CodigoLstMsg)
            End If

            Dim orm As New ClasseORMRoutesWHK
            orm.WAMID = WAMID
            orm.ChatID = CHATID
            orm.NomeAPI = NomeAPI
            orm.Status = Status
            orm.Data = Now.ToString("yyyyMMdd")
            orm.Hora = Now.ToString("HH:mm")
            orm.Extrainfo = Newtonsoft.Json.JsonConvert.SerializeObject(extrainfoDic)

            If dbRoutesWHK.Insert(orm) Then
                Return True
            End If

        Catch ex As Exception

        End Try
        Return False
    End Function

#End Region

#Region "Dicionarios uteis para mensagens"
    ''' <summary>
    ''' Wraps the generated rows in a single section with the given title, which is the 'sections'
    ''' shape a list message expects.
    ''' </summary>
    Private Shared Function FormataListaEnvioMSG(sectionTittle As String, lstOpcoes As List(Of String)) As List(Of Object)
        Dim lstFinal As New List(Of Object)
        Dim Tamanho As Integer
        Tamanho = lstOpcoes.Count - 1

        lstFinal.Add(New Dictionary(Of String, Object) From {
                {"title", sectionTittle},
                {"rows", GeraLinhasListaEnvioMSG(lstOpcoes)}
            })
        Return lstFinal
    End Function

    ''' <summary>
    ''' Rows get ids '1' to 'n' and titles 'Opção 1' to 'Opção n', with the trimmed option text as
    ''' description; an empty list gives no rows.
    ''' </summary>
    Private Shared Function GeraLinhasListaEnvioMSG(ByVal lstOpcoes As List(Of String)) As List(Of Object)
        Dim lstOpcoesGeradas As New List(Of Object)
        Dim i As Integer
        Dim tamanho As Integer = lstOpcoes.Count - 1

        For i = 0 To tamanho
            lstOpcoesGeradas.Add(New Dictionary(Of String, String) From {
                {"id", (i + 1).ToString},
                {"title", "Opção " & (i + 1).ToString},
                {"description", lstOpcoes(i).Trim}
            })

        Next
        Return lstOpcoesGeradas
    End Function

    ''' <summary>
    ''' Buttons get ids '1' to 'n' in list order and the trimmed option text as title.
    ''' </summary>
    Private Shared Function FormataBotoesEnvio(ByVal lstBotoes As List(Of String)) As List(Of Object)
        Dim lstFinal As New List(Of Object)
        Dim i As Integer
        Dim tamanho As Integer = lstBotoes.Count - 1

        For i = 0 To tamanho
            lstFinal.Add(New Dictionary(Of String, Object) From {
                {"type", "reply"},
                {"reply", New Dictionary(Of String, String) From {
                    {"id", (i + 1).ToString},
                    {"title", lstBotoes(i).Trim}
                }}
            })
        Next


        Return lstFinal
    End Function


#End Region

#Region "Processar Lista de Mensagem - processo principal"
    ''' <summary>
    ''' Turns one appointment row into a queued confirmation message. Rows whose EnviarSMS flag
    ''' rules out sending, or that have no phone, are skipped with empty text. Otherwise it builds
    ''' the message from the account's readable template and the appointment macros, and inserts it
    ''' as pending with TipoCodDono A. It then sets the appointment's EnviarSMS to E and checks
    ''' token renewal. contagemPorAgenda counts inserts for the support-mode limit. Reaching the end
    ''' returns Nothing, whether or not the insert worked.
    ''' </summary>
    Public Function ProcessaWPPConfirmacaoAgendamento_Meta(ByVal r As DataRow, ByRef contagemPorAgenda As Integer, ByRef mdl As mdlAgendaSMSConfig) As String
        Dim orm As ClasseORMListaEnvioMensagens
        Dim arrNome() As String
        Dim codPaci As Integer

        Dim RetErro As String = ""
        ' Opens the tables and creates utilMacros, both used further down.
        AbrirConexao(RetErro)

        Dim EnviarSMS As String = ""
        Dim CodAgendamento As String = ""
        Dim NomePac As String = ""
        Dim NomePacCompleto As String = ""
        Dim DataAg As String = ""
        Dim HoraAg As String = ""
        Dim NomeAG As String = ""
        Dim NomeMed As String = ""
        Dim QuoteChar As String = "'"
        Dim FoneAG As String = ""
        Dim Fone2 As String = ""
        Dim LinkConfirma As String = ""
        Dim LinkHomePaciente As String = ""
        Dim LinkAgendamento As String = ""
        Dim MacroSalvo As String = ""
        Dim FoneEnviarWPP As String = ""
        Dim NomeAgenda As String = ""
        Dim KEY As String = ""
        Dim textoTemplate As String = ""

        KEY = "0110"

        'Rotina para confirmar se o sistema esta liberado para gerar mensagens Zap.
        If IsNsSuporte() AndAlso WPPModoLog = False Then
            ' Under support mode, and not in log mode, rows are skipped once contagemPorAgenda
            ' reaches 10.
            If contagemPorAgenda >= 10 Then Return ""
        End If


        ' With NOVOTIPOENVIO 'S', only an empty flag, E or X skips the row; the older layout also
        ' skips N. E is what this method writes after queuing, so an appointment is not queued
        ' twice.
        If r.Item("NOVOTIPOENVIO").ToString.Trim = "S" Then
            EnviarSMS = r.Item("EnviarSMS").ToString.Trim
            If EnviarSMS.Trim = "" OrElse EnviarSMS.Contains("E") Or EnviarSMS.Contains("X") Then Return ""
        Else
            EnviarSMS = r.Item("EnviarSMS").ToString.Trim
            If EnviarSMS.Trim = "" OrElse EnviarSMS.Contains("N") Or EnviarSMS.Contains("E") Or EnviarSMS.Contains("X") Then Return ""      'Nenhum SMS foi enviado'
        End If

        KEY = "0110"
        codPaci = 0
        Integer.TryParse(r.Item("CODPACIENTE").ToString.Trim, codPaci)
        arrNome = Nothing
        CodAgendamento = r.Item("CODAGENDAMENTO").ToString.Trim
        NomeAG = r.Item("NOMEAGENDA").ToString.Trim
        NomePacCompleto = utilGenerics.getStringNormalizada(r.Item("NOMEPACIENTE").ToString.Trim)
        arrNome = NomePacCompleto.Split(" ")
        ' The first word of the normalised name is the simple first name used for
        ' @NOMEPACIENTESIMPLES.
        NomePac = arrNome(0)

        KEY = "0111"
        FoneAG = utilGenerics.getNumerosFromString(r.Item("TELEFONE").ToString.Replace(" ", "").Trim)
        Fone2 = utilGenerics.getNumerosFromString(r.Item("TELEFONE2").ToString.Replace(" ", "").Trim)
        If FoneAG.Trim = "" AndAlso Fone2.Trim = "" Then Return ""  'NÂO TEMOS TELEFONES PARA ENVIAR A MENSAGEM'


        ' NOMEMEDICO from the row wins; when it is empty, the name of the agenda's doctor, or of
        ' its owner, is looked up.
        NomeMed = CStr(IIf(r.Item("NOMEMEDICO").ToString.Trim.Length > 0, r.Item("NOMEMEDICO").ToString.Trim.ToUpper, getNomeMedicoByAgenda(NomeAG.ToUpper, True)))
        ' Keeps the first 10 characters of DATA, so 'dd/MM/yyyy 00:00:00' becomes 'dd/MM/yyyy'.
        ' Shorter text makes Substring throw.
        DataAg = r.Item("DATA").ToString.Trim.Substring(0, 10)
        HoraAg = r.Item("HORA").ToString.Trim.ToUpper

        KEY = "0112"
        FoneEnviarWPP = getFoneEnviarWPPConfirmaAgendamento(FoneAG, Fone2, mdl.SMSConfirmaAgendaFoneAEnviar)

        KEY = "0113"
        ' The confirmation link embeds the chosen phone, so it has to be computed after
        ' FoneEnviarWPP.
        LinkConfirma = getUrlCompletaConfirmacaoAgendamento(Principal.NS, NomeAG, CodAgendamento, FoneEnviarWPP, mdl.SMSConfirmaAgendaExcluirAoCancelar)

        '**********************************
        'OBTER AS DUAS AREAS DO PACIENTE
        '**********************************
        KEY = "0114"
        KEY = "0114-2"
        ' TEMFICHA '-1' means the patient has a record: the home link opens the patient area (type
        ' M), and the appointment link uses type A. Without a record, both links point to the
        ' appointment.
        If r.Item("TEMFICHA").ToString <> "" AndAlso r.Item("TEMFICHA").ToString = "-1" Then
            LinkHomePaciente = getUrlCompletaAreaPaciente(Principal.NS, NomeAG, "M", "", r.Item("CODPACIENTE").ToString)
            LinkAgendamento = getUrlCompletaAreaPaciente(Principal.NS, NomeAG, "A", CodAgendamento.ToString, "")
        Else
            LinkHomePaciente = getUrlCompletaAreaPaciente(Principal.NS, NomeAG, "A", CodAgendamento.ToString, "")
            LinkAgendamento = getUrlCompletaAreaPaciente(Principal.NS, NomeAG, "A", CodAgendamento.ToString, "")
        End If

        orm = New ClasseORMListaEnvioMensagens
        ' Macro list in 'MACRO>value|...' form for ReplaceMacrosGerais.
        ' @LINKAREAPACIENTEAGENDAMENTO comes before @LINKAREAPACIENTEAGENDA so the longer macro is
        ' replaced before its prefix can match.
        MacroSalvo = "@NOMEPACIENTESIMPLES>" & NomePac & "|" & "@PRIMEIRONOMEMEDICO>" & getPrimeiroNomeMedico(NomeMed) & "|" & "@NOMECOMPLETOPACIENTE>" & NomePacCompleto & "|" & "@NOMEMEDICO>" & utilGenerics.getStringNormalizada(NomeMed) & "|" & "@DATAAG>" & DataAg & "|" & "@HORAAG>" & HoraAg & "|" & "@PROTOCOLO>" & "Protocolo:" & QuoteChar & "|" & "@LINKAGENDAMENTO>" & LinkConfirma & "|" & "@LINKAREAPACIENTEAGENDAMENTO>" & LinkAgendamento & "|" & "@LINKAREAPACIENTEAGENDA>" & LinkHomePaciente

        'OBTER template
        KEY = "0115.1"
        Dim usuarioExibirCodFicha As Boolean = True
        Dim usuarioConsultaTemplate As String = NomeAG

        ' A non-doctor agenda uses the COMUMUSR account and the Doctors.ini template.
        ' CONTAMETAUSADA records that choice so the later send loads the same credentials.
        If IsUsuarioMedico(NomeAG) = False Then
            usuarioExibirCodFicha = False
            usuarioConsultaTemplate = "COMUMUSR"
        End If

        If usuarioExibirCodFicha = True Then
            textoTemplate = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAG, "TEXTO_TEMPLATE_ENVIO_AUTOMATICO_META", "")
            ' The readable text, not the send payload, becomes the row's Mensagem after {{macro}}
            ' is converted to @MACRO. The send itself later uses the stored payload.
            textoTemplate = ConverteMacrosMetaEmComum(textoTemplate)

        Else
            textoTemplate = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "METAOFICIAL", "TEXTO_TEMPLATE_ENVIO_AUTOMATICO_META", "")
            textoTemplate = ConverteMacrosMetaEmComum(textoTemplate)
        End If


        KEY = "0115"
        '**********************************
        'GERAR UMA MENSAGEM NA LISTA DE ENVIO
        '**********************************
        With orm

            .IDSeq = 0
            .Usuario = "DORREVEX"
            .Assunto = "Geracao WPP confirmacao de agendamento automatico"
            .Tipo = "M"
            .Status = "P"
            .Remetente = NomeAG
            ' Convert.ToInt32 throws on a non-numeric CODAGENDAMENTO, and this method has no Catch
            ' of its own.
            .CodigoDono = Convert.ToInt32(CodAgendamento)
            .TipoCodDono = "A"
            .Urgente = "N"
            .DataCriou = Now.ToString("yyyyMMdd")
            .HoraCriou = Now.ToString("HH:mm")
            .CodPaciente = codPaci
            ' Stored as 'phone|NAME', the layout that EnvioMensagem_Agendamento splits on '|'.
            .Destinatarios = FoneEnviarWPP & "|" & NomePacCompleto.ToUpper
            .Mensagem = ReplaceMacrosGerais(textoTemplate, MacroSalvo)
            .CONTAMETAUSADA = usuarioConsultaTemplate
        End With

        '**********************************
        'VERIFICAR SE EXISTE MACROS A SER USADA
        '**********************************

        KEY = "0116"

        ' Tokens left after the row's macros go to utilMacros. The appointment row r is passed so
        ' the Meta-specific appointment macros can draw on it.
        If orm.Mensagem.Contains("@") Then
            utilMacros.InicializarDados(orm.Remetente.ToUpper, orm.CodPaciente)
            orm.Mensagem = utilMacros.SubstituiMacrosComuns(orm.Mensagem, 0, 0, 0)
            orm.Mensagem = utilMacros.ResolverMacrosNovasAgendamento_META(orm.Mensagem, orm.Remetente, Nothing, r)
        End If

        KEY = "0117"

        'Inserir o envio automático de whatsapp para o Agendamento em ListaEnvioMensagens
        If dbLstMsg.Insert(orm) Then
            ' Counted only after a successful insert, so failed inserts do not use up the
            ' support-mode limit.
            contagemPorAgenda += 1
            'atualizar no cadastro de agendamento a permissão para enviar o SMS
            NomeAgenda = "AGENDA_" & NomeAG.ToUpper
            ' Both placeholders are plain text replacements: AGENDA_AGENDA1 and 57 give 'select
            ' top 1 * from AGENDA_AGENDA1 where codagendamento=57'.
            Dim sqlStr As String = "select top 1 * from @AgendaMedica where codagendamento=@codAgendamento"
            Dim dtAgendamento As New DataTable
            If dbAgendaMedica Is Nothing Then
                dbAgendaMedica = New dalAgendaMedica(cmd)
            End If

            KEY = "0118"
            dtAgendamento = dbAgendaMedica.dbSelectToDataTable(sqlStr.Replace("@AgendaMedica", NomeAgenda).Replace("@codAgendamento", CodAgendamento))

            If Not dtAgendamento Is Nothing AndAlso dtAgendamento.Rows.Count > 0 Then
                KEY = "0119"
                Dim mdlAgendamento As mdlAgendaMedica = New mdlAgendaMedica(dtAgendamento.Rows(0))
                ' Updating only when the codes match prevents a different appointment from being
                ' marked as queued.
                If Not mdlAgendamento Is Nothing AndAlso mdlAgendamento.CodAgendamento.ToString = CodAgendamento Then
                    KEY = "0120"
                    mdlAgendamento.NomeAgenda = NomeAG.ToUpper
                    ' E marks the appointment as queued, and the EnviarSMS test at the top of this
                    ' method then skips it.
                    mdlAgendamento.EnviarSMS = "E"
                    mdlAgendamento.Observacao = mdlAgendamento.Observacao & vbCrLf

                    If dbAgendaMedica Is Nothing Then
                        dbAgendaMedica = New dalAgendaMedica(cmd)
                    End If

                    KEY = "0121"
                    Dim qntUpdate As Integer = 0
                    qntUpdate = dbAgendaMedica.dbUpdate(mdlAgendamento)
                End If
            End If
            ' Token renewal is checked after each queued message. RevalidarBusinessToken makes no
            ' network request while fewer than 50 days have passed.
            RevalidarBusinessToken(usuarioConsultaTemplate)
        End If

    End Function
#End Region
    ''' <summary>
    ''' Queue statuses as stored in ListaEnvioMensagens.Status; getStatusStringByEnum maps them to
    ''' P, E, C and F.
    ''' </summary>
    Public Enum enumTipoStatus
        ePendentes = 0
        eEnviados = 1
        eCancelados = 2
        eFalharam = 3
    End Enum

    ''' <summary>
    ''' Sends one pending queue row (Status P, Tipo M) when its schedule, the support-mode limit and
    ''' the batch pacing allow it. Appointment rows (A or G with an owner code and a sender) get
    ''' appointment macros and go to EnvioMensagem_Agendamento; other rows go to
    ''' EnvioMensagem_Template_Manual. On success the row becomes E with the message id and True is
    ''' returned. Serious failures mark the row F. In log mode the row is written to a log file
    ''' instead of being sent.
    ''' </summary>
    Public Function ProcessaFilaDeWPPSPendentes_META(ByRef objWPP As ClasseORMListaEnvioMensagens, Optional ByRef TotalEnviadosDaFila As Integer = 0) As Boolean
        Dim ret_erro As String = ""
        Dim objAg As mdlAgendaMedica

        If AbrirConexao(ret_erro) = False Then
            If IsModoDebug Then utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "ProcessaFilaDeWPPSPendentes_META", "INICIAL", "ERRO PARA ABRIR BANCO DE DADOS", 0, ret_erro, "")
            Return False
        End If

        Dim podeEnviar As Boolean = False
        Dim DataAtual As String = Now.ToString("yyyyMMdd")
        Dim HoraAtual As String = Now.ToString("HH:mm")
        Dim KEY As String = ""

        Dim TipoWPP As Boolean = False
        Dim linkAreaPaciente As String = ""
        Dim linkAreaPacienteAgendamento As String = ""
        Dim MsgRetornoAPI_WPPS As String = ""


        Try
            If objWPP.Status <> "P" Then Return False
            If objWPP.Tipo <> "M" Then Return False
            podeEnviar = False

            Dim QntEnviosObjWPP As Int16 = objWPP.QntEnvios
            ' QntEnvios is an Int16, so the increment stops at 32759, below its 32767 limit.
            If QntEnviosObjWPP < 32759 Then QntEnviosObjWPP += 1
            ' Dates are yyyyMMdd and times HH:mm fixed-width strings, so string comparison orders
            ' them correctly. An empty DataEnviar means send now, and an empty HoraEnviar means
            ' any time on or after that date.
            If objWPP.DataEnviar.Length = 0 Then
                podeEnviar = True
            ElseIf objWPP.DataEnviar <= DataAtual Then
                If objWPP.HoraEnviar.Length = 0 OrElse objWPP.HoraEnviar <= HoraAtual Then
                    podeEnviar = True
                End If
            End If

            If IsNsSuporte() AndAlso WPPModoLog = False Then
                If TotalEnviadosDaFila >= 10 Then
                    podeEnviar = False
                End If
            End If

            'VERIFICAR SE PODE ENVIAR - SE FOR UMA MENSAGEM DISPARADA POR AGENDAMENTO (POI ENVIO HISTORIO)
            'VERIFICAR SE O ENVIO ESTA PAUSADO POR USAR ENVIO EM LOTE.. E A CONTA DE MENSAGEM CHEGOU AO NUMERO PARA PAUSAR.
            If (EnvioDeMsgsAutEmLotesPausados_WPP = True) AndAlso (objWPP.TipoCodDono.ToUpper = "A") Then
                ' Batch pacing for appointment messages. Within a batch, each send moves the next
                ' allowed time IntervaloEntreMensagens_WPP seconds ahead. After TamanhoDoLote_WPP
                ' counted sends, the counter resets and the wait becomes IntervaloEntreLotes_WPP
                ' minutes, but the message that closes the batch is still sent. Example: batch 20,
                ' 5 s and 10 min give 20 sends 5 s apart, a 21st send, then a 10-minute pause.
                ' Rows that arrive too early stay as stored.
                If TempoProximoEnvioMsgAut_WPP < Date.Now() Then
                    If ContadorEnviosMsgAut_WPP < TamanhoDoLote_WPP Then
                        ContadorEnviosMsgAut_WPP += 1
                        TempoProximoEnvioMsgAut_WPP = Date.Now.AddSeconds(IntervaloEntreMensagens_WPP)
                    Else
                        ContadorEnviosMsgAut_WPP = 0
                        TempoProximoEnvioMsgAut_WPP = Date.Now.AddMinutes(IntervaloEntreLotes_WPP)
                    End If

                Else
                    podeEnviar = False
                End If
            End If

            If podeEnviar Then
                KEY = "0510"

                Dim params As String = ""
                ' A and G rows with an owner code and a sender are treated as appointment messages
                ' (TipoWPP); other rows take the manual-template path.
                If objWPP.TipoCodDono.ToUpper = "A" Or objWPP.TipoCodDono.ToUpper = "G" Then
                    'SE afor Macros de Agendamento de Qualquer Tipo
                    If objWPP.CodigoDono > 0 AndAlso objWPP.Remetente.Trim.Length > 0 Then
                        TipoWPP = True
                        KEY = "0515"

                        'Obter Agendamento (qndo for referente a Agend 
                        KEY = "0520"
                        objAg = cmdAgendaMedica.getObjByCodAgendamento(objWPP.CodigoDono, objWPP.Remetente, cmd)
                        If Not objAg Is Nothing Then
                            KEY = "0525"
                            ' A mismatch returns False without saving anything, so the row stays
                            ' as stored.
                            If objAg.CodAgendamento <> objWPP.CodigoDono Then
                                Dim msgResumo As String = "Objeto Agendamento não cofere com Objeto WPP"
                                Dim msgDetalheErro As String = "objAg.CodAgendamento diferente de objWPP.CodDono  " & cmdAgendaMedica.LastEventDescription
                                utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial.vb", "ProcessaFilaDeWPPPendentes", KEY.ToString, msgResumo, objWPP.IDSeq, msgDetalheErro, "")
                                Return False
                            End If
                            KEY = "0530"
                            'Macros queretornam o LKSHORT montando no Dorrevex
                            Dim linkShort As String = "http://short.example/u/@keyUrlShort"
                            Dim pacienteNomeSimples As String = utilGenerics.getStringNormalizada(objAg.NomePaciente.ToString.Trim)
                            KEY = "0535"
                            Dim arrNomePaciente() As String = pacienteNomeSimples.Split(" ")
                            Dim primeiroNomePaciente As String = arrNomePaciente(0)
                            Dim dataDaConsulta As String = objAg.Data
                            Dim horaDaConsulta As String = objAg.Hora.ToUpper
                            Dim nomeCompletoMedico As String = getNomeMedicoByAgenda(objWPP.Remetente.ToUpper, True)
                            Dim linkConfirmacao As String = ""
                            Dim protocoloAgendamento As String = ""

                            KEY = "0540"
                            Dim SMSExcluirAgendamentoCancelado As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", objWPP.Remetente, "SMSExcluirAgendamentoCancelado", "0").Trim
                            ' The agenda setting stores '-1' for yes; any other value means no.
                            Dim excluirAoCancelar As Boolean = CBool(IIf(SMSExcluirAgendamentoCancelado = "-1", True, False))
                            linkConfirmacao = getUrlCompletaConfirmacaoAgendamento(Principal.NS, objWPP.Remetente, CStr(objAg.CodAgendamento), objAg.Telefone, excluirAoCancelar)
                            KEY = "0545"

                            KEY = "0556"
                            'Verificar se há dados de paciente
                            'Se o usuario tiver dados de pacientes nas fichas utilizar a area do paciente
                            If objAg.TemFicha.ToString <> "" AndAlso objAg.TemFicha.ToString = "-1" Then
                                linkAreaPaciente = getUrlCompletaAreaPaciente(Principal.NS, objWPP.Remetente, "M", "", objAg.CodPaciente.ToString)
                                linkAreaPacienteAgendamento = getUrlCompletaAreaPaciente(Principal.NS, objWPP.Remetente, "A", objAg.CodAgendamento.ToString, "")
                            Else
                                linkAreaPaciente = getUrlCompletaAreaPaciente(Principal.NS, objWPP.Remetente, "A", objAg.CodAgendamento.ToString, "")
                                linkAreaPacienteAgendamento = getUrlCompletaAreaPaciente(Principal.NS, objWPP.Remetente, "A", objAg.CodAgendamento.ToString, "")
                            End If

                            KEY = "0560"
                            ' Same macro list as ProcessaWPPConfirmacaoAgendamento_Meta, built
                            ' from the stored appointment; here @PROTOCOLO becomes 'Protocolo:'
                            ' with nothing after it.
                            params = "@NOMEPACIENTESIMPLES>" & primeiroNomePaciente & "|" & "@PRIMEIRONOMEMEDICO>" & getPrimeiroNomeMedico(nomeCompletoMedico) & "|" & "@NOMECOMPLETOPACIENTE>" & pacienteNomeSimples & "|" & "@NOMEMEDICO>" & utilGenerics.getStringNormalizada(nomeCompletoMedico) & "|" & "@DATAAG>" & dataDaConsulta & "|" & "@HORAAG>" & horaDaConsulta & "|" & "@PROTOCOLO>" & "Protocolo:" & protocoloAgendamento & "|" & "@LINKAGENDAMENTO>" & linkConfirmacao & "|" & "@LINKAREAPACIENTEAGENDAMENTO>" & linkAreaPacienteAgendamento & "|" & "@LINKAREAPACIENTEAGENDA>" & linkAreaPaciente
                        Else
                            'Não foi posivel achar o Agendamento .. caso tenha!!
                            Dim msgResumo As String = "Falha ao tentar encontrar um Agendamento para WPP"
                            Dim msgDetalheErro As String = "Chamou cmdAgendaMedica.getObjByCodAgendamento e não retornou o Agendamento. " & cmdAgendaMedica.LastEventDescription
                            utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial.vb", "ProcessaFilaDeWPPSPendentes", KEY.ToString, msgResumo, objWPP.IDSeq, msgDetalheErro, "")
                            ' A missing appointment is final: the row is marked F, so the Status P
                            ' check excludes it from later passes.
                            objWPP.Status = "F"
                            objWPP.ObsStatus = "Falha ao tentar encontrar um Agendamento para WPP"
                            setUpdateWPP(objWPP)

                            Return False
                        End If

                        KEY = "0565"
                        'VERIFICAR E SUBSTITUIR MACROS
                        objWPP.Mensagem = ReplaceMacrosGerais(objWPP.Mensagem, params)
                        If objWPP.Mensagem.Contains("@") Then
                            utilMacros.InicializarDados(objWPP.Remetente.ToUpper, objAg.CodPaciente)
                            objWPP.Mensagem = utilMacros.SubstituiMacrosComuns(objWPP.Mensagem, 0, 0, 0)
                            objWPP.Mensagem = utilMacros.ResolverMacrosNovasAgendamento_META(objWPP.Mensagem, objWPP.Remetente, objAg, Nothing)

                        End If

                    End If
                End If

                'OK .. Podemos enviar uma mensagem.

                KEY = "0570"
                objWPP.DataEnviou = Now.ToString("yyyyMMdd")
                objWPP.HoraEnviou = Now.ToString("HH:mm")
                ' Status E, the send time and the counter are set before sending. They reach the
                ' table only through setUpdateWPP, after a successful send or a marked failure.
                objWPP.Status = "E"
                objWPP.QntEnvios = QntEnviosObjWPP
                KEY = "0575"

                If TipoWPP = True Then
                    If WPPModoLog = False Then
                        KEY = "0580"
                        KEY = "0581"
                        'ENVIAR MENSAGEM USANDO O CHAT DE COMUNICAÇÃO

                        If EnvioMensagem_Agendamento(objWPP, objAg, params, MsgRetornoAPI_WPPS) Then
                            TotalEnviadosDaFila += 1

                            objWPP.ObsStatus = "Mensagem encaminhada para Meta"
                            ' IDMENSAGEM takes the first message id returned by the send;
                            ' Atualiza_StatusMsg_Whk later matches webhook status ids against it.
                            objWPP.IDMENSAGEM = MsgRetornoAPI_WPPS
                            KEY = "0582"
                            ' A failed save after a successful send is only logged; the message
                            ' has already gone out, so True is still returned.
                            If setUpdateWPP(objWPP) = False Then
                                Dim errorMsg As String = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                                utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "setUpdateWpps", KEY, "Erro ao tentar Update em ListaEnvioMensagens", objWPP.IDSeq, errorMsg, "")
                            End If
                            Return True
                        Else
                            KEY = "0585"
                            ' Only replies containing 'error' or 'erro' mark the row F. Any other
                            ' failure leaves the object changed in memory but unsaved.
                            If MsgRetornoAPI_WPPS.ToLower.Contains("error") OrElse MsgRetornoAPI_WPPS.ToLower.Contains("erro") Then
                                'Erro ao tentar enviar mensagem e um erro grave que precisa ser tratado como tal
                                objWPP.Status = "F"
                                ' Quotes are removed from the API text before it is stored in
                                ' ObsStatus.
                                objWPP.ObsStatus = MsgRetornoAPI_WPPS.Replace("""", "").Replace("'", "").Trim
                                utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "ProcessaFilaDeWPPSPendentes", KEY, "Erro ao tentar enviar mensagem de Whatsapp. ", objWPP.IDSeq, MsgRetornoAPI_WPPS.Trim, "")
                                Try

                                    setUpdateWPP(objWPP)

                                Catch ex As Exception
                                    utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "setUpdateWpps", KEY, "Erro ao tentar Update em ListaEnvioMensagens", objWPP.IDSeq, dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription, "")
                                End Try


                            End If
                        End If


                    Else
                        'se estiver, somente registrar acao em arquivo file.
                        Try
                            Dim pMsg As String = ""
                            ' Log mode writes '"IDSeq":{row json},' entries, and the row itself is
                            ' not updated.
                            pMsg = """" & objWPP.IDSeq.ToString & """:" & Newtonsoft.Json.JsonConvert.SerializeObject(objWPP) & ","
                            utilLogs.RegistraEnvioSMSModoLog(pMsg)
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    If WPPModoLog = False Then
                        KEY = "0580"
                        If EnvioMensagem_Template_Manual(objWPP, MsgRetornoAPI_WPPS, "") Then
                            TotalEnviadosDaFila += 1

                            objWPP.ObsStatus = "Mensagem encaminhada para Meta"
                            objWPP.IDMENSAGEM = MsgRetornoAPI_WPPS
                            KEY = "0582"
                            If setUpdateWPP(objWPP) = False Then

                                'Houve problemas mas vamos tentar continua
                                Dim errorMsg As String = dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription
                                utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "setUpdateWpps", KEY, "Erro ao tentar Update em ListaEnvioMensagens", objWPP.IDSeq, errorMsg, "")

                            End If
                            Return True

                        Else
                            KEY = "0589"
                            ' On the manual path, a reply containing '200' is not marked F; any
                            ' other failure is.
                            If MsgRetornoAPI_WPPS.ToLower.Contains("200") Then
                            Else
                                'Erro ao tentar enviar mensagem e um erro grave que precisa ser tratado como tal
                                objWPP.Status = "F"
                                objWPP.ObsStatus = MsgRetornoAPI_WPPS.Replace("""", "").Replace("'", "").Trim
                                utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "ProcessaFilaDeWPPSPendentes", KEY, "Erro ao tentar enviar mensagem de Whatsapp. ", objWPP.IDSeq, MsgRetornoAPI_WPPS.Trim, "")
                                Try

                                    setUpdateWPP(objWPP)

                                Catch ex As Exception
                                    utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial", "setUpdateWpps", KEY, "Erro ao tentar Update em ListaEnvioMensagens", objWPP.IDSeq, dbLstMsg.LastError.ToString & ": " & dbLstMsg.LastErrorDescription, "")
                                End Try

                            End If
                        End If


                    Else
                        'se estiver, somente registrar acao em arquivo file.
                        Try
                            Dim pMsg As String = ""
                            pMsg = """" & objWPP.IDSeq.ToString & """:" & Newtonsoft.Json.JsonConvert.SerializeObject(objWPP) & ","
                            utilLogs.RegistraEnvioSMSModoLog(pMsg)
                        Catch ex As Exception
                        End Try
                    End If
                End If

                KEY = "0590"

                ' 300 ms pause between rows. Successful sends return before it, so it runs after
                ' failed sends and in log mode.
                System.Threading.Thread.Sleep(300)

            End If
        Catch exP As Exception
            ' An exception marks the row F with the full exception text, taking it out of the
            ' pending set.
            Dim msgResumo As String = "Falha ao processar um ObjWPP individual"
            utilLogs.EscreveLogErroEnvioWPP("cmdMetaOficial.vb", "ProcessaFilaDeWPPSPendentes", KEY.ToString, msgResumo, objWPP.IDSeq, exP.ToString, "")
            objWPP.Status = "F"
            objWPP.ObsStatus = exP.ToString
            setUpdateWPP(objWPP)
            Return False
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reads up to 50 rows of Tipo 'W' with the status of St into colecao. Returns True when rows
    ''' were read. Both no rows (data layer error 9, LastError 0) and a real error (LastError set)
    ''' return False, so callers tell them apart by LastError.
    ''' </summary>
    Public Function getWPPSByStatus(St As enumTipoStatus, ByRef colecao As Collection) As Boolean
        Dim where As String = "TIPO='W' AND STATUS='@STATUS'"
        Dim data As String = Now.ToString("yyyyMMdd")
        Dim Status As String = getStatusStringByEnum(St)
        LastErrorDescription = ""
        LastError = 0

        If (dbLstMsg Is Nothing OrElse dbLstMsg.Table Is Nothing) OrElse (dbLstMsg.Table.IsOpen = False) Then
            Dim MsgRetorno As String = ""
            If AbrirConexao(MsgRetorno) = False Then
                LastError = 900
                LastErrorDescription = "Não foi possível abrir o banco de dados"
                Return False
            End If
        End If

        Try

            where = where.Replace("@STATUS", Status)

            'limitando a 50 linhas para não travar o servidor.
            If dbLstMsg.GetByFilter(colecao, True, 50, "*", where, "", 1) Then
                Return True
            Else
                If dbLstMsg.LastError = 9 Then
                    'Significa que não achou nenhuma mensagem com este característica
                    LastError = 0
                    LastErrorDescription = ""
                    Return False
                Else
                    'Algum erro ocorreu
                    LastError = CInt(dbLstMsg.LastError)
                    LastErrorDescription = dbLstMsg.LastErrorDescription
                    Return False
                End If
            End If

        Catch ex As Exception
            LastError = 800
            LastErrorDescription = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Maps the enum to the one-letter Status codes; an unmapped value returns empty text.
    ''' </summary>
    Private Function getStatusStringByEnum(en As enumTipoStatus) As String
        Dim str As String = ""

        Select Case en
            Case enumTipoStatus.ePendentes
                Return "P"
            Case enumTipoStatus.eFalharam
                Return "F"
            Case enumTipoStatus.eEnviados
                Return "E"
            Case enumTipoStatus.eCancelados
                Return "C"
        End Select

        Return str

    End Function

End Class
End Namespace
