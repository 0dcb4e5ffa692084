Namespace AgendamentoOnline
Public Class AgOnlineKeys
    Private Shared Property _KeyApiCALROLIA As String = "API_CALROLIA_PRIVATE_KEY_PLACEHOLDER"
    Public Shared Function getAPIPESPrivateKey() As String
        Return _KeyApiCALROLIA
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
