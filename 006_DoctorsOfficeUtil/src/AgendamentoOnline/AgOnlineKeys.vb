Namespace AgendamentoOnline
Public Class AgOnlineKeys
    Private Shared Property _KeyApiCALROLIA As String = "API_CALROLIA_PRIVATE_KEY_PLACEHOLDER"
    Public Shared Function getAPIPESPrivateKey() As String
        Return _KeyApiCALROLIA
    End Function

    ' The key of one client (its serial number's digits) for one day (yyyyMMdd); Hash gives it as
    ' the SHA-256 of those parts in hex instead of the plain text.
    Public Shared Function getAPIPESPrivateKeyV2(ByVal NS As String, ByVal Data As String, ByVal Hash As Boolean) As String
        Dim Chave As String = _KeyApiCALROLIA & "|" & NS & "|" & Data
        If Not Hash Then Return Chave
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(Chave))).Replace("-", "")
        End Using
    End Function

    Public Shared Function ValidateKey(key As String) As Boolean
        ' Exact, case-sensitive match; a Nothing key throws NullReferenceException instead of
        ' returning False.
        If key.Equals(_KeyApiCALROLIA) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
End Namespace
