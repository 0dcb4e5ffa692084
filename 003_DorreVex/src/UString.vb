' Tokenizes SQL text for BtrvQuery: a token ends at a space or at '(', ')' or ',', which are
' tokens on their own, and a quoted string runs to its closing quote with the quotes kept.
Imports System.Text

Public Class UString

    ''' <summary>
    ''' Returns the text with trailing spaces removed; no case change is made.
    ''' </summary>
    Public Shared Function ULCase(ByVal Texto As String) As String
        Return Texto.TrimEnd()
    End Function

    ''' <summary>
    ''' Peeks at the token that starts at IndexPos without changing Frase, so repeated calls return
    ''' the same token. A space at IndexPos gives an empty token.
    ''' </summary>
    Shared Function GetNextToken(ByRef Frase As String, ByVal IndexPos As Integer) As String
        Dim Token As New StringBuilder
        Dim I, TamFrase As Integer

        TamFrase = Frase.Length - 1
        For I = IndexPos To TamFrase
            Select Case Frase(I)
                Case " "
                    Exit For
                Case "("
                    If Token.Length = 0 Then Token.Append(Frase(I))
                    Exit For
                Case ")"
                    If Token.Length = 0 Then Token.Append(Frase(I))
                    Exit For
                Case ","
                    If Token.Length = 0 Then Token.Append(Frase(I))
                    Exit For
                Case Else
                    ' A quoted string stays one token even with spaces or commas inside, so 'A B'
                    ' comes back whole; an unclosed quote runs to the end of the text.
                    If Frase(I) = "'" Then
                        Dim Terminar As Boolean = False
                        Token.Append(Frase(I))
                        I += 1
                        While I <= TamFrase AndAlso Not Terminar
                            Token.Append(Frase(I))
                            If Frase(I) = "'" Then Terminar = True
                            I = I + 1
                        End While
                        Exit For
                    End If
                    ' Outside quotes, ordinary characters are added to the token until a
                    ' delimiter ends it.
                    Token.Append(Frase(I))
            End Select
        Next
        ' Uppercasing also affects quoted literals, so 'Ana' comes back as 'ANA'.
        Return Token.ToString.ToUpper
    End Function

    ''' <summary>
    ''' Resets IndexPos to 0 and consumes the next token; Modo is not read.
    ''' </summary>
    Shared Function GetNextToken(ByRef Frase As String, ByRef IndexPos As Integer, ByVal Modo As Integer) As String
        IndexPos = 0
        Return GetNextToken(Frase)
    End Function

    ''' <summary>
    ''' Consumes the text: the token and the spaces after it are removed from Frase, so successive
    ''' calls walk through it, and at the end an empty string comes back. For example, "  A,B"
    ''' returns A and leaves ",B".
    ''' </summary>
    Shared Function GetNextToken(ByRef Frase As String) As String
        Dim Token As New StringBuilder
        Dim I, TamFrase As Integer

        Frase = Frase.TrimStart
        TamFrase = Frase.Length - 1
        For I = 0 To TamFrase
            Select Case Frase(I)
                Case " "
                    Exit For
                Case "(", ")", ","
                    If Token.Length = 0 Then
                        Token.Append(Frase(I))
                        I += 1
                    End If
                    Exit For
                Case Else
                    If Frase(I) = "'" Then
                        Dim Terminar As Boolean = False
                        Token.Append(Frase(I))
                        I += 1
                        While I <= TamFrase AndAlso Not Terminar
                            Token.Append(Frase(I))
                            If Frase(I) = "'" Then Terminar = True
                            I = I + 1
                        End While
                        Exit For
                    End If
                    Token.Append(Frase(I))
            End Select
        Next
        Frase = Frase.Substring(I)
        Frase = Frase.TrimStart
        Return Token.ToString.ToUpper
    End Function

    ''' <summary>
    ''' Peek overload for a StringBuilder. Only spaces and commas end a token here, so parentheses
    ''' stay inside it.
    ''' </summary>
    Shared Function GetNextToken(ByVal Frase As StringBuilder, ByVal IndexPos As Integer) As String
        Dim Token As New StringBuilder
        Dim I, TamFrase As Integer

        TamFrase = Frase.Length - 1
        For I = IndexPos To TamFrase
            Select Case Frase(I)
                Case " "
                    Exit For
                Case ","
                    If Token.Length = 0 Then Token.Append(Frase(I))
                    Exit For
                Case Else
                    If Frase(I) = "'" Then
                        Dim Terminar As Boolean = False
                        Token.Append(Frase(I))
                        I += 1
                        While I <= TamFrase AndAlso Not Terminar
                            Token.Append(Frase(I))
                            If Frase(I) = "'" Then Terminar = True
                            I = I + 1
                        End While
                        Exit For
                    End If
                    Token.Append(Frase(I))
            End Select
        Next
        Return Token.ToString.ToUpper
    End Function
End Class
