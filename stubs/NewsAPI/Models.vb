' Stand-in for the NewsAPI library's models: the JSON answer of its news web service
' (status, totalResults, articles with their source) as the panel deserializes it.
Namespace NewsAPI.Models

    Public Class ArticlesResult
        Public Property Status As NewsAPI.Constants.Statuses
        Public Property TotalResults As Integer
        Public Property Articles As List(Of Article)
    End Class

    Public Class Article
        Public Property Source As Source
        Public Property Author As String
        Public Property Title As String
        Public Property Description As String
        Public Property Url As String
        Public Property UrlToImage As String
        Public Property PublishedAt As Date?
    End Class

    Public Class Source
        Public Property Id As String
        Public Property Name As String
    End Class

    Public Class TopHeadlinesRequest
        Public Property Country As NewsAPI.Constants.Countries?
        Public Property Language As NewsAPI.Constants.Languages?
        Public Property PageSize As Integer
    End Class

    Public Class EverythingRequest
        Public Property Q As String
        Public Property SortBy As NewsAPI.Constants.SortBys?
        Public Property Language As NewsAPI.Constants.Languages?
        Public Property From As Date?
    End Class

End Namespace

Namespace NewsAPI.Constants

    Public Enum Statuses
        Ok
        [Error]
    End Enum

    Public Enum SortBys
        Popularity
        PublishedAt
        Relevancy
    End Enum

    ''' <summary>
    ''' Only PT is defined here, and only BR in Countries below, unlike the NewsAPI library, whose
    ''' enums list many languages and countries.
    ''' </summary>
    Public Enum Languages
        PT
    End Enum

    Public Enum Countries
        BR
    End Enum

End Namespace
