' Tracks when a monitored client was last checked and last replied, keeping each time both as the
' raw string and as a parsed nullable Date. The set methods store the string and parse it only
' when it looks like a date and time. The get methods return the parsed value as text, or a
' fallback when nothing was parsed.
Namespace Models
    Public Class mdlClienteMonitoramento
        Public Property NSCliente As String
        Public Property Nome As String
        Public Property UltimaChecagem As Date?
        Public Property UltimaResposta As Date?

        Public Property sUltimaChecagem As String
        Public Property sUltimaResposta As String
        Public Sub setUltimaResposta(ByVal DataHora As String)
            sUltimaResposta = DataHora
            ' Parses only strings of at least 16 characters containing a space, a slash and a
            ' colon, so a 10-character date-only string clears the value. Passing Nothing throws
            ' on Length.
            If DataHora.Length >= 16 AndAlso DataHora.Contains(" ") AndAlso DataHora.Contains("/") AndAlso DataHora.Contains(":") Then
                UltimaResposta = Utils.utilData.getDateTimeFromString(DataHora)
            Else
                UltimaResposta = Nothing
            End If
        End Sub
        Public Function getUltimaResposta() As String
            If UltimaResposta.HasValue Then
                ' Formatted with the current culture.
                Return UltimaResposta.ToString
            Else
                ' A fixed fallback string is returned when no reply time was parsed.
                Return "01/01/1990 23:23:59"
            End If
        End Function

        Public Sub setUltimaChecagem(ByVal DataHora As String)
            sUltimaChecagem = DataHora
            If DataHora.Length >= 16 AndAlso DataHora.Contains(" ") AndAlso DataHora.Contains("/") AndAlso DataHora.Contains(":") Then
                UltimaChecagem = Utils.utilData.getDateTimeFromString(DataHora)
            Else
                UltimaChecagem = Nothing
            End If
        End Sub
        Public Function getUltimaChecagem() As String
            If UltimaChecagem.HasValue Then
                Return UltimaChecagem.ToString
            Else
                ' Unlike getUltimaResposta, this falls back to the current time.
                Return Now.ToString
            End If
        End Function
    End Class
End Namespace
