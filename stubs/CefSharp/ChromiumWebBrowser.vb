' Stand-in for CefSharp.WinForms.ChromiumWebBrowser (a Chromium-rendered browser control).
' It renders nothing: it keeps the page it is given (Html, Address) and shows the page's text
' (tags, scripts and styles left out) as a read-only text box.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace CefSharp.WinForms

    Public Class ChromiumWebBrowser
        Inherits TextBox

        Public Property Address As String
        Public Property Html As String

        Public Sub New(address As String, Optional requestContext As Object = Nothing)
            Me.Address = address
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Vertical
            Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 14.0!)
        End Sub

        ''' <summary>Keeps the page and shows it; url becomes the address the page stands under.</summary>
        Public Function LoadHtml(html As String, url As String) As Boolean
            Me.Html = html
            Me.Address = url
            ShowPage()
            Return True
        End Function

        ''' <summary>Loads are immediate here, so there is nothing to stop.</summary>
        Public Sub [Stop]()
        End Sub

        Public Sub Reload(Optional ignoreCache As Boolean = False)
            ShowPage()
        End Sub

        ''' <summary>The text a reader sees on the kept page.</summary>
        Public ReadOnly Property PageText As String
            Get
                Return TextOf(Html)
            End Get
        End Property

        Private Sub ShowPage()
            Text = PageText.Replace(vbLf, vbCrLf)
        End Sub

        Private Shared Function TextOf(html As String) As String
            If html Is Nothing Then Return ""
            Dim s As String = Regex.Replace(html, "<(script|style|head)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<!--.*?-->", "", RegexOptions.Singleline)
            s = Regex.Replace(s, "<(br|/div|/p|/h\d|/li|/tr|/center)\b[^>]*>", vbLf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<[^>]*>", " ")
            s = Net.WebUtility.HtmlDecode(s)
            Dim linhas As New List(Of String)
            For Each l As String In s.Split(ChrW(10))
                Dim t As String = Regex.Replace(l, "\s+", " ").Trim()
                If t.Length > 0 Then linhas.Add(t)
            Next
            Return String.Join(vbLf, linhas)
        End Function

    End Class

End Namespace
