Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Models
Imports DoctorsOffice.Util.Orms
Imports Newtonsoft.Json

Public Class cmdChat

    ''' <summary>
    ''' Holds the conversations from the latest load. Carregar_Conversas and
    ''' Retornar_QntMsgs_N_LidasConversasAtivas both overwrite it before iterating.
    ''' </summary>
    Public Shared Conversas As New Collection
    ''' <summary>
    ''' The conversation Enviar_Mensagem sends into, shared by every request. When it is Nothing,
    ''' sending creates a new conversation instead.
    ''' </summary>
    Private Shared ConversaAtual As New ClasseORMChatConversa
    ''' <summary>
    ''' The three Last* fields describe the latest ExecutaTarefaDorreVex call. They are cleared at
    ''' its start and set only in its Catch.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    Public Shared Usuarios As Collection
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"
    ''' <summary>
    ''' Chat helper bound to one user code. Every other method here reads it, so it must be set
    ''' before they run.
    ''' </summary>
    Private Shared chat As utilChatMensagem
    ''' <summary>
    ''' The other participant passed to CriarNovaConversa when Enviar_Mensagem has no current
    ''' conversation.
    ''' </summary>
    Private Shared UsuarioNovaConversa As Long
    Private Imagens As utilImagensDoctors

    ''' <summary>
    ''' Dispatches on Comando using the ';'-separated Parametros, where index 0 is the user code in
    ''' every branch. It returns the UTF-8 bytes of the reply, which is plain text for
    ''' Listar_Usuarios and JSON otherwise. Any exception, such as a failed CLng or a missing index,
    ''' is stored in the Last* fields, and the function then returns Nothing. It also returns
    ''' Nothing for Enviar_Mensagem and for unknown commands.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0
        Dim Comando As String = "'"
        ' Splitting on ';' means a parameter, message text included, cannot contain ';' without
        ' shifting every later field.
        Dim Parametros() As String = Tarefa.Parametros.Split(";")
        Try
            Comando = Tarefa.Comando
            Select Case Comando
                Case "Listar_Usuarios"
                    Dim codusuario As Long = CLng(Parametros(0))
                    chat = New utilChatMensagem(codusuario)
                    Return System.Text.Encoding.UTF8.GetBytes(Listar_Usuarios(codusuario))
                Case "Carregar_Conversas"
                    Dim codusuario As Long = CLng(Parametros(0))
                    chat = New utilChatMensagem(codusuario)
                    Return System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Carregar_Conversas(codusuario)))
                Case "Retornar_QntMsgs_N_LidasConversasAtivas"
                    Dim codusuario As Long = CLng(Parametros(0))
                    ' This branch does not rebuild chat, so it relies on the instance left by an
                    ' earlier command.
                    Dim idconversas As String = Parametros(1)
                    Return System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Retornar_QntMsgs_N_LidasConversasAtivas(idconversas, codusuario)))
                Case "Carregar_Mensagens_Conversa"
                    Dim codusuario As Long = CLng(Parametros(0))
                    Dim IDConversa As Long = CLng(Parametros(1))
                    chat = New utilChatMensagem(codusuario)
                    Return System.Text.Encoding.UTF8.GetBytes((Carregar_Mensagens_Conversa(IDConversa)))
                Case "Enviar_Mensagem"
                    Dim codusuario As Long = CLng(Parametros(0))
                    Dim IDConversa As Long = CLng(Parametros(1))
                    chat = New utilChatMensagem(codusuario)
                    ConversaAtual = chat.ObterConversa(IDConversa)
                    ' Parameters 2 to 6 map in order to TipoAnexo, CodAnexo, TextoMensagem,
                    ' TextoMensagemComoAnexo and Mensagem, converted implicitly. For example,
                    ' "7;12;0;0;Oi;False;" sends "Oi" as plain text from user 7 into conversation
                    ' 12.
                    Enviar_Mensagem(Parametros(2), Parametros(3), Parametros(4), Parametros(5), Parametros(6))
            End Select
        Catch ex As Exception
            System.Diagnostics.Debug.Print(ex.Message())
            LastEventHadError = True
            LastEventDescription = ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Returns every user name except the requester's, each prefixed by ';', and refills the shared
    ''' Usuarios. With users 1 Ana and 2 Beto and requester 1, the result is ";Beto". With no other
    ''' users, the result is "".
    ''' </summary>
    Public Shared Function Listar_Usuarios(usuarioSolicitante As Long) As String
        Dim usuario As New ClasseORMUsuarioDoctors
        Dim usuariosString As String = ""
        Usuarios = chat.BuscarUsuariosSistema
        For Each usuario In Usuarios

            If usuario.CodUsuario <> usuarioSolicitante Then
                usuariosString = usuariosString & ";" & usuario.Nome
            End If
        Next
        Return usuariosString
    End Function

    ''' <summary>
    ''' Searches Usuarios, as filled by Listar_Usuarios, for an exact name match. Returns the first
    ''' matching code, or 0 when none matches.
    ''' </summary>
    Private Function RetornaCodigoUsuario(NomeUsuario As String) As Long
        Dim usuario As New ClasseORMUsuarioDoctors
        For Each usuario In Usuarios
            If NomeUsuario = usuario.Nome Then
                Return usuario.CodUsuario
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Maps each conversation of the user bound to chat into a full mdlChatConversa with
    ''' CONVERSANOVA True. It adds the unread count and participant names for CodUsuario, which
    ''' costs two lookups per conversation.
    ''' </summary>
    Public Shared Function Carregar_Conversas(CodUsuario As Long) As List(Of mdlChatConversa)
        Dim Conversa As New ClasseORMChatConversa
        Dim ListConversas As New List(Of mdlChatConversa)
        Dim item As mdlChatConversa

        Conversas = chat.ObterConversasUsuario(True, False, utilChatMensagem.enumTipoConversaChat.eTipoConversaChatQualquer, 0)
        For Each Conversa In Conversas
            item = New mdlChatConversa
            item.IDCHATCONVERSA = Conversa.IDChatConversa
            item.IDULTIMAMENSAGEM = Conversa.IDUltimaMensagem
            item.CODIMAGEMCONVERSA = Conversa.CodImagemConversa
            item.STATUSCONVERSA = Conversa.StatusConversa
            item.CODUSRADMCONVERSA = Conversa.CodUsrAdmConversa
            item.TIPOCONVERSA = Conversa.TipoConversa
            item.NOMEGRUPO = Conversa.NomeGrupo
            item.DTULTIMAMENSAGEM = Conversa.DtUltimaMensagem
            item.HORAULTIMAMENSAGEM = Conversa.HoraUltimaMensagem
            item.QNTMENSAGENS = Conversa.QntMensagens
            item.STATUSULTIMAMENSAGEM = Conversa.StatusUltimaMensagem
            item.QNTMSGSNLIDAS = chat.ObterQntMensagensNaoLidasUsuarioConversa(Conversa.IDChatConversa, CodUsuario)
            item.CONVERSANOVA = True
            item.USUARIOSPARTICIPANTES = chat.ObterNomeParticipanteConversa(Conversa.IDChatConversa, CodUsuario)
            ListConversas.Add(item)
        Next

        Return ListConversas
    End Function

    ''' <summary>
    ''' Refreshes conversations the client already shows. A listed id yields a short item (id,
    ''' unread count, CONVERSANOVA False) only when its unread count is above zero. An unlisted
    ''' conversation yields a full item flagged CONVERSANOVA True.
    ''' </summary>
    Public Shared Function Retornar_QntMsgs_N_LidasConversasAtivas(idconversas As String, idusuario As Long) As List(Of mdlChatConversa)
        Dim Conversa As New ClasseORMChatConversa
        Dim ListConversas As New List(Of mdlChatConversa)
        Dim item As mdlChatConversa
        Dim arrConversas() As String
        Dim qntMensagensNaoLidas As Long = 0
        Dim ConversaJaAdicionada As Boolean = False

        ' The loop below starts at index 1, so the list must begin with '|'. "|12|15" splits into
        ' "", "12", "15" and matches 12 and 15, while "12|15" would never match 12.
        arrConversas = Split(idconversas, "|")

        Conversas = chat.ObterConversasUsuario(True, False, utilChatMensagem.enumTipoConversaChat.eTipoConversaChatQualquer, 0)
        For Each Conversa In Conversas
            For i As Integer = 1 To UBound(arrConversas)
                If Conversa.IDChatConversa = arrConversas(i) Then
                    ConversaJaAdicionada = True
                    qntMensagensNaoLidas = chat.ObterQntMensagensNaoLidasUsuarioConversa(Conversa.IDChatConversa, idusuario)
                    If qntMensagensNaoLidas > 0 Then
                        item = New mdlChatConversa
                        item.IDCHATCONVERSA = Conversa.IDChatConversa
                        item.QNTMSGSNLIDAS = qntMensagensNaoLidas
                        item.CONVERSANOVA = False
                        ListConversas.Add(item)
                    End If
                    Exit For
                End If
            Next
            If ConversaJaAdicionada = False Then
                item = New mdlChatConversa
                item.IDCHATCONVERSA = Conversa.IDChatConversa
                item.IDULTIMAMENSAGEM = Conversa.IDUltimaMensagem
                item.CODIMAGEMCONVERSA = Conversa.CodImagemConversa
                item.STATUSCONVERSA = Conversa.StatusConversa
                item.CODUSRADMCONVERSA = Conversa.CodUsrAdmConversa
                item.TIPOCONVERSA = Conversa.TipoConversa
                item.NOMEGRUPO = Conversa.NomeGrupo
                item.DTULTIMAMENSAGEM = Conversa.DtUltimaMensagem
                item.HORAULTIMAMENSAGEM = Conversa.HoraUltimaMensagem
                item.QNTMENSAGENS = Conversa.QntMensagens
                item.STATUSULTIMAMENSAGEM = Conversa.StatusUltimaMensagem
                item.QNTMSGSNLIDAS = chat.ObterQntMensagensNaoLidasUsuarioConversa(Conversa.IDChatConversa, idusuario)
                item.CONVERSANOVA = True
                item.USUARIOSPARTICIPANTES = chat.ObterNomeParticipanteConversa(Conversa.IDChatConversa, idusuario)
                ListConversas.Add(item)
            End If
            ' Reset for each conversation so that a match on one does not suppress the full item
            ' of the next.
            ConversaJaAdicionada = False
        Next
        Return ListConversas
    End Function

    ''' <summary>
    ''' Reuses the first image already registered under this file name and type, which is item 1 of
    ''' the 1-based Collection. Otherwise it creates a record and saves the bitmap to that record's
    ''' path. Under On Error Resume Next nothing throws. An empty name, or a code still 0, sends
    ''' nothing.
    ''' </summary>
    Private Sub AnexarImagem(NomeArquivo As String, TipoImagem As enumTipoImagem)
        On Error Resume Next
        Dim Images As Collection
        Dim CodImagem As Long = 0
        Dim ImagemExistente As Boolean = True
        Dim NovaImagem As Boolean = True

        If NomeArquivo = "" Then Exit Sub
        Images = utilImagensDoctors.GetImageByFileName(NomeArquivo, TipoImagem)
        If Images IsNot Nothing Then
            If Images.Count > 0 Then
                CodImagem = Images(1).CodImagem
                NovaImagem = False
            End If
        End If
        If NovaImagem Then
            ' The local enumTipoImagem is cast by value to the helper's enum, so both enums must
            ' keep the same numbers.
            Dim Image = utilImagensDoctors.CreateNewImage(CType(TipoImagem, utilImagensDoctors.enumTipoImagem), ZenleTro.UString.StrCRight(NomeArquivo, "\"), ".jpg", "", 0, 0, Nothing, "", "")
            Dim Bit As New Bitmap(NomeArquivo)
            If Image IsNot Nothing Then
                Err.Clear()
                If Err.Description = "" Then
                    Bit.Save(Imagens.GetImageFullPath(Image, False))
                    ' A failed Save leaves Err.Description set, so the just-created record is
                    ' deleted rather than left without a file.
                    If Err.Description = "" Then
                        Debug.Print(Image.CodImagem)
                        CodImagem = Image.CodImagem
                    Else
                        Imagens.DeleteImage(Image, True)
                    End If
                Else
                    Imagens.DeleteImage(Image, True)
                End If
            End If
            Bit.Dispose()
        End If
        If (CodImagem <> 0) Then
            Enviar_Mensagem(enumTipoAnexoMensagem.eTipoAnexoImagem, CodImagem, "", False, "")
        End If
    End Sub

    ''' <summary>
    ''' These values reach EnviarMensagemConversa as numbers, and the Enviar_Mensagem command sends
    ''' them as digits, so renumbering them changes their meaning.
    ''' </summary>
    Public Enum enumTipoAnexoMensagem
        eTipoAnexoNenhum = 0
        eTipoAnexoImagem = 1
        eTipoAnexoArquivo = 2
        eTipoAnexoFichaPaciente = 3
        eTipoAnexoSom = 4
        eTipoAnexoFilme = 5
        eTipoAnexoMensagemResposta = 6
        eTipoAnexoHistorico = 7
    End Enum

    Public Enum enumTipoImagem
        eTipoImagemFotoPaciente = 0
        eTipoImagemHistorico = 1
        eTipoImagemLaudo = 2
        eTipoImagemFotoUsuario = 3
        eTipoImagemGenerica = 4
        eTipoImagemChat = 5
        eTipoImagemQualquer = 6
    End Enum

    ''' <summary>
    ''' If creating the conversation fails, or there is neither text nor attachment, a message box
    ''' is shown and nothing is sent.
    ''' </summary>
    Public Shared Function Enviar_Mensagem(Optional TipoAnexo As enumTipoAnexoMensagem = enumTipoAnexoMensagem.eTipoAnexoNenhum, Optional CodAnexo As Long = 0, Optional TextoMensagem As String = "", Optional TextoMensagemComoAnexo As Boolean = False, Optional Mensagem As String = "")
        Dim CodConversa As Long = If(ConversaAtual Is Nothing, 0, ConversaAtual.IDChatConversa)
        Dim NovaConversa As Boolean = CodConversa = 0
        Dim Ret As Boolean
        If CodConversa = 0 Then
            CodConversa = chat.CriarNovaConversa(UsuarioNovaConversa, "")
            If CodConversa = 0 Then
                MsgBox("Erro ao criar conversa", MsgBoxStyle.Critical)
                Exit Function
            End If
        End If
        ' '|' is stripped because it joins Mensagem to the text when TextoMensagemComoAnexo is
        ' set. For example, Mensagem "a|b", TextoMensagem "x" and the flag give "ab|x". With text
        ' but no flag, Mensagem is dropped. With no text, Mensagem alone is sent.
        Mensagem = Replace(Mensagem, "|", "")
        If TextoMensagem <> "" Then
            If TextoMensagemComoAnexo Then
                TextoMensagem = Mensagem & "|" & TextoMensagem
            End If
        Else
            TextoMensagem = Mensagem
        End If
        If TipoAnexo = enumTipoAnexoMensagem.eTipoAnexoNenhum And TextoMensagem = "" Then
            MsgBox("Nenhuma mensagem a enviar", MsgBoxStyle.Information)
            Exit Function
        End If
        Ret = chat.EnviarMensagemConversa(CodConversa, TextoMensagem, TipoAnexo, CodAnexo, False, False)
        ' Only a newly created conversation is reloaded into ConversaAtual, so the next send goes
        ' into it instead of creating another.
        If Not NovaConversa Then Exit Function
        ConversaAtual = chat.ObterConversa(CodConversa)
    End Function

    ''' <summary>
    ''' Returns the conversation's messages as a JSON array and makes that conversation current for
    ''' later sends. IDConversa -1 skips both steps and yields "[]".
    ''' </summary>
    Public Shared Function Carregar_Mensagens_Conversa(IDConversa As Long) As String

        Dim Mensagens As New Collection
        Dim Mensagem As New ClasseORMChatMensagem
        Dim ListMensagens As New List(Of ClasseORMChatMensagem)

        If IDConversa <> -1 Then
            Mensagens = chat.ObterMensagensConversa(IDConversa, 0, True, False, "", "", 0)
            ConversaAtual = chat.ObterConversa(IDConversa)
            For Each Mensagem In Mensagens
                ListMensagens.Add(Mensagem)
            Next
        End If
        Return JsonConvert.SerializeObject(ListMensagens)
    End Function

    Public Function RetornarUltimaMensagem()

    End Function
End Class

Public Class cmdDadosSistema


End Class
