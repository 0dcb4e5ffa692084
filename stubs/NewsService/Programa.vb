' Stand-in for the news web service whose top headlines 004 PainelChamadas shows in its news block
' (utilNews.getLastNewsFromAPI: GET <EnderecoServicoNoticias>/v2/top-headlines?country=br&apiKey=...,
' the answer read as NewsAPI.Models.ArticlesResult), and for the address of the panel's internet
' check (EnderecoTesteInternet). An HttpListener on http://localhost:23787/.
' Use: NewsService.exe <articles folder>
' Each *.txt file of the folder (UTF-8) is one article in "field=value" lines: title, description,
' source (the source's name), author, url, urlToImage, publishedAt (yyyy-MM-ddTHH:mm:ssZ). They are
' read at each request and given newest first. A request without a key is refused as the service
' refuses it (401, status "error", code "apiKeyMissing"); any other address answers 200.
Imports System.Net
Imports Newtonsoft.Json.Linq

Public Module Programa

    Sub Main(ByVal args() As String)
        Dim Pasta As String = Path.GetFullPath(If(args.Length > 0, args(0), "."))
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://localhost:23787/")
        Listener.Start()
        Console.WriteLine("Noticias em http://localhost:23787/v2/top-headlines, artigos de " & Pasta)
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            Dim Resposta As JObject
            Try
                If Ctx.Request.Url.AbsolutePath.TrimEnd("/"c) <> "/v2/top-headlines" Then
                    Resposta = New JObject From {{"status", "ok"}}
                ElseIf String.IsNullOrEmpty(If(Ctx.Request.QueryString("apiKey"), Ctx.Request.Headers("X-Api-Key"))) Then
                    Ctx.Response.StatusCode = 401
                    Resposta = New JObject From {{"status", "error"}, {"code", "apiKeyMissing"},
                        {"message", "Your API key is missing. Append this to the URL with the apiKey param, or use the x-api-key HTTP header."}}
                Else
                    Dim Artigos As New JArray(Directory.GetFiles(Pasta, "*.txt").Select(AddressOf Artigo).
                        OrderByDescending(Function(a) CStr(a("publishedAt"))).ThenBy(Function(a) CStr(a("title"))))
                    Resposta = New JObject From {{"status", "ok"}, {"totalResults", Artigos.Count}, {"articles", Artigos}}
                End If
            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                Ctx.Response.StatusCode = 500
                Resposta = New JObject From {{"status", "error"}, {"code", "unexpectedError"}, {"message", ex.Message}}
            End Try
            Dim Corpo() As Byte = Text.Encoding.UTF8.GetBytes(Resposta.ToString(Newtonsoft.Json.Formatting.None))
            Ctx.Response.ContentType = "application/json; charset=utf-8"
            Ctx.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
            Ctx.Response.Close()
        Loop
    End Sub

    ''' <summary>One article file in the form of the service's articles (fields it lacks are null).</summary>
    Private Function Artigo(ByVal Arquivo As String) As JObject
        Dim Campos As New Dictionary(Of String, String)
        For Each Linha As String In File.ReadAllLines(Arquivo, Text.Encoding.UTF8)
            Dim i As Integer = Linha.IndexOf("="c)
            If i > 0 Then Campos(Linha.Substring(0, i).Trim) = Linha.Substring(i + 1).Trim
        Next
        Dim Campo = Function(Nome As String) As JToken
                        Return If(Campos.ContainsKey(Nome), New JValue(Campos(Nome)), JValue.CreateNull())
                    End Function
        Return New JObject From {
            {"source", New JObject From {{"id", JValue.CreateNull()}, {"name", Campo("source")}}},
            {"author", Campo("author")}, {"title", Campo("title")}, {"description", Campo("description")},
            {"url", Campo("url")}, {"urlToImage", Campo("urlToImage")}, {"publishedAt", Campo("publishedAt")},
            {"content", JValue.CreateNull()}}
    End Function

End Module
