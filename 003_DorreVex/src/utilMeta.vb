' Reads a JSON response text and extracts one string value, returning an empty string when nothing
' matches or the input cannot be parsed. One function scans the "messages" array for the first
' entry whose message_status is "accepted" and returns its id. The other searches the whole JSON
' tree for a key, optionally only inside objects whose filter key holds the filter value. The two
' functions share no state.
Imports System
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Web
Imports System.Windows.Forms
Imports System.Net.WebRequestMethods
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Linq


Public Class utilMeta

    Public Shared Function Obtem_Id_Primeira_Mensagem_Enviada(ByVal msg As String) As String
        ' -> Messages
        '"messages": [
        '     {
        '         "id": "wamid.ZZZ=",
        '         "message_status": "accepted"
        '     }
        ' ]	
        Try
            Dim resp_dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            resp_dict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(msg)

            If Not resp_dict Is Nothing Then
                If resp_dict.ContainsKey("messages") Then
                    Dim messages As JArray = New JArray
                    ' Newtonsoft gives nested arrays back as JArray when deserializing to Object,
                    ' so this assignment holds a JArray.
                    messages = resp_dict("messages")

                    For Each record In messages
                        ' An array element that is not an object fails this conversion, and the
                        ' catch turns that into an empty result.
                        Dim message As JObject = record
                        If message("message_status") IsNot Nothing Then
                            ' Other statuses are skipped, so
                            ' [{"message_status":"failed"},{"id":"b","message_status":"accepted"}]
                            ' returns "b".
                            If message("message_status").ToString = "accepted" Then
                                If message("id") IsNot Nothing Then
                                    Return message("id").ToString
                                End If

                            End If

                        End If

                    Next

                End If

            End If

        Catch ex As Exception
            ' Errors are only written to debug output, and the caller receives "".
            Debug.Print(ex.Message)
        End Try

        Return ""

    End Function

    Public Shared Function ObtemValorDoJson_Primeira_Mensagem_Enviada(ByVal msg As String, ByVal chave As String, Optional ByVal filtroChave As String = "", Optional ByVal filtroValor As String = "") As String

        Try

            ' "messages": [
            ' {
            '     "id": "wamid.ZZZ=",
            '     "message_status": "accepted"
            ' }
            ' ]

            Dim json_data As JObject = JObject.Parse(msg)

            ' The recursive-descent path finds the key at any depth and keeps the first match in
            ' document order.
            Dim json_value As JToken = json_data.SelectTokens("$.." & chave).FirstOrDefault()

            If json_value IsNot Nothing Then
                If filtroChave = "" Then
                    Return json_value.ToString
                End If

            End If

            ' A filter key given without a filter value skips both searches and returns "".
            If filtroChave <> "" AndAlso filtroValor <> "" Then

                ' With chave "id", filtroChave "message_status" and filtroValor "accepted", this
                ' returns the id of the first accepted object at any depth.
                Dim todosOsValores As IEnumerable(Of JToken) = json_data.SelectTokens("$..*")
                For Each token As JToken In todosOsValores
                    If token.Type = JTokenType.Object Then
                        Dim tokenObject As JObject = token
                        If tokenObject(filtroChave) IsNot Nothing Then
                            If tokenObject(filtroChave).ToString = filtroValor Then
                                If tokenObject(chave) IsNot Nothing Then
                                    Return tokenObject(chave).ToString
                                End If
                            End If
                        End If
                    End If

                Next

            End If

        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

        Return ""

    End Function


End Class
