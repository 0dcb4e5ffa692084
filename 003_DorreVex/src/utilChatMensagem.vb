' Manages chat conversations, their participants and their messages on top of five data-access
' tables, plus a direct record handle on the message file. The constructor stores the active
' user's code and opens every table. Most operations then read or write rows through filter
' strings built from conversation IDs and user codes. Sending a message inserts the message row
' and reads its new ID back through the record handle. It then raises each other participant's
' unread counter, writes one delivery record per participant and updates the conversation's
' last-message fields. Reading messages switches those delivery records to V, and a message counts
' as read once every recipient's record is V.
Imports ZenleTro
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms

Public Class utilChatMensagem

    ''' <summary>
    ''' Filter used by ObterConversasUsuario: Qualquer applies no type filter, and the other three
    ''' map to the stored conversation type letters C, V and G in that order.
    ''' </summary>
    Public Enum enumTipoConversaChat
        eTipoConversaChatQualquer
        eTipoConversaChatDoisUsuarios
        eTipoConversaChatVariosUsuarios
        eTipoConversaChatGrupo
    End Enum

    ''' <summary>
    ''' EnviarMensagemConversa always stores 0 in TipoMensagem, which is the value of
    ''' eTipoMensagemTexto.
    ''' </summary>
    Public Enum enumTipoMensagemChat
        eTipoMensagemTexto
        eTipoMensagemUsuarioEntrouConversa
        eTipoMensagemUsuarioSaiuConversa
    End Enum

    ''' <summary>
    ''' The Select in EnviarMensagemConversa turns these into the one-letter TipoItemAnexado codes;
    ''' Filme has no case there, so it sets no attachment field.
    ''' </summary>
    Public Enum enumTipoAnexoMensagem
        eTipoAnexoNenhum
        eTipoAnexoImagem
        eTipoAnexoArquivo
        eTipoAnexoFichaPaciente
        eTipoAnexoSom
        eTipoAnexoFilme
        eTipoAnexoMensagemResposta
        eTipoAnexoHistorico
    End Enum

    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    ''' <summary>
    ''' Every table below, including CHATMSG.DAT, is opened from this folder.
    ''' </summary>
    Private Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"

    ''' <summary>
    ''' User records filled by BuscarUsuariosSistema. Both name lookups scan only this collection,
    ''' so they return an empty string until it has been filled.
    ''' </summary>
    Private usuariosSistema As New Collection
    ''' <summary>
    ''' Code of the user this instance acts for: the sender of messages, the admin of new
    ''' conversations and the default user in queries.
    ''' </summary>
    Private UsuarioAtivoSistema As Long
    ''' <summary>
    ''' Declared WithEvents so the CreateNewObject handlers below can supply the record type each
    ''' table fills.
    ''' </summary>
    Private WithEvents dbChatConversa As ClasseDataAccess
    Private WithEvents dbChatUsuario As ClasseDataAccess
    Private WithEvents dbChatMensagem As ClasseDataAccess
    Private WithEvents dbChatInfoMsg As ClasseDataAccess
    Private WithEvents dbUsuarios As ClasseDataAccess

    ''' <summary>
    ''' Record-level handle on the message file, used only to read back the ID of the message just
    ''' inserted.
    ''' </summary>
    Private btrvMensagem As New PribeVio.BtrvTable
    Private tabelas As New TabelasDoctors

    ''' <summary>
    ''' The tables are opened here, so every public method can be called right after construction.
    ''' </summary>
    Public Sub New(ByVal user As Long)
        UsuarioAtivoSistema = user
        Call InicializaBD()
    End Sub

    ''' <summary>
    ''' Each CreateNewObject handler gives its data-access object a new ORM instance of its own
    ''' table's type whenever that object needs one to fill.
    ''' </summary>
    Private Sub dbChatConversa_CreateNewObject(ByRef Obj As Object) Handles dbChatConversa.CreateNewObject
        Obj = New ClasseORMChatConversa
    End Sub

    Private Sub dbChatUsuario_CreateNewObject(ByRef Obj As Object) Handles dbChatUsuario.CreateNewObject
        Obj = New ClasseORMChatUsuariosConversa
    End Sub

    Private Sub dbChatMensagem_CreateNewObject(ByRef Obj As Object) Handles dbChatMensagem.CreateNewObject
        Obj = New ClasseORMChatMensagem
    End Sub

    Private Sub dbChatInfoMsg_CreateNewObject(ByRef Obj As Object) Handles dbChatInfoMsg.CreateNewObject
        Obj = New ClasseORMChatInfoMensagemUsuario
    End Sub

    Private Sub dbUsuarios_CreateNewObject(ByRef Obj As Object) Handles dbUsuarios.CreateNewObject
        Obj = New ClasseORMUsuarioDoctors
    End Sub

    ''' <summary>
    ''' DataBasePath is a shared setting, so it is set again before each Init. Only the conversation
    ''' and user Init results are checked and printed.
    ''' </summary>
    Private Sub InicializaBD()
        dbChatConversa = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbChatConversa.Init(TabelasDoctors.enumTabelasDoctors.ChatConversa) Then
            Debug.Print(dbChatConversa.LastErrorDescription)
        End If

        dbChatUsuario = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        dbChatUsuario.Init(TabelasDoctors.enumTabelasDoctors.ChatUsuariosConversa)

        dbChatMensagem = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        dbChatMensagem.Init(TabelasDoctors.enumTabelasDoctors.ChatMensagem)

        dbChatInfoMsg = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        dbChatInfoMsg.Init(TabelasDoctors.enumTabelasDoctors.ChatInfoMensagemUsuario)

        dbUsuarios = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbUsuarios.Init(TabelasDoctors.enumTabelasDoctors.Usuarios) Then
            Debug.Print(dbUsuarios.LastErrorDescription)
        End If

        ' The record handle takes its field layout from the ChatMensagem table definition, so
        ' FieldValue can read columns by name.
        btrvMensagem.Init(DiretorioDadosPublico & "\CHATMSG.DAT", tabelas.TableDefByName("ChatMensagem"))
        If btrvMensagem.OpenTable Then
            Debug.Print(btrvMensagem.LastError)
        End If

    End Sub

    ''' <summary>
    ''' Closes every handle that InicializaBD opened; only Finalize calls it.
    ''' </summary>
    Private Sub FinalizaBD()
        dbChatConversa.CloseTable()
        dbChatUsuario.CloseTable()
        dbChatMensagem.CloseTable()
        dbChatInfoMsg.CloseTable()
        dbUsuarios.CloseTable()
        btrvMensagem.CloseTable()
    End Sub

    Protected Overrides Sub Finalize()
        ' Runs on the finalizer thread, where an exception would end the program.
        Try
            Call FinalizaBD()
        Catch
        End Try
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Loads every user row into the usuariosSistema cache and returns that same collection, or
    ''' Nothing when the read fails. ObterNomeParticipanteConversa calls it to fill the cache before
    ''' looking names up.
    ''' </summary>
    Public Function BuscarUsuariosSistema() As Collection
        If dbUsuarios.GetAll(usuariosSistema) Then
            BuscarUsuariosSistema = usuariosSistema
        Else
            Debug.Print(dbUsuarios.LastError)
            BuscarUsuariosSistema = Nothing
        End If
    End Function

    ''' <summary>
    ''' Scans the cache by user code and returns the first match. A code that is not in the cache,
    ''' or a cache never filled, gives an empty string.
    ''' </summary>
    Private Function ObtemNomeCompletoUsuario(ByVal codigoUsuario As Long) As String
        Dim usrTemp As ClasseORMUsuarioDoctors = New ClasseORMUsuarioDoctors
        For Each usrTemp In usuariosSistema
            If usrTemp.CodUsuario = codigoUsuario Then
                Return usrTemp.Nome
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Same scan and result as ObtemNomeCompletoUsuario, open to callers, who must fill the cache
    ''' with BuscarUsuariosSistema first.
    ''' </summary>
    Public Function ObtemNomeUsuario(ByVal codigoUsuario As Long) As String
        Dim usrTemp As ClasseORMUsuarioDoctors = New ClasseORMUsuarioDoctors
        For Each usrTemp In usuariosSistema
            If usrTemp.CodUsuario = codigoUsuario Then
                Return usrTemp.Nome
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' UsuariosConversa may be a Collection of user codes, a single Long code or a login string.
    ''' For a single user the active user is added first, so a one-to-one conversation gets both
    ''' participants. A Collection is used as given. Returns the new conversation ID, or 0 if the
    ''' conversation insert or any participant insert fails.
    ''' </summary>
    Public Function CriarNovaConversa(ByVal UsuariosConversa As Object, Optional ByVal NomeGrupo As String = "") As Long

        Dim conversaORM As New Orms.ClasseORMChatConversa
        Dim usuarioORM As New Orms.ClasseORMChatUsuariosConversa
        Dim colUsuarios As Collection
        Dim i As Integer
        Dim CodUsuarioTemp As Long
        Dim erro As Boolean = False

        conversaORM.IDChatConversa = 0
        conversaORM.CodImagemConversa = 0
        conversaORM.IDUltimaMensagem = 0
        ' The conversation starts with status A and no last message.
        conversaORM.StatusConversa = "A"

        ' Type letters: C for two users, V for more than two, G for a named group. A non-empty
        ' name always makes a group, whatever the number of users.
        If NomeGrupo = "" Then
            conversaORM.TipoConversa = "C"
        Else
            conversaORM.TipoConversa = "G"
            conversaORM.NomeGrupo = NomeGrupo
        End If

        conversaORM.CodUsrAdmConversa = UsuarioAtivoSistema

        If utilGenerics.isCollection(UsuariosConversa) Then
            colUsuarios = UsuariosConversa
        Else
            colUsuarios = New Collection
            ' A string is looked up as a login. Any other type, or an unknown login, leaves
            ' CodUsuarioTemp at 0, so the conversation holds only the active user.
            If VarType(UsuariosConversa) = VariantType.Long Then
                CodUsuarioTemp = CLng(UsuariosConversa)
            ElseIf VarType(UsuariosConversa) = VariantType.String Then
                CodUsuarioTemp = ObtemCodigoUsuario(UsuariosConversa)
            End If

            colUsuarios.Add(UsuarioAtivoSistema)
            If CodUsuarioTemp <> 0 Then colUsuarios.Add(CodUsuarioTemp)
        End If

        ' Example: three codes and no group name give V; two codes stay C; a group stays G at any
        ' size.
        If conversaORM.TipoConversa <> "G" Then
            If colUsuarios.Count > 2 Then conversaORM.TipoConversa = "V"
        End If

        If dbChatConversa.Insert(conversaORM) Then
            ' GetLast reloads the most recent conversation row, so IDChatConversa holds the ID
            ' assigned by the insert before participants are linked to it.
            If dbChatConversa.GetLast(conversaORM) Then
                For i = 1 To colUsuarios.Count
                    ' Stops at the first failed participant insert. The rows already written,
                    ' including the conversation row, stay in place.
                    If Not AdicionarUsuarioConversa(conversaORM.IDChatConversa, CLng(colUsuarios.Item(i))) Then
                        erro = True
                        Exit For
                    End If
                Next
            End If
        Else
            erro = True
        End If

        If erro Then
            CriarNovaConversa = 0
        Else
            CriarNovaConversa = conversaORM.IDChatConversa
        End If

    End Function

    ''' <summary>
    ''' Matches the upper-cased name against the Codigo column, doubling any single quote so the
    ''' name stays inside the literal; 0 means no match.
    ''' </summary>
    Private Function ObtemCodigoUsuario(ByVal NomeUsuario As String) As Long

        Dim usuariosORM As New Orms.ClasseORMUsuarioDoctors

        If dbUsuarios.GetByFilter(usuariosORM, True, 1, "*", "Codigo='" & Replace(UCase(NomeUsuario), "'", "''") & "'") Then
            Return usuariosORM.CodUsuario
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' A new participant starts active (A) with new-message alerts on (S). Returns whether the
    ''' insert succeeded.
    ''' </summary>
    Public Function AdicionarUsuarioConversa(ByVal IDConversa As Long, ByVal CodUsuario As Long) As Boolean
        Dim usuarioORM As New Orms.ClasseORMChatUsuariosConversa

        usuarioORM.IDChatUsuariosConversa = 0
        usuarioORM.IDChatConversa = IDConversa
        usuarioORM.CodUsuario = CodUsuario
        usuarioORM.StatusConversa = "A"
        usuarioORM.AvisarNovasMensagens = "S"

        If dbChatUsuario.Insert(usuarioORM) Then
            AdicionarUsuarioConversa = True
        Else
            AdicionarUsuarioConversa = False
        End If

    End Function

    ''' <summary>
    ''' Rejects conversation ID 0 at once. Returns True once the message row is stored; the counter,
    ''' delivery and conversation writes that follow do not change the result.
    ''' </summary>
    Public Function EnviarMensagemConversa(ByVal IDConversa As Long, ByVal TextoMensagem As String, Optional ByVal TipoAnexo As enumTipoAnexoMensagem = enumTipoAnexoMensagem.eTipoAnexoNenhum, _
                                           Optional ByVal CodAnexo As Long = 0, Optional ByVal ReceberRecibo As Boolean = False, Optional ByVal Urgente As Boolean = False) As Boolean

        Dim mensagemORM As New Orms.ClasseORMChatMensagem
        Dim ListaUsuarios As Collection
        Dim usuarioConversaORM As Orms.ClasseORMChatUsuariosConversa
        Dim i As Integer
        Dim CodMensagem As Long
        Dim conversaORM As Orms.ClasseORMChatConversa
        Dim CodUsuarioTemp As Long
        Dim infoMsgUsr As New Orms.ClasseORMChatInfoMensagemUsuario

        If IDConversa = 0 Then
            EnviarMensagemConversa = False
            Exit Function
        End If

        mensagemORM.IDChatMensagem = 0
        mensagemORM.CodUsuarioOrigem = UsuarioAtivoSistema
        mensagemORM.EstacaoOrigem = "WEB"
        mensagemORM.TipoMensagem = 0
        ' Dates go through DataInvertida and are compared as text by the range filter in
        ' ObterMensagensConversa. The time keeps the last eight characters of the time string.
        mensagemORM.DataMensagem = ZenleTro.UString.DataInvertida(Left(Date.Today.ToString, 10))
        mensagemORM.HoraMensagem = Right(TimeOfDay.ToString, 8)
        mensagemORM.ReceberRecibo = IIf(ReceberRecibo = True, "S", "N")
        mensagemORM.Urgente = IIf(Urgente = True, "S", "N")
        mensagemORM.Mensagem = TextoMensagem
        mensagemORM.IDChatConversa = IDConversa

        ' A reply stores the replied message's ID in IDMensagemResposta. Image, patient record and
        ' history store CodAnexo in CodItemAnexado. File and sound set only the type letter.
        Select Case TipoAnexo
            Case enumTipoAnexoMensagem.eTipoAnexoNenhum
                mensagemORM.IDMensagemResposta = 0
                mensagemORM.CodItemAnexado = 0
                mensagemORM.TipoItemAnexado = ""
            Case enumTipoAnexoMensagem.eTipoAnexoMensagemResposta
                mensagemORM.IDMensagemResposta = CodAnexo
                mensagemORM.TipoItemAnexado = "M"
            Case enumTipoAnexoMensagem.eTipoAnexoImagem
                mensagemORM.CodItemAnexado = CodAnexo
                mensagemORM.TipoItemAnexado = "I"
            Case enumTipoAnexoMensagem.eTipoAnexoFichaPaciente
                mensagemORM.CodItemAnexado = CodAnexo
                mensagemORM.TipoItemAnexado = "P"
            Case enumTipoAnexoMensagem.eTipoAnexoHistorico
                mensagemORM.CodItemAnexado = CodAnexo
                mensagemORM.TipoItemAnexado = "H"
            Case enumTipoAnexoMensagem.eTipoAnexoArquivo
                mensagemORM.TipoItemAnexado = "A"
            Case enumTipoAnexoMensagem.eTipoAnexoSom
                mensagemORM.TipoItemAnexado = "S"
        End Select

        ' EnviarMensagemObj returns the new message ID, or 0 when the insert fails.
        CodMensagem = EnviarMensagemObj(mensagemORM)

        If CodMensagem > 0 Then
            EnviarMensagemConversa = True
        Else
            EnviarMensagemConversa = False
        End If

        If EnviarMensagemConversa Then
            'Incrementa Nr mensagens no Conversa
            ListaUsuarios = ObterUsuariosConversa(IDConversa)
            ' Every participant, the sender included, gets a delivery record with status E; only
            ' the others get their unread counter raised. Example: in a three-person conversation
            ' one send writes one message row, two counter updates and three delivery records.
            For Each usuarioConversaORM In ListaUsuarios
                If usuarioConversaORM.CodUsuario <> mensagemORM.CodUsuarioOrigem Then
                    usuarioConversaORM.QntMensagensNaoLidas = usuarioConversaORM.QntMensagensNaoLidas + 1
                    dbChatUsuario.Update(usuarioConversaORM)
                End If

                'gera infoMsgUsr
                infoMsgUsr.IDChatInfoMensagemUsuario = 0
                ' The one infoMsgUsr object is reused for every participant, so each of its fields
                ' is set again before each insert.
                infoMsgUsr.IDChatMensagem = CodMensagem
                infoMsgUsr.CodUsuario = usuarioConversaORM.CodUsuario
                infoMsgUsr.CodUsuarioOrigem = UsuarioAtivoSistema
                infoMsgUsr.StatusMensagem = "E"
                infoMsgUsr.Eliminada = "N"
                infoMsgUsr.DataEntregue = ZenleTro.UString.DataInvertida(Left(Date.Today.ToString, 10))
                infoMsgUsr.HoraEntregue = Right(TimeOfDay.ToString, 8)
                infoMsgUsr.DataVista = ""
                infoMsgUsr.HoraVista = ""
                dbChatInfoMsg.Insert(infoMsgUsr)
            Next

            'Incrementa Nr mensagens na Conversa
            conversaORM = ObterConversa(mensagemORM.IDChatConversa)
            ' The conversation records the new message as its last one with status E, which
            ' ObterMensagensConversa switches to V when a recipient sees it. Its total count rises
            ' by one.
            If conversaORM IsNot Nothing Then
                conversaORM.IDUltimaMensagem = CodMensagem
                conversaORM.DtUltimaMensagem = ZenleTro.UString.DataInvertida(Left(Date.Today.ToString, 10))
                conversaORM.HoraUltimaMensagem = Right(TimeOfDay.ToString, 8)
                conversaORM.StatusUltimaMensagem = "E"
                conversaORM.QntMensagens = conversaORM.QntMensagens + 1

                dbChatConversa.Update(conversaORM)
            End If
        End If

    End Function

    ''' <summary>
    ''' Inserts through the data-access object, then moves the record handle to the last row of
    ''' CHATMSG.DAT and returns its IDCHATMENSAGEM. This relies on the new row being last in that
    ''' file's order.
    ''' </summary>
    Private Function EnviarMensagemObj(ByVal Mensagem As Orms.ClasseORMChatMensagem) As Long

        Mensagem.IDChatMensagem = 0
        If dbChatMensagem.Insert(Mensagem) Then
            btrvMensagem.MoveLast()
            EnviarMensagemObj = btrvMensagem.FieldValue("IDCHATMENSAGEM")
        Else
            EnviarMensagemObj = 0
        End If

    End Function

    'Passagem de 0 no parametro CodUsuario retornará a lista de todos usuarios da conversa
    Public Function ObterUsuariosConversa(ByVal IDConversa As Long, Optional ByVal CodUsuario As Long = 0) As Collection
        ' Returns the matching participant rows, or an empty collection when the query fails, so
        ' callers cannot tell a failed query from a conversation with no participants.
        Dim ListaUsuariosConversaORM As New Collection
        Dim filtro As String

        If CodUsuario = 0 Then
            filtro = "IDCHATCONVERSA= " & IDConversa
        Else
            filtro = "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario
        End If

        If dbChatUsuario.GetByFilter(ListaUsuariosConversaORM, True, 0, "*", filtro) Then

        Else

        End If

        ObterUsuariosConversa = ListaUsuariosConversaORM
    End Function

    ''' <summary>
    ''' Loads by primary key; Nothing when the ID is not found.
    ''' </summary>
    Public Function ObterConversa(ByVal IDConversa As Long) As Orms.ClasseORMChatConversa
        Dim ConversaORM As New Orms.ClasseORMChatConversa

        If dbChatConversa.GetById(ConversaORM, IDConversa) Then
            ObterConversa = ConversaORM
        Else
            ObterConversa = Nothing
        End If

    End Function

    ''' <summary>
    ''' Archiving is per participant: it sets only this user's row to X, or back to A when
    ''' Desarquivar is True, so other participants still see the conversation as active.
    ''' ObterConversasUsuario filters on this same status.
    ''' </summary>
    Public Function ArquivaConversaUsuario(ByVal IDConversa As Long, ByVal CodUsuario As Long, Optional ByVal Desarquivar As Boolean = False) As Boolean

        Dim ConversaUsuarioORM As New Orms.ClasseORMChatUsuariosConversa

        If dbChatUsuario.GetByFilter(ConversaUsuarioORM, True, 1, "*", "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario) Then

            ConversaUsuarioORM.StatusConversa = IIf(Desarquivar, "A", "X")

            If dbChatUsuario.Update(ConversaUsuarioORM) Then
                ArquivaConversaUsuario = True
            Else
                ArquivaConversaUsuario = False
            End If
        Else
            ArquivaConversaUsuario = False
        End If

    End Function

    ''' <summary>
    ''' Writes the passed record back as it stands. The caller should load it with ObterConversa
    ''' first so its ID is set.
    ''' </summary>
    Public Function AtualizarConversa(ByVal Conversa As Orms.ClasseORMChatConversa) As Boolean
        AtualizarConversa = dbChatConversa.Update(Conversa)
    End Function

    'Passagem de 0 no parametro CodUsuario apagará todos usuarios da conversa
    Public Function EliminarUsuarioConversa(ByVal IDConversa As Long, Optional ByVal CodUsuario As Long = 0) As Boolean
        Dim usuarioBtrvORM As New Orms.ClasseORMChatUsuariosConversa
        Dim lista As New Collection

        If CodUsuario <> 0 Then
            If dbChatUsuario.GetByFilter(usuarioBtrvORM, True, 1, "*", "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario) Then
                EliminarUsuarioConversa = dbChatUsuario.Delete(usuarioBtrvORM)
            Else
                EliminarUsuarioConversa = False
            End If
        Else
            ' The result starts True and is combined with each delete through And, which in Visual
            ' Basic evaluates both sides. One failed delete therefore gives False while the loop
            ' still deletes the remaining rows.
            If dbChatUsuario.GetByFilter(lista, True, 0, "*", "IDChatConversa= " & IDConversa) Then
                EliminarUsuarioConversa = True
                For Each usuarioBtrvORM In lista
                    EliminarUsuarioConversa = EliminarUsuarioConversa And dbChatUsuario.Delete(usuarioBtrvORM)
                Next
            Else
                EliminarUsuarioConversa = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns False both when the row is missing and when the counter is already zero, so False
    ''' does not always mean an error. Only the participant's counter is reset; the per-message
    ''' delivery records keep their status.
    ''' </summary>
    Public Function MarcaTodasMensagensConversaLidas(ByVal IDConversa As Long, ByVal CodUsuario As Long) As Boolean
        Dim usuarioBtrvORM As New Orms.ClasseORMChatUsuariosConversa

        If dbChatUsuario.GetByFilter(usuarioBtrvORM, True, 1, "*", "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario) Then
            If usuarioBtrvORM.QntMensagensNaoLidas <> 0 Then
                usuarioBtrvORM.QntMensagensNaoLidas = 0
                If dbChatUsuario.Update(usuarioBtrvORM) Then
                    MarcaTodasMensagensConversaLidas = True
                Else
                    MarcaTodasMensagensConversaLidas = False
                End If
            Else
                MarcaTodasMensagensConversaLidas = False
            End If
        Else
            MarcaTodasMensagensConversaLidas = False
        End If

    End Function

    ''' <summary>
    ''' Reads the user's participant rows, filtered by that user's own archive status, then loads
    ''' each conversation and keeps those of the requested type. The result is keyed by conversation
    ''' ID.
    ''' </summary>
    Public Function ObterConversasUsuario(Optional ByVal MostrarAtivas As Boolean = True, _
                                          Optional ByVal MostrarArquivadas As Boolean = False, _
                                          Optional ByVal TipoConversa As enumTipoConversaChat = enumTipoConversaChat.eTipoConversaChatQualquer, _
                                          Optional ByVal CodUsuario As Long = 0) As Collection
        Dim colConversas As New Collection
        Dim colUsuariosConversas As New Collection
        Dim usuarioConversaORM As Orms.ClasseORMChatUsuariosConversa
        Dim conversaORM As Orms.ClasseORMChatConversa
        Dim filtro As String
        Dim status As String

        ' With both flags off, no branch assigns filtro, and concatenating it adds nothing, so the
        ' query matches both A and X rows, the same as asking for both.
        If MostrarAtivas And MostrarArquivadas Then
            filtro = ""
        ElseIf MostrarAtivas Then
            filtro = " AND STATUSCONVERSA= 'A'"
        ElseIf MostrarArquivadas Then
            filtro = " AND STATUSCONVERSA= 'X'"
        End If

        ' 0 means the active user.
        If CodUsuario = 0 Then
            CodUsuario = UsuarioAtivoSistema
        End If

        If dbChatUsuario.GetByFilter(colUsuariosConversas, True, 0, "*", "CODUSUARIO= " & CodUsuario & filtro) Then

            status = ""
            Select Case TipoConversa
                Case enumTipoConversaChat.eTipoConversaChatDoisUsuarios
                    status = "C"
                Case enumTipoConversaChat.eTipoConversaChatVariosUsuarios
                    status = "V"
                Case enumTipoConversaChat.eTipoConversaChatGrupo
                    status = "G"
            End Select

            For Each usuarioConversaORM In colUsuariosConversas
                conversaORM = New Orms.ClasseORMChatConversa
                If dbChatConversa.GetById(conversaORM, usuarioConversaORM.IDChatConversa) Then
                    If status = "" Or status = conversaORM.TipoConversa Then
                        ' The conversation ID becomes the item's string key, so callers can fetch
                        ' a conversation by its ID.
                        colConversas.Add(conversaORM, conversaORM.IDChatConversa)
                    End If
                End If
            Next

        Else
            Debug.Print(dbChatUsuario.LastError)
            Debug.Print(dbChatUsuario.RowsReaded)
        End If

        ObterConversasUsuario = colConversas
    End Function

    ''' <summary>
    ''' Joins the names of every participant except IdUsuarioAtual with semicolons. For example, two
    ''' others named A and B give "A;B".
    ''' </summary>
    Public Function ObterNomeParticipanteConversa(ByVal IdConversa As Long, ByVal IdUsuarioAtual As Long) As String
        Dim colUsuarios As New Collection
        Dim usrTemp As Orms.ClasseORMChatUsuariosConversa
        Dim nomeParticipante As String = ""

        If dbChatUsuario.GetByFilter(colUsuarios, True, 0, "*", "", "IDCHATCONVERSA= " & IdConversa & " AND CODUSUARIO <> " & IdUsuarioAtual) Then
            ' The cache is refreshed first, since ObtemNomeCompletoUsuario reads only the cache.
            BuscarUsuariosSistema()
            For Each usrTemp In colUsuarios
                ' A participant missing from the cache adds an empty name, which still gets its
                ' separator.
                If nomeParticipante <> "" Then
                    nomeParticipante = nomeParticipante & ";" & ObtemNomeCompletoUsuario(usrTemp.CodUsuario)
                Else
                    nomeParticipante = ObtemNomeCompletoUsuario(usrTemp.CodUsuario)
                End If
            Next
        Else
            Debug.Print(dbChatUsuario.LastError)
            Debug.Print(dbChatUsuario.RowsReaded)
        End If

        Return nomeParticipante
    End Function

    ''' <summary>
    ''' Delivery records are written per message and recipient by EnviarMensagemConversa. Returns
    ''' that record, or Nothing when there is none.
    ''' </summary>
    Public Function ObterInformacaoMensagemUsuario(ByVal IDMensagem As Long, ByVal CodUsuario As Long) As Orms.ClasseORMChatInfoMensagemUsuario
        Dim informacao = New Orms.ClasseORMChatInfoMensagemUsuario

        If dbChatInfoMsg.GetByFilter(informacao, True, 1, "*", "IDCHATMENSAGEM= " & IDMensagem & " AND CODUSUARIO= " & CodUsuario) Then
            Return informacao
        Else
            Return Nothing
        End If

    End Function

    Public Function ObterMensagem(ByVal IDMensagem As Long) As Orms.ClasseORMChatMensagem
        Dim mensagem = New Orms.ClasseORMChatMensagem

        ' A filter query on the message ID; Nothing when no row matches.
        If dbChatMensagem.GetByFilter(mensagem, True, 0, "*", "IDCHATMENSAGEM= " & IDMensagem) Then
            Return mensagem
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Reads a conversation's messages, optionally from a given date and time onward. Each message
    ''' from another user whose delivery record for the active user is not V counts as unread and is
    ''' marked seen when MarcarMensagensComoLidas is True. NMensagensNaoLidas returns that count.
    ''' MaxMensagens is passed to the query as its row limit, and ContinuarOndeParou is passed
    ''' negated.
    ''' </summary>
    Public Function ObterMensagensConversa(ByVal IDConversa As Long, Optional ByVal MaxMensagens As Long = 0, Optional ByVal MarcarMensagensComoLidas As Boolean = True, Optional ByVal ContinuarOndeParou As Boolean = False, _
                                            Optional ByVal DataUltimaMensagem As String = "", Optional ByVal HoraUltimaMensagem As String = "", Optional ByRef NMensagensNaoLidas As Long = 0) As Collection
        Dim listaMensagens As New Collection
        Dim mensagemORM As New Orms.ClasseORMChatMensagem
        Dim infoMensagem As New Orms.ClasseORMChatInfoMensagemUsuario
        Dim filtro As String
        Dim conversaORM As Orms.ClasseORMChatConversa
        Dim i As Integer

        NMensagensNaoLidas = 0

        ' The start point is used only when both date and time are given. A date written with
        ' slashes is converted with DataInvertida to match the stored form.
        If DataUltimaMensagem <> "" And HoraUltimaMensagem <> "" Then
            If InStr(DataUltimaMensagem, "/") > 0 Then DataUltimaMensagem = ZenleTro.UString.DataInvertida(DataUltimaMensagem)
            ' The hour applies only on the start date; messages on that date with an earlier hour
            ' are removed after the query. The '99999999' and '99:99:99' values are the upper
            ' bounds of the range.
            filtro = "IDCHATCONVERSA= " & IDConversa & " AND DATAMENSAGEM>= '" & Replace(DataUltimaMensagem, "'", "''") & "' AND DATAMENSAGEM<= '99999999' AND HORAMENSAGEM<= '99:99:99'"
        Else
            ' Without a start point, the filter covers the whole conversation.
            filtro = "IDCHATCONVERSA= " & IDConversa & " AND DATAMENSAGEM<= '99999999' AND HORAMENSAGEM<= '99:99:99'"
        End If

        If dbChatMensagem.GetByFilter(listaMensagens, Not ContinuarOndeParou, MaxMensagens, "*", filtro) Then
            If DataUltimaMensagem <> "" And HoraUltimaMensagem <> "" Then
                ' Walks backwards because removing by index shifts the items after it. Example: a
                ' start of 10:00:00 drops a message at 09:59:59 on the start date but keeps one at
                ' 08:00:00 on the following day.
                For i = listaMensagens.Count To 1 Step -1
                    mensagemORM = listaMensagens.Item(i)
                    ' Times compare as text, which orders fixed-width hh:mm:ss values correctly.
                    If mensagemORM.DataMensagem = DataUltimaMensagem And mensagemORM.HoraMensagem < HoraUltimaMensagem Then
                        listaMensagens.Remove(i)
                    End If
                Next
            End If
            For Each mensagemORM In listaMensagens
                ' The active user's own messages never count as unread.
                If mensagemORM.CodUsuarioOrigem <> UsuarioAtivoSistema Then
                    If dbChatInfoMsg.GetByFilter(infoMensagem, True, 1, "*", "IDCHATMENSAGEM= " & mensagemORM.IDChatMensagem & " AND CODUSUARIO= " & UsuarioAtivoSistema) Then
                        ' Any status other than V, including the E written on delivery, counts as
                        ' unread.
                        If Not infoMensagem.StatusMensagem = "V" Then
                            NMensagensNaoLidas = NMensagensNaoLidas + 1
                            If MarcarMensagensComoLidas Then
                                'altera info da mensagem
                                infoMensagem.DataVista = ZenleTro.UString.DataInvertida(Left(Date.Today.ToString, 10))
                                infoMensagem.HoraVista = Right(TimeOfDay.ToString, 8)
                                infoMensagem.StatusMensagem = "V"
                                dbChatInfoMsg.Update(infoMensagem)
                                'altera info da conversa
                                If conversaORM Is Nothing Then
                                    conversaORM = New Orms.ClasseORMChatConversa
                                    dbChatConversa.GetById(conversaORM, mensagemORM.IDChatConversa)
                                End If
                                ' StatusUltimaMensagem becomes V only when the conversation's last
                                ' message is among those just seen. The participant's unread
                                ' counter is not touched here; MarcaTodasMensagensConversaLidas
                                ' resets it.
                                If mensagemORM.IDChatMensagem = conversaORM.IDUltimaMensagem And Not conversaORM.StatusUltimaMensagem = "V" Then
                                    conversaORM.StatusUltimaMensagem = "V"
                                    dbChatConversa.Update(conversaORM)
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        Else

        End If


        ' Returns the list after any trimming, or an empty collection when the query failed.
        ObterMensagensConversa = listaMensagens
    End Function

    ''' <summary>
    ''' Adds up the stored unread counters over every conversation the user takes part in, archived
    ''' ones included. For example, counters of 2 and 3 give 5. Returns -1 when the participant
    ''' query fails.
    ''' </summary>
    Public Function ObterQntMensagensNaoLidasUsuario(Optional ByVal CodUsuario As Long = 0) As Long
        Dim usuarioBtrvORM As New Orms.ClasseORMChatUsuariosConversa
        Dim Lista As New Collection
        Dim QntNaoLidas As Long

        If CodUsuario = 0 Then
            CodUsuario = UsuarioAtivoSistema
        End If

        If dbChatUsuario.GetByFilter(Lista, True, 0, "*", "CODUSUARIO= " & CodUsuario) Then
            QntNaoLidas = 0
            For Each usuarioBtrvORM In Lista
                QntNaoLidas = QntNaoLidas + ObterQntMensagensNaoLidasUsuarioConversa(usuarioBtrvORM.IDChatConversa, CodUsuario)
            Next

            ObterQntMensagensNaoLidasUsuario = QntNaoLidas
        Else
            ObterQntMensagensNaoLidasUsuario = -1
        End If
    End Function

    ''' <summary>
    ''' Adds QntMensagensNaoLidas over all matching rows rather than reading a single one; -1 when
    ''' the query fails.
    ''' </summary>
    Public Function ObterQntMensagensNaoLidasUsuarioConversa(ByVal IDConversa As Long, ByVal CodUsuario As Long) As Long
        Dim nrMsgsNaoVisualizadas As Long
        Dim usuarioBtrvORM As New Orms.ClasseORMChatUsuariosConversa
        Dim Lista As New Collection


        If dbChatUsuario.GetByFilter(Lista, True, 0, "*", "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario) Then
            nrMsgsNaoVisualizadas = 0
            For Each usuarioBtrvORM In Lista
                nrMsgsNaoVisualizadas = nrMsgsNaoVisualizadas + usuarioBtrvORM.QntMensagensNaoLidas
            Next

            ObterQntMensagensNaoLidasUsuarioConversa = nrMsgsNaoVisualizadas
        Else
            ObterQntMensagensNaoLidasUsuarioConversa = -1
        End If

    End Function

    ''' <summary>
    ''' The participant row for this conversation and user, or Nothing.
    ''' </summary>
    Public Function ObterUsuarioConversa(ByVal IDConversa As Long, ByVal CodUsuario As Long) As Orms.ClasseORMChatUsuariosConversa
        Dim usuarioConversaBtrvORM As New Orms.ClasseORMChatUsuariosConversa

        If dbChatUsuario.GetByFilter(usuarioConversaBtrvORM, True, 1, "*", "IDCHATCONVERSA= " & IDConversa & " AND CODUSUARIO= " & CodUsuario) Then
            ObterUsuarioConversa = usuarioConversaBtrvORM
        Else
            ObterUsuarioConversa = Nothing
        End If

    End Function


    ''' <summary>
    ''' A message is read when every delivery record whose recipient is not the sender has status V;
    ''' the sender's own record is skipped. Once that holds, the message itself is set to V, and
    ''' later calls return True at once without reading the delivery records.
    ''' </summary>
    Public Function VerificarMensagemLida(ByVal IDMensagem As Long) As Boolean
        Dim listaInfoMSG As New Collection
        Dim info As New Orms.ClasseORMChatInfoMensagemUsuario
        Dim mensagem As New Orms.ClasseORMChatMensagem
        Dim todasLidas As Boolean

        'Alterado para quando mensagem marcada como vista, nao verificar o status de visualizaçao
        If dbChatMensagem.GetById(mensagem, IDMensagem) Then
            If mensagem.StatusMensagem = "V" Then
                Return True
            End If

            ' A failed delivery-record query returns False.
            If dbChatInfoMsg.GetByFilter(listaInfoMSG, True, 0, "*", "IDCHATMENSAGEM= " & IDMensagem) Then
                todasLidas = True

                For Each info In listaInfoMSG
                    If info.CodUsuarioOrigem <> info.CodUsuario Then
                        If info.StatusMensagem <> "V" Then
                            todasLidas = False
                            Exit For
                        End If
                    End If
                Next

                If todasLidas Then
                    mensagem.StatusMensagem = "V"
                    dbChatMensagem.Update(mensagem)
                End If

                Return todasLidas
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts a message and reads its ID back with GetLast, where EnviarMensagemObj uses the
    ''' record handle. Returns 0 if either step fails.
    ''' </summary>
    Public Function Teste(ByVal Mensagem As Orms.ClasseORMChatMensagem) As Long

        Mensagem.IDChatMensagem = 0
        If dbChatMensagem.Insert(Mensagem) Then
            If dbChatMensagem.GetLast(Mensagem) Then
                Debug.Print(Mensagem.IDChatMensagem)
                Return Mensagem.IDChatMensagem
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

End Class
