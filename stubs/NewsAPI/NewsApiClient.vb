' Stand-in for the NewsAPI library's NewsApiClient, the client of an outside news web service.
' That service is not reachable from here, so a request fails with NotSupportedException
' (only utilNews' unused NAOFUNCIONA_ routine names it).
Namespace NewsAPI

    Public Class NewsApiClient

        Private ReadOnly m_ApiKey As String

        Public Sub New(apiKey As String)
            m_ApiKey = apiKey
        End Sub

        Public Function GetTopHeadlines(request As NewsAPI.Models.TopHeadlinesRequest) As NewsAPI.Models.ArticlesResult
            Throw New NotSupportedException("The news web service is outside; this stand-in does not reach it.")
        End Function

    End Class

End Namespace
