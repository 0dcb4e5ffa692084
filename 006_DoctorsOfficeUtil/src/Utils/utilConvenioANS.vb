' Turns a numeric ANS code into a shortened, title-cased name for display. The public function
' looks up a raw string by code, chooses one of its pipe-separated parts, and passes that through
' the private cleanup routine.
Imports System.Data.SqlClient
Imports DoctorsOffice.Data.dbConvenioANS

Namespace Utils
Partial Public Class utilConvenioANS

    Public Shared Function getNomeANSByCodANS(ByVal codAns As Integer) As String
        Dim retval As String = ""
        Dim result As String = getNomeByCod(codAns)
        If result.Length > 0 Then
            Dim arr() As String = (result.Split("|"c))
            ' With exactly two parts the second is preferred, and the first is used only when the
            ' second is blank: "A|B" gives "B", "A| " gives "A".
            If arr.Length = 2 Then
                If arr(1).Trim.Length > 0 Then
                    retval = limpaString(arr(1))
                ElseIf arr(0).Trim.Length > 0 Then
                    retval = limpaString(arr(0))
                End If
            Else
                ' A string with no pipe, or with more than two parts, is cleaned whole.
                retval = limpaString(result)
            End If
        End If
        Return retval
    End Function

    Private Shared Function limpaString(ByVal s As String) As String
        Dim retval As String = ""
        If s.Length > 0 Then
            ' Collapsing spaces around slashes first lets "S / A" become "S/A" so the next line
            ' removes it.
            s = s.Replace(" / ", "/").Replace(" /", "/").Replace("/ ", "/")
            s = s.Replace("LTDA", "").Replace("S/C", "").Replace("S/S", "").Replace("S/A", "")
            s = s.Replace("ASSOCIAÇÃO", "ASSOC.").Replace("ASSOCIACAO", "ASSOC.").Replace("ASSOCIAÇAO", "ASSOC.").Replace("ASSOCIACÃO", "ASSOC.")
            s = s.Replace("ASSISTENCIA", "ASSIST.").Replace("ASSISTÊNCIA", "ASSIST.")
            s = s.Replace("COOPERATIVA", "COOP.")
            s = s.Replace("FUNDAÇÃO", "FUND.").Replace("FUNDAÇAO", "FUND.").Replace("FUNDACAO", "FUND.").Replace("FUNDACÃO", "FUND.")
            s = s.Replace("FEDERAÇÃO", "FED.").Replace("FEDERACAO", "FED.").Replace("FEDERAÇAO", "FED.").Replace("FEDERACÃO", "FED.")
            ' Lowercasing first is needed because ToTitleCase leaves all-uppercase words
            ' unchanged.
            s = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(s.ToLower())
            s = s.Replace(" De ", " de ").Replace(" Do ", " do ").Replace(" Da ", " da ")
            ' Trim drops spaces left where suffixes such as LTDA were removed.
            retval = s.Trim
        End If
        Return retval
    End Function

End Class

End Namespace
