' Sends WhatsApp messages through an HTTP messaging API and keeps a queue of them in the
' ListaEnvioMensagens table. Each sender builds its JSON body by hand and posts it under a base
' URL filled with the instance and token from the Whatsapp section of DOCTORS.INI, cached in
' Globals. ExecutaTarefaDorreVex routes server commands to the single-message senders, and
' ColocaWPPFilaPendentes queues a message described in JSON. An instance runs the queue:
' ProcessaWPPConfirmacaoAgendamento queues appointment confirmations with short links, and
' ProcessaFilaDeWPPSPendentes resolves macros, marks entries sent and then posts them, all through
' the shared dbListaMsg connection.
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Text
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Utils
Imports DoctorsOffice.Util.AgendamentoOnline
Imports DorreVex.CALROLIA.Model
Imports DorreVex.CALROLIA.DAL
Imports PribeVio
Imports ZenleTro
Imports Newtonsoft.Json

Namespace cmdHandlers
Public Class cmdEnvioWpps
    ''' <summary>
    ''' Taken once from Principal.DiretorioSistema when the class is first used; GetConfigWPPSAPIINI
    ''' and ClientePossuiAPIWPPS read DOCTORS.INI under this folder, while the constructor builds
    ''' its own INI paths from Principal.DiretorioSistema again.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    ''' <summary>
    ''' Single connection to the message list table, shared by every instance and by the shared
    ''' methods. AbreConexoes creates and opens it, getWPPSByStatus closes it after each read, and
    ''' setUpdateWPP, ColocaWPPFilaPendentes and getWPPSByStatus reopen it when its table is missing
    ''' or closed. WithEvents lets dbListaMsg_CreateNewObject answer its CreateNewObject event.
    ''' </summary>
    Public Shared WithEvents dbListaMsg As ClasseDataAccess
    Private Const cRetornoString = 0
    Private Const cRetornoByteArray = 1
    Private Const cRetornoDataSet = 2
    Private Shared Function urlSendMessageGeral() As String
        Return If(Environment.GetEnvironmentVariable("DORREVEX_URL_WHATSAPP"), "https://api.z-api.io/") & "instances/@INSTANCE/token/@TOKEN/"
    End Function
    ''' <summary>
    ''' Shared outcome of the last ExecutaTarefaDorreVex or ColocaWPPFilaPendentes call.
    ''' ExecutaTarefaDorreVex resets all three at its start, but ColocaWPPFilaPendentes only writes
    ''' them on failure, so a direct caller of ColocaWPPFilaPendentes may still see values from an
    ''' earlier call.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    ''' <summary>
    ''' DoctorsINI is the file that getNomeFantasiaWPP and getAPIKey read, so it has to be set
    ''' before either is called.
    ''' </summary>
    Private DoctorsINI As String
    Private AgendasINI As String
    ''' <summary>
    ''' Set when a queue run starts and when the INI values are refreshed at the end of a run.
    ''' </summary>
    Private DtHoraUltimoProcessamento As DateTime
    Private DtHoraUltimoINICheck As DateTime
    ''' <summary>
    ''' Loaded by getAPIKey in the constructor and reloaded when ProcessaFilaDeWPPSPendentes
    ''' refreshes the INI values.
    ''' </summary>
    Private ApiKey As String
    ''' <summary>
    ''' Default area code, shared and set only by the constructor from utilGenerics.getDDDPadrao.
    ''' TratarTelefone prefixes it to 8- and 9-digit numbers and the confirmation run passes it to
    ''' AjustaTelefoneCelular, so an instance must have been created before the shared senders
    ''' normalize short numbers.
    ''' </summary>
    Private Shared dddPadrao As String
    Private NomeFantasiaSMS As String
    ''' <summary>
    ''' Instance error state filled by getWPPSByStatus: 0 for success or an empty result, 900 when
    ''' the table cannot be opened, 800 on an exception, or the data layer's own code otherwise.
    ''' </summary>
    Public LastError As Integer
    Public LastErrorDescription As String
    ''' <summary>
    ''' Command bound to Principal.Cn, handed to cmdAgendaMedica.getObjByCodAgendamento and to
    ''' dalAgendaMedica to reach the appointment tables.
    ''' </summary>
    Private cmd As New BtrvCommand("", Principal.Cn)
    ''' <summary>
    ''' Created on first use in ProcessaWPPConfirmacaoAgendamento, where it reads the appointment
    ''' row again and writes its EnviarSMS mark.
    ''' </summary>
    Private dbAgendaMedica As DorreVex.CALROLIA.DAL.dalAgendaMedica
    ''' <summary>
    ''' Template for the full confirmation link; getUrlCompletaConfirmacaoAgendamento fills the five
    ''' brace placeholders.
    ''' </summary>
    Private UrlConfirmacaoAgendamentoPadrao As String = "https://agenda.example/AgConfirma/{NS}/{AGENDA}/{CODAGENDAMENTO}/{FONE}/{EXC}"
    ''' <summary>
    ''' Doctor table cache loaded by VerificaListaMedicos at the start of each queue run;
    ''' getNomeMedicoByAgenda reads dalMemoryTables directly rather than this field.
    ''' </summary>
    Public dtGeralMedicos As DataTable
    ''' <summary>
    ''' Order matters here: the INI path must be set before getAPIKey and getNomeFantasiaWPP read
    ''' it, and the shared dddPadrao is set here for TratarTelefone and the confirmation run. The
    ''' connection is opened last so the instance starts with the message table ready.
    ''' </summary>
    Sub New()
        Me.LastError = 0
        Me.LastErrorDescription = ""
        Me.DtHoraUltimoProcessamento = Date.MinValue
        Me.DtHoraUltimoINICheck = Date.MinValue
        Me.DoctorsINI = Principal.DiretorioSistema & "\doctors.ini"
        Me.AgendasINI = Principal.DiretorioSistema & "\dados\agendas.ini"
        Me.ApiKey = Me.getAPIKey()
        ' If either cached credential is empty, both are reloaded. GetConfigWPPSAPIINI always puts
        ' a ';' between instance and token and also stores both in Globals itself, so index 1
        ' exists even when the INI holds neither key.
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            Globals.INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            Globals.TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        End If
        dddPadrao = utilGenerics.getDDDPadrao()
        Me.NomeFantasiaSMS = getNomeFantasiaWPP()
        ' Opens the shared table up front; getWPPSByStatus and setUpdateWPP still check and reopen
        ' it, because each read closes it again.
        Me.AbreConexoes()

    End Sub

    ''' <summary>
    ''' getStatusStringByEnum maps these to the single-letter Status values stored in the table: P,
    ''' E, C and F.
    ''' </summary>
    Public Enum enumTipoStatus
        ePendentes = 0
        eEnviados = 1
        eCancelados = 2
        eFalharam = 3
    End Enum

    ''' <summary>
    ''' Button types of a WhatsApp menu parameter (id;label;type;value). 0, the type of a missing
    ''' one, is none of them.
    ''' </summary>
    Public Enum TipoBtnWpps
        eTelefone = 1
        eUrl = 2
        eReply = 3
    End Enum

#Region "METODO PÚBLICO CHAMADO PELO DORREVEX"
    ''' <summary>
    ''' Entry point for server tasks. Parametros is split on ";" and read by position; a message
    ''' text or caption, the last position, is all that follows the one before it, ";"s included.
    ''' A missing position throws and returns the error text with code 8000. An unknown command
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()
        Dim retVal As Byte()
        ' All three shared outcome fields are cleared so a successful task does not report an
        ' error left by an earlier one.
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0
        Dim comandoID As String = "'"
        Dim Parametros() As String = Tarefa.Parametros.Split(";")
        Try
            comandoID = Tarefa.Comando
            Select Case Tarefa.Comando

                ' Layout phone;text. For "5511987654321;Oi; tudo bem" the phone is the first part
                ' and Split with count 2 keeps "Oi; tudo bem" whole as the message.
                Case "SEND_TEXT_MESSAGE"
                    retVal = Encoding.UTF8.GetBytes(EnviarMensagemDeTexto(Parametros(0), Tarefa.Parametros.Split({";"c}, 2)(1)))
                ' Layout phone;base64 image;MIME type;caption. A fourth part is required here,
                ' because Split with count 4 is indexed at 3, even though EnviarMensagemDeImagem
                ' treats the caption as optional; without it the call ends in the 8000 error.
                Case "SEND_IMAGE_MESSAGE"
                    retVal = Encoding.UTF8.GetBytes(EnviarMensagemDeImagem(Parametros(0), Parametros(1), Parametros(2), Tarefa.Parametros.Split({";"c}, 4)(3)))
                ' Layout phone;base64 audio; any positions after the second are ignored.
                Case "SEND_AUDIO_MESSAGE"
                    retVal = Encoding.UTF8.GetBytes(EnviarMensagemAudio(Parametros(0), Parametros(1)))
                ' Layout phone;base64 video;caption, the caption taking all remaining text with
                ' its own ';'s.
                Case "SEND_VIDEO_MESSAGE"
                    retVal = Encoding.UTF8.GetBytes(EnviarMensagemVideo(Parametros(0), Parametros(1), Tarefa.Parametros.Split({";"c}, 3)(2)))
                ' Layout phone;base64 document;document type; the type also becomes the last path
                ' segment of the endpoint.
                Case "SEND_ANEXO_MESSAGE"
                    retVal = Encoding.UTF8.GetBytes(EnviarMensagemAnexo(Parametros(0), Parametros(1), Parametros(2)))
                Case "SET_WPP_PENDENTE"
                    ' This command receives the whole parameter text, and ColocaWPPFilaPendentes
                    ' reads the JSON that opens it and ignores what follows.
                    retVal = Encoding.UTF8.GetBytes(ColocaWPPFilaPendentes(Tarefa.Parametros))
                ' The reply is the text True or False produced by CStr.
                Case "POSSUI_API_CADASTRADA"
                    retVal = Encoding.UTF8.GetBytes(CStr(ClientePossuiAPIWPPS()))
            End Select

        Catch ex As Exception
            LastEventHadError = True
            ' The returned payload is this same text, starting with "erro; " and naming the
            ' command that failed.
            LastEventDescription = "erro; Exception no comando " & comandoID & ". " & ex.Message
            LastErrorCode = 8000
            retVal = System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try

        Return retVal

    End Function

#End Region

#Region "ENVIO DE MENSAGENS"
    ''' <summary>
    ''' Sends one text to one phone and returns the raw API reply, an exception message, a text
    ''' starting with "Erro;", or an empty string when no instance or token is available. The phone
    ''' goes through TratarTelefone, which itself queries the API, before the message is checked for
    ''' emptiness.
    ''' </summary>
    Public Shared Function EnviarMensagemDeTexto(phone As String, message As String) As String
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" AndAlso Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)

        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API

        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return ""
        End If

        msg = message

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        ' Double quotes are escaped so the text stays inside its JSON string; this runs after the
        ' newline step, whose backslashes it leaves alone.
        msg = msg.Replace("""", "\""")

        'trata o telefone
        fone = TratarTelefone(phone)

        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
            Return "Erro; Pelo menos um destinatario está vazio ou não possui whatsapp"
        End If

        If msg = "" Then
            Return "Erro; Messagem vazia"
        End If

        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
        'monta o JSON dinamicamente pois será passada como parametro pela função
        Dim jsonMessageText As String = ""
        ' Body {"phone":...,"message":...}; fone is the number TratarTelefone confirmed and msg
        ' was escaped above.
        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """}"

        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
        Dim httpWebRequest As WebRequest
        ' ContentLength must come from byteArray, because UTF-8 takes more than one byte for
        ' accented characters and the string length would be too short.
        httpWebRequest = WebRequest.Create(url_send_message & "send-messages")
        httpWebRequest.Method = "POST"
        httpWebRequest.ContentLength = byteArray.Length
        httpWebRequest.ContentType = "application/json; utf-8"

        ' Errors opening or writing the request stream are outside the Try and leave this method
        ' as exceptions. Through ExecutaTarefaDorreVex they become the error text with code 8000.
        Using stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
        End Using

        ' A failure of the request itself, including an HTTP error status that GetResponse raises
        ' as a WebException, comes back as the exception message rather than as an exception.
        Try
            response = ""
            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        ' The reply body is returned as is; nothing in it is interpreted here.
        Return response

    End Function

    ''' <summary>
    ''' Sends a queued entry, reading phones from Destinatarios in the form "fone1;fone2|Name" and
    ''' the text from Mensagem. Every path inside the loop returns, so the first non-empty phone
    ''' decides the result: True when the reply lacks the upper-case text ERRO, False with the
    ''' reason in MsgRetornoAPI otherwise. ProcessaFilaDeWPPSPendentes marks the entry failed unless
    ''' that reason contains 200.
    ''' </summary>
    Public Overloads Shared Function EnviarMensagemDeTextoV2(ByVal objWPP As DoctorsOffice.Util.Orms.ClasseORMListaEnvioMensagens, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim jsonMessageText As String = ""
        Dim url_envio As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)

        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            ' Missing credentials end the call before any phone is checked, with False and an ERRO
            ' text.
            url_envio = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)

        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        'adicina a saudacao personalizar a mensagem, que está em branco caso não tenha nome do destinatario
        Try
            If objWPP.Destinatarios.Split("|").Length >= 2 Then
                destinatario = objWPP.Destinatarios.Split("|")(1)
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

        If destinatario <> "" Then msg = "Olá " & destinatario & ". "

        msg = objWPP.Mensagem

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        'separaa os telefoens ,a string do destinatario está no formato  "fone1;fone2|Nome"
        Try
            ' Split always returns at least one element, so this Catch only runs when
            ' Destinatarios is Nothing.
            fone = objWPP.Destinatarios.Split("|")(0)
        Catch ex As Exception
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = fone.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            MsgRetornoAPI = "Erro; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Return False
                        End If

                        ' Checked per phone, after TratarTelefone has already queried the API for
                        ' that phone.
                        If msg = "" Then
                            MsgRetornoAPI = "Erro; Messagem vazia"
                            Return False
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função
                        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """}"

                        ' A new request is built for each phone because a WebRequest can only be
                        ' sent once.
                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_envio & "send-messages")
                        ' Keep-alive lets successive requests to the same host reuse the open
                        ' connection.
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        ' Writing the body is outside the inner Try; a failure here is caught by
                        ' the outer Try and also returns False with the exception message.
                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If Not MsgRetornoAPI.Contains("ERRO") Then
                                Return True
                            Else
                                Return False
                            End If

                        Catch ex As Exception
                            ' A WebException from an HTTP error status ends here, with its message
                            ' as the reason passed back to the queue.
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        ' Reached only when no phone part is non-empty, such as an empty Destinatarios or "|ANA";
        ' MsgRetornoAPI then keeps whatever the caller passed in.
        Return False

    End Function

    ''' <summary>
    ''' Same flow as EnviarMensagemDeTextoV2 for free text: Mensagem is the body and Destinatarios a
    ''' plain "fone1;fone2" list. When a credential is missing it reloads both and writes them to
    ''' Globals itself. The first non-empty phone decides the result and MsgRetornoAPI carries the
    ''' reply or the reason.
    ''' </summary>
    Public Shared Function EnviarMensagemDeTexto_Livre(ByVal Mensagem As String, ByVal Destinatarios As String, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_envio As String = ""
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim jsonMessageText As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
            ' Written back so the next call uses the cached values instead of reading the INI.
            Globals.INSTANCE_WPPS_API = INSTANCE_WPPS_API
            Globals.TOKEN_WPPS_API = TOKEN_WPPS_API
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_envio = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        msg = Mensagem

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        'separaa os telefoens ,a string do destinatario está no formato  "fone1;fone2|Nome"
        Try
            fone = Destinatarios
        Catch ex As Exception
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = fone.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            ' Split never returns Nothing, so this test always passes.
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            MsgRetornoAPI = "Erro; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Return False
                        End If

                        If msg = "" Then
                            MsgRetornoAPI = "Erro; Messagem vazia"
                            Return False
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função
                        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """}"

                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_envio & "send-messages")
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If Not MsgRetornoAPI.Contains("ERRO") Then
                                Return True
                            Else
                                Return False
                            End If

                        Catch ex As Exception
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        ' Returned when every part is empty, leaving MsgRetornoAPI as the caller passed it.
        Return False

    End Function

    ''' <summary>
    ''' Sends Mensagem with action buttons to every phone in Destinatarios ("fone1;fone2"). Each
    ''' lstParams item is "id;label;type;value": type 1 is a call button taking value as a phone, 2
    ''' a URL button taking value as the link, and 3 or anything unparsable a reply button. Invalid
    ''' phones and API replies with ERRO are collected while the loop goes on; only an exception on
    ''' a request stops it.
    ''' </summary>
    Public Shared Function EnviarMensagemDeTextoComBotoes_Livres(ByVal Mensagem As String, lstParams As List(Of String), ByVal Destinatarios As String, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_envio As String
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim JsonMenu As String = ""
        Dim jsonMessageText As String = ""
        Dim tipoInt As Integer
        Dim botao As String
        Dim id As String = ""
        Dim label As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
            Globals.INSTANCE_WPPS_API = INSTANCE_WPPS_API
            ' Written back so later calls skip the INI read.
            Globals.TOKEN_WPPS_API = TOKEN_WPPS_API
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        'garante que a messagem foi passada
        msg = Mensagem
        ' An empty message is rejected here, before any phone is checked or any API call is made.
        If msg = "" Then
            MsgRetornoAPI = "ERRO; Menasgem não informada"
            Return False
        End If

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        ' At least one button is required, which also guarantees that the menu built below ends in
        ' a comma that can be cut.
        If lstParams.Count < 1 Then
            MsgRetornoAPI = "ERRO; Messagem vazia"
            Return False
        End If

        'separaa os telefoens ,a string do destinatario está no formato  "fone1;fone2"
        Try
            ' Split never returns an empty array, so the Length test cannot fail; the Catch covers
            ' a Nothing Destinatarios.
            Dim lstFonesSplit As String() = Destinatarios.Split(";")

            If lstFonesSplit.Length < 1 Then
                MsgRetornoAPI = "ERRO; Destinatario não encontrado"
                Return False
            End If

        Catch
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = Destinatarios.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            ' Collects one error text per invalid phone and the upper-cased body of every API
            ' reply containing ERRO; it decides the result after the loop.
            Dim ErroStr As String = ""
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            ' Error texts are appended without a separator, so two invalid phones
                            ' give the same message twice in a row.
                            ErroStr &= "ERRO; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Continue For
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função

                        Try
                            If Not lstParams Is Nothing Then
                                ' The menu is rebuilt for every phone from the same list,
                                ' producing the same JSON each time.
                                JsonMenu = "["
                                For Each param As String In lstParams
                                    id = param.Split(";")(0)
                                    label = param.Split(";")(1)

                                    Try
                                        ' A missing or non-numeric third field becomes 0, which
                                        ' the Select sends to Case Else as a reply button.
                                        tipoInt = Integer.Parse(param.Split(";")(2))
                                    Catch
                                        tipoInt = 0
                                    End Try

                                    Select Case tipoInt
                                        Case TipoBtnWpps.eTelefone
                                            botao = param.Split(";")(3)
                                            ' For "2;Ligar;1;5511987654321" this adds
                                            ' {"id":"2","type":"CALL","phone":"5511987654321","label":"Ligar"},
                                            ' with its trailing comma.
                                            JsonMenu &= "{""id"":""" & id & """,""type"":""CALL"",""phone"":""" & botao & """,""label"":""" & label & """},"

                                        Case TipoBtnWpps.eUrl
                                            botao = param.Split(";")(3)
                                            ' For "3;Site;2;" followed by a link, the fourth field
                                            ' becomes the url of a URL button.
                                            JsonMenu &= "{""id"":""" & id & """,""type"":""URL"",""url"":""" & botao & """,""label"":""" & label & """},"

                                        Case TipoBtnWpps.eReply
                                            JsonMenu &= "{""id"":""" & id & """,""type"":""REPLY"",""label"":""" & label & """},"
                                        Case Else
                                            JsonMenu &= "{""id"":""" & id & """,""type"":""REPLY"",""label"":""" & label & """},"
                                    End Select

                                Next

                                ' Cuts the comma after the last button and closes the array; for
                                ' the single item "1;Sim;3" the menu is
                                ' [{"id":"1","type":"REPLY","label":"Sim"}].
                                JsonMenu = JsonMenu.Substring(0, JsonMenu.Length - 1)
                                JsonMenu &= "]"
                            End If

                        Catch ex As Exception
                        End Try

                        ' Posted to send-button-actions with the buttons under buttonActions.
                        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """, ""buttonActions"":" & JsonMenu & "}"

                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_send_message & "send-button-actions")
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        ' A failure writing the body is caught by the outer Try and returns False
                        ' with the exception message, ending the loop.
                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If MsgRetornoAPI.Contains("ERRO") Then
                                ' Only replies with ERRO are kept; a successful reply leaves
                                ' nothing in ErroStr.
                                ErroStr &= MsgRetornoAPI.ToUpper
                            End If

                        Catch ex As Exception
                            ' A failed request stops the loop at once: later phones are not tried
                            ' and the errors collected so far are replaced by this exception
                            ' message.
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next

                ' MsgRetornoAPI holds the last reply here, so collected errors or an ERRO in the
                ' final reply give False with ErroStr as the reason. If every part was empty
                ' nothing was sent and the result is True, unless the caller's incoming
                ' MsgRetornoAPI contained ERRO.
                If ErroStr.Contains("ERRO") Or MsgRetornoAPI.Contains("ERRO") Then
                    MsgRetornoAPI = ErroStr
                    Return False
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same per-phone loop as the button sender, posting a buttonList with an image and buttons to
    ''' send-button-actions. Imagem is placed in the JSON without quotes, so the caller must pass a
    ''' complete JSON value, such as a quoted string. Each lstParams item needs only "id;label";
    ''' further fields are ignored here.
    ''' </summary>
    Public Shared Function EnviarMensagemDeImagensComBotoes_Livres(ByVal Mensagem As String, ByVal Imagem As String, lstParams As List(Of String), ByVal Destinatarios As String, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_envio As String
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim JsonMenu As String = ""
        Dim jsonMessageText As String = ""
        Dim id As String = ""
        Dim label As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
            Globals.INSTANCE_WPPS_API = INSTANCE_WPPS_API
            Globals.TOKEN_WPPS_API = TOKEN_WPPS_API
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        'garante que a messagem foi passada e que a imagem esta sendo passada
        msg = Mensagem
        If msg = "" Then
            MsgRetornoAPI = "ERRO; Menasgem não informada"
            Return False
        End If

        ' Checked before the phones, so an empty image fails without any API call.
        Dim strImg As String = Imagem
        If strImg = "" Then
            MsgRetornoAPI = "ERRO; Imagem não informada"
            Return False
        End If

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        ' At least one button is required, so the comma cut below always removes a comma and never
        ' the opening bracket.
        If lstParams.Count < 1 Then
            MsgRetornoAPI = "ERRO; Messagem vazia"
            Return False
        End If

        'separaa os telefoens ,a string do destinatario está no formato  "fone1;fone2"
        Try
            Dim lstFonesSplit As String() = Destinatarios.Split(";")

            If lstFonesSplit.Length < 1 Then
                MsgRetornoAPI = "ERRO; Destinatario não encontrado"
                Return False
            End If

        Catch
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = Destinatarios.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            Dim ErroStr As String = ""
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            ErroStr &= "ERRO; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Continue For
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função

                        Try
                            If Not lstParams Is Nothing Then
                                JsonMenu = "["
                                For Each param As String In lstParams
                                    id = param.Split(";")(0)
                                    label = param.Split(";")(1)

                                    ' Only id and label are sent; for "1;Ver mais" this adds
                                    ' {"id":"1","label":"Ver mais"}, with its trailing comma.
                                    JsonMenu &= "{""id"":""" & id & """,""label"":""" & label & """},"

                                Next

                                JsonMenu = JsonMenu.Substring(0, JsonMenu.Length - 1)
                                JsonMenu &= "]"
                            End If

                        Catch ex As Exception
                        End Try

                        ' The image value is spliced in as raw JSON, while phone and message are
                        ' wrapped in quotes here.
                        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """, ""buttonList"":{""image"":" & strImg & ",""buttons"":" & JsonMenu & "}}"

                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_send_message & "send-button-actions")
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If MsgRetornoAPI.Contains("ERRO") Then
                                ' Successful replies leave nothing in ErroStr; only those
                                ' containing ERRO are appended.
                                ErroStr &= MsgRetornoAPI.ToUpper
                            End If

                        Catch ex As Exception
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next

                ' Same outcome rule as the text button sender: any collected error or an ERRO in
                ' the last reply gives False.
                If ErroStr.Contains("ERRO") Or MsgRetornoAPI.Contains("ERRO") Then
                    MsgRetornoAPI = ErroStr
                    Return False
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends Mensagem with a selectable option list to every phone in Destinatarios. Titulo becomes
    ''' the list title and LabelList the label of the button that opens it; each lstParams item is
    ''' "id;description;title". Errors are collected per phone as in the button sender, and an
    ''' exception on a request stops the loop.
    ''' </summary>
    Public Shared Function EnviarMensagemDeTextoComLista_Livres(ByVal Mensagem As String, ByVal Titulo As String, ByVal LabelList As String, lstParams As List(Of String), ByVal Destinatarios As String, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim title As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_envio As String
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim JsonMenu As String = ""
        Dim jsonMessageText As String = ""
        Dim id As String = ""
        Dim text As String = ""
        Dim etitle As String = ""
        Dim labelLista As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
            Globals.INSTANCE_WPPS_API = INSTANCE_WPPS_API
            Globals.TOKEN_WPPS_API = TOKEN_WPPS_API
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        'garante que a messagem, o titulo e o label foram passados
        msg = Mensagem
        ' All three texts are required; an empty LabelList reports the same text as an empty
        ' message.
        If msg = "" Then
            MsgRetornoAPI = "ERRO; Menasgem não informada"
            Return False
        End If

        title = Titulo
        If title = "" Then
            MsgRetornoAPI = "ERRO; Titulo não informado"
            Return False
        End If

        labelLista = LabelList
        If labelLista = "" Then
            MsgRetornoAPI = "ERRO; Menasgem não informada"
            Return False
        End If

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        ' At least one option is required, so the comma cut below always removes a comma.
        If lstParams.Count < 1 Then
            MsgRetornoAPI = "ERRO; Messagem vazia"
            Return False
        End If

        'separaa os telefoens ,a string do destinatario está no formato  "fone1;fone2"
        Try
            Dim lstFonesSplit As String() = Destinatarios.Split(";")

            If lstFonesSplit.Length < 1 Then
                MsgRetornoAPI = "ERRO; Destinatario não encontrado"
                Return False
            End If

        Catch
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = Destinatarios.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            Dim ErroStr As String = ""
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            ErroStr &= "ERRO; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Continue For
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função

                        Try
                            If Not lstParams Is Nothing Then
                                JsonMenu = "["
                                For Each param As String In lstParams
                                    id = param.Split(";")(0)
                                    text = param.Split(";")(1)
                                    etitle = param.Split(";")(2)

                                    ' For "a1;Manhã;08:00" this adds
                                    ' {"id":"a1","description":"Manhã","title":"08:00"}, with its
                                    ' trailing comma.
                                    JsonMenu &= "{""id"":""" & id & """,""description"":""" & text & """,""title"":""" & etitle & """},"

                                Next

                                JsonMenu = JsonMenu.Substring(0, JsonMenu.Length - 1)
                                JsonMenu &= "]"
                            End If

                        Catch ex As Exception
                        End Try

                        ' Posted to the same send-button-actions endpoint, here with an optionList
                        ' object holding title, buttonLabel and options.
                        jsonMessageText = "{""phone"":""" & fone & """, ""message"": """ & msg & """, ""optionList"": {""title"":""" & title & """,""buttonLabel"": """ & labelLista & """,""options"":" & JsonMenu & "}}"

                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_send_message & "send-button-actions")
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If MsgRetornoAPI.Contains("ERRO") Then
                                ErroStr &= MsgRetornoAPI.ToUpper
                            End If

                        Catch ex As Exception
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next

                ' Same outcome rule as the other list senders: collected errors or an ERRO in the
                ' last reply give False with ErroStr as the reason.
                If ErroStr.Contains("ERRO") Or MsgRetornoAPI.Contains("ERRO") Then
                    MsgRetornoAPI = ErroStr
                    Return False
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        Return False
    End Function

    Public Shared Function EnviarMensagemDeTextoComBotoes(objWPP As ClasseORMListaEnvioMensagens, ByRef MsgRetornoAPI As String) As Boolean
        Dim fone As String = ""
        Dim msg As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_envio As String = ""
        Dim lstFones As String()
        Dim ret_fone As String = ""
        Dim i As Integer = 0
        Dim destinatario As String = ""
        Dim JsonMenu As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_envio = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            MsgRetornoAPI = "ERRO; Instancia ou token não informados"
            Return False
        End If

        'adicina a saudacao personalizar a mensagem, que está em branco caso não tenha nome do destinatario
        Try
            If objWPP.Destinatarios.Split("|").Length >= 2 Then
                destinatario = objWPP.Destinatarios.Split("|")(1)
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

        If destinatario <> "" Then msg = "Olá " & destinatario & ". "

        msg = objWPP.Mensagem

        'remove carateres invalidos para envio
        msg = msg.Replace(vbNullChar, "").Replace(vbLf, "\n").Replace(vbCrLf, "\n").Replace(vbCr, "\n")
        msg = msg.Replace("\n\n", "\n")
        msg = msg.Replace("""", "\""")

        'separa os telefoens ,a string do destinatario está no formato  "fone1;fone2|Nome"
        Try
            ' Only a Nothing Destinatarios can make this throw, since Split always returns at
            ' least one element.
            fone = objWPP.Destinatarios.Split("|")(0)
        Catch ex As Exception
            MsgRetornoAPI = "ERRO; Destinatario não encontrado"
            Return False
        End Try

        'transforma os varios telefones em array
        lstFones = fone.Split(";")
        fone = ""

        'trata os telefones para envio
        Try
            Dim ErroStr As String = ""
            If Not lstFones Is Nothing Then
                For i = 0 To lstFones.Length - 1
                    If lstFones(i) <> "" Then

                        'trata o telefone
                        fone = TratarTelefone(lstFones(i))

                        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
                        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
                            ' Invalid phones are collected and skipped, as in the free button
                            ' sender.
                            ErroStr &= "ERRO; Pelo menos um destinatario está vazio ou não possui whatsapp"
                            Continue For
                        End If

                        ' Unlike an invalid phone, an empty message or missing link data stops the
                        ' whole call at the first valid phone.
                        If msg = "" Then
                            MsgRetornoAPI = "Erro; Messagem vazia"
                            Return False
                        End If

                        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
                        'monta o JSON dinamicamente pois será passada como parametro pela função
                        Dim UrlConfirmAg As String = ""
                        ' Both fields are needed for the link; for CodigoDono 123 the code part
                        ' reads 123- followed by the check digits from utilDV.
                        If objWPP.Remetente <> "" AndAlso objWPP.CodigoDono > 0 Then
                            UrlConfirmAg = "https://agenda.example/AgndConfirmaV2.aspx?ns=" & Principal.NS & "&agenda=" & objWPP.Remetente.ToString.ToUpper & "&codagendamento=" & objWPP.CodigoDono.ToString & "-" & utilDV.getDigVerificadorDuploMod11(objWPP.CodigoDono.ToString) & "&confirmado="
                        Else
                            MsgRetornoAPI = "Erro; Não foi possível ler os dados necessarios para gerar o link de confirmação"
                            Return False
                        End If


                        ' The same base link is used twice, with "true" appended for Confirmar and
                        ' "false" for Cancelar.
                        Dim jsonMessageText As String = "{""phone"":""" & fone & """, ""message"": """ & msg & """, ""buttonActions"":[{""id"":""1"",""type"":""URL"",""url"":""" & UrlConfirmAg & "true"",""label"":""Confirmar""},{""id"":""2"",""type"":""URL"",""url"":""" & UrlConfirmAg & "false"",""label"":""Cancelar""}]}"

                        Dim httpRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url_envio & "send-button-actions")
                        httpRequest.KeepAlive = True
                        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(jsonMessageText)
                        httpRequest.Method = "POST"
                        httpRequest.ContentLength = byteArray.Length
                        httpRequest.ContentType = "application/json; utf-8"

                        Using stream As Stream = httpRequest.GetRequestStream()
                            stream.Write(byteArray, 0, byteArray.Length)
                        End Using

                        Try
                            MsgRetornoAPI = ""
                            'executa a requisição pela API
                            Using webResponse As WebResponse = httpRequest.GetResponse
                                Using stream As Stream = webResponse.GetResponseStream()
                                    Using reader As New StreamReader(stream)
                                        MsgRetornoAPI = reader.ReadToEnd()
                                    End Using
                                End Using
                            End Using

                            'analisa o retorno da API
                            If MsgRetornoAPI.Contains("ERRO") Then
                                ErroStr &= MsgRetornoAPI.ToUpper
                            End If

                        Catch ex As Exception
                            MsgRetornoAPI = ex.Message
                            Return False
                        End Try
                    End If
                Next

                ' Collected errors or an ERRO in the last reply give False with ErroStr as the
                ' reason; otherwise True.
                If ErroStr.Contains("ERRO") Or MsgRetornoAPI.Contains("ERRO") Then
                    MsgRetornoAPI = ErroStr
                    Return False
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            MsgRetornoAPI = ex.Message
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends one image with a caption to one phone and returns the raw reply, an exception message,
    ''' an "Erro;" text, or an empty string without credentials. image is the base64 data without
    ''' prefix; the body wraps it as data:&lt;imageType&gt;;base64,&lt;image&gt;.
    ''' </summary>
    Public Shared Function EnviarMensagemDeImagem(phone As String, image As String, imageType As String, Optional caption As String = "") As String
        Dim fone As String = ""
        Dim imagemData As String = ""
        Dim legenda As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" AndAlso Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return ""
        End If

        imagemData = image
        legenda = caption


        'trata o telefone
        fone = TratarTelefone(phone)

        'se o telefone for invalido(vazio ou com WhatsApp) não pode enviar a mensagem
        If fone = "" OrElse fone.ToUpper.Contains("ERRO") Then
            Return "Erro; Numero de telefone vazio ou incorreto"
        End If

        If imagemData = "" Then
            Return "Erro; Imagem vazia"
        End If

        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
        'monta o JSON dinamicamente pois será passada como parametro pela função
        Dim jsonMessageText As String = ""
        ' For imageType "image/png" the image field reads data:image/png;base64, followed by the
        ' data.
        jsonMessageText = "{""phone"":""" & fone & """, ""image"": ""data:" & imageType & ";base64," & imagemData & """, ""caption"": """ & legenda & """}"

        ' Encoded as ASCII, so any character outside it, such as an accent in the caption, is sent
        ' as '?'; ContentLength still matches because it is taken from the same bytes.
        Dim byteArray As Byte() = Encoding.ASCII.GetBytes(jsonMessageText)
        Dim httpWebRequest As WebRequest
        httpWebRequest = WebRequest.Create(url_send_message & "send-messages")
        httpWebRequest.Method = "POST"
        httpWebRequest.ContentLength = byteArray.Length
        httpWebRequest.ContentType = "application/json; utf-8"

        Using stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
        End Using

        Try
            response = ""
            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        Return response

    End Function

    ''' <summary>
    ''' Sends a base64 document. TratarTelefone is not called: the phone is used as given and must
    ''' have at least 13 characters, so "5511987654321" passes and "11987654321" is rejected.
    ''' </summary>
    Public Shared Function EnviarMensagemAnexo(phone As String, document As String, docType As String) As String
        Dim fone As String = ""
        Dim anexo As String = ""
        Dim nome As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" AndAlso Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return ""
        End If

        fone = phone
        anexo = document

        If fone = "" Or fone.Length < 13 Then
            Return "Erro; Numero de telefone vazio ou incorreto"
        End If

        If anexo = "" Then
            Return "Erro; Documento vazio"
        End If

        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
        'monta o JSON dinamicamente pois será passada como parametro pela função
        Dim jsonMessageText As String = ""
        ' docType appears both in the data prefix and as the endpoint's last segment; for "pdf"
        ' the request goes to send-document/pdf.
        jsonMessageText = "{""phone"":""" & fone & """, ""document"": ""data:" & docType & ";base64," & anexo & """}"

        Dim byteArray As Byte() = Encoding.ASCII.GetBytes(jsonMessageText)
        Dim httpWebRequest As WebRequest
        httpWebRequest = WebRequest.Create(url_send_message & "send-document/" & docType)
        httpWebRequest.Method = "POST"
        httpWebRequest.ContentLength = byteArray.Length
        httpWebRequest.ContentType = "application/json; utf-8"

        Using stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
        End Using

        Try
            response = ""
            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        Return response

    End Function

    ''' <summary>
    ''' Sends base64 audio, always labelled as Ogg with the Opus codec, to a phone used as given
    ''' that must have at least 13 characters. Returns the raw reply, an exception message, an
    ''' "Erro;" text, or an empty string without credentials.
    ''' </summary>
    Public Shared Function EnviarMensagemAudio(phone As String, audio64 As String) As String
        Dim fone As String = ""
        Dim audio As String = ""
        Dim nome As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" AndAlso Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return ""
        End If

        fone = phone
        audio = audio64

        If fone = "" Or fone.Length < 13 Then
            Return "Erro; Numero de telefone vazio ou incorreto"
        End If

        If audio = "" Then
            Return "Erro; Audio vazio"
        End If

        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
        'monta o JSON dinamicamente pois será passada como parametro pela função
        Dim jsonMessageText As String = ""
        jsonMessageText = "{""phone"":""" & fone & """, ""audio"": ""data:audio/ogg;codec=opus;base64," & audio & """}"

        Dim byteArray As Byte() = Encoding.ASCII.GetBytes(jsonMessageText)
        Dim httpWebRequest As WebRequest
        httpWebRequest = WebRequest.Create(url_send_message & "send-audio/")
        httpWebRequest.Method = "POST"
        httpWebRequest.ContentLength = byteArray.Length
        httpWebRequest.ContentType = "application/json; utf-8"

        Using stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
        End Using

        Try
            response = ""
            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        Return response

    End Function

    ''' <summary>
    ''' Sends base64 video with an optional caption to a phone used as given that must have at least
    ''' 13 characters; the data is always prefixed data:mp4;base64, and the reply is returned as
    ''' with the other single senders.
    ''' </summary>
    Public Shared Function EnviarMensagemVideo(phone As String, video64 As String, Optional caption As String = "") As String
        Dim fone As String = ""
        Dim videoData As String = ""
        Dim nome As String = ""
        Dim response As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_send_message As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" AndAlso Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_send_message = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return ""
        End If

        fone = phone
        videoData = video64

        If fone = "" Or fone.Length < 13 Then
            Return "Erro; Numero de telefone vazio ou incorreto"
        End If

        If videoData = "" Then
            Return "Erro; Video vazio"
        End If

        'para funcionar a mensagem via API, é necessário montar o JSON da requisição
        'monta o JSON dinamicamente pois será passada como parametro pela função
        Dim jsonMessageText As String = ""
        jsonMessageText = "{""phone"":""" & fone & """, ""video"": ""data:mp4;base64," & videoData & """, ""caption"": """ & caption & """}"

        Dim byteArray As Byte() = Encoding.ASCII.GetBytes(jsonMessageText)
        Dim httpWebRequest As WebRequest
        httpWebRequest = WebRequest.Create(url_send_message & "send-video/")
        httpWebRequest.Method = "POST"
        httpWebRequest.ContentLength = byteArray.Length
        httpWebRequest.ContentType = "application/json; utf-8"

        Using stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
        End Using

        Try
            response = ""
            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        Return response

    End Function
#End Region

#Region "METODOS SEPARADOS DO DORREVEX"
    ''' <summary>
    ''' Returns "instance;token" from the Whatsapp section of DOCTORS.INI and, as a side effect,
    ''' overwrites both Globals with the same keys. The ';' is always present, so indexing part 1
    ''' never fails even when both keys are missing.
    ''' </summary>
    Public Shared Function GetConfigWPPSAPIINI() As String
        Dim RetInfo As String = ""

        RetInfo = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "INSTANCE", "")
        RetInfo &= ";" & UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "TOKEN", "")
        Globals.TOKEN_WPPS_API = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "TOKEN", "")
        Globals.INSTANCE_WPPS_API = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "INSTANCE", "")

        Return RetInfo

    End Function

    ''' <summary>
    ''' True only when ProvedorWhatsApp is exactly "-1" and both TOKEN and INSTANCE are non-empty;
    ''' unlike GetConfigWPPSAPIINI it leaves Globals untouched.
    ''' </summary>
    Public Shared Function ClientePossuiAPIWPPS() As Boolean
        Dim RetInfo As String = ""
        Dim TOKEN As String = ""
        Dim INSTANCE As String = ""

        RetInfo = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "ProvedorWhatsApp", "")

        If RetInfo = "-1" Then
            TOKEN = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "TOKEN", "")
            INSTANCE = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Whatsapp", "INSTANCE", "")
            If TOKEN <> "" And INSTANCE <> "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Asks the API's phone-exists endpoint whether a normalized number has WhatsApp and returns
    ''' the number the API confirmed, which may be the form without the ninth digit. An empty string
    ''' means no confirmation, with the reason in MsgRetornoAPI when one is known; missing
    ''' credentials return a text starting with ERRO, which TratarTelefone passes on to callers that
    ''' test for ERRO.
    ''' </summary>
    Private Shared Function NumeroPossuiWhatsApp(Phone As String, ByRef MsgRetornoAPI As String) As String
        Dim fone As String = ""
        Dim INSTANCE_WPPS_API As String = ""
        Dim TOKEN_WPPS_API As String = ""
        Dim url_check_whatsApp As String = ""
        Dim httpRequest As System.Net.HttpWebRequest
        Dim TentarSemNonoDigito As Boolean = False
        Dim retornoApi As String = ""

        'recupera as chaves do ini e/ou da global
        If Globals.INSTANCE_WPPS_API = "" Or Globals.TOKEN_WPPS_API = "" Then
            INSTANCE_WPPS_API = GetConfigWPPSAPIINI().Split(";")(0)
            TOKEN_WPPS_API = GetConfigWPPSAPIINI().Split(";")(1)
        Else
            INSTANCE_WPPS_API = Globals.INSTANCE_WPPS_API
            TOKEN_WPPS_API = Globals.TOKEN_WPPS_API
        End If

        'configura url para requisição
        If INSTANCE_WPPS_API <> "" AndAlso TOKEN_WPPS_API <> "" Then
            url_check_whatsApp = urlSendMessageGeral.Replace("@INSTANCE", INSTANCE_WPPS_API).Replace("@TOKEN", TOKEN_WPPS_API)
        Else
            Return "ERRO:Instancia ou token não informados"
        End If

        'configura a requisicao para validar se o numero possui whatsapp
        fone = Phone
        ' The number is appended to the path as given, for example phone-exists/5511987654321, and
        ' checked with a GET.
        httpRequest = HttpWebRequest.Create(url_check_whatsApp & "phone-exists/" & fone)
        httpRequest.KeepAlive = True
        httpRequest.Method = "GET"

        Try
            'tenta ver se consegue obter a resposta com o numero passado
            Using webResponse As WebResponse = httpRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        retornoApi = reader.ReadToEnd()
                    End Using
                End Using
            End Using

            ' Upper-cased so the tests below match any casing of the reply.
            retornoApi = retornoApi.ToUpper

            'se vier erro ou FALSE é porque não tem whatsApp
            If retornoApi.Contains("ERROR") Or retornoApi.Contains("FALSE") Then
                TentarSemNonoDigito = True
            ElseIf retornoApi.Contains("TRUE") Then
                TentarSemNonoDigito = False
                Return fone
            End If

        Catch ex As Exception
            ' A failed request, including an HTTP error status, also leads to the retry without
            ' the ninth digit.
            TentarSemNonoDigito = True
        End Try

        'tenta novamente sem o nono digito
        If TentarSemNonoDigito = True Then
            fone = Phone
            Dim ddi As String = ""
            Dim ddd As String = ""
            Dim numero As String = ""

            ' Drops the fifth character and keeps the rest. For a 13-digit input "5511987654321",
            ' ddi is "55", ddd is "11" and numero is "87654321", giving "551187654321": the
            ' mobile's leading 9 is removed after the country code and DDD.
            ddi = fone.Substring(0, 2)
            ddd = fone.Substring(2, 2)
            numero = fone.Substring(5)
            fone = ddi & ddd & numero

            httpRequest = HttpWebRequest.Create(url_check_whatsApp & "phone-exists/" & fone)
            httpRequest.KeepAlive = True
            httpRequest.Method = "GET"

            Try
                'executa a requisição HTTP para validar
                Using webResponse As WebResponse = httpRequest.GetResponse
                    Using stream As Stream = webResponse.GetResponseStream()
                        Using reader As New StreamReader(stream)
                            retornoApi = reader.ReadToEnd()
                        End Using
                    End Using
                End Using
                retornoApi = retornoApi.ToUpper

                'se vier erro ou FALSE é porque não tem whatsApp
                If retornoApi.Contains("ERROR") Or retornoApi.Contains("FALSE") Then
                    MsgRetornoAPI = "ERRO; Numero não possui WhatsAPP ou está incorreto - " & retornoApi
                    Return ""
                ElseIf retornoApi.Contains("TRUE") Then
                    Return fone
                Else
                    ' A reply with neither a miss nor TRUE returns empty without setting
                    ' MsgRetornoAPI.
                    Return ""
                End If

            Catch ex As Exception
                MsgRetornoAPI = "Erro ao tentar validar se numero possui WhatsAPP: " & ex.Message
                Return ""
            End Try

        End If
        Return ""

    End Function
#End Region

#Region "FILA DE PROCESSAMENTO"
    ''' <summary>
    ''' Sends due entries from the pending queue. It reads pending WhatsApp entries, resolves macros
    ''' for appointment-owned texts, saves each as sent before posting it, and marks it failed when
    ''' the post fails. TotalObtidoDaFila receives the number read and TotalEnviadosDaFila grows by
    ''' one per successful post, starting from the caller's value.
    ''' </summary>
    Public Function ProcessaFilaDeWPPSPendentes(Optional ByRef TotalEnviadosDaFila As Integer = 0, Optional ByRef TotalObtidoDaFila As Integer = 0) As Boolean
        Dim CodigoTrecho As String = ""
        Dim MsgErro As String = ""
        Dim coleTotalPendentes As Collection
        Dim enviaAgora As Boolean = False
        ' Taken once at the start, so every entry in the run is compared with the same day and
        ' minute.
        Dim hojeStr As String = Date.Now.ToString("yyyyMMdd")
        Dim horaAgoraStr As String = Date.Now.ToString("HH:mm")
        Dim MsgRetornoAPI As String = ""
        Dim statusTentativaGrav As Short
        Dim isSMSAgendaComConfirmacao As Boolean = False
        Dim SetInwardAgendamento As Boolean = False

        Try
            ' Recorded before reading, so it marks the start of this run.
            Me.DtHoraUltimoProcessamento = Date.Now
            'Pegar todos os WPP pendentes e enviar
            coleTotalPendentes = New Collection
            CodigoTrecho = "0500"
            ' On failure the collection stays empty and the loop does nothing; only real errors
            ' are logged, because getWPPSByStatus clears LastError when the data layer reports 9,
            ' its code for no records.
            If Not Me.getWPPSByStatus(enumTipoStatus.ePendentes, coleTotalPendentes) Then
                If Me.LastError > 0 And Me.LastError <> 9 Then
                    MsgErro = "Erro ao obter os WPP pendentes de envio"
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "getWPPByStatus", CodigoTrecho, MsgErro, 0, Me.LastErrorDescription, "")
                Else
                    'uso normal, não existem registros pendentes
                End If
            End If
            ' The result is ignored; the call only makes sure dtGeralMedicos is loaded.
            If Not Me.VerificaListaMedicos() Then
            End If

            CodigoTrecho = "0505"
            ' Every entry read counts here, including those later skipped or held for a later
            ' time.
            TotalObtidoDaFila = coleTotalPendentes.Count
            For Each objWPP As ClasseORMListaEnvioMensagens In coleTotalPendentes
                Try
                    'verifica se esta no status de pendente(P) e se é do tipo SMS(S) ou WPP(W)
                    If objWPP.Status <> "P" Then Continue For
                    If objWPP.Tipo <> "S" And objWPP.Tipo <> "W" Then Continue For

                    enviaAgora = False
                    SetInwardAgendamento = False
                    ' statusTentativaGrav is a Short; stopping the increment at 32759 keeps it
                    ' under the type's limit, so 5 becomes 6 while 32759 stays 32759.
                    statusTentativaGrav = objWPP.QntEnvios
                    If statusTentativaGrav < 32759 Then
                        statusTentativaGrav += 1
                    End If

                    'verifica a dataEnviar e horaEnviar do WPP para ver se ja pode ser enviado ou se está programado para depois
                    If objWPP.DataEnviar.Length = 0 Then
                        enviaAgora = True
                    ElseIf objWPP.DataEnviar <= hojeStr Then
                        If objWPP.HoraEnviar.Length = 0 OrElse objWPP.HoraEnviar <= horaAgoraStr Then
                            enviaAgora = True
                        End If
                    End If

                    ' When Globals.IsNsSuporte() is true and SMSModoLog is false, entries stop
                    ' being sent once TotalEnviadosDaFila reaches 10; they stay pending for a
                    ' later run.
                    If Globals.IsNsSuporte() AndAlso Not Globals.SMSModoLog AndAlso TotalEnviadosDaFila >= 10 Then
                        enviaAgora = False
                    End If

                    'verifica se é a hora de envio
                    If enviaAgora Then
                        CodigoTrecho = "0510"
                        'verifica se o WPP é dono de paciente, e se é, procura caraceteres de macros para resolver
                        Dim totalMacrosAgenda As String = ""
                        ' Macros are resolved only for entries owned by an appointment
                        ' (TipoCodDono A) whose text has an @, with a positive CodigoDono and a
                        ' non-blank Remetente holding the agenda name. Other entries are sent with
                        ' their stored text.
                        If objWPP.TipoCodDono.ToUpper() = "A" Then
                            If objWPP.Mensagem.Contains("@") AndAlso objWPP.CodigoDono > 0 AndAlso objWPP.Remetente.Trim.Length > 0 Then
                                isSMSAgendaComConfirmacao = True
                                ' The marker switches the send to EnviarMensagemDeTextoComBotoes
                                ' and is removed from the text in the four spellings listed.
                                If objWPP.Mensagem.ToUpper.Contains("@BOTAOCONFIRMACANCELA") Then
                                    SetInwardAgendamento = True
                                    objWPP.Mensagem = objWPP.Mensagem.Replace("@BOTAOCONFIRMACANCELA", "").Replace("@BotaoConfirmaCancela", "").Replace("@Botaoconfirmacancela", "").Replace("@botaoconfirmacancela", "")
                                End If

                                CodigoTrecho = "0515"
                                Dim tbMedico As DataTable = DorreVex.CALROLIA.DAL.dalMemoryTables.getDataTableBySQL("select CODIGO, NOME from medico")

                                CodigoTrecho = "0520"
                                ' Loads the appointment by code and agenda; a missing one, or one
                                ' whose code differs, is logged and skipped before any update, so
                                ' the entry stays pending and is tried again on the next run.
                                Dim objAg As mdlAgendaMedica = cmdAgendaMedica.getObjByCodAgendamento(objWPP.CodigoDono, objWPP.Remetente, Me.cmd)
                                If Not objAg Is Nothing Then
                                    CodigoTrecho = "0525"
                                    If objAg.CodAgendamento <> objWPP.CodigoDono Then
                                        MsgErro = "Objeto Agendamento não cofere com Objeto WPP"
                                        Dim msgDetalheErro As String = "objAg.CodAgendamento diferente de objWPP.CodDono  " & cmdAgendaMedica.LastEventDescription
                                        utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "ProcessaFilaDeSMSPendentes", CodigoTrecho.ToString, MsgErro, objWPP.IDSeq, msgDetalheErro, "")
                                        Continue For
                                    End If

                                    CodigoTrecho = "0530"
                                    Dim wMsg As String = objWPP.Mensagem
                                    Dim UrlConfirmAg As String = "http://short.example/u/@keyUrlShort"
                                    ' The normalized patient name feeds @NomeCompletoPaciente, and
                                    ' its first word @NomePacienteSimples.
                                    Dim WPPNomePaciente As String = utilGenerics.getStringNormalizada(objAg.NomePaciente.ToString.Trim)

                                    CodigoTrecho = "0535"
                                    Dim vetNome As String() = WPPNomePaciente.Split(" ")
                                    Dim primeiroNome As String = vetNome(0)
                                    Dim WPPDataAgStr As String = objAg.Data
                                    Dim WPPHoraStr As String = objAg.Hora.ToUpper
                                    ' Doctor name for the agenda, falling back to the agenda's
                                    ' owner in ListaAgenda when no doctor code matches.
                                    Dim WPPNomeDono As String = getNomeMedicoByAgenda(objWPP.Remetente.ToUpper, True)
                                    Dim UrlConfirmAgCompleta As String = ""
                                    Dim UrlConfirmAgCurta As String = ""
                                    Dim Protocolo As String = ""

                                    CodigoTrecho = "0540"
                                    ' The full link uses the appointment's own phone and never the
                                    ' delete-on-cancel option.
                                    UrlConfirmAgCompleta = getUrlCompletaConfirmacaoAgendamento(Principal.NS, objWPP.Remetente, CStr(objAg.CodAgendamento), objAg.Telefone, False)
                                    CodigoTrecho = "0545"
                                    UrlConfirmAgCurta = getUrlCurtaCalroliaApi(UrlConfirmAgCompleta)
                                    CodigoTrecho = "0550"
                                    ' Quotes are stripped so a reply such as "sucesso:abc123" in
                                    ' JSON string form becomes sucesso:abc123, which splits into
                                    ' exactly two parts; the trimmed key abc123 then replaces
                                    ' @keyUrlShort in the short-link template. Any other number of
                                    ' parts leaves Protocolo empty.
                                    UrlConfirmAgCurta = UrlConfirmAgCurta.Replace(Chr(34), "")
                                    If UrlConfirmAgCurta.Contains("sucesso") Then
                                        CodigoTrecho = "0555"
                                        Dim RetornoGetUrlShortVetor() As String = UrlConfirmAgCurta.Split(":")
                                        If UBound(RetornoGetUrlShortVetor) = 1 Then
                                            Protocolo = RetornoGetUrlShortVetor(1).Trim()
                                            UrlConfirmAgCurta = UrlConfirmAg.Replace("@keyUrlShort", Protocolo)
                                        End If
                                    End If
                                    ' Without a key, a text that carries the link stays pending, to
                                    ' be tried again on a later run.
                                    If Protocolo.Length = 0 AndAlso objWPP.Mensagem.Contains("@LinkAgendamento") Then Continue For

                                    CodigoTrecho = "0560"
                                    ' Pairs of macro=value joined by |, applied by
                                    ' ReplaceMacrosGerais in this order; a pair whose value itself
                                    ' contains = is skipped there. @Protocolo becomes the word
                                    ' Protocolo, a colon and the key.
                                    totalMacrosAgenda &= "@NomePacienteSimples=" & primeiroNome & "|" &
                                                        "@PrimeiroNomeMedico=" & getPrimeiroNomeMedico(WPPNomeDono) & "|" &
                                                        "@NomeCompletoPaciente=" & WPPNomePaciente & "|" &
                                                        "@NomeMedico=" & utilGenerics.getStringNormalizada(WPPNomeDono) & "|" &
                                                        "@DataAg=" & WPPDataAgStr & "|" &
                                                        "@HoraAg=" & WPPHoraStr & "|" &
                                                        "@LinkAgendamento=" & UrlConfirmAgCurta & "|" &
                                                        "@Protocolo=Protocolo:" & Protocolo

                                Else
                                    MsgErro = "Falha ao tentar encontrar um Agendamento para WPP"
                                    Dim msgDetalheErro As String = "Chamou cmdAgendaMedica.getObjByCodAgendament e não retornou o Agendamento. " & cmdAgendaMedica.LastEventDescription
                                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "ProcessaFilaDeSMSPendentes", CodigoTrecho.ToString, MsgErro, objWPP.IDSeq, msgDetalheErro, "")
                                    Continue For
                                End If

                                CodigoTrecho = "0565"
                                ' General and pair macros are replaced first, then the utilMacros
                                ' passes for the agenda and the appointment's patient code.
                                objWPP.Mensagem = Me.ReplaceMacrosGerais(objWPP.Mensagem, totalMacrosAgenda)

                                Dim objMacros As New utilMacros(objWPP.Remetente.ToUpper, objAg.CodPaciente)
                                objWPP.Mensagem = objMacros.SubstituiMacrosComuns(objWPP.Mensagem, 0, 0, 0)
                                objWPP.Mensagem = objMacros.ResolverMacrosNovasAgendamento(objWPP.Mensagem, objWPP.Remetente, objAg, Nothing)

                            End If
                        End If

                        ' The entry is saved as sent, with send date, time and attempt count,
                        ' before the post. If this save fails nothing is posted; if the process
                        ' stops after the save, the entry is no longer read as pending.
                        CodigoTrecho = "0570"
                        objWPP.DataEnviou = Date.Now.ToString("yyyyMMdd")
                        objWPP.HoraEnviou = Date.Now.ToString("HH:mm")
                        objWPP.Status = "E"
                        objWPP.ObsStatus = "Enviado automaticamente via DorreVex"
                        objWPP.QntEnvios = statusTentativaGrav
                        CodigoTrecho = "0575"

                        If Me.setUpdateWPP(objWPP) Then
                            CodigoTrecho = "0580"
                            'Envia o WPP para a API

                            If SetInwardAgendamento Then
                                ' Entries with the marker go out with Confirmar and Cancelar
                                ' buttons; a True result counts as sent.
                                If EnviarMensagemDeTextoComBotoes(objWPP, MsgRetornoAPI) Then
                                    TotalEnviadosDaFila += 1
                                Else
                                    'atualizou o WPP?
                                    CodigoTrecho = "0585"
                                    ' A failure reason that contains 200 leaves the entry marked
                                    ' sent; any other reason is stored in ObsStatus without double
                                    ' quotes or apostrophes and the status becomes F.
                                    If Not MsgRetornoAPI.ToLower.Contains("200") Then
                                        objWPP.Status = "F"
                                        objWPP.ObsStatus = MsgRetornoAPI.Replace(Chr(34), "").Replace("'", "").Trim
                                        Me.setUpdateWPP(objWPP)
                                    End If
                                End If
                            Else
                                ' Entries without the marker, including those not owned by an
                                ' appointment, go through the plain text sender.
                                If EnviarMensagemDeTextoV2(objWPP, MsgRetornoAPI) Then
                                    TotalEnviadosDaFila += 1
                                Else
                                    'atualizou o WPP?
                                    CodigoTrecho = "0585"
                                    If Not MsgRetornoAPI.ToLower.Contains("200") Then
                                        objWPP.Status = "F"
                                        objWPP.ObsStatus = MsgRetornoAPI.Replace(Chr(34), "").Replace("'", "").Trim
                                        Me.setUpdateWPP(objWPP)
                                    End If
                                End If
                            End If

                        Else
                            ' The first update failed, so the error is logged with the data
                            ' layer's code and text and the entry is not posted.
                            Dim ErrMsg As String = dbListaMsg.LastError.ToString & ": " & dbListaMsg.LastErrorDescription
                            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWPPs", "setUpdateWpps", CodigoTrecho, "Erro ao tentar Update em ListaEnvioMensagens", objWPP.IDSeq, ErrMsg, "")
                            Continue For
                        End If

                        CodigoTrecho = "0590"
                        ' Pauses 300 ms after each entry that reached the send step, before the
                        ' next one; skipped entries do not wait.
                        System.Threading.Thread.Sleep(300)
                    End If

                Catch ex As Exception
                    'gera mensagem de erro para log e continua a iterar
                    MsgErro = "Falha ao processar um ObjWPP individual"
                    ' An exception in one entry is logged with the last CodigoTrecho reached,
                    ' which locates the failing step, and the loop moves on to the next entry.
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb", "ProcessaFilaDeSMSPendentes", CodigoTrecho.ToString, MsgErro, objWPP.IDSeq, ex.ToString, "")
                End Try
            Next
        Catch ex As Exception
            MsgErro = "Falha geral na tarefa de processar WPPs Pendentes"
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb", "ProcessaFilaDeSMSPendentes", CodigoTrecho.ToString, MsgErro, 0, ex.ToString, "")
        End Try
        Try
            CodigoTrecho = "0595"
            ' Only the fantasy name and the SMS API key are refreshed here; the WhatsApp instance
            ' and token stay as cached in Globals.
            If Globals.IsTimeToUpdateINI(0.1) Then
                CodigoTrecho = "0600"
                Me.DtHoraUltimoINICheck = Date.Now
                Me.NomeFantasiaSMS = Me.getNomeFantasiaWPP()
                Me.ApiKey = getAPIKey()
            End If
        Catch ex As Exception
            MsgErro = "Falha ao fazer UPDATEINI"
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "ProcessaFilaDeSMSPendentes", CodigoTrecho, MsgErro, 0, ex.ToString, "")
        End Try
    End Function

    'Processamento de Confirmacoes de Agendamento
    Public Function ProcessaWPPConfirmacaoAgendamento(ByRef ExecucaoSemErros As Boolean) As String
        ' Queues confirmation messages for appointments: for each configured agenda it reads
        ' appointments in its date window, skips those already handled, gets a short confirmation
        ' link, inserts a pending W entry addressed "phone|NAME" with the agenda template's macros
        ' resolved, and marks the appointment EnviarSMS = E. Posting is left to
        ' ProcessaFilaDeWPPSPendentes. Returns one summary per agenda joined by |, then a total;
        ' the counts are queued entries, not posted messages.
        Dim msgRetorno As String = ""
        Dim Tot As Integer = 0
        Dim PT As Integer = 0
        Dim coleListaAgendas As New Collection
        Dim UrlConfirmAgCompleta As String = ""
        Dim retornoJson As String = ""
        Dim ObjWPP As ClasseORMListaEnvioMensagens
        Dim msgWpp As String = ""
        Dim Telefone As String = ""
        Dim RetornoGetUrlShort As String = ""
        Dim RetornoGetUrlShortVetor() As String
        Dim UrlConfirmAgCurta As String = ""
        Dim Protocolo As String = "'"
        Dim UrlBase As String = "http://short.example/u/@keyUrlShort"
        Dim Destinatario As String = ""
        Dim NomeCompleto As String = ""
        Dim NomeSimples As String = ""
        Dim NomeAgenda As String = ""
        Dim NomeMedico As String = ""
        Dim DataAgStr As String = ""
        Dim HoraAgStr As String = ""
        Dim EnviarSMSAgendamento As String = ""
        Dim CodAgendamento As Integer
        Dim CodAgendamentoStr As String = ""
        Dim TotalMacrosAgenda As String = ""
        Dim nameTbAgenda As String = ""
        Dim CodPaciente As Integer

        Dim celular1 As String = ""
        Dim celular2 As String = ""

        Dim objMacros As utilMacros


        Try
            coleListaAgendas = cmdAgendaMedica.getListaAgendasEnviarWPPConfirmacaoAgendamento("*")

            'lista de agendas
            If coleListaAgendas IsNot Nothing Then
                For Each objAgendaWPP As mdlAgendaSMSConfig In coleListaAgendas
                    PT = 0
                    ' NomeAgenda may list several agenda names separated by |; all are queried
                    ' together.
                    Dim vetNome() As String = objAgendaWPP.NomeAgenda.Split("|")

                    'periodo de datas a buscar; o fim pode ser estendido quando hoje é sexta
                    Dim DtInicioBuscar As Date = objAgendaWPP.SMSConfirmaAgendaProximaDataBuscar
                    Dim DtFimBuscar As Date = objAgendaWPP.SMSConfirmaAgendaProximaDataBuscar
                    Dim DtProxBuscar As Date = objAgendaWPP.SMSConfirmaAgendaProximaDataBuscar.AddDays(1)

                    'utilizado para debug apenas
                    If Globals.IsNsSuporte() AndAlso Not Globals.SMSModoLog AndAlso Tot >= 10 Then
                        Continue For
                    End If

                    ' For an agenda set to business days, when today is Friday the window end
                    ' moves to three days from now, so appointments through Monday are included;
                    ' the start stays at the configured date.
                    If objAgendaWPP.SMSConfirmaAgendaEnviarDiaUtil Then
                        If Now.DayOfWeek = DayOfWeek.Friday Then  'se hj é sexta
                            DtFimBuscar = Now.AddDays(3)
                        End If
                    End If

                    'obtem os agedamentos com data = a proxima data buscar
                    Dim dsAgLista As DataSet = cmdAgendaMedica.ObtemAgendamentosParaSMS(vetNome, DtInicioBuscar.ToString("dd/MM/yyyy"), DtFimBuscar.ToString("dd/MM/yyyy"), "L", "")

                    If dsAgLista IsNot Nothing AndAlso dsAgLista.Tables.Count > 0 AndAlso dsAgLista.Tables(0).Rows.Count > 0 Then
                        For Each row As DataRow In dsAgLista.Tables(0).Rows
                            'utilizado para debug apenas
                            If Globals.IsNsSuporte() AndAlso Not Globals.SMSModoLog AndAlso PT >= 10 Then
                                Continue For
                            End If

                            EnviarSMSAgendamento = row("EnviarSMS").ToString.Trim

                            ' E is the mark this method writes after queuing, so a row handled
                            ' once is not queued again; rows holding N are excluded as well.
                            If EnviarSMSAgendamento.Contains("N") Or EnviarSMSAgendamento.Contains("E") Then
                                Continue For
                            End If

                            CodAgendamento = 0
                            CodPaciente = 0

                            ' A non-numeric patient code stays 0.
                            Integer.TryParse(row("CODPACIENTE").ToString.Trim, CodPaciente)
                            RetornoGetUrlShortVetor = Nothing
                            UrlBase = "http://short.example/u/@keyUrlShort"
                            CodAgendamentoStr = row("CODAGENDAMENTO").ToString.Trim
                            NomeAgenda = row("NOMEAGENDA").ToString.Trim

                            ' A non-numeric code, or one the queue already holds for this agenda,
                            ' skips the row.
                            If Int32.TryParse(CodAgendamentoStr, CodAgendamento) Then
                                If WppJaEnviadoParaAgendamento(NomeAgenda, CodAgendamento) Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If

                            NomeCompleto = utilGenerics.getStringNormalizada(row("NOMEPACIENTE").ToString.Trim)
                            Dim vetNomeCompleto() As String = NomeCompleto.Split(" ")
                            ' Split always yields an element, so an empty name gives an empty
                            ' first name instead of an error.
                            NomeSimples = vetNomeCompleto(0)

                            ' Both phones are adjusted with the shared default area code that the
                            ' constructor set.
                            Telefone = utilGenerics.AjustaTelefoneCelular(row("TELEFONE").ToString.Trim, dddPadrao)
                            celular2 = utilGenerics.AjustaTelefoneCelular(row("TELEFONE2").ToString.Trim, dddPadrao)

                            ' IIf evaluates both branches, so getNomeMedicoByAgenda runs even when
                            ' the row has a doctor name.
                            NomeMedico = IIf(row("NOMEMEDICO").ToString.Trim.Length > 0, row("NOMEMEDICO").ToString.Trim.ToUpper, getNomeMedicoByAgenda(NomeAgenda.ToUpper, True))
                            DataAgStr = row("DATA").ToString.Trim.Substring(0, 10)
                            HoraAgStr = row("HORA").ToString.Trim.ToUpper

                            'registrar logica para descobrir qual fone enviar confirmacao
                            Destinatario = getFoneEnviarWPPConfirmaAgendamento(Telefone, celular2, objAgendaWPP.SMSConfirmaAgendaFoneAEnviar)

                            'gerar a resposta com link de confirmação
                            UrlConfirmAgCompleta = getUrlCompletaConfirmacaoAgendamento(Principal.NS, NomeAgenda, CodAgendamentoStr, Destinatario, objAgendaWPP.SMSConfirmaAgendaExcluirAoCancelar)
                            ' The full link uses the chosen phone, and the agenda's
                            ' SMSConfirmaAgendaExcluirAoCancelar flag becomes exc=s or exc=n.
                            RetornoGetUrlShort = getUrlCurtaCalroliaApi(UrlConfirmAgCompleta)
                            RetornoGetUrlShort = RetornoGetUrlShort.Replace(Chr(34), "")
                            ' getUrlCurtaCalroliaApi returns "erro;..." on failure. Rows without a
                            ' short link are left unmarked and are tried again on the next run.
                            If RetornoGetUrlShort.Contains("erro") Then
                                Continue For
                            End If
                            ' Only a reply containing sucesso that splits on ':' into exactly two
                            ' parts yields a key; every other reply skips the row, which stays
                            ' unmarked for the next run.
                            If RetornoGetUrlShort.Contains("sucesso") Then
                                RetornoGetUrlShortVetor = RetornoGetUrlShort.Split(":")
                                If UBound(RetornoGetUrlShortVetor) = 1 Then
                                    Protocolo = RetornoGetUrlShortVetor(1)
                                    UrlConfirmAgCurta = UrlBase.Replace("@keyUrlShort", Protocolo)
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If

                            ObjWPP = New ClasseORMListaEnvioMensagens
                            ' Built like the pairs in the queue processor; a value containing =
                            ' would make ReplaceMacrosGerais skip that pair.
                            TotalMacrosAgenda = "@NomePacienteSimples=" & NomeSimples & "|" &
                                                "@PrimeiroNomeMedico=" & getPrimeiroNomeMedico(NomeMedico) & "|" &
                                                "@NomeCompletoPaciente=" & NomeCompleto & "|" &
                                                "@NomeMedico=" & utilGenerics.getStringNormalizada(NomeMedico) & "|" &
                                                "@DataAg=" & DataAgStr & "|" &
                                                "@HoraAg=" & HoraAgStr & "|" &
                                                "@Protocolo=Protocolo:" & Protocolo & "|" &
                                                "@LinkAgendamento=" & UrlConfirmAgCurta

                            ' Destinatarios uses the "phone|NAME" form that
                            ' EnviarMensagemDeTextoV2 and EnviarMensagemDeTextoComBotoes split,
                            ' and Remetente with TipoCodDono A lets the queue processor find the
                            ' appointment again.
                            With ObjWPP
                                .IDSeq = 0
                                .Usuario = "DORREVEX"
                                .Assunto = "Geracao WPP confirmacao de agendamento automatico"
                                .Tipo = "W"
                                .Status = "P"
                                .Remetente = NomeAgenda
                                .CodigoDono = Convert.ToInt32(CodAgendamentoStr)
                                .TipoCodDono = "A"
                                .Urgente = "N"
                                .DataCriou = Now.ToString("yyyyMMdd")
                                .HoraCriou = Now.ToString("HH:mm")
                                .CodPaciente = CodPaciente
                                .Destinatarios = Destinatario & "|" & NomeCompleto.ToUpper
                                .Mensagem = ReplaceMacrosGerais(objAgendaWPP.SMSConfirmaAgendaTextoOriginal, TotalMacrosAgenda)
                            End With

                            'Carrega as macros de agendamento - a mensagem é carregada na func enviar podendo conter 1 fone so, então a msg é personalizada. Já as macros de paciente só podem ser resolvidas após o envio
                            objMacros = New utilMacros(ObjWPP.Remetente.ToUpper, ObjWPP.CodPaciente)
                            ObjWPP.Mensagem = objMacros.SubstituiMacrosComuns(ObjWPP.Mensagem, 0, 0, 0)
                            ' The appointment is loaded again here and handed, with the data row,
                            ' to the appointment macro pass.
                            ObjWPP.Mensagem = objMacros.ResolverMacrosNovasAgendamento(ObjWPP.Mensagem, ObjWPP.Remetente, cmdAgendaMedica.getObjByCodAgendamento(CodAgendamento, NomeAgenda, Me.cmd), row)

                            ' An Insert failure skips the row without marking it, so it is retried
                            ' next run; WppJaEnviadoParaAgendamento finds no entry for it then.
                            If dbListaMsg.Insert(ObjWPP) Then
                                PT = PT + 1
                                nameTbAgenda = "AGENDA_" & NomeAgenda.ToUpper
                                Dim sSql As String = "select top 1 * from @AgendaMedica where codagendamento=@codAgendamento"
                                Dim tbAg As DataTable = New DataTable

                                If dbAgendaMedica Is Nothing Then dbAgendaMedica = New dalAgendaMedica(Me.cmd)

                                ' The table AGENDA_<NAME> and the code are put straight into the
                                ' SQL text; the code has already passed Int32.TryParse.
                                sSql = sSql.Replace("@AgendaMedica", nameTbAgenda).Replace("@codAgendamento", CodAgendamentoStr)
                                tbAg = dbAgendaMedica.dbSelectToDataTable(sSql)

                                If tbAg IsNot Nothing AndAlso tbAg.Rows.Count > 0 Then
                                    Dim objAg As New mdlAgendaMedica(tbAg.Rows(0))
                                    ' Only an appointment with the same code is marked E. The
                                    ' dbUpdate result is not checked; if the mark is not saved,
                                    ' WppJaEnviadoParaAgendamento still stops the row on the next
                                    ' run because its queue entry exists.
                                    If objAg IsNot Nothing AndAlso objAg.CodAgendamento = CodAgendamento Then
                                        objAg.NomeAgenda = NomeAgenda.ToUpper
                                        objAg.EnviarSMS = "E"

                                        If dbAgendaMedica Is Nothing Then dbAgendaMedica = New dalAgendaMedica(Me.cmd)

                                        Dim iResult As Integer = 0
                                        iResult = dbAgendaMedica.dbUpdate(objAg)

                                    End If
                                End If

                            Else
                                Continue For
                            End If
                        Next
                    End If
                    ' PT counts inserts for this agenda; the reported day is the configured next
                    ' date even when the window was extended.
                    msgRetorno = msgRetorno & "Enviados " & PT.ToString & " WPPs de confirmação de agendamento da agenda " & objAgendaWPP.NomeAgenda & " dia " & objAgendaWPP.SMSConfirmaAgendaProximaDataBuscar.ToString("dd/MM/yyyy") & "|"
                    Tot += PT
                Next
            End If
            msgRetorno = msgRetorno & "Total de WPPs de confirmação de agendamento enviados: " & Tot.ToString & " - concluído ás " & Now.ToString("dd/MM/yyyy HH:mm:ss")
            ExecucaoSemErros = True
        Catch ex As Exception
            ' Any exception ends the whole run and replaces the summary built so far.
            msgRetorno = "erro: 'MALINA' " & ex.Message
            ExecucaoSemErros = False
        End Try
        Return msgRetorno
    End Function

    ''' <summary>
    ''' Picks the phone for a confirmation: 0 gives Fone1, 1 gives Fone2, 2 prefers Fone1 when it
    ''' has 11 characters, and any other value prefers Fone2 when it has 11. For option 2 with Fone1
    ''' "1133334444" (10 characters) and Fone2 "11987654321", Fone2 is returned.
    ''' </summary>
    Private Function getFoneEnviarWPPConfirmaAgendamento(Fone1 As String, Fone2 As String, Opcao As Integer) As String
        Select Case Opcao
            Case 0 'celular padrao
                Return Fone1
            Case 1 'celular 2
                Return Fone2
            Case 2 'somente celular
                If Fone1.Length = 11 Then
                    Return Fone1
                Else
                    Return Fone2
                End If
            Case Else 'somente fixo

                If Fone2.Length = 11 Then
                    Return Fone2
                Else
                    Return Fone1
                End If
        End Select
    End Function

    ''' <summary>
    ''' True when the queue already holds an entry with this appointment code from this agenda,
    ''' whatever its status or type. Code 9 from the data layer means no entry and gives False; any
    ''' other failure or exception is logged and gives True.
    ''' </summary>
    Private Function WppJaEnviadoParaAgendamento(NomeAgenda As String, CodAgendamento As Integer) As Boolean
        Dim SqlWhere As String = "CODIGODONO=@codAg@ AND REMETENTE='@remetente@'"
        Dim ColWppTmp As New Collection
        Dim ObjWPP As New ClasseORMListaEnvioMensagens
        ' Apostrophes in the agenda name are doubled for the SQL literal; for code 123 and agenda
        ' O'NEIL the filter is CODIGODONO=123 AND REMETENTE='O''NEIL'.
        Dim filtro As String = SqlWhere.Replace("@codAg@", CodAgendamento.ToString).Replace("@remetente@", NomeAgenda.Replace("'", "''"))

        Try
            If dbListaMsg.GetByFilter(ObjWPP, True, 1, "*", filtro, "", 7) Then
                ' The returned record is checked again, comparing the agenda name without regard
                ' to case.
                If ObjWPP.CodigoDono = CodAgendamento AndAlso ObjWPP.Remetente.ToUpper = NomeAgenda.ToUpper Then
                    Return True
                Else
                    Return False
                End If
            Else
                If dbListaMsg.LastError = 9 Then
                    Return False 'erro normal, pois não encontrou nenhum registro
                Else
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "WPPJaEnviadoParaAgendamento()", "", "Erro #" & dbListaMsg.LastError.ToString & " ao fazer GetByFilter", CodAgendamento.ToString, "Erro na agenda " & NomeAgenda & " - " & dbListaMsg.LastErrorDescription, "")
                    Return True 'melhor retornar True para nao gerar possivelmente uma duplicidade. Caso precise retornar outra msg, ver os logs gerados  acima
                End If
            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "WPPJaEnviadoParaAgendamento()", "", "Erro excecao ao fazer GetByFilter", CodAgendamento.ToString, "Erro na agenda " & NomeAgenda & " - " & ex.Message, "")
            Return True 'nao conseguiu saber se ja foi enviado, é melhor retornar true para nao enviar de novo
        End Try
    End Function

    ''' <summary>
    ''' Fills colecao with WhatsApp entries (TIPO W) in the given status. True means records were
    ''' found; False with LastError 0 means none, otherwise LastError and LastErrorDescription say
    ''' why. The table is closed in Finally whatever the outcome, so later writes must reopen it.
    ''' </summary>
    Public Function getWPPSByStatus(St As enumTipoStatus, ByRef colecao As Collection) As Boolean
        Dim sqlFilter As String = "TIPO='W' AND STATUS='@STATUS'"
        Dim dataAgora As String = Date.Now.ToString("yyyyMMdd")
        Dim statusFiltro As String = getStatusStringByEnum(St)

        Me.LastErrorDescription = ""
        Me.LastError = 0
        ' Reopens the shared table when it is missing or closed, as it is after any earlier call
        ' of this method.
        If (dbListaMsg Is Nothing OrElse dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen) Then
            If Not cmdEnvioWpps.AbreConexoes() Then
                Me.LastError = 900
                Me.LastErrorDescription = "Não foi possível abrir o banco de dados"
                Return False
            End If
        End If

        Try
            ' For ePendentes the filter becomes TIPO='W' AND STATUS='P'; an enum value outside the
            ' four gives STATUS=''.
            sqlFilter = sqlFilter.Replace("@STATUS", statusFiltro)
            If dbListaMsg.GetByFilter(colecao, True, 50, "*", sqlFilter, "", 1) Then
                Return True
            Else
                If dbListaMsg.LastError = 9 Then
                    Me.LastError = 0
                    Me.LastErrorDescription = ""
                    Return False
                Else
                    Me.LastError = dbListaMsg.LastError
                    Me.LastErrorDescription = dbListaMsg.LastErrorDescription
                    Return False
                End If
            End If
        Catch ex As Exception
            Me.LastError = 800
            Me.LastErrorDescription = ex.Message
            Return False
        Finally
            Me.FecharTabelas()
        End Try
    End Function

    Private Function getStatusStringByEnum(en As enumTipoStatus) As String
        Select Case en
            Case enumTipoStatus.ePendentes
                Return "P"
            Case enumTipoStatus.eFalharam
                Return "F"
            Case enumTipoStatus.eEnviados
                Return "E"
            Case enumTipoStatus.eCancelados
                Return "C"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Makes sure dtGeralMedicos has rows: reads the memory table, refreshes it with
    ''' AtualizarTabelaMedicos when empty, and reads again. False only when it is still empty after
    ''' the refresh.
    ''' </summary>
    Private Function VerificaListaMedicos() As Boolean
        If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
            dtGeralMedicos = dalMemoryTables.getTodosMedicos
            If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                MemoryTableDoctors.AtualizarTabelaMedicos("")
                dtGeralMedicos = dalMemoryTables.getTodosMedicos
                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the normalized name of the doctor whose Codigo equals the agenda name, both trimmed
    ''' and upper-cased. With TambemBuscarPorNomeDono a miss falls back to the first comma-separated
    ''' entry of the agenda's Dono in ListaAgenda, so Dono "ABC, DEF" looks up ABC. Returns an empty
    ''' string when nothing matches and a single apostrophe on an exception.
    ''' </summary>
    Private Function getNomeMedicoByAgenda(NomeAgenda As String, Optional ByVal TambemBuscarPorNomeDono As Boolean = False) As String
        'Busca NomeMedico a partir de NomeAgenda
        'este processamento está sendo feito porque no DorreVex nao existe uma coleção iniciada
        Dim NomeDoMedico As String = ""
        Dim Codigo As String = ""
        Dim SqlSelect As String = "select * from ListaAgenda where NomeAgenda='@NomeAgenda'"

        NomeAgenda = NomeAgenda.Trim.ToUpper
        Try
            Dim dt As DataTable = dalMemoryTables.getTodosMedicos
            For Each row As DataRow In dt.Rows
                Codigo = row("Codigo").ToString.Trim.ToUpper
                If Codigo = NomeAgenda Then
                    NomeDoMedico = utilGenerics.getStringNormalizada(row("Nome").ToString.Trim)
                    Exit For
                End If
            Next

            If NomeDoMedico = "" AndAlso TambemBuscarPorNomeDono Then
                'procura agora na listaAgenda pelo dono
                Dim tb As DataTable = dalMemoryTables.getDataTableBySQL(SqlSelect.Replace("@NomeAgenda", NomeAgenda.Replace("'", "''")))
                Dim codmd As String = ""
                If Not tb Is Nothing AndAlso Not tb.Rows Is Nothing AndAlso tb.Rows.Count > 0 Then
                    Dim vetDono() As String = tb.Rows(0).Item("Dono").ToString.Trim.Split(",")
                    codmd = vetDono(0).ToString.Trim.ToUpper

                    For Each row As DataRow In dt.Rows
                        Codigo = row("Codigo").ToString.Trim.ToUpper
                        If Codigo = codmd Then
                            NomeDoMedico = utilGenerics.getStringNormalizada(row("Nome").ToString.Trim)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            NomeDoMedico = "'"
        End Try

        Return NomeDoMedico
    End Function

    ''' <summary>
    ''' Fills the link template: {NS} with utilGenerics.getNumerosFromString(NumSerie),
    ''' {CODAGENDAMENTO} with the code, a dash and utilDV's check digits, {AGENDA} and {FONE} as
    ''' given, and {EXC} with exc=s or exc=n. For code 123 the code part reads 123- followed by the
    ''' check digits.
    ''' </summary>
    Private Function getUrlCompletaConfirmacaoAgendamento(NumSerie As String, AgendaName As String, CodAgendamento As String, Fone As String, Excluir As Boolean) As String
        Dim Url As String = Me.UrlConfirmacaoAgendamentoPadrao
        Dim ns As String = utilGenerics.getNumerosFromString(NumSerie)
        Dim cod As String = CodAgendamento & "-" & utilDV.getDigVerificadorDuploMod11(CodAgendamento)

        Url = Url.Replace("{NS}", ns)
        Url = Url.Replace("{AGENDA}", AgendaName)
        Url = Url.Replace("{CODAGENDAMENTO}", cod)
        Url = Url.Replace("{FONE}", Fone)
        Url = Url.Replace("{EXC}", IIf(Excluir, "exc=s", "exc=n"))

        Return Url

    End Function

    ''' <summary>
    ''' Asks the shortening service for a short key of LinkCompleto and returns the raw reply body,
    ''' or "erro;" and the exception message on any failure; callers look for sucesso and erro in
    ''' it. The base is DORREVEX_URL_ENCURTADOR when set, which must end with a slash, and the key
    ''' comes from AgOnlineKeys. DtValidade is sent as given, the text null by default.
    ''' </summary>
    Public Function getUrlCurtaCalroliaApi(LinkCompleto As String, Optional DtValidade As String = "null") As String
        Dim APIKey As String = AgOnlineKeys.getAPIPESPrivateKey
        Dim result As String = ""
        Dim url As String = System.Uri.EscapeUriString(LinkCompleto)
        Dim sendapi As String = If(Environment.GetEnvironmentVariable("DORREVEX_URL_ENCURTADOR"), "http://agenda.example/api/") & "urlshort{@AllParams@}"

        'prepara o agendamento para enviar via HTTP POST
        sendapi = sendapi.Replace("{@AllParams@}", "?apikey=@apikey@&url=@LinkCompleto@&dtvalidade=@dtvalidade@")
        sendapi = sendapi.Replace("@apikey@", APIKey)
        sendapi = sendapi.Replace("@LinkCompleto@", LinkCompleto)
        sendapi = sendapi.Replace("@dtvalidade@", DtValidade)

        Try
            ' The same full URL, query included, is also sent as the ASCII request body.
            Dim byteArray As Byte() = Encoding.ASCII.GetBytes(sendapi)
            Dim httpWebRequest As WebRequest
            httpWebRequest = WebRequest.Create(sendapi)
            httpWebRequest.Method = "POST"
            httpWebRequest.ContentLength = byteArray.Length

            Using stream As Stream = httpWebRequest.GetRequestStream()
                stream.Write(byteArray, 0, byteArray.Length)
            End Using

            result = ""

            'executa a requisição pela API
            Using webResponse As WebResponse = httpWebRequest.GetResponse
                Using stream As Stream = webResponse.GetResponseStream()
                    Using reader As New StreamReader(stream)
                        result = reader.ReadToEnd()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            result = "erro;" & ex.Message
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the first word of the name, or the first two when the first contains dr in any case,
    ''' so "Dr. Nome Sobrenome" gives "Dr. Nome" and "Nome Sobrenome" gives "Nome", both through
    ''' getStringNormalizada. Double spaces are reduced in one pass before splitting, and any
    ''' exception returns the whole name normalized.
    ''' </summary>
    Private Function getPrimeiroNomeMedico(nome As String) As String
        Try
            nome = nome.Replace("  ", " ").Trim
            Dim vetNome() As String = nome.Split(" ")

            If vetNome(0).Trim.ToLower.Contains("dr") Then
                If vetNome.Length >= 2 Then
                    Return utilGenerics.getStringNormalizada(vetNome(0)) & " " & utilGenerics.getStringNormalizada(vetNome(1))
                Else
                    Return utilGenerics.getStringNormalizada(vetNome(0))
                End If
            Else
                Return utilGenerics.getStringNormalizada(vetNome(0))
            End If
        Catch ex As Exception
            Return utilGenerics.getStringNormalizada(nome)
        End Try

    End Function

    Public Function ReplaceMacrosGerais(mensagem As String, Optional MacrosToReplace As String = "") As String
        Dim textoFinal As String = mensagem

        textoFinal = textoFinal.Replace("@NomeFantasia", Me.NomeFantasiaSMS)
        textoFinal = textoFinal.Replace("@DataAtual", Date.Now.ToString("dd/MM/yyyy"))
        textoFinal = textoFinal.Replace("@HoraAtual", Date.Now.ToString("HH:mm"))

        'se forem passados macros para trocar, então pode fazer a troca caso necessario
        If MacrosToReplace <> "" Then
            Dim vetMacros As String() = MacrosToReplace.Trim().Split("|")
            Dim vetMacro() As String = Nothing
            For Each strMacro As String In vetMacros
                vetMacro = Nothing
                ' Each pair is trimmed before splitting, so spaces around a pair are dropped, and
                ' the replacement is case-sensitive.
                vetMacro = strMacro.Trim().Split("=")
                If UBound(vetMacro) = 1 Then
                    textoFinal = textoFinal.Replace(vetMacro(0), vetMacro(1))
                End If
            Next
        End If

        If textoFinal.Contains("TT:TT") Or textoFinal.Contains("MM:MM") Or textoFinal.Contains("NN:NN") Then
            Dim encaixe As String = " (encaixe)"
            ' Double spaces are reduced in one pass before the phrase replace.
            textoFinal = textoFinal.Replace("  ", " ")
            textoFinal = textoFinal.Replace("as TT:TT", encaixe).Replace("as MM:MM", encaixe).Replace("as NN:NN", encaixe)
            textoFinal = textoFinal.Replace("às TT:TT", encaixe).Replace("às MM:MM", encaixe).Replace("às NN:NN", encaixe)
        End If

        Return textoFinal

    End Function

    ''' <summary>
    ''' NomeFantasiaSMS from the SMS section wins and the company NomeFantasia is the fallback, both
    ''' trimmed; an empty string comes back when neither is set.
    ''' </summary>
    Private Function getNomeFantasiaWPP() As String
        'obtem o nome fantasia para colocar nas mensagens, caso contenha a macro
        Dim NomeFantasiaSMS As String = UIni.INIRead(Me.DoctorsINI, "SMS", "NomeFantasiaSMS", "").Trim()
        If NomeFantasiaSMS = "" Then NomeFantasiaSMS = UIni.INIRead(Me.DoctorsINI, "Empresa", "NomeFantasia", "").Trim
        Return NomeFantasiaSMS
    End Function

    ''' <summary>
    ''' Writes the entry back to the table, reopening the shared connection first when needed. A
    ''' failed update or an exception is logged with the entry's IDSeq and returns False;
    ''' ProcessaFilaDeWPPSPendentes does not post an entry whose first update failed.
    ''' </summary>
    Public Function setUpdateWPP(ByVal orm As ClasseORMListaEnvioMensagens) As Boolean
        Dim debugStr As String = "WIKOLIA"

        'verifica e abre as conexões , se necessário
        If (dbListaMsg Is Nothing OrElse dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen) Then
            If Not cmdEnvioWpps.AbreConexoes() Then
                Return False
            End If
        End If

        Try
            If Not dbListaMsg.Update(orm) Then
                Dim ErrMsg As String = dbListaMsg.LastError.ToString & ": " & dbListaMsg.LastErrorDescription
                utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps", "setUpdateWpps", debugStr & ":etapa1", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, ErrMsg, "")
                Return False
            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps", "setUpdateWpps", debugStr & ":excecao", "Erro ao tentar Update em ListaEnvioMensagens", orm.IDSeq, ex.ToString, "")
            Return False
        End Try

        Return True

    End Function
#End Region

#Region "COLOCA WPPS NA FILA COM COMANDO DO DORREVEX"
    ''' <summary>
    ''' Params must open with a ClasseORMListaEnvioMensagens in JSON, read whole (a ";" in its
    ''' texts included); anything after it is ignored. Tipo, Status and the creation date and time
    ''' are always overwritten. It returns "Sucess" also on empty input (or one that opens with
    ''' ";") and "Error" on a failure, whose details are in LastEventHadError,
    ''' LastEventDescription and LastErrorCode.
    ''' </summary>
    Public Shared Function ColocaWPPFilaPendentes(Params As String) As String
        Dim ArgArray As String() = Split(Params, ";")
        Dim RetString As String = ""
        Dim LEMTmp As New ClasseORMListaEnvioMensagens

        Try
            If ArgArray IsNot Nothing Then
                If ArgArray(0) <> "" Then
                    LEMTmp = JsonConvert.DeserializeObject(Of ClasseORMListaEnvioMensagens)(Params, New JsonSerializerSettings With {.CheckAdditionalContent = False})
                    LEMTmp.Tipo = "W"
                    LEMTmp.Status = "P"
                    LEMTmp.DataCriou = Date.Now.ToString("yyyyMMdd")
                    LEMTmp.HoraCriou = Date.Now.ToString("HH:mm")

                    ' Reopens the shared table when needed; a failure to open reports code 1.
                    If (dbListaMsg Is Nothing OrElse dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen) Then
                        If Not AbreConexoes() Then
                            LastEventDescription = "Erro ao abrir conexão"
                            LastEventHadError = True
                            LastErrorCode = 1
                            Return "Error"
                        End If
                    End If

                    If Not dbListaMsg.Insert(LEMTmp) Then
                        LastEventDescription = dbListaMsg.LastErrorDescription
                        LastEventHadError = True
                        LastErrorCode = dbListaMsg.LastError
                        Return "Error"
                    End If
                End If
            End If
        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            LastErrorCode = 8000
            Return "Error"
        End Try

        Return "Sucess"
    End Function
#End Region

#Region "METODOS PUBLICOS"
    ''' <summary>
    ''' Normalizes a phone to country code, area code and number, then has the API confirm it.
    ''' Parentheses, dashes and spaces are removed while other characters stay. Returns the number
    ''' confirmed by NumeroPossuiWhatsApp, possibly without the ninth digit, or a text containing
    ''' Erro or ERRO, or an empty string; callers reject the last two.
    ''' </summary>
    Public Shared Function TratarTelefone(Telefone As String) As String
        Dim msgretorno As String = ""
        Dim fone As String = ""

        ' Empty input and input made only of parentheses, dashes and spaces give the same error.
        If Telefone = "" Then Return "Erro; Numero de telefone vazio"

        fone = Telefone
        fone = fone.Replace("(", "").Replace(")", "").Replace("-", "").Replace(" ", "")
        fone = fone.Trim()

        If fone = "" Then Return "Erro; Numero de telefone vazio"

        ' An 11-digit number starting with 0 loses the 0 first, so "01187654321" becomes
        ' "1187654321" and is then handled by the 10-digit rule below.
        If fone.Length = 11 Then
            If fone.Substring(0, 1) = "0" Then fone = fone.Remove(0, 1)
        End If

        ' Short forms: 10 digits get a 9 after the area code ("1187654321" becomes "11987654321"),
        ' 8 digits get the default area code and a 9, and 9 digits get the default area code.
        ' Lengths 1 to 7 are rejected, so from here on the number has at least 11 characters and
        ' the Substring calls below cannot fail.
        If fone.Length < 11 Then
            If fone.Length = 10 Then
                Dim ddd As String = ""
                ddd = fone.Substring(0, 2)
                fone = fone.Remove(0, 2)
                fone = ddd & "9" & fone
            ElseIf fone.Length = 8 Then
                fone = dddPadrao & "9" & fone
            ElseIf fone.Length = 9 Then
                fone = dddPadrao & fone
            Else
                Return "Erro; Numero de telefone com formato incorreto"
            End If
        End If

        ' A 12-character number starting with 0, such as "011987654321", drops it and becomes 11
        ' digits.
        If fone.Length = 12 Then
            If fone.Substring(0, 1) = "0" Then fone = fone.Remove(0, 1)
        End If

        ' An 11-digit number without 55 in front gets it, so "11987654321" becomes
        ' "5511987654321"; numbers of 12 or more characters are passed on unchanged.
        If fone.Substring(0, 2) <> "55" And fone.Length = 11 Then fone = "55" & fone
        ' The check may return a shorter number than it was given, and that form is the one
        ' callers send to.
        fone = NumeroPossuiWhatsApp(fone, msgretorno)
        If fone = "" Then Return msgretorno

        Return fone

    End Function
#End Region

#Region "UTILIDADES"
    ''' <summary>
    ''' Creates the shared data access object on first use and opens the ListaEnvioMensagens table
    ''' in the public-folder database under the system's DADOS folder. DataBasePath is set through
    ''' the class, as a shared setting, before Init. Returns False only when Init fails.
    ''' </summary>
    Public Shared Function AbreConexoes() As Boolean
        If dbListaMsg Is Nothing Then dbListaMsg = New ClasseDataAccess()
        If dbListaMsg.Table Is Nothing OrElse Not dbListaMsg.Table.IsOpen Then
            ClasseDataAccess.DataBasePath = Principal.DiretorioSistema & "\DADOS"
            If Not dbListaMsg.Init(TabelasDoctors.enumTabelasDoctors.eListaEnvioMensagens, ClasseDataAccess.enumDataBaseType.eDataBaseTypePublicFolder, Nothing) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Outside the IsNsSuporte case the key is Apikey from the SMS section of DOCTORS.INI; in that
    ''' case a fixed text is returned instead.
    ''' </summary>
    Public Function getAPIKey() As String
        If Not Globals.IsNsSuporte() Then
            Return UIni.INIRead(Me.DoctorsINI, "SMS", "Apikey", "")
        Else
            Return "YOUR_API_KEY"
        End If

    End Function

    ''' <summary>
    ''' Closes the shared table and ignores any error, so it can be called when the table is already
    ''' closed.
    ''' </summary>
    Public Sub FecharTabelas()
        If dbListaMsg IsNot Nothing Then
            Try
                dbListaMsg.CloseTable()
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "DATACLASSES"
    ''' <summary>
    ''' Answers dbListaMsg's CreateNewObject event with a new ClasseORMListaEnvioMensagens, the
    ''' object type the data layer is given for this table.
    ''' </summary>
    Private Shared Sub dbListaMsg_CreateNewObject(ByRef Obj As Object) Handles dbListaMsg.CreateNewObject
        Obj = New ClasseORMListaEnvioMensagens
    End Sub
#End Region

End Class
End Namespace
