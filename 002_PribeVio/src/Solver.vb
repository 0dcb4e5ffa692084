' Evaluates an expression of at most one binary operation: a first operand, an optional operator
' and a second operand, read as tokens with UString.GetNextToken. Names are resolved by raising
' Variable, so a handler supplies the value through its ByRef argument; quoted text becomes a
' string, and other tokens go through Val.
Imports ZenleTro

Friend Class Solver


    Public Event Variable(ByVal Variavel As String, ByRef Valor As Object)
    Public Function Eval(ByVal Exp As String) As Object
        Dim item As String, tpos As Integer
        Dim result As Object = Nothing, resultr As Object = Nothing, resultop As Object = Nothing
        Dim op As String
        item = UString.GetNextToken(Exp, tpos, 0)
        ' A leading sign token is joined to the next token, so "-" followed by "5" reaches Val as
        ' "-5".
        If item = "-" Or item = "+" Then
            item = item & UString.GetNextToken(Exp, tpos)
        End If
        If item <> "" AndAlso Char.IsLetter(item(0)) Then
            RaiseEvent Variable(item, result)
        ElseIf item <> "" AndAlso (item(0) = "'" Or item(0) = Convert.ToChar(34)) Then
            result = item.Trim("'"c, Convert.ToChar(34))
        Else
            result = Val(item)
        End If
        op = UString.GetNextToken(Exp, tpos)
        If op <> "" Then
            item = UString.GetNextToken(Exp)
            If item <> "" AndAlso Char.IsLetter(item(0)) Then
                RaiseEvent Variable(item, resultr)
            Else
                resultr = item
            End If
            ' A string left operand supports only "+", as concatenation, and any other operator
            ' leaves Nothing. Numbers are combined by late binding, so 2 with the right token "3"
            ' and "*" gives 6.
            If TypeOf result Is System.String Then
                If op = "+" Then resultop = result.ToString & resultr.ToString
            Else
                Select Case op
                    Case "+"
                        resultop = result + resultr
                    Case "-"
                        resultop = result - resultr
                    Case "*"
                        resultop = result * resultr
                    Case "/"
                        resultop = result / resultr
                End Select
            End If
        Else
            resultop = result
        End If
        Return resultop
    End Function


End Class
