' Answers the task command GET_SERVICO_DE_ENVIO by reading a Meta webhook JSON payload and
' deciding which send route, A or B, should handle it. ExecutaTarefaDorreVex splits the task
' parameters on semicolons, passes them to TratarWhkMeta and returns its text as UTF-8 bytes.
' TratarWhkMeta takes the message id and chat id from the payload, opens the RoutesWHK table
' through AbreArquivos and queries it with filters built from those ids and today's date. Both
' methods report through the shared LastEvent and LastErrorCode fields, so these describe only the
' most recent call in the process.
Imports PribeVio
Imports ZenleTro
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports System.Text
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports System.Runtime.CompilerServices

Namespace cmdHandlers

Public Class cmdWhkMetaOficial
#Region "Constantes"
    ''' <summary>
    ''' Resolved once when the class is first used; later changes to Principal.DiretorioSistema do
    ''' not move the data folder.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = DiretorioSistema + "\DADOS"
#End Region

#Region "Propriedades"
    ''' <summary>
    ''' Shared across all calls and kept open between them; WithEvents lets the handler below supply
    ''' the record object the data layer creates.
    ''' </summary>
    Private Shared WithEvents dbRoutesWhk As ClasseDataAccess
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    Public LastError As Integer
    Public LastErrorDescription As String

#End Region

#Region "Database"
    Private Shared Sub dbRoutesWhk_CreateNewObject(ByRef Obj As Object) Handles dbRoutesWhk.CreateNewObject
        Obj = New ClasseORMRoutesWHK
    End Sub

    ''' <summary>
    ''' Opens the table only when it was never opened or has been closed, so repeated calls reuse
    ''' the shared instance. On failure ErrorMsg gets the data layer's error number and text, or the
    ''' exception message, and False is returned.
    ''' </summary>
    Private Shared Function AbreArquivos(Optional ByRef ErrorMsg As String = "") As Boolean

        Try

            If dbRoutesWhk Is Nothing OrElse dbRoutesWhk.Table.IsOpen = False Then
                dbRoutesWhk = New ClasseDataAccess
                ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                If dbRoutesWhk.Init(TabelasDoctors.enumTabelasDoctors.etRoutesWhk, ClasseDataAccess.enumDataBaseType.MgoDB, Nothing) = False Then
                    ErrorMsg = "Erro ao abrir tabela RoutesWHK: " + dbRoutesWhk.LastError.ToString + " - " + dbRoutesWhk.LastErrorDescription
                    Return False
                End If
                dbRoutesWhk.AlwaysGetBtrievePosition = True
            End If
        Catch ex As Exception
            ErrorMsg = "Exception: " + ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value placed inside the quoted filter literals below cannot end
    ''' the literal early, e.g. ab'c becomes ab''c; Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapaFiltro(Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

#End Region

#Region "Execução"
    ''' <summary>
    ''' Clears the shared status first, so an earlier error is not reported for this task. Any
    ''' command other than GET_SERVICO_DE_ENVIO returns Nothing; an exception returns the error text
    ''' as bytes with code 8000.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        ' Holds the command name once known, so the error text says which command failed.
        Dim Tratamento As String = "'"
        Dim Params() As String = Tarefa.Parametros.Split(";"c)
        Try
            Tratamento = Tarefa.Comando
            Select Case Tarefa.Comando
                Case "GET_SERVICO_DE_ENVIO"
                    Dim Processamento As String
                    Processamento = TratarWhkMeta(Params)
                    Return System.Text.Encoding.UTF8.GetBytes(Processamento)
            End Select
        Catch ex As Exception
            LastEventHadError = True
            LastEventDescription = "erro; Exception no comando " + Tratamento + ". " + ex.Message
            LastErrorCode = 8000
            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing with fewer than two parameters, a route string such as "AA|info" or "B" when
    ''' a lookup decides, and an empty string when no ids are found, the table cannot be opened or
    ''' an exception occurs.
    ''' </summary>
    Public Shared Function TratarWhkMeta(ByVal params() As String) As String
        Dim result As String = ""
        If params.Length < 2 Then
            Return Nothing
        End If
        Dim ns As String = params(0)
        Dim json As String = params(1)

        ' Missing values only set the status fields and processing continues; an empty json then
        ' makes JObject.Parse throw, which the Catch below turns into an empty result.
        If String.IsNullOrEmpty(ns) Then
            LastErrorCode = 500
            LastEventDescription = "ns não informado"
            LastEventHadError = True
        End If
        If String.IsNullOrEmpty(json) Then
            LastErrorCode = 500
            LastEventDescription = "json não informado"
            LastEventHadError = True
        End If

        Dim obj As JObject = Nothing
        Dim js As String = json
        Dim WAMID As String = ""
        Dim CHATID As String = ""
        Dim refID As String = ""

        Dim msgEntrada As Boolean = False
        Dim msgSaidaReferenciaEntrada As Boolean = False
        Dim ContextId As String = ""
        Dim resAbreArquivos As String = ""


        Try
            obj = JObject.Parse(js)

            ' Walks entry[].changes[].value; a statuses array takes precedence over messages in
            ' the same value, and only the first element of either is read.
            Dim entry = obj("entry")
            If entry IsNot Nothing Then
                For Each e As JObject In entry

                    For Each c As JObject In e("changes")


                        Dim value = c("value")

                        Dim statusesContext = value("statuses")

                        If statusesContext IsNot Nothing Then
                            For Each s As JObject In statusesContext
                                'Apenas o primeiro registro nos interessa, agrupamento de eventos para Messages, pegamos o primeiro - reference_conversation
                                WAMID = s("id")?.ToString
                                CHATID = s("recipient_id")?.ToString

                                Exit For
                            Next
                        Else
                            Dim statusOrMessage = value("messages")
                            If statusOrMessage IsNot Nothing Then
                                For Each s In statusOrMessage
                                    WAMID = s("id")?.ToString
                                    CHATID = s("from")?.ToString
                                    msgEntrada = True
                                    ' When the message has no context, the null-conditional makes
                                    ' ContextId Nothing, which VB compares equal to an empty
                                    ' string, so it is not treated as a reply.
                                    ContextId = s("context")?("id").ToString
                                    If ContextId <> "" Then msgSaidaReferenciaEntrada = True
                                    Exit For
                                Next
                            End If
                        End If

                        ' This leaves only the changes loop; a later entry still runs and can
                        ' overwrite the ids.
                        If WAMID <> "" Then
                            Exit For
                        End If

                    Next
                Next
            End If

            If CHATID <> "" AndAlso WAMID <> "" Then
                If AbreArquivos(resAbreArquivos) Then
                    Dim routesWhk = New ClasseORMRoutesWHK
                    ' First checks whether this exact message id is already recorded for the chat
                    ' today (date as yyyyMMdd); a hit returns the stored route and its extra info.
                    If Not dbRoutesWhk.GetByFilter(routesWhk, True, 0, "*", "WAMID='" + EscapaFiltro(WAMID) + "'", "CHATID='" + EscapaFiltro(CHATID) + "' AND DATA='" + Now.ToString("yyyyMMdd") + "'", -1) Then
                        ' For a reply, the quoted message's record decides: a route A record gives
                        ' AA with its extra info, a route B record gives B.
                        If msgSaidaReferenciaEntrada AndAlso ContextId <> "" Then 'Mensagem é uma resposta
                            If dbRoutesWhk.GetByFilter(routesWhk, True, 0, "*", "WAMID='" + EscapaFiltro(ContextId) + "'", "CHATID='" + EscapaFiltro(CHATID) + "' AND NOMEAPI='A' AND DATA='" + Now.ToString("yyyyMMdd") + "'", -1) Then
                                Return "AA|" + routesWhk.Extrainfo
                            ElseIf dbRoutesWhk.GetByFilter(routesWhk, True, 0, "*", "WAMID='" + EscapaFiltro(ContextId) + "'", "CHATID='" + EscapaFiltro(CHATID) + "' AND NOMEAPI='B' AND DATA='" + Now.ToString("yyyyMMdd") + "'", -1) Then
                                Return "B"
                            End If
                        End If
                        'Mensagem não é uma resposta
                        If Not dbRoutesWhk.GetByFilter(routesWhk, True, 0, "*", "CHATID='" + EscapaFiltro(CHATID) + "' AND NOMEAPI='B'", "DATA='" + Now.ToString("yyyyMMdd") + "'", -1) Then
                            If dbRoutesWhk.GetByFilter(routesWhk, True, 0, "*", "CHATID='" + EscapaFiltro(CHATID) + "' AND NOMEAPI='A'", "DATA='" + Now.ToString("yyyyMMdd") + "'", -1) Then
                                Return "AB|" + routesWhk.Extrainfo
                            Else
                                Return "B"
                            End If
                        Else
                            Return "B"
                        End If

                    Else
                        If routesWhk IsNot Nothing Then
                            Return routesWhk.NomeAPI + "|" + routesWhk.Extrainfo
                        End If
                    End If

                Else
                    ' Logs only messages containing erro or error: a failed Init message always
                    ' does, while an exception message is logged only if its text has one of those
                    ' words.
                    If resAbreArquivos.ToLower.Contains("erro") Or resAbreArquivos.ToLower.Contains("error") Then
                        utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdWhkMetaOficial", "TratarWhkMeta", "Arquivos", "", "500", resAbreArquivos, "")
                    End If
                End If
            End If

        Catch ex As Exception
            ' LastEventHadError is left unchanged here, so the failure shows only through
            ' LastErrorCode 500, the description and the log.
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdWhkMetaOficial", "TratarWhkMeta", "Excpetion_1", "Exceção", "500", ex.Message, "")
            LastErrorCode = 500
            LastEventDescription = ex.Message
        End Try
        Return ""
    End Function
#End Region

End Class
End Namespace
